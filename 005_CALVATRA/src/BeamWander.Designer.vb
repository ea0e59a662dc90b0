Option Strict Off
Option Explicit On

Partial Class BeamWander

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        'Required by the Windows Form Designer
        components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(BeamWander))
        Me.CentroidLabel = New System.Windows.Forms.Label
        Me.CentroidXLabel = New System.Windows.Forms.Label
        Me.CentroidYLabel = New System.Windows.Forms.Label
        Me.YLabel = New System.Windows.Forms.Label
        Me.XLabel = New System.Windows.Forms.Label
        Me.MeanYLabel = New System.Windows.Forms.Label
        Me.MeanXLabel = New System.Windows.Forms.Label
        Me.MeanLabel = New System.Windows.Forms.Label
        Me.StdDevYLabel = New System.Windows.Forms.Label
        Me.StdDevXLabel = New System.Windows.Forms.Label
        Me.StdDevLabel = New System.Windows.Forms.Label
        Me.DistanceYLabel = New System.Windows.Forms.Label
        Me.DistanceXLabel = New System.Windows.Forms.Label
        Me.DistanceLastLabel = New System.Windows.Forms.Label
        Me.DistanceMeanYLabel = New System.Windows.Forms.Label
        Me.DistanceMeanXLabel = New System.Windows.Forms.Label
        Me.DistanceMeanLabel = New System.Windows.Forms.Label
        Me.LargestPtoPYLabel = New System.Windows.Forms.Label
        Me.LargestPtoPXLabel = New System.Windows.Forms.Label
        Me.LargestPtoPLabel = New System.Windows.Forms.Label
        Me.UnitsLabel = New System.Windows.Forms.Label
        Me.AxCWGraph1 = New AxCWUIControlsLib.AxCWGraph
        Me.TimerTracking = New System.Windows.Forms.Timer(Me.components)
        Me.TimerProgress = New System.Windows.Forms.Timer(Me.components)
        CType(Me.AxCWGraph1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'mSupervisor
        '
        Me.mSupervisor.ClientSize = New System.Drawing.Size(106, 2)
        Me.mSupervisor.Location = New System.Drawing.Point(-32000, -32000)
        Me.mSupervisor.Name = "mSupervisor"
        '
        'CentroidLabel
        '
        Me.CentroidLabel.Location = New System.Drawing.Point(8, 400)
        Me.CentroidLabel.Name = "CentroidLabel"
        Me.CentroidLabel.Size = New System.Drawing.Size(160, 16)
        Me.CentroidLabel.TabIndex = 0
        Me.CentroidLabel.Text = "Centroid Location"
        '
        'CentroidXLabel
        '
        Me.CentroidXLabel.Location = New System.Drawing.Point(168, 400)
        Me.CentroidXLabel.Name = "CentroidXLabel"
        Me.CentroidXLabel.Size = New System.Drawing.Size(72, 16)
        Me.CentroidXLabel.TabIndex = 1
        Me.CentroidXLabel.Text = "CentroidXLabel"
        '
        'CentroidYLabel
        '
        Me.CentroidYLabel.Location = New System.Drawing.Point(272, 400)
        Me.CentroidYLabel.Name = "CentroidYLabel"
        Me.CentroidYLabel.Size = New System.Drawing.Size(72, 16)
        Me.CentroidYLabel.TabIndex = 2
        Me.CentroidYLabel.Text = "CentroidYLabel"
        '
        'YLabel
        '
        Me.YLabel.Location = New System.Drawing.Point(272, 376)
        Me.YLabel.Name = "YLabel"
        Me.YLabel.Size = New System.Drawing.Size(72, 16)
        Me.YLabel.TabIndex = 4
        Me.YLabel.Text = "Y"
        '
        'XLabel
        '
        Me.XLabel.Location = New System.Drawing.Point(168, 376)
        Me.XLabel.Name = "XLabel"
        Me.XLabel.Size = New System.Drawing.Size(72, 16)
        Me.XLabel.TabIndex = 3
        Me.XLabel.Text = "X"
        '
        'MeanYLabel
        '
        Me.MeanYLabel.Location = New System.Drawing.Point(272, 432)
        Me.MeanYLabel.Name = "MeanYLabel"
        Me.MeanYLabel.Size = New System.Drawing.Size(72, 16)
        Me.MeanYLabel.TabIndex = 7
        Me.MeanYLabel.Text = "MeanYLabel"
        '
        'MeanXLabel
        '
        Me.MeanXLabel.Location = New System.Drawing.Point(168, 432)
        Me.MeanXLabel.Name = "MeanXLabel"
        Me.MeanXLabel.Size = New System.Drawing.Size(72, 16)
        Me.MeanXLabel.TabIndex = 6
        Me.MeanXLabel.Text = "MeanXLabel"
        '
        'MeanLabel
        '
        Me.MeanLabel.Location = New System.Drawing.Point(8, 432)
        Me.MeanLabel.Name = "MeanLabel"
        Me.MeanLabel.Size = New System.Drawing.Size(160, 16)
        Me.MeanLabel.TabIndex = 5
        Me.MeanLabel.Text = "Mean Centroid Location"
        '
        'StdDevYLabel
        '
        Me.StdDevYLabel.Location = New System.Drawing.Point(272, 448)
        Me.StdDevYLabel.Name = "StdDevYLabel"
        Me.StdDevYLabel.Size = New System.Drawing.Size(72, 16)
        Me.StdDevYLabel.TabIndex = 10
        Me.StdDevYLabel.Text = "StdDevYLabel"
        '
        'StdDevXLabel
        '
        Me.StdDevXLabel.Location = New System.Drawing.Point(168, 448)
        Me.StdDevXLabel.Name = "StdDevXLabel"
        Me.StdDevXLabel.Size = New System.Drawing.Size(72, 16)
        Me.StdDevXLabel.TabIndex = 9
        Me.StdDevXLabel.Text = "StdDevXLabel"
        '
        'StdDevLabel
        '
        Me.StdDevLabel.Location = New System.Drawing.Point(8, 448)
        Me.StdDevLabel.Name = "StdDevLabel"
        Me.StdDevLabel.Size = New System.Drawing.Size(160, 16)
        Me.StdDevLabel.TabIndex = 8
        Me.StdDevLabel.Text = "Standard Deviation"
        '
        'DistanceYLabel
        '
        Me.DistanceYLabel.Location = New System.Drawing.Point(272, 416)
        Me.DistanceYLabel.Name = "DistanceYLabel"
        Me.DistanceYLabel.Size = New System.Drawing.Size(72, 16)
        Me.DistanceYLabel.TabIndex = 13
        Me.DistanceYLabel.Text = "DistanceYLabel"
        '
        'DistanceXLabel
        '
        Me.DistanceXLabel.Location = New System.Drawing.Point(168, 416)
        Me.DistanceXLabel.Name = "DistanceXLabel"
        Me.DistanceXLabel.Size = New System.Drawing.Size(72, 16)
        Me.DistanceXLabel.TabIndex = 12
        Me.DistanceXLabel.Text = "DistanceXLabel"
        '
        'DistanceLastLabel
        '
        Me.DistanceLastLabel.Location = New System.Drawing.Point(8, 416)
        Me.DistanceLastLabel.Name = "DistanceLastLabel"
        Me.DistanceLastLabel.Size = New System.Drawing.Size(160, 16)
        Me.DistanceLastLabel.TabIndex = 11
        Me.DistanceLastLabel.Text = "Distance from last point"
        '
        'DistanceMeanYLabel
        '
        Me.DistanceMeanYLabel.Location = New System.Drawing.Point(272, 464)
        Me.DistanceMeanYLabel.Name = "DistanceMeanYLabel"
        Me.DistanceMeanYLabel.Size = New System.Drawing.Size(72, 16)
        Me.DistanceMeanYLabel.TabIndex = 16
        Me.DistanceMeanYLabel.Text = "DistanceMeanYLabel"
        '
        'DistanceMeanXLabel
        '
        Me.DistanceMeanXLabel.Location = New System.Drawing.Point(168, 464)
        Me.DistanceMeanXLabel.Name = "DistanceMeanXLabel"
        Me.DistanceMeanXLabel.Size = New System.Drawing.Size(72, 16)
        Me.DistanceMeanXLabel.TabIndex = 15
        Me.DistanceMeanXLabel.Text = "DistanceMeanXLabel"
        '
        'DistanceMeanLabel
        '
        Me.DistanceMeanLabel.Location = New System.Drawing.Point(8, 464)
        Me.DistanceMeanLabel.Name = "DistanceMeanLabel"
        Me.DistanceMeanLabel.Size = New System.Drawing.Size(160, 16)
        Me.DistanceMeanLabel.TabIndex = 14
        Me.DistanceMeanLabel.Text = "Distance from mean centroid"
        '
        'LargestPtoPYLabel
        '
        Me.LargestPtoPYLabel.Location = New System.Drawing.Point(272, 480)
        Me.LargestPtoPYLabel.Name = "LargestPtoPYLabel"
        Me.LargestPtoPYLabel.Size = New System.Drawing.Size(72, 16)
        Me.LargestPtoPYLabel.TabIndex = 19
        Me.LargestPtoPYLabel.Text = "LargestPtoPYLabel"
        '
        'LargestPtoPXLabel
        '
        Me.LargestPtoPXLabel.Location = New System.Drawing.Point(168, 480)
        Me.LargestPtoPXLabel.Name = "LargestPtoPXLabel"
        Me.LargestPtoPXLabel.Size = New System.Drawing.Size(72, 16)
        Me.LargestPtoPXLabel.TabIndex = 18
        Me.LargestPtoPXLabel.Text = "LargestPtoPXLabel"
        '
        'LargestPtoPLabel
        '
        Me.LargestPtoPLabel.Location = New System.Drawing.Point(8, 480)
        Me.LargestPtoPLabel.Name = "LargestPtoPLabel"
        Me.LargestPtoPLabel.Size = New System.Drawing.Size(160, 16)
        Me.LargestPtoPLabel.TabIndex = 17
        Me.LargestPtoPLabel.Text = "Largest point to point Distance"
        '
        'UnitsLabel
        '
        Me.UnitsLabel.Location = New System.Drawing.Point(8, 376)
        Me.UnitsLabel.Name = "UnitsLabel"
        Me.UnitsLabel.Size = New System.Drawing.Size(128, 16)
        Me.UnitsLabel.TabIndex = 20
        Me.UnitsLabel.Text = "Units"
        '
        'AxCWGraph1
        '
        Me.AxCWGraph1.Location = New System.Drawing.Point(0, 0)
        Me.AxCWGraph1.Name = "AxCWGraph1"
        Me.AxCWGraph1.OcxState = CType(resources.GetObject("AxCWGraph1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxCWGraph1.Size = New System.Drawing.Size(363, 369)
        Me.AxCWGraph1.TabIndex = 21
        '
        'TimerTracking
        '
        Me.TimerTracking.Interval = 5
        '
        'TimerProgress
        '
        Me.TimerProgress.Interval = 1000
        '
        'BeamWander
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(368, 501)
        Me.Controls.Add(Me.AxCWGraph1)
        Me.Controls.Add(Me.UnitsLabel)
        Me.Controls.Add(Me.LargestPtoPYLabel)
        Me.Controls.Add(Me.LargestPtoPXLabel)
        Me.Controls.Add(Me.LargestPtoPLabel)
        Me.Controls.Add(Me.DistanceMeanYLabel)
        Me.Controls.Add(Me.DistanceMeanXLabel)
        Me.Controls.Add(Me.DistanceMeanLabel)
        Me.Controls.Add(Me.DistanceYLabel)
        Me.Controls.Add(Me.DistanceXLabel)
        Me.Controls.Add(Me.DistanceLastLabel)
        Me.Controls.Add(Me.StdDevYLabel)
        Me.Controls.Add(Me.StdDevXLabel)
        Me.Controls.Add(Me.StdDevLabel)
        Me.Controls.Add(Me.MeanYLabel)
        Me.Controls.Add(Me.MeanXLabel)
        Me.Controls.Add(Me.MeanLabel)
        Me.Controls.Add(Me.YLabel)
        Me.Controls.Add(Me.XLabel)
        Me.Controls.Add(Me.CentroidYLabel)
        Me.Controls.Add(Me.CentroidXLabel)
        Me.Controls.Add(Me.CentroidLabel)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(376, 528)
        Me.Name = "BeamWander"
        Me.Text = "BeamWander"
        CType(Me.AxCWGraph1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CentroidLabel As System.Windows.Forms.Label
    Friend WithEvents CentroidXLabel As System.Windows.Forms.Label
    Friend WithEvents CentroidYLabel As System.Windows.Forms.Label
    Friend WithEvents YLabel As System.Windows.Forms.Label
    Friend WithEvents XLabel As System.Windows.Forms.Label
    Friend WithEvents MeanYLabel As System.Windows.Forms.Label
    Friend WithEvents MeanXLabel As System.Windows.Forms.Label
    Friend WithEvents StdDevYLabel As System.Windows.Forms.Label
    Friend WithEvents StdDevXLabel As System.Windows.Forms.Label
    Friend WithEvents StdDevLabel As System.Windows.Forms.Label
    Friend WithEvents DistanceYLabel As System.Windows.Forms.Label
    Friend WithEvents DistanceXLabel As System.Windows.Forms.Label
    Friend WithEvents DistanceLastLabel As System.Windows.Forms.Label
    Friend WithEvents DistanceMeanYLabel As System.Windows.Forms.Label
    Friend WithEvents DistanceMeanXLabel As System.Windows.Forms.Label
    Friend WithEvents DistanceMeanLabel As System.Windows.Forms.Label
    Friend WithEvents LargestPtoPYLabel As System.Windows.Forms.Label
    Friend WithEvents LargestPtoPXLabel As System.Windows.Forms.Label
    Friend WithEvents LargestPtoPLabel As System.Windows.Forms.Label
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents AxCWGraph1 As AxCWUIControlsLib.AxCWGraph
    Friend WithEvents MeanLabel As System.Windows.Forms.Label
    Friend WithEvents TimerTracking As System.Windows.Forms.Timer
    Friend WithEvents TimerProgress As System.Windows.Forms.Timer
End Class
