Option Strict Off
Option Explicit On
Partial Class ResultsTableTabPage
    Inherits System.Windows.Forms.TabPage

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.PowerGroupBox = New System.Windows.Forms.GroupBox
        Me.PeakToAverageCheckBox = New System.Windows.Forms.CheckBox
        Me.PeakPowerDensityCheckBox = New System.Windows.Forms.CheckBox
        Me.TotalPowerCheckBox = New System.Windows.Forms.CheckBox
        Me.BeamWidthGroupBox = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.SettablePercentOfPeakCaptionLabel = New System.Windows.Forms.Label
        Me.SettablePercentOfPeakLabel = New System.Windows.Forms.LinkLabel
        Me.PercentOfEnergyCheckBox = New System.Windows.Forms.CheckBox
        Me.SettablePercentOfPeakCheckBox = New System.Windows.Forms.CheckBox
        Me.PercentOfPeakCheckBox = New System.Windows.Forms.CheckBox
        Me.KnifeEdgeCheckBox = New System.Windows.Forms.CheckBox
        Me.FourSigmaCheckBox = New System.Windows.Forms.CheckBox
        Me.AxisAlignedLabel = New System.Windows.Forms.LinkLabel
        Me.YCheckBox = New System.Windows.Forms.CheckBox
        Me.EllipticityCheckBox = New System.Windows.Forms.CheckBox
        Me.RotationCheckBox = New System.Windows.Forms.CheckBox
        Me.EllipseMajorCheckBox = New System.Windows.Forms.CheckBox
        Me.XCheckBox = New System.Windows.Forms.CheckBox
        Me.EllipseMinorCheckBox = New System.Windows.Forms.CheckBox
        Me.LocationGroupBox = New System.Windows.Forms.GroupBox
        Me.LocationYCheckBox = New System.Windows.Forms.CheckBox
        Me.PeakCheckBox = New System.Windows.Forms.CheckBox
        Me.CentroidCheckBox = New System.Windows.Forms.CheckBox
        Me.LocationXCheckBox = New System.Windows.Forms.CheckBox
        Me.FitGroupBox = New System.Windows.Forms.GroupBox
        Me.TopHatCheckBox = New System.Windows.Forms.CheckBox
        Me.GaussianCheckBox = New System.Windows.Forms.CheckBox
        Me.PrintButton = New System.Windows.Forms.Button
        Me.SaveButton = New System.Windows.Forms.Button
        Me.FreezeButton = New System.Windows.Forms.Button
        Me.DelayLabel = New System.Windows.Forms.LinkLabel
        Me.UpdateBehaviorLabel = New System.Windows.Forms.LinkLabel
        Me.StatisticsLabel = New System.Windows.Forms.LinkLabel
        Me.FrameAveragingLabel = New System.Windows.Forms.LinkLabel
        Me.ApertureLabel = New System.Windows.Forms.LinkLabel
        Me.DelayCaptionLabel = New System.Windows.Forms.Label
        Me.UpdateBehaviorCaptionLabel = New System.Windows.Forms.Label
        Me.StatisticsCaptionLabel = New System.Windows.Forms.Label
        Me.FrameAveragingCaptionLabel = New System.Windows.Forms.Label
        Me.ApertureCaptionLabel = New System.Windows.Forms.Label
        Me.LogIntevalContextMenu = New System.Windows.Forms.ContextMenu
        Me.LogDataGroupBox = New System.Windows.Forms.GroupBox
        Me.LogIntervalLabel = New System.Windows.Forms.LinkLabel
        Me.RateLabel = New System.Windows.Forms.Label
        Me.LogDataButton = New System.Windows.Forms.Button
        Me.LogSetupButton = New System.Windows.Forms.Button
        Me.LogDisplayNameLabel = New System.Windows.Forms.Label
        Me.GBPassFail = New System.Windows.Forms.GroupBox
        Me.PassFailSetupButton = New System.Windows.Forms.Button
        Me.CBPassFailEnable = New System.Windows.Forms.CheckBox
        Me.AxisAlignedContextMenu = New System.Windows.Forms.ContextMenu
        Me.DefaultXYMenuItem = New System.Windows.Forms.MenuItem
        Me.BeamAxisMenuItem = New System.Windows.Forms.MenuItem
        Me.PowerGroupBox.SuspendLayout()
        Me.BeamWidthGroupBox.SuspendLayout()
        Me.LocationGroupBox.SuspendLayout()
        Me.FitGroupBox.SuspendLayout()
        Me.LogDataGroupBox.SuspendLayout()
        Me.GBPassFail.SuspendLayout()
        Me.SuspendLayout()
        '
        'PowerGroupBox
        '
        Me.PowerGroupBox.Controls.Add(Me.PeakToAverageCheckBox)
        Me.PowerGroupBox.Controls.Add(Me.PeakPowerDensityCheckBox)
        Me.PowerGroupBox.Controls.Add(Me.TotalPowerCheckBox)
        Me.PowerGroupBox.Location = New System.Drawing.Point(140, -2)
        Me.PowerGroupBox.Name = "PowerGroupBox"
        Me.PowerGroupBox.Size = New System.Drawing.Size(123, 62)
        Me.PowerGroupBox.TabIndex = 0
        Me.PowerGroupBox.TabStop = False
        Me.PowerGroupBox.Text = "Power"
        '
        'PeakToAverageCheckBox
        '
        Me.PeakToAverageCheckBox.Location = New System.Drawing.Point(8, 44)
        Me.PeakToAverageCheckBox.Name = "PeakToAverageCheckBox"
        Me.PeakToAverageCheckBox.Size = New System.Drawing.Size(110, 16)
        Me.PeakToAverageCheckBox.TabIndex = 10
        Me.PeakToAverageCheckBox.Text = "Peak To Average"
        '
        'PeakPowerDensityCheckBox
        '
        Me.PeakPowerDensityCheckBox.Location = New System.Drawing.Point(8, 28)
        Me.PeakPowerDensityCheckBox.Name = "PeakPowerDensityCheckBox"
        Me.PeakPowerDensityCheckBox.Size = New System.Drawing.Size(100, 16)
        Me.PeakPowerDensityCheckBox.TabIndex = 9
        Me.PeakPowerDensityCheckBox.Text = "Peak Density"
        '
        'TotalPowerCheckBox
        '
        Me.TotalPowerCheckBox.Location = New System.Drawing.Point(8, 12)
        Me.TotalPowerCheckBox.Name = "TotalPowerCheckBox"
        Me.TotalPowerCheckBox.Size = New System.Drawing.Size(86, 16)
        Me.TotalPowerCheckBox.TabIndex = 4
        Me.TotalPowerCheckBox.Text = "Total Power"
        '
        'BeamWidthGroupBox
        '
        Me.BeamWidthGroupBox.Controls.Add(Me.Label1)
        Me.BeamWidthGroupBox.Controls.Add(Me.SettablePercentOfPeakCaptionLabel)
        Me.BeamWidthGroupBox.Controls.Add(Me.SettablePercentOfPeakLabel)
        Me.BeamWidthGroupBox.Controls.Add(Me.PercentOfEnergyCheckBox)
        Me.BeamWidthGroupBox.Controls.Add(Me.SettablePercentOfPeakCheckBox)
        Me.BeamWidthGroupBox.Controls.Add(Me.PercentOfPeakCheckBox)
        Me.BeamWidthGroupBox.Controls.Add(Me.KnifeEdgeCheckBox)
        Me.BeamWidthGroupBox.Controls.Add(Me.FourSigmaCheckBox)
        Me.BeamWidthGroupBox.Controls.Add(Me.AxisAlignedLabel)
        Me.BeamWidthGroupBox.Controls.Add(Me.YCheckBox)
        Me.BeamWidthGroupBox.Controls.Add(Me.EllipticityCheckBox)
        Me.BeamWidthGroupBox.Controls.Add(Me.RotationCheckBox)
        Me.BeamWidthGroupBox.Controls.Add(Me.EllipseMajorCheckBox)
        Me.BeamWidthGroupBox.Controls.Add(Me.XCheckBox)
        Me.BeamWidthGroupBox.Controls.Add(Me.EllipseMinorCheckBox)
        Me.BeamWidthGroupBox.Location = New System.Drawing.Point(8, 60)
        Me.BeamWidthGroupBox.Name = "BeamWidthGroupBox"
        Me.BeamWidthGroupBox.Size = New System.Drawing.Size(256, 92)
        Me.BeamWidthGroupBox.TabIndex = 1
        Me.BeamWidthGroupBox.TabStop = False
        Me.BeamWidthGroupBox.Text = "Beam Width"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(140, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 16)
        Me.Label1.TabIndex = 53
        Me.Label1.Text = "Aligned to:"
        '
        'SettablePercentOfPeakCaptionLabel
        '
        Me.SettablePercentOfPeakCaptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.SettablePercentOfPeakCaptionLabel.Location = New System.Drawing.Point(48, 60)
        Me.SettablePercentOfPeakCaptionLabel.Name = "SettablePercentOfPeakCaptionLabel"
        Me.SettablePercentOfPeakCaptionLabel.Size = New System.Drawing.Size(60, 14)
        Me.SettablePercentOfPeakCaptionLabel.TabIndex = 52
        Me.SettablePercentOfPeakCaptionLabel.Text = "% of Peak"
        '
        'SettablePercentOfPeakLabel
        '
        Me.SettablePercentOfPeakLabel.ActiveLinkColor = System.Drawing.Color.Blue
        Me.SettablePercentOfPeakLabel.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.SettablePercentOfPeakLabel.Location = New System.Drawing.Point(25, 60)
        Me.SettablePercentOfPeakLabel.Name = "SettablePercentOfPeakLabel"
        Me.SettablePercentOfPeakLabel.Size = New System.Drawing.Size(28, 14)
        Me.SettablePercentOfPeakLabel.TabIndex = 51
        Me.SettablePercentOfPeakLabel.TabStop = True
        Me.SettablePercentOfPeakLabel.Text = "50.0"
        '
        'PercentOfEnergyCheckBox
        '
        Me.PercentOfEnergyCheckBox.Location = New System.Drawing.Point(8, 74)
        Me.PercentOfEnergyCheckBox.Name = "PercentOfEnergyCheckBox"
        Me.PercentOfEnergyCheckBox.Size = New System.Drawing.Size(108, 16)
        Me.PercentOfEnergyCheckBox.TabIndex = 4
        Me.PercentOfEnergyCheckBox.Text = "86.5% of Energy"
        '
        'SettablePercentOfPeakCheckBox
        '
        Me.SettablePercentOfPeakCheckBox.Location = New System.Drawing.Point(8, 60)
        Me.SettablePercentOfPeakCheckBox.Name = "SettablePercentOfPeakCheckBox"
        Me.SettablePercentOfPeakCheckBox.Size = New System.Drawing.Size(12, 16)
        Me.SettablePercentOfPeakCheckBox.TabIndex = 3
        '
        'PercentOfPeakCheckBox
        '
        Me.PercentOfPeakCheckBox.Location = New System.Drawing.Point(8, 44)
        Me.PercentOfPeakCheckBox.Name = "PercentOfPeakCheckBox"
        Me.PercentOfPeakCheckBox.Size = New System.Drawing.Size(100, 16)
        Me.PercentOfPeakCheckBox.TabIndex = 2
        Me.PercentOfPeakCheckBox.Text = "13.5% of Peak"
        '
        'KnifeEdgeCheckBox
        '
        Me.KnifeEdgeCheckBox.Location = New System.Drawing.Point(8, 28)
        Me.KnifeEdgeCheckBox.Name = "KnifeEdgeCheckBox"
        Me.KnifeEdgeCheckBox.Size = New System.Drawing.Size(113, 16)
        Me.KnifeEdgeCheckBox.TabIndex = 1
        Me.KnifeEdgeCheckBox.Text = "90/10 Knife Edge"
        '
        'FourSigmaCheckBox
        '
        Me.FourSigmaCheckBox.Location = New System.Drawing.Point(8, 12)
        Me.FourSigmaCheckBox.Name = "FourSigmaCheckBox"
        Me.FourSigmaCheckBox.Size = New System.Drawing.Size(74, 16)
        Me.FourSigmaCheckBox.TabIndex = 0
        Me.FourSigmaCheckBox.Text = "4 Sigma"
        '
        'AxisAlignedLabel
        '
        Me.AxisAlignedLabel.ActiveLinkColor = System.Drawing.Color.Blue
        Me.AxisAlignedLabel.Location = New System.Drawing.Point(194, 12)
        Me.AxisAlignedLabel.Name = "AxisAlignedLabel"
        Me.AxisAlignedLabel.Size = New System.Drawing.Size(58, 14)
        Me.AxisAlignedLabel.TabIndex = 5
        Me.AxisAlignedLabel.TabStop = True
        Me.AxisAlignedLabel.Text = "Default XY"
        Me.AxisAlignedLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'YCheckBox
        '
        Me.YCheckBox.Location = New System.Drawing.Point(140, 44)
        Me.YCheckBox.Name = "YCheckBox"
        Me.YCheckBox.Size = New System.Drawing.Size(34, 16)
        Me.YCheckBox.TabIndex = 4
        Me.YCheckBox.Text = "Y"
        '
        'EllipticityCheckBox
        '
        Me.EllipticityCheckBox.Location = New System.Drawing.Point(140, 58)
        Me.EllipticityCheckBox.Name = "EllipticityCheckBox"
        Me.EllipticityCheckBox.Size = New System.Drawing.Size(76, 16)
        Me.EllipticityCheckBox.TabIndex = 7
        Me.EllipticityCheckBox.Text = "Ellipticity"
        '
        'RotationCheckBox
        '
        Me.RotationCheckBox.Location = New System.Drawing.Point(140, 74)
        Me.RotationCheckBox.Name = "RotationCheckBox"
        Me.RotationCheckBox.Size = New System.Drawing.Size(76, 16)
        Me.RotationCheckBox.TabIndex = 8
        Me.RotationCheckBox.Text = "Azimuth"
        '
        'EllipseMajorCheckBox
        '
        Me.EllipseMajorCheckBox.Location = New System.Drawing.Point(140, 28)
        Me.EllipseMajorCheckBox.Name = "EllipseMajorCheckBox"
        Me.EllipseMajorCheckBox.Size = New System.Drawing.Size(62, 16)
        Me.EllipseMajorCheckBox.TabIndex = 2
        Me.EllipseMajorCheckBox.Text = "Major"
        '
        'XCheckBox
        '
        Me.XCheckBox.Location = New System.Drawing.Point(140, 28)
        Me.XCheckBox.Name = "XCheckBox"
        Me.XCheckBox.Size = New System.Drawing.Size(36, 16)
        Me.XCheckBox.TabIndex = 1
        Me.XCheckBox.Text = "X"
        '
        'EllipseMinorCheckBox
        '
        Me.EllipseMinorCheckBox.Location = New System.Drawing.Point(140, 44)
        Me.EllipseMinorCheckBox.Name = "EllipseMinorCheckBox"
        Me.EllipseMinorCheckBox.Size = New System.Drawing.Size(58, 16)
        Me.EllipseMinorCheckBox.TabIndex = 3
        Me.EllipseMinorCheckBox.Text = "Minor"
        '
        'LocationGroupBox
        '
        Me.LocationGroupBox.Controls.Add(Me.LocationYCheckBox)
        Me.LocationGroupBox.Controls.Add(Me.PeakCheckBox)
        Me.LocationGroupBox.Controls.Add(Me.CentroidCheckBox)
        Me.LocationGroupBox.Controls.Add(Me.LocationXCheckBox)
        Me.LocationGroupBox.Location = New System.Drawing.Point(8, -2)
        Me.LocationGroupBox.Name = "LocationGroupBox"
        Me.LocationGroupBox.Size = New System.Drawing.Size(123, 62)
        Me.LocationGroupBox.TabIndex = 2
        Me.LocationGroupBox.TabStop = False
        Me.LocationGroupBox.Text = "Show Location"
        '
        'LocationYCheckBox
        '
        Me.LocationYCheckBox.Location = New System.Drawing.Point(84, 40)
        Me.LocationYCheckBox.Name = "LocationYCheckBox"
        Me.LocationYCheckBox.Size = New System.Drawing.Size(30, 16)
        Me.LocationYCheckBox.TabIndex = 54
        Me.LocationYCheckBox.Text = "Y"
        '
        'PeakCheckBox
        '
        Me.PeakCheckBox.Location = New System.Drawing.Point(8, 40)
        Me.PeakCheckBox.Name = "PeakCheckBox"
        Me.PeakCheckBox.Size = New System.Drawing.Size(72, 16)
        Me.PeakCheckBox.TabIndex = 3
        Me.PeakCheckBox.Text = "Peak"
        '
        'CentroidCheckBox
        '
        Me.CentroidCheckBox.Location = New System.Drawing.Point(8, 20)
        Me.CentroidCheckBox.Name = "CentroidCheckBox"
        Me.CentroidCheckBox.Size = New System.Drawing.Size(72, 16)
        Me.CentroidCheckBox.TabIndex = 2
        Me.CentroidCheckBox.Text = "Centroid"
        '
        'LocationXCheckBox
        '
        Me.LocationXCheckBox.Location = New System.Drawing.Point(84, 20)
        Me.LocationXCheckBox.Name = "LocationXCheckBox"
        Me.LocationXCheckBox.Size = New System.Drawing.Size(30, 16)
        Me.LocationXCheckBox.TabIndex = 53
        Me.LocationXCheckBox.Text = "X"
        '
        'FitGroupBox
        '
        Me.FitGroupBox.Controls.Add(Me.TopHatCheckBox)
        Me.FitGroupBox.Controls.Add(Me.GaussianCheckBox)
        Me.FitGroupBox.Location = New System.Drawing.Point(8, 152)
        Me.FitGroupBox.Name = "FitGroupBox"
        Me.FitGroupBox.Size = New System.Drawing.Size(123, 46)
        Me.FitGroupBox.TabIndex = 3
        Me.FitGroupBox.TabStop = False
        Me.FitGroupBox.Text = "Fit"
        '
        'TopHatCheckBox
        '
        Me.TopHatCheckBox.Location = New System.Drawing.Point(8, 28)
        Me.TopHatCheckBox.Name = "TopHatCheckBox"
        Me.TopHatCheckBox.Size = New System.Drawing.Size(88, 16)
        Me.TopHatCheckBox.TabIndex = 3
        Me.TopHatCheckBox.Text = "2D Top Hat"
        '
        'GaussianCheckBox
        '
        Me.GaussianCheckBox.Location = New System.Drawing.Point(8, 12)
        Me.GaussianCheckBox.Name = "GaussianCheckBox"
        Me.GaussianCheckBox.Size = New System.Drawing.Size(100, 16)
        Me.GaussianCheckBox.TabIndex = 2
        Me.GaussianCheckBox.Text = "2D Gaussian"
        '
        'PrintButton
        '
        Me.PrintButton.Location = New System.Drawing.Point(192, 244)
        Me.PrintButton.Name = "PrintButton"
        Me.PrintButton.Size = New System.Drawing.Size(58, 20)
        Me.PrintButton.TabIndex = 53
        Me.PrintButton.Text = "Print"
        '
        'SaveButton
        '
        Me.SaveButton.Location = New System.Drawing.Point(108, 244)
        Me.SaveButton.Name = "SaveButton"
        Me.SaveButton.Size = New System.Drawing.Size(58, 20)
        Me.SaveButton.TabIndex = 52
        Me.SaveButton.Text = "Save"
        '
        'FreezeButton
        '
        Me.FreezeButton.Location = New System.Drawing.Point(24, 244)
        Me.FreezeButton.Name = "FreezeButton"
        Me.FreezeButton.Size = New System.Drawing.Size(58, 20)
        Me.FreezeButton.TabIndex = 51
        Me.FreezeButton.Text = "Freeze"
        '
        'DelayLabel
        '
        Me.DelayLabel.ActiveLinkColor = System.Drawing.Color.Blue
        Me.DelayLabel.Location = New System.Drawing.Point(176, 216)
        Me.DelayLabel.Name = "DelayLabel"
        Me.DelayLabel.Size = New System.Drawing.Size(95, 14)
        Me.DelayLabel.TabIndex = 50
        Me.DelayLabel.TabStop = True
        Me.DelayLabel.Text = "None"
        '
        'UpdateBehaviorLabel
        '
        Me.UpdateBehaviorLabel.ActiveLinkColor = System.Drawing.Color.Blue
        Me.UpdateBehaviorLabel.Location = New System.Drawing.Point(96, 216)
        Me.UpdateBehaviorLabel.Name = "UpdateBehaviorLabel"
        Me.UpdateBehaviorLabel.Size = New System.Drawing.Size(43, 14)
        Me.UpdateBehaviorLabel.TabIndex = 49
        Me.UpdateBehaviorLabel.TabStop = True
        Me.UpdateBehaviorLabel.Text = "Default"
        '
        'StatisticsLabel
        '
        Me.StatisticsLabel.ActiveLinkColor = System.Drawing.Color.Blue
        Me.StatisticsLabel.Location = New System.Drawing.Point(192, 181)
        Me.StatisticsLabel.Name = "StatisticsLabel"
        Me.StatisticsLabel.Size = New System.Drawing.Size(79, 14)
        Me.StatisticsLabel.TabIndex = 48
        Me.StatisticsLabel.TabStop = True
        Me.StatisticsLabel.Text = "None"
        '
        'FrameAveragingLabel
        '
        Me.FrameAveragingLabel.ActiveLinkColor = System.Drawing.Color.Blue
        Me.FrameAveragingLabel.Location = New System.Drawing.Point(214, 172)
        Me.FrameAveragingLabel.Name = "FrameAveragingLabel"
        Me.FrameAveragingLabel.Size = New System.Drawing.Size(42, 14)
        Me.FrameAveragingLabel.TabIndex = 47
        Me.FrameAveragingLabel.TabStop = True
        Me.FrameAveragingLabel.Text = "None"
        '
        'ApertureLabel
        '
        Me.ApertureLabel.ActiveLinkColor = System.Drawing.Color.Blue
        Me.ApertureLabel.Location = New System.Drawing.Point(190, 170)
        Me.ApertureLabel.Name = "ApertureLabel"
        Me.ApertureLabel.Size = New System.Drawing.Size(81, 14)
        Me.ApertureLabel.TabIndex = 45
        Me.ApertureLabel.TabStop = True
        Me.ApertureLabel.Text = "None"
        '
        'DelayCaptionLabel
        '
        Me.DelayCaptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.DelayCaptionLabel.Location = New System.Drawing.Point(144, 216)
        Me.DelayCaptionLabel.Name = "DelayCaptionLabel"
        Me.DelayCaptionLabel.Size = New System.Drawing.Size(40, 14)
        Me.DelayCaptionLabel.TabIndex = 43
        Me.DelayCaptionLabel.Text = "Delay -"
        '
        'UpdateBehaviorCaptionLabel
        '
        Me.UpdateBehaviorCaptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.UpdateBehaviorCaptionLabel.Location = New System.Drawing.Point(8, 216)
        Me.UpdateBehaviorCaptionLabel.Name = "UpdateBehaviorCaptionLabel"
        Me.UpdateBehaviorCaptionLabel.Size = New System.Drawing.Size(95, 14)
        Me.UpdateBehaviorCaptionLabel.TabIndex = 42
        Me.UpdateBehaviorCaptionLabel.Text = "Update Behavior -"
        '
        'StatisticsCaptionLabel
        '
        Me.StatisticsCaptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.StatisticsCaptionLabel.Location = New System.Drawing.Point(140, 194)
        Me.StatisticsCaptionLabel.Name = "StatisticsCaptionLabel"
        Me.StatisticsCaptionLabel.Size = New System.Drawing.Size(56, 14)
        Me.StatisticsCaptionLabel.TabIndex = 41
        Me.StatisticsCaptionLabel.Text = "Statistics -"
        '
        'FrameAveragingCaptionLabel
        '
        Me.FrameAveragingCaptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.FrameAveragingCaptionLabel.Location = New System.Drawing.Point(140, 180)
        Me.FrameAveragingCaptionLabel.Name = "FrameAveragingCaptionLabel"
        Me.FrameAveragingCaptionLabel.Size = New System.Drawing.Size(98, 14)
        Me.FrameAveragingCaptionLabel.TabIndex = 40
        Me.FrameAveragingCaptionLabel.Text = "Frame Averaging -"
        '
        'ApertureCaptionLabel
        '
        Me.ApertureCaptionLabel.Location = New System.Drawing.Point(140, 166)
        Me.ApertureCaptionLabel.Name = "ApertureCaptionLabel"
        Me.ApertureCaptionLabel.Size = New System.Drawing.Size(60, 14)
        Me.ApertureCaptionLabel.TabIndex = 38
        Me.ApertureCaptionLabel.Text = "Aperture -"
        '
        'LogDataGroupBox
        '
        Me.LogDataGroupBox.Controls.Add(Me.LogIntervalLabel)
        Me.LogDataGroupBox.Controls.Add(Me.RateLabel)
        Me.LogDataGroupBox.Controls.Add(Me.LogDataButton)
        Me.LogDataGroupBox.Controls.Add(Me.LogSetupButton)
        Me.LogDataGroupBox.Controls.Add(Me.LogDisplayNameLabel)
        Me.LogDataGroupBox.Location = New System.Drawing.Point(138, 154)
        Me.LogDataGroupBox.Name = "LogDataGroupBox"
        Me.LogDataGroupBox.Size = New System.Drawing.Size(126, 78)
        Me.LogDataGroupBox.TabIndex = 55
        Me.LogDataGroupBox.TabStop = False
        Me.LogDataGroupBox.Text = "Log Data"
        '
        'LogIntervalLabel
        '
        Me.LogIntervalLabel.ActiveLinkColor = System.Drawing.Color.Blue
        Me.LogIntervalLabel.Location = New System.Drawing.Point(27, 18)
        Me.LogIntervalLabel.Name = "LogIntervalLabel"
        Me.LogIntervalLabel.Size = New System.Drawing.Size(96, 14)
        Me.LogIntervalLabel.TabIndex = 3
        Me.LogIntervalLabel.TabStop = True
        Me.LogIntervalLabel.Text = "Every update"
        '
        'RateLabel
        '
        Me.RateLabel.Location = New System.Drawing.Point(2, 18)
        Me.RateLabel.Name = "RateLabel"
        Me.RateLabel.Size = New System.Drawing.Size(32, 16)
        Me.RateLabel.TabIndex = 7
        Me.RateLabel.Text = "Rate"
        '
        'LogDataButton
        '
        Me.LogDataButton.Location = New System.Drawing.Point(4, 34)
        Me.LogDataButton.Name = "LogDataButton"
        Me.LogDataButton.Size = New System.Drawing.Size(96, 20)
        Me.LogDataButton.TabIndex = 6
        Me.LogDataButton.Text = "Start Log"
        '
        'LogSetupButton
        '
        Me.LogSetupButton.Location = New System.Drawing.Point(96, 56)
        Me.LogSetupButton.Name = "LogSetupButton"
        Me.LogSetupButton.Size = New System.Drawing.Size(24, 16)
        Me.LogSetupButton.TabIndex = 5
        Me.LogSetupButton.Text = "..."
        '
        'LogDisplayNameLabel
        '
        Me.LogDisplayNameLabel.Location = New System.Drawing.Point(4, 56)
        Me.LogDisplayNameLabel.Name = "LogDisplayNameLabel"
        Me.LogDisplayNameLabel.Size = New System.Drawing.Size(98, 16)
        Me.LogDisplayNameLabel.TabIndex = 4
        Me.LogDisplayNameLabel.Text = "DataLog0001.csv"
        '
        'GBPassFail
        '
        Me.GBPassFail.Controls.Add(Me.PassFailSetupButton)
        Me.GBPassFail.Controls.Add(Me.CBPassFailEnable)
        Me.GBPassFail.Location = New System.Drawing.Point(6, 198)
        Me.GBPassFail.Name = "GBPassFail"
        Me.GBPassFail.Size = New System.Drawing.Size(126, 34)
        Me.GBPassFail.TabIndex = 56
        Me.GBPassFail.TabStop = False
        '
        'PassFailSetupButton
        '
        Me.PassFailSetupButton.Location = New System.Drawing.Point(86, 14)
        Me.PassFailSetupButton.Name = "PassFailSetupButton"
        Me.PassFailSetupButton.Size = New System.Drawing.Size(32, 14)
        Me.PassFailSetupButton.TabIndex = 1
        Me.PassFailSetupButton.Text = "..."
        Me.PassFailSetupButton.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'CBPassFailEnable
        '
        Me.CBPassFailEnable.Location = New System.Drawing.Point(6, 14)
        Me.CBPassFailEnable.Name = "CBPassFailEnable"
        Me.CBPassFailEnable.Size = New System.Drawing.Size(70, 14)
        Me.CBPassFailEnable.TabIndex = 0
        Me.CBPassFailEnable.Text = "Pass/Fail"
        '
        'AxisAlignedContextMenu
        '
        Me.AxisAlignedContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.DefaultXYMenuItem, Me.BeamAxisMenuItem})
        '
        'DefaultXYMenuItem
        '
        Me.DefaultXYMenuItem.Index = 0
        Me.DefaultXYMenuItem.Text = "Default XY"
        '
        'BeamAxisMenuItem
        '
        Me.BeamAxisMenuItem.Index = 1
        Me.BeamAxisMenuItem.Text = "Beam Axis"
        '
        'ResultsTableTabPage
        '
        Me.ClientSize = New System.Drawing.Size(272, 270)
        Me.Controls.Add(Me.GBPassFail)
        Me.Controls.Add(Me.LogDataGroupBox)
        Me.Controls.Add(Me.PrintButton)
        Me.Controls.Add(Me.SaveButton)
        Me.Controls.Add(Me.FreezeButton)
        Me.Controls.Add(Me.DelayLabel)
        Me.Controls.Add(Me.UpdateBehaviorLabel)
        Me.Controls.Add(Me.StatisticsLabel)
        Me.Controls.Add(Me.FrameAveragingLabel)
        Me.Controls.Add(Me.ApertureLabel)
        Me.Controls.Add(Me.DelayCaptionLabel)
        Me.Controls.Add(Me.UpdateBehaviorCaptionLabel)
        Me.Controls.Add(Me.StatisticsCaptionLabel)
        Me.Controls.Add(Me.FrameAveragingCaptionLabel)
        Me.Controls.Add(Me.ApertureCaptionLabel)
        Me.Controls.Add(Me.FitGroupBox)
        Me.Controls.Add(Me.LocationGroupBox)
        Me.Controls.Add(Me.BeamWidthGroupBox)
        Me.Controls.Add(Me.PowerGroupBox)
        Me.Location = New System.Drawing.Point(4, 22)
        Me.Name = "ResultsTableTabPage"
        Me.Text = "Results Table"
        Me.PowerGroupBox.ResumeLayout(False)
        Me.BeamWidthGroupBox.ResumeLayout(False)
        Me.LocationGroupBox.ResumeLayout(False)
        Me.FitGroupBox.ResumeLayout(False)
        Me.LogDataGroupBox.ResumeLayout(False)
        Me.GBPassFail.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SaveButton As System.Windows.Forms.Button
    Friend WithEvents PowerGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents TotalPowerCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents BeamWidthGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents PercentOfEnergyCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents PercentOfPeakCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents KnifeEdgeCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents FourSigmaCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents LocationGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents FitGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents UpdateBehaviorCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents FreezeButton As System.Windows.Forms.Button
    Friend WithEvents TopHatCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents PrintButton As System.Windows.Forms.Button
    Friend WithEvents GaussianCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents PeakPowerDensityCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DelayCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents StatisticsLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents StatisticsCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents GBPassFail As System.Windows.Forms.GroupBox
    Friend WithEvents SettablePercentOfPeakCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents PassFailSetupButton As System.Windows.Forms.Button
    Friend WithEvents LogIntevalContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents CBPassFailEnable As System.Windows.Forms.CheckBox
    Friend WithEvents LogIntervalLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents PeakCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents PeakToAverageCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents AxisAlignedContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents YCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents CentroidCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DefaultXYMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents EllipseMinorCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents BeamAxisMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents EllipseMajorCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents RotationCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents XCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ApertureLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents EllipticityCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents AxisAlignedLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents LocationXCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LocationYCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents LogDataButton As System.Windows.Forms.Button
    Friend WithEvents FrameAveragingLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents UpdateBehaviorLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents DelayLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents SettablePercentOfPeakCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents SettablePercentOfPeakLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents LogDataGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents LogSetupButton As System.Windows.Forms.Button
    Friend WithEvents LogDisplayNameLabel As System.Windows.Forms.Label
    Friend WithEvents RateLabel As System.Windows.Forms.Label
    Friend WithEvents FrameAveragingCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents ApertureCaptionLabel As System.Windows.Forms.Label
End Class
