Partial Friend Class ProfileGraphTabPage
    Inherits CALVATRA.TwoDGraphTabPage

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents AxisGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents YCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents EllipseMinorCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents EllipseMajorCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents XCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents RadialCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents HelpLinkLabel As System.Windows.Forms.LinkLabel
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        Container.Add(Me)

    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.AxisGroupBox = New System.Windows.Forms.GroupBox
        Me.YCheckBox = New System.Windows.Forms.CheckBox
        Me.EllipseMinorCheckBox = New System.Windows.Forms.CheckBox
        Me.EllipseMajorCheckBox = New System.Windows.Forms.CheckBox
        Me.XCheckBox = New System.Windows.Forms.CheckBox
        Me.RadialCheckBox = New System.Windows.Forms.CheckBox
        Me.HelpLinkLabel = New System.Windows.Forms.LinkLabel
        Me.AxisGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'AxisGroupBox
        '
        Me.AxisGroupBox.Controls.Add(Me.YCheckBox)
        Me.AxisGroupBox.Controls.Add(Me.EllipseMinorCheckBox)
        Me.AxisGroupBox.Controls.Add(Me.EllipseMajorCheckBox)
        Me.AxisGroupBox.Controls.Add(Me.XCheckBox)
        Me.AxisGroupBox.Location = New System.Drawing.Point(140, 4)
        Me.AxisGroupBox.Name = "AxisGroupBox"
        Me.AxisGroupBox.Size = New System.Drawing.Size(123, 84)
        Me.AxisGroupBox.TabIndex = 12
        Me.AxisGroupBox.TabStop = False
        Me.AxisGroupBox.Text = "Axis"
        '
        'YCheckBox
        '
        Me.YCheckBox.Location = New System.Drawing.Point(8, 32)
        Me.YCheckBox.Name = "YCheckBox"
        Me.YCheckBox.Size = New System.Drawing.Size(40, 16)
        Me.YCheckBox.TabIndex = 4
        Me.YCheckBox.Text = "Y"
        '
        'EllipseMinorCheckBox
        '
        Me.EllipseMinorCheckBox.Location = New System.Drawing.Point(8, 64)
        Me.EllipseMinorCheckBox.Name = "EllipseMinorCheckBox"
        Me.EllipseMinorCheckBox.Size = New System.Drawing.Size(64, 16)
        Me.EllipseMinorCheckBox.TabIndex = 3
        Me.EllipseMinorCheckBox.Text = "Minor"
        '
        'EllipseMajorCheckBox
        '
        Me.EllipseMajorCheckBox.Location = New System.Drawing.Point(8, 48)
        Me.EllipseMajorCheckBox.Name = "EllipseMajorCheckBox"
        Me.EllipseMajorCheckBox.Size = New System.Drawing.Size(64, 16)
        Me.EllipseMajorCheckBox.TabIndex = 2
        Me.EllipseMajorCheckBox.Text = "Major"
        '
        'XCheckBox
        '
        Me.XCheckBox.Location = New System.Drawing.Point(8, 16)
        Me.XCheckBox.Name = "XCheckBox"
        Me.XCheckBox.Size = New System.Drawing.Size(40, 16)
        Me.XCheckBox.TabIndex = 1
        Me.XCheckBox.Text = "X"
        '
        'RadialCheckBox
        '
        Me.RadialCheckBox.Location = New System.Drawing.Point(144, 104)
        Me.RadialCheckBox.Name = "RadialCheckBox"
        Me.RadialCheckBox.Size = New System.Drawing.Size(113, 16)
        Me.RadialCheckBox.TabIndex = 0
        Me.RadialCheckBox.Text = "Radial"
        Me.RadialCheckBox.Visible = False
        '
        'HelpLinkLabel
        '
        Me.HelpLinkLabel.LinkColor = System.Drawing.Color.Red
        Me.HelpLinkLabel.Location = New System.Drawing.Point(232, 210)
        Me.HelpLinkLabel.Name = "HelpLinkLabel"
        Me.HelpLinkLabel.Size = New System.Drawing.Size(28, 14)
        Me.HelpLinkLabel.TabIndex = 116
        Me.HelpLinkLabel.TabStop = True
        Me.HelpLinkLabel.Text = "Help"
        '
        'ProfileGraphTabPage
        '
        Me.ClientSize = New System.Drawing.Size(272, 270)
        Me.Controls.Add(Me.HelpLinkLabel)
        Me.Controls.Add(Me.AxisGroupBox)
        Me.Controls.Add(Me.RadialCheckBox)
        Me.Name = "ProfileGraphTabPage"
        Me.Text = "Profile Graph"
        Me.AxisGroupBox.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
