Partial Class TwoDPicture
    Inherits Display

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents PictureBoxVideo As OverlaidPicture
    Friend WithEvents PictureBoxColorScale As System.Windows.Forms.PictureBox
    Friend WithEvents HScrollBarPicture As System.Windows.Forms.HScrollBar
    Friend WithEvents VScrollBarPicture As System.Windows.Forms.VScrollBar
    Friend WithEvents TwoDTimer As System.Windows.Forms.Timer
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.PictureBoxVideo = New CALVATRA.OverlaidPicture(Me.components)
        Me.PictureBoxColorScale = New System.Windows.Forms.PictureBox
        Me.HScrollBarPicture = New System.Windows.Forms.HScrollBar
        Me.VScrollBarPicture = New System.Windows.Forms.VScrollBar
        Me.TwoDTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'mSupervisor
        '
        Me.mSupervisor.ClientSize = New System.Drawing.Size(296, 346)
        Me.mSupervisor.Location = New System.Drawing.Point(198, 198)
        Me.mSupervisor.Name = "mSupervisor"
        '
        'PictureBoxVideo
        '
        Me.PictureBoxVideo.Location = New System.Drawing.Point(17, 0)
        Me.PictureBoxVideo.Name = "PictureBoxVideo"
        Me.PictureBoxVideo.Size = New System.Drawing.Size(320, 240)
        Me.PictureBoxVideo.TabIndex = 0
        Me.PictureBoxVideo.TabStop = False
        '
        'PictureBoxColorScale
        '
        Me.PictureBoxColorScale.Location = New System.Drawing.Point(0, 0)
        Me.PictureBoxColorScale.Name = "PictureBoxColorScale"
        Me.PictureBoxColorScale.Size = New System.Drawing.Size(17, 240)
        Me.PictureBoxColorScale.TabIndex = 1
        Me.PictureBoxColorScale.TabStop = False
        '
        'HScrollBarPicture
        '
        Me.HScrollBarPicture.Location = New System.Drawing.Point(168, 192)
        Me.HScrollBarPicture.Name = "HScrollBarPicture"
        Me.HScrollBarPicture.TabIndex = 2
        '
        'VScrollBarPicture
        '
        Me.VScrollBarPicture.Location = New System.Drawing.Point(280, 96)
        Me.VScrollBarPicture.Name = "VScrollBarPicture"
        Me.VScrollBarPicture.TabIndex = 3
        '
        'TwoDPicture
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(337, 240)
        Me.Controls.Add(Me.VScrollBarPicture)
        Me.Controls.Add(Me.HScrollBarPicture)
        Me.Controls.Add(Me.PictureBoxColorScale)
        Me.Controls.Add(Me.PictureBoxVideo)
        Me.Name = "TwoDPicture"
        Me.Text = "2DPicture"
        Me.ResumeLayout(False)

    End Sub

End Class
