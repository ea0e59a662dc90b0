Partial Class AddControlObjectDialog
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents VideoDataControlButton As System.Windows.Forms.Button
    Friend WithEvents ResultsTableButton As System.Windows.Forms.Button
    Friend WithEvents BeamMapButton As System.Windows.Forms.Button
    Friend WithEvents ProfileGraphButton As System.Windows.Forms.Button
    Friend WithEvents NoiseControlButton As System.Windows.Forms.Button
    Friend WithEvents Display3DButton As System.Windows.Forms.Button
    Friend WithEvents CameraExposureButton As System.Windows.Forms.Button
    Friend WithEvents CameraFormatButton As System.Windows.Forms.Button
    Friend WithEvents TopHatFitButton As System.Windows.Forms.Button
    Friend WithEvents GaussianFitButton As System.Windows.Forms.Button
    Friend WithEvents BeamWanderButton As System.Windows.Forms.Button
    Friend WithEvents DoublepeakButton As System.Windows.Forms.Button
    Friend WithEvents MSquareButton As System.Windows.Forms.Button
    Friend WithEvents RegionOfInterestButton As Windows.Forms.Button

    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.VideoDataControlButton = New System.Windows.Forms.Button()
        Me.ResultsTableButton = New System.Windows.Forms.Button()
        Me.BeamMapButton = New System.Windows.Forms.Button()
        Me.ProfileGraphButton = New System.Windows.Forms.Button()
        Me.NoiseControlButton = New System.Windows.Forms.Button()
        Me.Display3DButton = New System.Windows.Forms.Button()
        Me.CameraExposureButton = New System.Windows.Forms.Button()
        Me.CameraFormatButton = New System.Windows.Forms.Button()
        Me.TopHatFitButton = New System.Windows.Forms.Button()
        Me.GaussianFitButton = New System.Windows.Forms.Button()
        Me.BeamWanderButton = New System.Windows.Forms.Button()
        Me.DoublepeakButton = New System.Windows.Forms.Button()
        Me.MSquareButton = New System.Windows.Forms.Button()
        Me.RegionOfInterestButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'VideoDataControlButton
        '
        Me.VideoDataControlButton.Location = New System.Drawing.Point(200, 152)
        Me.VideoDataControlButton.Name = "VideoDataControlButton"
        Me.VideoDataControlButton.Size = New System.Drawing.Size(80, 32)
        Me.VideoDataControlButton.TabIndex = 6
        Me.VideoDataControlButton.Text = "Video Data Control"
        '
        'ResultsTableButton
        '
        Me.ResultsTableButton.Location = New System.Drawing.Point(104, 8)
        Me.ResultsTableButton.Name = "ResultsTableButton"
        Me.ResultsTableButton.Size = New System.Drawing.Size(80, 32)
        Me.ResultsTableButton.TabIndex = 3
        Me.ResultsTableButton.Text = "Numerical Values"
        '
        'BeamMapButton
        '
        Me.BeamMapButton.Location = New System.Drawing.Point(8, 8)
        Me.BeamMapButton.Name = "BeamMapButton"
        Me.BeamMapButton.Size = New System.Drawing.Size(80, 32)
        Me.BeamMapButton.TabIndex = 0
        Me.BeamMapButton.Text = "2D Display"
        '
        'ProfileGraphButton
        '
        Me.ProfileGraphButton.Location = New System.Drawing.Point(104, 56)
        Me.ProfileGraphButton.Name = "ProfileGraphButton"
        Me.ProfileGraphButton.Size = New System.Drawing.Size(80, 32)
        Me.ProfileGraphButton.TabIndex = 1
        Me.ProfileGraphButton.Text = "Profile Graph"
        '
        'NoiseControlButton
        '
        Me.NoiseControlButton.Location = New System.Drawing.Point(200, 104)
        Me.NoiseControlButton.Name = "NoiseControlButton"
        Me.NoiseControlButton.Size = New System.Drawing.Size(80, 32)
        Me.NoiseControlButton.TabIndex = 10
        Me.NoiseControlButton.Text = "Noise Control"
        '
        'Display3DButton
        '
        Me.Display3DButton.Location = New System.Drawing.Point(8, 104)
        Me.Display3DButton.Name = "Display3DButton"
        Me.Display3DButton.Size = New System.Drawing.Size(80, 32)
        Me.Display3DButton.TabIndex = 4
        Me.Display3DButton.Text = "3D Display"
        '
        'CameraExposureButton
        '
        Me.CameraExposureButton.Location = New System.Drawing.Point(200, 56)
        Me.CameraExposureButton.Name = "CameraExposureButton"
        Me.CameraExposureButton.Size = New System.Drawing.Size(80, 32)
        Me.CameraExposureButton.TabIndex = 9
        Me.CameraExposureButton.Text = "Camera Exposure"
        '
        'CameraFormatButton
        '
        Me.CameraFormatButton.Location = New System.Drawing.Point(200, 8)
        Me.CameraFormatButton.Name = "CameraFormatButton"
        Me.CameraFormatButton.Size = New System.Drawing.Size(80, 32)
        Me.CameraFormatButton.TabIndex = 8
        Me.CameraFormatButton.Text = "Camera Format"
        '
        'TopHatFitButton
        '
        Me.TopHatFitButton.Location = New System.Drawing.Point(104, 152)
        Me.TopHatFitButton.Name = "TopHatFitButton"
        Me.TopHatFitButton.Size = New System.Drawing.Size(80, 32)
        Me.TopHatFitButton.TabIndex = 5
        Me.TopHatFitButton.Text = "1D Top Hat Fit"
        '
        'GaussianFitButton
        '
        Me.GaussianFitButton.Location = New System.Drawing.Point(104, 104)
        Me.GaussianFitButton.Name = "GaussianFitButton"
        Me.GaussianFitButton.Size = New System.Drawing.Size(80, 32)
        Me.GaussianFitButton.TabIndex = 2
        Me.GaussianFitButton.Text = "1D Gaussian Fit"
        '
        'BeamWanderButton
        '
        Me.BeamWanderButton.Location = New System.Drawing.Point(8, 152)
        Me.BeamWanderButton.Name = "BeamWanderButton"
        Me.BeamWanderButton.Size = New System.Drawing.Size(80, 32)
        Me.BeamWanderButton.TabIndex = 7
        Me.BeamWanderButton.Text = "Beam Wander"
        '
        'DoublepeakButton
        '
        Me.DoublepeakButton.Location = New System.Drawing.Point(104, 200)
        Me.DoublepeakButton.Name = "DoublepeakButton"
        Me.DoublepeakButton.Size = New System.Drawing.Size(80, 32)
        Me.DoublepeakButton.TabIndex = 12
        Me.DoublepeakButton.Text = "Double Peak"
        '
        'MSquareButton
        '
        Me.MSquareButton.Location = New System.Drawing.Point(8, 200)
        Me.MSquareButton.Name = "MSquareButton"
        Me.MSquareButton.Size = New System.Drawing.Size(80, 32)
        Me.MSquareButton.TabIndex = 11
        Me.MSquareButton.Text = "MSquare"
        '
        'RegionOfInterestButton
        '
        Me.RegionOfInterestButton.Location = New System.Drawing.Point(8, 56)
        Me.RegionOfInterestButton.Name = "RegionOfInterestButton"
        Me.RegionOfInterestButton.Size = New System.Drawing.Size(80, 32)
        Me.RegionOfInterestButton.TabIndex = 13
        Me.RegionOfInterestButton.Text = "Region Of Interest"
        '
        'AddControlObjectDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(296, 237)
        Me.Controls.Add(Me.RegionOfInterestButton)
        Me.Controls.Add(Me.MSquareButton)
        Me.Controls.Add(Me.DoublepeakButton)
        Me.Controls.Add(Me.BeamWanderButton)
        Me.Controls.Add(Me.GaussianFitButton)
        Me.Controls.Add(Me.TopHatFitButton)
        Me.Controls.Add(Me.CameraExposureButton)
        Me.Controls.Add(Me.CameraFormatButton)
        Me.Controls.Add(Me.Display3DButton)
        Me.Controls.Add(Me.NoiseControlButton)
        Me.Controls.Add(Me.ProfileGraphButton)
        Me.Controls.Add(Me.BeamMapButton)
        Me.Controls.Add(Me.ResultsTableButton)
        Me.Controls.Add(Me.VideoDataControlButton)
        Me.Name = "AddControlObjectDialog"
        Me.Text = "Add"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
