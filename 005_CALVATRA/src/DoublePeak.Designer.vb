Partial Class DoublePeak
    Inherits CALVATRA.Display

    Friend WithEvents LogUserControl As CALVATRA.LoggingPortPanel
    Friend WithEvents Beam1ResultsPanel As CALVATRA.BeamResultsPanel
    Friend WithEvents Beam2ResultsPanel As CALVATRA.BeamResultsPanel
    Friend WithEvents PictureBoxVideo As CALVATRA.OverlaidPicture
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents SettablePercentOfPeakTextBox As CALVATRA.DoubleTextBox
    Friend WithEvents WindowSizeTextBox As CALVATRA.DoubleTextBox
    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.LogUserControl = New CALVATRA.LoggingPortPanel()
        Me.Beam1ResultsPanel = New CALVATRA.BeamResultsPanel()
        Me.Beam2ResultsPanel = New CALVATRA.BeamResultsPanel()
        Me.PictureBoxVideo = New CALVATRA.OverlaidPicture()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.WindowSizeTextBox = New CALVATRA.DoubleTextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SettablePercentOfPeakTextBox = New CALVATRA.DoubleTextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'mSupervisor
        '
        Me.mSupervisor.ClientSize = New System.Drawing.Size(296, 346)
        Me.mSupervisor.Location = New System.Drawing.Point(22, 22)
        Me.mSupervisor.Name = "mSupervisor"
        '
        'LogUserControl
        '
        Me.LogUserControl.Location = New System.Drawing.Point(384, 0)
        Me.LogUserControl.Name = "LogUserControl"
        Me.LogUserControl.Size = New System.Drawing.Size(160, 160)
        Me.LogUserControl.TabIndex = 5
        '
        'Beam1ResultsPanel
        '
        Me.Beam1ResultsPanel.Location = New System.Drawing.Point(0, 240)
        Me.Beam1ResultsPanel.Name = "Beam1ResultsPanel"
        Me.Beam1ResultsPanel.Size = New System.Drawing.Size(272, 208)
        Me.Beam1ResultsPanel.TabIndex = 6
        '
        'Beam2ResultsPanel
        '
        Me.Beam2ResultsPanel.Location = New System.Drawing.Point(272, 240)
        Me.Beam2ResultsPanel.Name = "Beam2ResultsPanel"
        Me.Beam2ResultsPanel.Size = New System.Drawing.Size(272, 208)
        Me.Beam2ResultsPanel.TabIndex = 7
        '
        'PictureBoxVideo
        '
        Me.PictureBoxVideo.BackColor = System.Drawing.SystemColors.WindowFrame
        Me.PictureBoxVideo.Location = New System.Drawing.Point(24, 0)
        Me.PictureBoxVideo.Name = "PictureBoxVideo"
        Me.PictureBoxVideo.Size = New System.Drawing.Size(320, 240)
        Me.PictureBoxVideo.TabIndex = 12
        Me.PictureBoxVideo.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.WindowSizeTextBox)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.SettablePercentOfPeakTextBox)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(384, 160)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(160, 80)
        Me.GroupBox1.TabIndex = 13
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Settings"
        '
        'WindowSizeTextBox
        '
        Me.WindowSizeTextBox.Location = New System.Drawing.Point(8, 24)
        Me.WindowSizeTextBox.Name = "WindowSizeTextBox"
        Me.WindowSizeTextBox.Size = New System.Drawing.Size(40, 20)
        Me.WindowSizeTextBox.TabIndex = 14
        Me.WindowSizeTextBox.Text = "1000.0"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(40, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 16)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "% of Peak"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'SettablePercentOfPeakTextBox
        '
        Me.SettablePercentOfPeakTextBox.Location = New System.Drawing.Point(8, 48)
        Me.SettablePercentOfPeakTextBox.Name = "SettablePercentOfPeakTextBox"
        Me.SettablePercentOfPeakTextBox.Size = New System.Drawing.Size(32, 20)
        Me.SettablePercentOfPeakTextBox.TabIndex = 12
        Me.SettablePercentOfPeakTextBox.Text = "99.9"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(48, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 16)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "Window(in microns)"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'DoublePeak
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(544, 445)
        Me.Controls.Add(Me.PictureBoxVideo)
        Me.Controls.Add(Me.Beam2ResultsPanel)
        Me.Controls.Add(Me.Beam1ResultsPanel)
        Me.Controls.Add(Me.LogUserControl)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "DoublePeak"
        Me.Text = "Double Peak"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
