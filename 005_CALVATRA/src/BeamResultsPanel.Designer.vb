Option Strict Off
Option Explicit On
Partial Class BeamResultsPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents BeamGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents TotalLabel As System.Windows.Forms.Label
    Friend WithEvents CentroidLabel As System.Windows.Forms.Label
    Friend WithEvents PeakLabel As System.Windows.Forms.Label
    Friend WithEvents BeamWidthLabel As System.Windows.Forms.Label
    Friend WithEvents BeamCenterLabel As System.Windows.Forms.Label
    Friend WithEvents XYLabel As System.Windows.Forms.Label
    Friend WithEvents TotalPowerLabel As System.Windows.Forms.Label
    Friend WithEvents PeakPowerDensityLabel As System.Windows.Forms.Label
    Friend WithEvents ThirteenPerCentLabel As System.Windows.Forms.Label
    Friend WithEvents KnifeEdgeLabel As System.Windows.Forms.Label
    Friend WithEvents FourSigmaLabel As System.Windows.Forms.Label
    Friend WithEvents AllLabel As System.Windows.Forms.Label
    Friend WithEvents PeakDensityLabel As System.Windows.Forms.Label
    Friend WithEvents CentroidXLabel As System.Windows.Forms.Label
    Friend WithEvents PeakXLabel As System.Windows.Forms.Label
    Friend WithEvents PeakYLabel As System.Windows.Forms.Label
    Friend WithEvents FourSigmaWidthXLabel As System.Windows.Forms.Label
    Friend WithEvents FourSigmaWidthYLabel As System.Windows.Forms.Label
    Friend WithEvents FourSigmaCenterXLabel As System.Windows.Forms.Label
    Friend WithEvents PerCentLabel As System.Windows.Forms.Label
    Friend WithEvents FourSigmaCenterYLabel As System.Windows.Forms.Label
    Friend WithEvents CentroidYLabel As System.Windows.Forms.Label
    Friend WithEvents KnifeEdgeCenterYLabel As System.Windows.Forms.Label
    Friend WithEvents KnifeEdgeCenterXLabel As System.Windows.Forms.Label
    Friend WithEvents KnifeEdgeWidthYLabel As System.Windows.Forms.Label
    Friend WithEvents KnifeEdgeWidthXLabel As System.Windows.Forms.Label
    Friend WithEvents ThirteenPerCentCenterYLabel As System.Windows.Forms.Label
    Friend WithEvents ThirteenPerCentCenterXLabel As System.Windows.Forms.Label
    Friend WithEvents ThirteenPerCentWidthYLabel As System.Windows.Forms.Label
    Friend WithEvents ThirteenPerCentWidthXLabel As System.Windows.Forms.Label
    Friend WithEvents PerCentCenterYLabel As System.Windows.Forms.Label
    Friend WithEvents PerCentCenterXLabel As System.Windows.Forms.Label
    Friend WithEvents PerCentWidthYLabel As System.Windows.Forms.Label
    Friend WithEvents PerCentWidthXLabel As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BeamGroupBox = New System.Windows.Forms.GroupBox()
        Me.BeamWidthLabel = New System.Windows.Forms.Label()
        Me.PeakXLabel = New System.Windows.Forms.Label()
        Me.PeakYLabel = New System.Windows.Forms.Label()
        Me.CentroidYLabel = New System.Windows.Forms.Label()
        Me.CentroidXLabel = New System.Windows.Forms.Label()
        Me.XYLabel = New System.Windows.Forms.Label()
        Me.PerCentCenterYLabel = New System.Windows.Forms.Label()
        Me.PerCentCenterXLabel = New System.Windows.Forms.Label()
        Me.PerCentWidthYLabel = New System.Windows.Forms.Label()
        Me.PerCentWidthXLabel = New System.Windows.Forms.Label()
        Me.ThirteenPerCentCenterYLabel = New System.Windows.Forms.Label()
        Me.ThirteenPerCentCenterXLabel = New System.Windows.Forms.Label()
        Me.ThirteenPerCentWidthYLabel = New System.Windows.Forms.Label()
        Me.ThirteenPerCentWidthXLabel = New System.Windows.Forms.Label()
        Me.KnifeEdgeCenterYLabel = New System.Windows.Forms.Label()
        Me.KnifeEdgeCenterXLabel = New System.Windows.Forms.Label()
        Me.KnifeEdgeWidthYLabel = New System.Windows.Forms.Label()
        Me.KnifeEdgeWidthXLabel = New System.Windows.Forms.Label()
        Me.FourSigmaCenterYLabel = New System.Windows.Forms.Label()
        Me.FourSigmaCenterXLabel = New System.Windows.Forms.Label()
        Me.FourSigmaWidthYLabel = New System.Windows.Forms.Label()
        Me.FourSigmaWidthXLabel = New System.Windows.Forms.Label()
        Me.PeakPowerDensityLabel = New System.Windows.Forms.Label()
        Me.TotalPowerLabel = New System.Windows.Forms.Label()
        Me.PerCentLabel = New System.Windows.Forms.Label()
        Me.ThirteenPerCentLabel = New System.Windows.Forms.Label()
        Me.KnifeEdgeLabel = New System.Windows.Forms.Label()
        Me.FourSigmaLabel = New System.Windows.Forms.Label()
        Me.PeakLabel = New System.Windows.Forms.Label()
        Me.CentroidLabel = New System.Windows.Forms.Label()
        Me.AllLabel = New System.Windows.Forms.Label()
        Me.PeakDensityLabel = New System.Windows.Forms.Label()
        Me.TotalLabel = New System.Windows.Forms.Label()
        Me.BeamCenterLabel = New System.Windows.Forms.Label()
        Me.BeamGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'BeamGroupBox
        '
        Me.BeamGroupBox.Controls.Add(Me.BeamWidthLabel)
        Me.BeamGroupBox.Controls.Add(Me.PeakXLabel)
        Me.BeamGroupBox.Controls.Add(Me.PeakYLabel)
        Me.BeamGroupBox.Controls.Add(Me.CentroidYLabel)
        Me.BeamGroupBox.Controls.Add(Me.CentroidXLabel)
        Me.BeamGroupBox.Controls.Add(Me.XYLabel)
        Me.BeamGroupBox.Controls.Add(Me.PerCentCenterYLabel)
        Me.BeamGroupBox.Controls.Add(Me.PerCentCenterXLabel)
        Me.BeamGroupBox.Controls.Add(Me.PerCentWidthYLabel)
        Me.BeamGroupBox.Controls.Add(Me.PerCentWidthXLabel)
        Me.BeamGroupBox.Controls.Add(Me.ThirteenPerCentCenterYLabel)
        Me.BeamGroupBox.Controls.Add(Me.ThirteenPerCentCenterXLabel)
        Me.BeamGroupBox.Controls.Add(Me.ThirteenPerCentWidthYLabel)
        Me.BeamGroupBox.Controls.Add(Me.ThirteenPerCentWidthXLabel)
        Me.BeamGroupBox.Controls.Add(Me.KnifeEdgeCenterYLabel)
        Me.BeamGroupBox.Controls.Add(Me.KnifeEdgeCenterXLabel)
        Me.BeamGroupBox.Controls.Add(Me.KnifeEdgeWidthYLabel)
        Me.BeamGroupBox.Controls.Add(Me.KnifeEdgeWidthXLabel)
        Me.BeamGroupBox.Controls.Add(Me.FourSigmaCenterYLabel)
        Me.BeamGroupBox.Controls.Add(Me.FourSigmaCenterXLabel)
        Me.BeamGroupBox.Controls.Add(Me.FourSigmaWidthYLabel)
        Me.BeamGroupBox.Controls.Add(Me.FourSigmaWidthXLabel)
        Me.BeamGroupBox.Controls.Add(Me.PeakPowerDensityLabel)
        Me.BeamGroupBox.Controls.Add(Me.TotalPowerLabel)
        Me.BeamGroupBox.Controls.Add(Me.PerCentLabel)
        Me.BeamGroupBox.Controls.Add(Me.ThirteenPerCentLabel)
        Me.BeamGroupBox.Controls.Add(Me.KnifeEdgeLabel)
        Me.BeamGroupBox.Controls.Add(Me.FourSigmaLabel)
        Me.BeamGroupBox.Controls.Add(Me.PeakLabel)
        Me.BeamGroupBox.Controls.Add(Me.CentroidLabel)
        Me.BeamGroupBox.Controls.Add(Me.AllLabel)
        Me.BeamGroupBox.Controls.Add(Me.PeakDensityLabel)
        Me.BeamGroupBox.Controls.Add(Me.TotalLabel)
        Me.BeamGroupBox.Controls.Add(Me.BeamCenterLabel)
        Me.BeamGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.BeamGroupBox.Name = "BeamGroupBox"
        Me.BeamGroupBox.Size = New System.Drawing.Size(272, 208)
        Me.BeamGroupBox.TabIndex = 0
        Me.BeamGroupBox.TabStop = False
        Me.BeamGroupBox.Text = "Beam 9"
        '
        'BeamWidthLabel
        '
        Me.BeamWidthLabel.Location = New System.Drawing.Point(112, 104)
        Me.BeamWidthLabel.Name = "BeamWidthLabel"
        Me.BeamWidthLabel.Size = New System.Drawing.Size(72, 16)
        Me.BeamWidthLabel.TabIndex = 5
        Me.BeamWidthLabel.Text = "Beam Width"
        '
        'PeakXLabel
        '
        Me.PeakXLabel.Location = New System.Drawing.Point(104, 89)
        Me.PeakXLabel.Name = "PeakXLabel"
        Me.PeakXLabel.Size = New System.Drawing.Size(40, 23)
        Me.PeakXLabel.TabIndex = 15
        Me.PeakXLabel.Text = "+9.999"
        '
        'PeakYLabel
        '
        Me.PeakYLabel.Location = New System.Drawing.Point(144, 89)
        Me.PeakYLabel.Name = "PeakYLabel"
        Me.PeakYLabel.Size = New System.Drawing.Size(40, 23)
        Me.PeakYLabel.TabIndex = 16
        Me.PeakYLabel.Text = "+9.999"
        '
        'CentroidYLabel
        '
        Me.CentroidYLabel.Location = New System.Drawing.Point(144, 72)
        Me.CentroidYLabel.Name = "CentroidYLabel"
        Me.CentroidYLabel.Size = New System.Drawing.Size(40, 23)
        Me.CentroidYLabel.TabIndex = 21
        Me.CentroidYLabel.Text = "+9.999"
        '
        'CentroidXLabel
        '
        Me.CentroidXLabel.Location = New System.Drawing.Point(104, 72)
        Me.CentroidXLabel.Name = "CentroidXLabel"
        Me.CentroidXLabel.Size = New System.Drawing.Size(40, 23)
        Me.CentroidXLabel.TabIndex = 14
        Me.CentroidXLabel.Text = "+9.999"
        '
        'XYLabel
        '
        Me.XYLabel.Location = New System.Drawing.Point(120, 120)
        Me.XYLabel.Name = "XYLabel"
        Me.XYLabel.Size = New System.Drawing.Size(136, 16)
        Me.XYLabel.TabIndex = 7
        Me.XYLabel.Text = "X         Y              X         Y"
        '
        'PerCentCenterYLabel
        '
        Me.PerCentCenterYLabel.Location = New System.Drawing.Point(224, 184)
        Me.PerCentCenterYLabel.Name = "PerCentCenterYLabel"
        Me.PerCentCenterYLabel.Size = New System.Drawing.Size(40, 16)
        Me.PerCentCenterYLabel.TabIndex = 33
        Me.PerCentCenterYLabel.Text = "+9.999"
        '
        'PerCentCenterXLabel
        '
        Me.PerCentCenterXLabel.Location = New System.Drawing.Point(184, 184)
        Me.PerCentCenterXLabel.Name = "PerCentCenterXLabel"
        Me.PerCentCenterXLabel.Size = New System.Drawing.Size(40, 16)
        Me.PerCentCenterXLabel.TabIndex = 32
        Me.PerCentCenterXLabel.Text = "+9.999"
        '
        'PerCentWidthYLabel
        '
        Me.PerCentWidthYLabel.Location = New System.Drawing.Point(144, 184)
        Me.PerCentWidthYLabel.Name = "PerCentWidthYLabel"
        Me.PerCentWidthYLabel.Size = New System.Drawing.Size(40, 16)
        Me.PerCentWidthYLabel.TabIndex = 31
        Me.PerCentWidthYLabel.Text = "+9.999"
        '
        'PerCentWidthXLabel
        '
        Me.PerCentWidthXLabel.Location = New System.Drawing.Point(104, 184)
        Me.PerCentWidthXLabel.Name = "PerCentWidthXLabel"
        Me.PerCentWidthXLabel.Size = New System.Drawing.Size(40, 16)
        Me.PerCentWidthXLabel.TabIndex = 30
        Me.PerCentWidthXLabel.Text = "+9.999"
        '
        'ThirteenPerCentCenterYLabel
        '
        Me.ThirteenPerCentCenterYLabel.Location = New System.Drawing.Point(224, 168)
        Me.ThirteenPerCentCenterYLabel.Name = "ThirteenPerCentCenterYLabel"
        Me.ThirteenPerCentCenterYLabel.Size = New System.Drawing.Size(40, 23)
        Me.ThirteenPerCentCenterYLabel.TabIndex = 29
        Me.ThirteenPerCentCenterYLabel.Text = "+9.999"
        '
        'ThirteenPerCentCenterXLabel
        '
        Me.ThirteenPerCentCenterXLabel.Location = New System.Drawing.Point(184, 168)
        Me.ThirteenPerCentCenterXLabel.Name = "ThirteenPerCentCenterXLabel"
        Me.ThirteenPerCentCenterXLabel.Size = New System.Drawing.Size(40, 23)
        Me.ThirteenPerCentCenterXLabel.TabIndex = 28
        Me.ThirteenPerCentCenterXLabel.Text = "+9.999"
        '
        'ThirteenPerCentWidthYLabel
        '
        Me.ThirteenPerCentWidthYLabel.Location = New System.Drawing.Point(144, 168)
        Me.ThirteenPerCentWidthYLabel.Name = "ThirteenPerCentWidthYLabel"
        Me.ThirteenPerCentWidthYLabel.Size = New System.Drawing.Size(40, 23)
        Me.ThirteenPerCentWidthYLabel.TabIndex = 27
        Me.ThirteenPerCentWidthYLabel.Text = "+9.999"
        '
        'ThirteenPerCentWidthXLabel
        '
        Me.ThirteenPerCentWidthXLabel.Location = New System.Drawing.Point(104, 168)
        Me.ThirteenPerCentWidthXLabel.Name = "ThirteenPerCentWidthXLabel"
        Me.ThirteenPerCentWidthXLabel.Size = New System.Drawing.Size(40, 23)
        Me.ThirteenPerCentWidthXLabel.TabIndex = 26
        Me.ThirteenPerCentWidthXLabel.Text = "+9.999"
        '
        'KnifeEdgeCenterYLabel
        '
        Me.KnifeEdgeCenterYLabel.Location = New System.Drawing.Point(224, 152)
        Me.KnifeEdgeCenterYLabel.Name = "KnifeEdgeCenterYLabel"
        Me.KnifeEdgeCenterYLabel.Size = New System.Drawing.Size(40, 23)
        Me.KnifeEdgeCenterYLabel.TabIndex = 25
        Me.KnifeEdgeCenterYLabel.Text = "+9.999"
        '
        'KnifeEdgeCenterXLabel
        '
        Me.KnifeEdgeCenterXLabel.Location = New System.Drawing.Point(184, 152)
        Me.KnifeEdgeCenterXLabel.Name = "KnifeEdgeCenterXLabel"
        Me.KnifeEdgeCenterXLabel.Size = New System.Drawing.Size(40, 23)
        Me.KnifeEdgeCenterXLabel.TabIndex = 24
        Me.KnifeEdgeCenterXLabel.Text = "+9.999"
        '
        'KnifeEdgeWidthYLabel
        '
        Me.KnifeEdgeWidthYLabel.Location = New System.Drawing.Point(144, 152)
        Me.KnifeEdgeWidthYLabel.Name = "KnifeEdgeWidthYLabel"
        Me.KnifeEdgeWidthYLabel.Size = New System.Drawing.Size(40, 23)
        Me.KnifeEdgeWidthYLabel.TabIndex = 23
        Me.KnifeEdgeWidthYLabel.Text = "+9.999"
        '
        'KnifeEdgeWidthXLabel
        '
        Me.KnifeEdgeWidthXLabel.Location = New System.Drawing.Point(104, 152)
        Me.KnifeEdgeWidthXLabel.Name = "KnifeEdgeWidthXLabel"
        Me.KnifeEdgeWidthXLabel.Size = New System.Drawing.Size(40, 23)
        Me.KnifeEdgeWidthXLabel.TabIndex = 22
        Me.KnifeEdgeWidthXLabel.Text = "+9.999"
        '
        'FourSigmaCenterYLabel
        '
        Me.FourSigmaCenterYLabel.Location = New System.Drawing.Point(224, 136)
        Me.FourSigmaCenterYLabel.Name = "FourSigmaCenterYLabel"
        Me.FourSigmaCenterYLabel.Size = New System.Drawing.Size(40, 23)
        Me.FourSigmaCenterYLabel.TabIndex = 20
        Me.FourSigmaCenterYLabel.Text = "+9.999"
        '
        'FourSigmaCenterXLabel
        '
        Me.FourSigmaCenterXLabel.Location = New System.Drawing.Point(184, 136)
        Me.FourSigmaCenterXLabel.Name = "FourSigmaCenterXLabel"
        Me.FourSigmaCenterXLabel.Size = New System.Drawing.Size(40, 23)
        Me.FourSigmaCenterXLabel.TabIndex = 19
        Me.FourSigmaCenterXLabel.Text = "+9.999"
        '
        'FourSigmaWidthYLabel
        '
        Me.FourSigmaWidthYLabel.Location = New System.Drawing.Point(144, 136)
        Me.FourSigmaWidthYLabel.Name = "FourSigmaWidthYLabel"
        Me.FourSigmaWidthYLabel.Size = New System.Drawing.Size(40, 23)
        Me.FourSigmaWidthYLabel.TabIndex = 18
        Me.FourSigmaWidthYLabel.Text = "+9.999"
        '
        'FourSigmaWidthXLabel
        '
        Me.FourSigmaWidthXLabel.Location = New System.Drawing.Point(104, 136)
        Me.FourSigmaWidthXLabel.Name = "FourSigmaWidthXLabel"
        Me.FourSigmaWidthXLabel.Size = New System.Drawing.Size(40, 23)
        Me.FourSigmaWidthXLabel.TabIndex = 17
        Me.FourSigmaWidthXLabel.Text = "+9.999"
        '
        'PeakPowerDensityLabel
        '
        Me.PeakPowerDensityLabel.Location = New System.Drawing.Point(184, 32)
        Me.PeakPowerDensityLabel.Name = "PeakPowerDensityLabel"
        Me.PeakPowerDensityLabel.Size = New System.Drawing.Size(48, 23)
        Me.PeakPowerDensityLabel.TabIndex = 13
        Me.PeakPowerDensityLabel.Text = "+9.9999"
        '
        'TotalPowerLabel
        '
        Me.TotalPowerLabel.Location = New System.Drawing.Point(184, 16)
        Me.TotalPowerLabel.Name = "TotalPowerLabel"
        Me.TotalPowerLabel.Size = New System.Drawing.Size(48, 23)
        Me.TotalPowerLabel.TabIndex = 12
        Me.TotalPowerLabel.Text = "+9.9999"
        '
        'PerCentLabel
        '
        Me.PerCentLabel.Location = New System.Drawing.Point(8, 184)
        Me.PerCentLabel.Name = "PerCentLabel"
        Me.PerCentLabel.Size = New System.Drawing.Size(100, 16)
        Me.PerCentLabel.TabIndex = 11
        Me.PerCentLabel.Text = "50% of Peak"
        '
        'ThirteenPerCentLabel
        '
        Me.ThirteenPerCentLabel.Location = New System.Drawing.Point(8, 168)
        Me.ThirteenPerCentLabel.Name = "ThirteenPerCentLabel"
        Me.ThirteenPerCentLabel.TabIndex = 10
        Me.ThirteenPerCentLabel.Text = "13.5% of Peak"
        '
        'KnifeEdgeLabel
        '
        Me.KnifeEdgeLabel.Location = New System.Drawing.Point(8, 152)
        Me.KnifeEdgeLabel.Name = "KnifeEdgeLabel"
        Me.KnifeEdgeLabel.TabIndex = 9
        Me.KnifeEdgeLabel.Text = "90/10 Knife Edge"
        '
        'FourSigmaLabel
        '
        Me.FourSigmaLabel.Location = New System.Drawing.Point(8, 136)
        Me.FourSigmaLabel.Name = "FourSigmaLabel"
        Me.FourSigmaLabel.Size = New System.Drawing.Size(88, 23)
        Me.FourSigmaLabel.TabIndex = 8
        Me.FourSigmaLabel.Text = "4 Sigma"
        '
        'PeakLabel
        '
        Me.PeakLabel.Location = New System.Drawing.Point(8, 88)
        Me.PeakLabel.Name = "PeakLabel"
        Me.PeakLabel.TabIndex = 4
        Me.PeakLabel.Text = "Peak Location"
        '
        'CentroidLabel
        '
        Me.CentroidLabel.Location = New System.Drawing.Point(8, 72)
        Me.CentroidLabel.Name = "CentroidLabel"
        Me.CentroidLabel.TabIndex = 3
        Me.CentroidLabel.Text = "Centroid Location"
        '
        'AllLabel
        '
        Me.AllLabel.ForeColor = System.Drawing.Color.Red
        Me.AllLabel.Location = New System.Drawing.Point(8, 56)
        Me.AllLabel.Name = "AllLabel"
        Me.AllLabel.Size = New System.Drawing.Size(152, 23)
        Me.AllLabel.TabIndex = 2
        Me.AllLabel.Text = "All measurements are in mm."
        '
        'PeakDensityLabel
        '
        Me.PeakDensityLabel.Location = New System.Drawing.Point(8, 32)
        Me.PeakDensityLabel.Name = "PeakDensityLabel"
        Me.PeakDensityLabel.Size = New System.Drawing.Size(168, 23)
        Me.PeakDensityLabel.TabIndex = 1
        Me.PeakDensityLabel.Text = "Peak Power Density (W/cm^2)"
        '
        'TotalLabel
        '
        Me.TotalLabel.Location = New System.Drawing.Point(8, 16)
        Me.TotalLabel.Name = "TotalLabel"
        Me.TotalLabel.Size = New System.Drawing.Size(104, 23)
        Me.TotalLabel.TabIndex = 0
        Me.TotalLabel.Text = "Total Power (mW)"
        '
        'BeamCenterLabel
        '
        Me.BeamCenterLabel.Location = New System.Drawing.Point(192, 104)
        Me.BeamCenterLabel.Name = "BeamCenterLabel"
        Me.BeamCenterLabel.Size = New System.Drawing.Size(72, 16)
        Me.BeamCenterLabel.TabIndex = 6
        Me.BeamCenterLabel.Text = "Beam Center"
        '
        'BeamResultsPanel
        '
        Me.Controls.Add(Me.BeamGroupBox)
        Me.Name = "BeamResultsPanel"
        Me.Size = New System.Drawing.Size(272, 208)
        Me.BeamGroupBox.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
