Partial Class ControlPanel
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.CameraFormatTabPage = New System.Windows.Forms.TabPage()
        Me.FrameRateGroupBox = New System.Windows.Forms.GroupBox()
        Me.DisplayRate = New System.Windows.Forms.Label()
        Me.GrabRate = New System.Windows.Forms.Label()
        Me.DisplayLabel = New System.Windows.Forms.Label()
        Me.GrabLabel = New System.Windows.Forms.Label()
        Me.FrameRateComboBox = New System.Windows.Forms.ComboBox()
        Me.OpticalScalingFactorGroupBox = New System.Windows.Forms.GroupBox()
        Me.ScalingFactorDoubleTextBox = New CALVATRA.DoubleTextBox()
        Me.ScalingFactorYDoubleTextBox = New CALVATRA.DoubleTextBox()
        Me.TimesYLabel = New System.Windows.Forms.Label()
        Me.EnlargedReducedYComboBox = New System.Windows.Forms.ComboBox()
        Me.TimesLabel = New System.Windows.Forms.Label()
        Me.EnlargedReducedComboBox = New System.Windows.Forms.ComboBox()
        Me.TriggerGroupBox = New System.Windows.Forms.GroupBox()
        Me.StrobeDelayNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.PreTriggerCheckBox = New System.Windows.Forms.CheckBox()
        Me.EdgeCaptionLabel = New System.Windows.Forms.Label()
        Me.EdgeLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.PhotodiodeAccessoryCheckBox = New System.Windows.Forms.CheckBox()
        Me.TriggerPeriodLabel = New System.Windows.Forms.Label()
        Me.TriggerOutputCheckBox = New System.Windows.Forms.CheckBox()
        Me.ExternalTriggerCheckBox = New System.Windows.Forms.CheckBox()
        Me.StrobeDelayLabel = New System.Windows.Forms.Label()
        Me.SingleShotCheckBox = New System.Windows.Forms.CheckBox()
        Me.VideoFormatGroupBox = New System.Windows.Forms.GroupBox()
        Me.Bits16RadioButton = New System.Windows.Forms.RadioButton()
        Me.Bits8RadioButton = New System.Windows.Forms.RadioButton()
        Me.Bits10RadioButton = New System.Windows.Forms.RadioButton()
        Me.BitsLabel = New System.Windows.Forms.Label()
        Me.VideoFormatCaptionLabel = New System.Windows.Forms.Label()
        Me.VideoFormatComboBox = New System.Windows.Forms.ComboBox()
        Me.CameraExposureTabPage = New System.Windows.Forms.TabPage()
        Me.DarkLevelGroupBox = New System.Windows.Forms.GroupBox()
        Me.DarkLevelLevelDoubleTextBox = New CALVATRA.DoubleTextBox()
        Me.DarkLevelSettingIntegerTextBox = New CALVATRA.IntegerTextBox()
        Me.DarkLevelAutoCheckBox = New System.Windows.Forms.CheckBox()
        Me.DarkLevelFractionLabel = New System.Windows.Forms.Label()
        Me.DarkLevelLevelLabel = New System.Windows.Forms.Label()
        Me.DarkLevelSettingLabel = New System.Windows.Forms.Label()
        Me.DarkLevelMaxLabel = New System.Windows.Forms.Label()
        Me.DarkLevelMinLabel = New System.Windows.Forms.Label()
        Me.DarkLevelTrackBar = New System.Windows.Forms.TrackBar()
        Me.GainGroupBox = New System.Windows.Forms.GroupBox()
        Me.GainDoubleTextBox = New CALVATRA.DoubleTextBox()
        Me.GainSettingIntegerTextBox = New CALVATRA.IntegerTextBox()
        Me.GainAutoCheckBox = New System.Windows.Forms.CheckBox()
        Me.Gain_dBLabel = New System.Windows.Forms.Label()
        Me.GainGainLabel = New System.Windows.Forms.Label()
        Me.GainSettingLabel = New System.Windows.Forms.Label()
        Me.GainMaxLabel = New System.Windows.Forms.Label()
        Me.GainMinLabel = New System.Windows.Forms.Label()
        Me.GainTrackBar = New System.Windows.Forms.TrackBar()
        Me.ShutterGroupBox = New System.Windows.Forms.GroupBox()
        Me.ShutterSpeedDoubleTextBox = New CALVATRA.DoubleTextBox()
        Me.ShutterSettingIntegerTextBox = New CALVATRA.IntegerTextBox()
        Me.ShutterAutoCheckBox = New System.Windows.Forms.CheckBox()
        Me.ShutterSecLabel = New System.Windows.Forms.Label()
        Me.ShutterSpeedLabel = New System.Windows.Forms.Label()
        Me.ShutterSettingLabel = New System.Windows.Forms.Label()
        Me.ShutterMaxLabel = New System.Windows.Forms.Label()
        Me.ShutterMinLabel = New System.Windows.Forms.Label()
        Me.ShutterTrackBar = New System.Windows.Forms.TrackBar()
        Me.VideoTabPage = New System.Windows.Forms.TabPage()
        Me.VideoTabHideButton = New System.Windows.Forms.Button()
        Me.DefaultButton = New System.Windows.Forms.Button()
        Me.SaveButton = New System.Windows.Forms.Button()
        Me.PlaybackGroupBox = New System.Windows.Forms.GroupBox()
        Me.ContinuousPlayCheckBox = New System.Windows.Forms.CheckBox()
        Me.PercentLabel = New System.Windows.Forms.Label()
        Me.PlaybackSpeedLabel = New System.Windows.Forms.Label()
        Me.PlaybackSpeedCaptionLabel = New System.Windows.Forms.Label()
        Me.ReverseButton = New System.Windows.Forms.Button()
        Me.PreviousButton = New System.Windows.Forms.Button()
        Me.PlaybackStopButton = New System.Windows.Forms.Button()
        Me.NextButton = New System.Windows.Forms.Button()
        Me.PlayButton = New System.Windows.Forms.Button()
        Me.CurrentFrameLabel = New System.Windows.Forms.Label()
        Me.LastFrameLabel = New System.Windows.Forms.Label()
        Me.FirstFrameLabel = New System.Windows.Forms.Label()
        Me.SeekTrackBar = New System.Windows.Forms.TrackBar()
        Me.FrameBufferGroupBox = New System.Windows.Forms.GroupBox()
        Me.PlayTimeLabel = New System.Windows.Forms.Label()
        Me.CacheResultsCheckBox = New System.Windows.Forms.CheckBox()
        Me.TotalUsageLabel = New System.Windows.Forms.Label()
        Me.EachFrameLabel = New System.Windows.Forms.Label()
        Me.FramesLabel = New System.Windows.Forms.Label()
        Me.BufferSizeIntegerTextBox = New CALVATRA.IntegerTextBox()
        Me.BufferLabel = New System.Windows.Forms.Label()
        Me.NoiseTabPage = New System.Windows.Forms.TabPage()
        Me.NoiseTabHideButton = New System.Windows.Forms.Button()
        Me.AutomaticZeroLabel = New System.Windows.Forms.LinkLabel()
        Me.AutomaticZeroCaptionLabel = New System.Windows.Forms.Label()
        Me.SNRGroupBox = New System.Windows.Forms.GroupBox()
        Me.SNRCountingLabel = New System.Windows.Forms.Label()
        Me.FixedPatternNoiseLabel = New System.Windows.Forms.Label()
        Me.TemporalSNRLabel = New System.Windows.Forms.Label()
        Me.SNRButton = New System.Windows.Forms.Button()
        Me.dBLabel2 = New System.Windows.Forms.Label()
        Me.dBLabel1 = New System.Windows.Forms.Label()
        Me.FixedPatternNoiseCaptionLabel = New System.Windows.Forms.Label()
        Me.TemporalSNRCaptionLabel = New System.Windows.Forms.Label()
        Me.SubtractReferenceGroupBox = New System.Windows.Forms.GroupBox()
        Me.AcquireReferenceGroupBox = New System.Windows.Forms.GroupBox()
        Me.FramesIntegerTextBox = New CALVATRA.IntegerTextBox()
        Me.FrameCountingLabel = New System.Windows.Forms.Label()
        Me.WillTakeLabel = New System.Windows.Forms.Label()
        Me.FramesLabel2 = New System.Windows.Forms.Label()
        Me.ReferenceAverageLabel = New System.Windows.Forms.Label()
        Me.AcquireReferenceButton = New System.Windows.Forms.Button()
        Me.SubtractReferenceCheckBox = New System.Windows.Forms.CheckBox()
        Me.SpatialFilteringLabel = New System.Windows.Forms.LinkLabel()
        Me.SpatialFilteringCaptionLabel = New System.Windows.Forms.Label()
        Me.AverageFramesGroupBox = New System.Windows.Forms.GroupBox()
        Me.FramesLabel1 = New System.Windows.Forms.Label()
        Me.AverageFramesNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.AverageFramesComboBox = New System.Windows.Forms.ComboBox()
        Me.RegionOfInterestTabPage = New System.Windows.Forms.TabPage()
        Me.ROITrackingGroupBox = New System.Windows.Forms.GroupBox()
        Me.ROIEnableCheckBox = New System.Windows.Forms.CheckBox()
        Me.ROICenterComboBox = New System.Windows.Forms.ComboBox()
        Me.ROITabHideButton = New System.Windows.Forms.Button()
        Me.ROISizeXGroupBox = New System.Windows.Forms.GroupBox()
        Me.ROISizeYDoubleTextBox = New CALVATRA.DoubleTextBox()
        Me.ROISizeYLabel = New System.Windows.Forms.Label()
        Me.ROISizeXDoubleTextBox = New CALVATRA.DoubleTextBox()
        Me.ROISizeXLabel = New System.Windows.Forms.Label()
        Me.ROICenterGroupBox = New System.Windows.Forms.GroupBox()
        Me.ROICenterYDoubleTextBox = New CALVATRA.DoubleTextBox()
        Me.ROICenterYLabel = New System.Windows.Forms.Label()
        Me.ROICenterXDoubleTextBox = New CALVATRA.DoubleTextBox()
        Me.ROICenterXLabel = New System.Windows.Forms.Label()
        Me.HideButton = New System.Windows.Forms.Button()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.StartButton = New System.Windows.Forms.Button()
        Me.StopButton = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.CameraFormatTabPage.SuspendLayout()
        Me.FrameRateGroupBox.SuspendLayout()
        Me.OpticalScalingFactorGroupBox.SuspendLayout()
        Me.TriggerGroupBox.SuspendLayout()
        CType(Me.StrobeDelayNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.VideoFormatGroupBox.SuspendLayout()
        Me.CameraExposureTabPage.SuspendLayout()
        Me.DarkLevelGroupBox.SuspendLayout()
        CType(Me.DarkLevelTrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GainGroupBox.SuspendLayout()
        CType(Me.GainTrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ShutterGroupBox.SuspendLayout()
        CType(Me.ShutterTrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.VideoTabPage.SuspendLayout()
        Me.PlaybackGroupBox.SuspendLayout()
        CType(Me.SeekTrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FrameBufferGroupBox.SuspendLayout()
        Me.NoiseTabPage.SuspendLayout()
        Me.SNRGroupBox.SuspendLayout()
        Me.SubtractReferenceGroupBox.SuspendLayout()
        Me.AcquireReferenceGroupBox.SuspendLayout()
        Me.AverageFramesGroupBox.SuspendLayout()
        CType(Me.AverageFramesNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RegionOfInterestTabPage.SuspendLayout()
        Me.ROITrackingGroupBox.SuspendLayout()
        Me.ROISizeXGroupBox.SuspendLayout()
        Me.ROICenterGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.CameraFormatTabPage)
        Me.TabControl1.Controls.Add(Me.CameraExposureTabPage)
        Me.TabControl1.Controls.Add(Me.VideoTabPage)
        Me.TabControl1.Controls.Add(Me.NoiseTabPage)
        Me.TabControl1.Controls.Add(Me.RegionOfInterestTabPage)
        Me.TabControl1.Location = New System.Drawing.Point(8, 8)
        Me.TabControl1.Multiline = True
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(280, 312)
        Me.TabControl1.TabIndex = 0
        '
        'CameraFormatTabPage
        '
        Me.CameraFormatTabPage.Controls.Add(Me.FrameRateGroupBox)
        Me.CameraFormatTabPage.Controls.Add(Me.OpticalScalingFactorGroupBox)
        Me.CameraFormatTabPage.Controls.Add(Me.TriggerGroupBox)
        Me.CameraFormatTabPage.Controls.Add(Me.SingleShotCheckBox)
        Me.CameraFormatTabPage.Controls.Add(Me.VideoFormatGroupBox)
        Me.CameraFormatTabPage.Location = New System.Drawing.Point(4, 40)
        Me.CameraFormatTabPage.Name = "CameraFormatTabPage"
        Me.CameraFormatTabPage.Size = New System.Drawing.Size(272, 268)
        Me.CameraFormatTabPage.TabIndex = 0
        Me.CameraFormatTabPage.Text = "Camera Format"
        '
        'FrameRateGroupBox
        '
        Me.FrameRateGroupBox.Controls.Add(Me.DisplayRate)
        Me.FrameRateGroupBox.Controls.Add(Me.GrabRate)
        Me.FrameRateGroupBox.Controls.Add(Me.DisplayLabel)
        Me.FrameRateGroupBox.Controls.Add(Me.GrabLabel)
        Me.FrameRateGroupBox.Controls.Add(Me.FrameRateComboBox)
        Me.FrameRateGroupBox.Location = New System.Drawing.Point(18, 58)
        Me.FrameRateGroupBox.Name = "FrameRateGroupBox"
        Me.FrameRateGroupBox.Size = New System.Drawing.Size(226, 46)
        Me.FrameRateGroupBox.TabIndex = 19
        Me.FrameRateGroupBox.TabStop = False
        Me.FrameRateGroupBox.Text = "Frame Rate"
        '
        'DisplayRate
        '
        Me.DisplayRate.Location = New System.Drawing.Point(172, 30)
        Me.DisplayRate.Name = "DisplayRate"
        Me.DisplayRate.Size = New System.Drawing.Size(30, 14)
        Me.DisplayRate.TabIndex = 9
        Me.DisplayRate.Text = "0000"
        Me.DisplayRate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GrabRate
        '
        Me.GrabRate.Location = New System.Drawing.Point(170, 10)
        Me.GrabRate.Name = "GrabRate"
        Me.GrabRate.Size = New System.Drawing.Size(32, 14)
        Me.GrabRate.TabIndex = 8
        Me.GrabRate.Text = "0000"
        Me.GrabRate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DisplayLabel
        '
        Me.DisplayLabel.Location = New System.Drawing.Point(108, 30)
        Me.DisplayLabel.Name = "DisplayLabel"
        Me.DisplayLabel.Size = New System.Drawing.Size(74, 14)
        Me.DisplayLabel.TabIndex = 5
        Me.DisplayLabel.Text = "Display Rate:"
        Me.DisplayLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GrabLabel
        '
        Me.GrabLabel.Location = New System.Drawing.Point(108, 10)
        Me.GrabLabel.Name = "GrabLabel"
        Me.GrabLabel.Size = New System.Drawing.Size(66, 14)
        Me.GrabLabel.TabIndex = 4
        Me.GrabLabel.Text = "Grab Rate:"
        Me.GrabLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FrameRateComboBox
        '
        Me.FrameRateComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FrameRateComboBox.Location = New System.Drawing.Point(8, 16)
        Me.FrameRateComboBox.Name = "FrameRateComboBox"
        Me.FrameRateComboBox.Size = New System.Drawing.Size(96, 21)
        Me.FrameRateComboBox.TabIndex = 3
        '
        'OpticalScalingFactorGroupBox
        '
        Me.OpticalScalingFactorGroupBox.Controls.Add(Me.ScalingFactorDoubleTextBox)
        Me.OpticalScalingFactorGroupBox.Controls.Add(Me.ScalingFactorYDoubleTextBox)
        Me.OpticalScalingFactorGroupBox.Controls.Add(Me.TimesYLabel)
        Me.OpticalScalingFactorGroupBox.Controls.Add(Me.EnlargedReducedYComboBox)
        Me.OpticalScalingFactorGroupBox.Controls.Add(Me.TimesLabel)
        Me.OpticalScalingFactorGroupBox.Controls.Add(Me.EnlargedReducedComboBox)
        Me.OpticalScalingFactorGroupBox.Location = New System.Drawing.Point(18, 206)
        Me.OpticalScalingFactorGroupBox.Name = "OpticalScalingFactorGroupBox"
        Me.OpticalScalingFactorGroupBox.Size = New System.Drawing.Size(226, 62)
        Me.OpticalScalingFactorGroupBox.TabIndex = 17
        Me.OpticalScalingFactorGroupBox.TabStop = False
        Me.OpticalScalingFactorGroupBox.Text = "Optical Scaling Factor"
        '
        'ScalingFactorDoubleTextBox
        '
        Me.ScalingFactorDoubleTextBox.Location = New System.Drawing.Point(170, 15)
        Me.ScalingFactorDoubleTextBox.Name = "ScalingFactorDoubleTextBox"
        Me.ScalingFactorDoubleTextBox.Size = New System.Drawing.Size(34, 20)
        Me.ScalingFactorDoubleTextBox.TabIndex = 11
        Me.ScalingFactorDoubleTextBox.Text = "1"
        Me.ScalingFactorDoubleTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ScalingFactorYDoubleTextBox
        '
        Me.ScalingFactorYDoubleTextBox.Location = New System.Drawing.Point(170, 38)
        Me.ScalingFactorYDoubleTextBox.Name = "ScalingFactorYDoubleTextBox"
        Me.ScalingFactorYDoubleTextBox.Size = New System.Drawing.Size(34, 20)
        Me.ScalingFactorYDoubleTextBox.TabIndex = 14
        Me.ScalingFactorYDoubleTextBox.Text = "1"
        Me.ScalingFactorYDoubleTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TimesYLabel
        '
        Me.TimesYLabel.Location = New System.Drawing.Point(134, 40)
        Me.TimesYLabel.Name = "TimesYLabel"
        Me.TimesYLabel.Size = New System.Drawing.Size(35, 14)
        Me.TimesYLabel.TabIndex = 15
        Me.TimesYLabel.Text = "Times"
        '
        'EnlargedReducedYComboBox
        '
        Me.EnlargedReducedYComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.EnlargedReducedYComboBox.Items.AddRange(New Object() {"Beam Enlarged - Y", "Beam Reduced - Y"})
        Me.EnlargedReducedYComboBox.Location = New System.Drawing.Point(8, 36)
        Me.EnlargedReducedYComboBox.Name = "EnlargedReducedYComboBox"
        Me.EnlargedReducedYComboBox.Size = New System.Drawing.Size(120, 21)
        Me.EnlargedReducedYComboBox.TabIndex = 13
        Me.EnlargedReducedYComboBox.Tag = ""
        '
        'TimesLabel
        '
        Me.TimesLabel.Location = New System.Drawing.Point(134, 17)
        Me.TimesLabel.Name = "TimesLabel"
        Me.TimesLabel.Size = New System.Drawing.Size(35, 14)
        Me.TimesLabel.TabIndex = 12
        Me.TimesLabel.Text = "Times"
        '
        'EnlargedReducedComboBox
        '
        Me.EnlargedReducedComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.EnlargedReducedComboBox.Items.AddRange(New Object() {"Beam Enlarged", "Beam Reduced", "Beam Enlarged - X", "Beam Reduced - X"})
        Me.EnlargedReducedComboBox.Location = New System.Drawing.Point(8, 14)
        Me.EnlargedReducedComboBox.Name = "EnlargedReducedComboBox"
        Me.EnlargedReducedComboBox.Size = New System.Drawing.Size(120, 21)
        Me.EnlargedReducedComboBox.TabIndex = 4
        Me.EnlargedReducedComboBox.Tag = ""
        '
        'TriggerGroupBox
        '
        Me.TriggerGroupBox.Controls.Add(Me.StrobeDelayNumericUpDown)
        Me.TriggerGroupBox.Controls.Add(Me.PreTriggerCheckBox)
        Me.TriggerGroupBox.Controls.Add(Me.EdgeCaptionLabel)
        Me.TriggerGroupBox.Controls.Add(Me.EdgeLinkLabel)
        Me.TriggerGroupBox.Controls.Add(Me.PhotodiodeAccessoryCheckBox)
        Me.TriggerGroupBox.Controls.Add(Me.TriggerPeriodLabel)
        Me.TriggerGroupBox.Controls.Add(Me.TriggerOutputCheckBox)
        Me.TriggerGroupBox.Controls.Add(Me.ExternalTriggerCheckBox)
        Me.TriggerGroupBox.Controls.Add(Me.StrobeDelayLabel)
        Me.TriggerGroupBox.Location = New System.Drawing.Point(18, 122)
        Me.TriggerGroupBox.Name = "TriggerGroupBox"
        Me.TriggerGroupBox.Size = New System.Drawing.Size(226, 82)
        Me.TriggerGroupBox.TabIndex = 16
        Me.TriggerGroupBox.TabStop = False
        Me.TriggerGroupBox.Text = "Trigger"
        '
        'StrobeDelayNumericUpDown
        '
        Me.StrobeDelayNumericUpDown.Location = New System.Drawing.Point(128, 56)
        Me.StrobeDelayNumericUpDown.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.StrobeDelayNumericUpDown.Name = "StrobeDelayNumericUpDown"
        Me.StrobeDelayNumericUpDown.Size = New System.Drawing.Size(56, 20)
        Me.StrobeDelayNumericUpDown.TabIndex = 21
        Me.StrobeDelayNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PreTriggerCheckBox
        '
        Me.PreTriggerCheckBox.Location = New System.Drawing.Point(8, 48)
        Me.PreTriggerCheckBox.Name = "PreTriggerCheckBox"
        Me.PreTriggerCheckBox.Size = New System.Drawing.Size(136, 16)
        Me.PreTriggerCheckBox.TabIndex = 24
        Me.PreTriggerCheckBox.Text = "Pre-Trigger (~1.5 ms)"
        '
        'EdgeCaptionLabel
        '
        Me.EdgeCaptionLabel.Location = New System.Drawing.Point(176, 32)
        Me.EdgeCaptionLabel.Name = "EdgeCaptionLabel"
        Me.EdgeCaptionLabel.Size = New System.Drawing.Size(32, 16)
        Me.EdgeCaptionLabel.TabIndex = 23
        Me.EdgeCaptionLabel.Text = "Edge"
        '
        'EdgeLinkLabel
        '
        Me.EdgeLinkLabel.Location = New System.Drawing.Point(144, 32)
        Me.EdgeLinkLabel.Name = "EdgeLinkLabel"
        Me.EdgeLinkLabel.Size = New System.Drawing.Size(40, 16)
        Me.EdgeLinkLabel.TabIndex = 18
        '
        'PhotodiodeAccessoryCheckBox
        '
        Me.PhotodiodeAccessoryCheckBox.Location = New System.Drawing.Point(8, 16)
        Me.PhotodiodeAccessoryCheckBox.Name = "PhotodiodeAccessoryCheckBox"
        Me.PhotodiodeAccessoryCheckBox.Size = New System.Drawing.Size(189, 16)
        Me.PhotodiodeAccessoryCheckBox.TabIndex = 14
        Me.PhotodiodeAccessoryCheckBox.Text = "BeamStar Photodiode Accessory"
        '
        'TriggerPeriodLabel
        '
        Me.TriggerPeriodLabel.Location = New System.Drawing.Point(24, 80)
        Me.TriggerPeriodLabel.Name = "TriggerPeriodLabel"
        Me.TriggerPeriodLabel.Size = New System.Drawing.Size(168, 16)
        Me.TriggerPeriodLabel.TabIndex = 17
        Me.TriggerPeriodLabel.Text = "Trigger Period ___ ms"
        '
        'TriggerOutputCheckBox
        '
        Me.TriggerOutputCheckBox.Location = New System.Drawing.Point(8, 64)
        Me.TriggerOutputCheckBox.Name = "TriggerOutputCheckBox"
        Me.TriggerOutputCheckBox.Size = New System.Drawing.Size(96, 16)
        Me.TriggerOutputCheckBox.TabIndex = 16
        Me.TriggerOutputCheckBox.Text = "Trigger Output"
        '
        'ExternalTriggerCheckBox
        '
        Me.ExternalTriggerCheckBox.Location = New System.Drawing.Point(8, 32)
        Me.ExternalTriggerCheckBox.Name = "ExternalTriggerCheckBox"
        Me.ExternalTriggerCheckBox.Size = New System.Drawing.Size(104, 16)
        Me.ExternalTriggerCheckBox.TabIndex = 7
        Me.ExternalTriggerCheckBox.Text = "External Trigger"
        '
        'StrobeDelayLabel
        '
        Me.StrobeDelayLabel.Location = New System.Drawing.Point(184, 48)
        Me.StrobeDelayLabel.Name = "StrobeDelayLabel"
        Me.StrobeDelayLabel.Size = New System.Drawing.Size(40, 32)
        Me.StrobeDelayLabel.TabIndex = 22
        Me.StrobeDelayLabel.Text = "Delay (usec)"
        '
        'SingleShotCheckBox
        '
        Me.SingleShotCheckBox.Location = New System.Drawing.Point(20, 104)
        Me.SingleShotCheckBox.Name = "SingleShotCheckBox"
        Me.SingleShotCheckBox.Size = New System.Drawing.Size(84, 20)
        Me.SingleShotCheckBox.TabIndex = 15
        Me.SingleShotCheckBox.Text = "Single Shot"
        '
        'VideoFormatGroupBox
        '
        Me.VideoFormatGroupBox.Controls.Add(Me.Bits16RadioButton)
        Me.VideoFormatGroupBox.Controls.Add(Me.Bits8RadioButton)
        Me.VideoFormatGroupBox.Controls.Add(Me.Bits10RadioButton)
        Me.VideoFormatGroupBox.Controls.Add(Me.BitsLabel)
        Me.VideoFormatGroupBox.Controls.Add(Me.VideoFormatCaptionLabel)
        Me.VideoFormatGroupBox.Controls.Add(Me.VideoFormatComboBox)
        Me.VideoFormatGroupBox.Location = New System.Drawing.Point(18, 2)
        Me.VideoFormatGroupBox.Name = "VideoFormatGroupBox"
        Me.VideoFormatGroupBox.Size = New System.Drawing.Size(226, 53)
        Me.VideoFormatGroupBox.TabIndex = 13
        Me.VideoFormatGroupBox.TabStop = False
        Me.VideoFormatGroupBox.Text = "Video Format"
        '
        'Bits16RadioButton
        '
        Me.Bits16RadioButton.Location = New System.Drawing.Point(188, 20)
        Me.Bits16RadioButton.Name = "Bits16RadioButton"
        Me.Bits16RadioButton.Size = New System.Drawing.Size(36, 13)
        Me.Bits16RadioButton.TabIndex = 7
        Me.Bits16RadioButton.Text = "16"
        Me.Bits16RadioButton.Visible = False
        '
        'Bits8RadioButton
        '
        Me.Bits8RadioButton.Location = New System.Drawing.Point(152, 34)
        Me.Bits8RadioButton.Name = "Bits8RadioButton"
        Me.Bits8RadioButton.Size = New System.Drawing.Size(36, 13)
        Me.Bits8RadioButton.TabIndex = 6
        Me.Bits8RadioButton.Text = " 8"
        '
        'Bits10RadioButton
        '
        Me.Bits10RadioButton.Location = New System.Drawing.Point(152, 20)
        Me.Bits10RadioButton.Name = "Bits10RadioButton"
        Me.Bits10RadioButton.Size = New System.Drawing.Size(36, 13)
        Me.Bits10RadioButton.TabIndex = 5
        Me.Bits10RadioButton.Text = "10"
        '
        'BitsLabel
        '
        Me.BitsLabel.Location = New System.Drawing.Point(168, 6)
        Me.BitsLabel.Name = "BitsLabel"
        Me.BitsLabel.Size = New System.Drawing.Size(40, 16)
        Me.BitsLabel.TabIndex = 4
        Me.BitsLabel.Text = "Bits"
        '
        'VideoFormatCaptionLabel
        '
        Me.VideoFormatCaptionLabel.Location = New System.Drawing.Point(10, 14)
        Me.VideoFormatCaptionLabel.Name = "VideoFormatCaptionLabel"
        Me.VideoFormatCaptionLabel.Size = New System.Drawing.Size(120, 14)
        Me.VideoFormatCaptionLabel.TabIndex = 3
        Me.VideoFormatCaptionLabel.Text = "Pixels         Size"
        '
        'VideoFormatComboBox
        '
        Me.VideoFormatComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.VideoFormatComboBox.Location = New System.Drawing.Point(8, 27)
        Me.VideoFormatComboBox.Name = "VideoFormatComboBox"
        Me.VideoFormatComboBox.Size = New System.Drawing.Size(136, 21)
        Me.VideoFormatComboBox.TabIndex = 2
        '
        'CameraExposureTabPage
        '
        Me.CameraExposureTabPage.Controls.Add(Me.DarkLevelGroupBox)
        Me.CameraExposureTabPage.Controls.Add(Me.GainGroupBox)
        Me.CameraExposureTabPage.Controls.Add(Me.ShutterGroupBox)
        Me.CameraExposureTabPage.Location = New System.Drawing.Point(4, 40)
        Me.CameraExposureTabPage.Name = "CameraExposureTabPage"
        Me.CameraExposureTabPage.Size = New System.Drawing.Size(272, 268)
        Me.CameraExposureTabPage.TabIndex = 1
        Me.CameraExposureTabPage.Text = "Camera Exposure"
        '
        'DarkLevelGroupBox
        '
        Me.DarkLevelGroupBox.Controls.Add(Me.DarkLevelLevelDoubleTextBox)
        Me.DarkLevelGroupBox.Controls.Add(Me.DarkLevelSettingIntegerTextBox)
        Me.DarkLevelGroupBox.Controls.Add(Me.DarkLevelAutoCheckBox)
        Me.DarkLevelGroupBox.Controls.Add(Me.DarkLevelFractionLabel)
        Me.DarkLevelGroupBox.Controls.Add(Me.DarkLevelLevelLabel)
        Me.DarkLevelGroupBox.Controls.Add(Me.DarkLevelSettingLabel)
        Me.DarkLevelGroupBox.Controls.Add(Me.DarkLevelMaxLabel)
        Me.DarkLevelGroupBox.Controls.Add(Me.DarkLevelMinLabel)
        Me.DarkLevelGroupBox.Controls.Add(Me.DarkLevelTrackBar)
        Me.DarkLevelGroupBox.Location = New System.Drawing.Point(8, 168)
        Me.DarkLevelGroupBox.Name = "DarkLevelGroupBox"
        Me.DarkLevelGroupBox.Size = New System.Drawing.Size(256, 72)
        Me.DarkLevelGroupBox.TabIndex = 5
        Me.DarkLevelGroupBox.TabStop = False
        Me.DarkLevelGroupBox.Text = "Dark Level"
        '
        'DarkLevelLevelDoubleTextBox
        '
        Me.DarkLevelLevelDoubleTextBox.Location = New System.Drawing.Point(122, 48)
        Me.DarkLevelLevelDoubleTextBox.Name = "DarkLevelLevelDoubleTextBox"
        Me.DarkLevelLevelDoubleTextBox.Size = New System.Drawing.Size(38, 20)
        Me.DarkLevelLevelDoubleTextBox.TabIndex = 10
        Me.DarkLevelLevelDoubleTextBox.Text = "0"
        '
        'DarkLevelSettingIntegerTextBox
        '
        Me.DarkLevelSettingIntegerTextBox.Location = New System.Drawing.Point(48, 48)
        Me.DarkLevelSettingIntegerTextBox.Name = "DarkLevelSettingIntegerTextBox"
        Me.DarkLevelSettingIntegerTextBox.Size = New System.Drawing.Size(24, 20)
        Me.DarkLevelSettingIntegerTextBox.TabIndex = 2
        Me.DarkLevelSettingIntegerTextBox.Text = "0"
        '
        'DarkLevelAutoCheckBox
        '
        Me.DarkLevelAutoCheckBox.Location = New System.Drawing.Point(205, 50)
        Me.DarkLevelAutoCheckBox.Name = "DarkLevelAutoCheckBox"
        Me.DarkLevelAutoCheckBox.Size = New System.Drawing.Size(46, 16)
        Me.DarkLevelAutoCheckBox.TabIndex = 8
        Me.DarkLevelAutoCheckBox.Text = "Auto"
        '
        'DarkLevelFractionLabel
        '
        Me.DarkLevelFractionLabel.Location = New System.Drawing.Point(158, 51)
        Me.DarkLevelFractionLabel.Name = "DarkLevelFractionLabel"
        Me.DarkLevelFractionLabel.Size = New System.Drawing.Size(36, 16)
        Me.DarkLevelFractionLabel.TabIndex = 7
        Me.DarkLevelFractionLabel.Text = "/4096"
        '
        'DarkLevelLevelLabel
        '
        Me.DarkLevelLevelLabel.Location = New System.Drawing.Point(92, 51)
        Me.DarkLevelLevelLabel.Name = "DarkLevelLevelLabel"
        Me.DarkLevelLevelLabel.Size = New System.Drawing.Size(40, 16)
        Me.DarkLevelLevelLabel.TabIndex = 5
        Me.DarkLevelLevelLabel.Text = "Level"
        '
        'DarkLevelSettingLabel
        '
        Me.DarkLevelSettingLabel.Location = New System.Drawing.Point(8, 51)
        Me.DarkLevelSettingLabel.Name = "DarkLevelSettingLabel"
        Me.DarkLevelSettingLabel.Size = New System.Drawing.Size(40, 16)
        Me.DarkLevelSettingLabel.TabIndex = 3
        Me.DarkLevelSettingLabel.Text = "Setting"
        '
        'DarkLevelMaxLabel
        '
        Me.DarkLevelMaxLabel.Location = New System.Drawing.Point(224, 32)
        Me.DarkLevelMaxLabel.Name = "DarkLevelMaxLabel"
        Me.DarkLevelMaxLabel.Size = New System.Drawing.Size(26, 16)
        Me.DarkLevelMaxLabel.TabIndex = 2
        Me.DarkLevelMaxLabel.Text = "Max"
        '
        'DarkLevelMinLabel
        '
        Me.DarkLevelMinLabel.Location = New System.Drawing.Point(8, 32)
        Me.DarkLevelMinLabel.Name = "DarkLevelMinLabel"
        Me.DarkLevelMinLabel.Size = New System.Drawing.Size(24, 16)
        Me.DarkLevelMinLabel.TabIndex = 1
        Me.DarkLevelMinLabel.Text = "Min"
        '
        'DarkLevelTrackBar
        '
        Me.DarkLevelTrackBar.Location = New System.Drawing.Point(24, 16)
        Me.DarkLevelTrackBar.Name = "DarkLevelTrackBar"
        Me.DarkLevelTrackBar.Size = New System.Drawing.Size(208, 42)
        Me.DarkLevelTrackBar.TabIndex = 0
        '
        'GainGroupBox
        '
        Me.GainGroupBox.Controls.Add(Me.GainDoubleTextBox)
        Me.GainGroupBox.Controls.Add(Me.GainSettingIntegerTextBox)
        Me.GainGroupBox.Controls.Add(Me.GainAutoCheckBox)
        Me.GainGroupBox.Controls.Add(Me.Gain_dBLabel)
        Me.GainGroupBox.Controls.Add(Me.GainGainLabel)
        Me.GainGroupBox.Controls.Add(Me.GainSettingLabel)
        Me.GainGroupBox.Controls.Add(Me.GainMaxLabel)
        Me.GainGroupBox.Controls.Add(Me.GainMinLabel)
        Me.GainGroupBox.Controls.Add(Me.GainTrackBar)
        Me.GainGroupBox.Location = New System.Drawing.Point(8, 88)
        Me.GainGroupBox.Name = "GainGroupBox"
        Me.GainGroupBox.Size = New System.Drawing.Size(256, 72)
        Me.GainGroupBox.TabIndex = 4
        Me.GainGroupBox.TabStop = False
        Me.GainGroupBox.Text = "Preamp Gain"
        '
        'GainDoubleTextBox
        '
        Me.GainDoubleTextBox.Location = New System.Drawing.Point(126, 48)
        Me.GainDoubleTextBox.Name = "GainDoubleTextBox"
        Me.GainDoubleTextBox.Size = New System.Drawing.Size(34, 20)
        Me.GainDoubleTextBox.TabIndex = 10
        Me.GainDoubleTextBox.Text = "0.00"
        Me.GainDoubleTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GainSettingIntegerTextBox
        '
        Me.GainSettingIntegerTextBox.Location = New System.Drawing.Point(48, 48)
        Me.GainSettingIntegerTextBox.Name = "GainSettingIntegerTextBox"
        Me.GainSettingIntegerTextBox.Size = New System.Drawing.Size(30, 20)
        Me.GainSettingIntegerTextBox.TabIndex = 2
        Me.GainSettingIntegerTextBox.Text = "0"
        '
        'GainAutoCheckBox
        '
        Me.GainAutoCheckBox.Location = New System.Drawing.Point(205, 50)
        Me.GainAutoCheckBox.Name = "GainAutoCheckBox"
        Me.GainAutoCheckBox.Size = New System.Drawing.Size(46, 16)
        Me.GainAutoCheckBox.TabIndex = 8
        Me.GainAutoCheckBox.Text = "Auto"
        '
        'Gain_dBLabel
        '
        Me.Gain_dBLabel.Location = New System.Drawing.Point(160, 51)
        Me.Gain_dBLabel.Name = "Gain_dBLabel"
        Me.Gain_dBLabel.Size = New System.Drawing.Size(24, 16)
        Me.Gain_dBLabel.TabIndex = 7
        Me.Gain_dBLabel.Text = "dB"
        '
        'GainGainLabel
        '
        Me.GainGainLabel.Location = New System.Drawing.Point(100, 51)
        Me.GainGainLabel.Name = "GainGainLabel"
        Me.GainGainLabel.Size = New System.Drawing.Size(30, 16)
        Me.GainGainLabel.TabIndex = 5
        Me.GainGainLabel.Text = "Gain"
        '
        'GainSettingLabel
        '
        Me.GainSettingLabel.Location = New System.Drawing.Point(8, 51)
        Me.GainSettingLabel.Name = "GainSettingLabel"
        Me.GainSettingLabel.Size = New System.Drawing.Size(40, 16)
        Me.GainSettingLabel.TabIndex = 3
        Me.GainSettingLabel.Text = "Setting"
        '
        'GainMaxLabel
        '
        Me.GainMaxLabel.Location = New System.Drawing.Point(224, 32)
        Me.GainMaxLabel.Name = "GainMaxLabel"
        Me.GainMaxLabel.Size = New System.Drawing.Size(29, 16)
        Me.GainMaxLabel.TabIndex = 2
        Me.GainMaxLabel.Text = "Max"
        '
        'GainMinLabel
        '
        Me.GainMinLabel.Location = New System.Drawing.Point(8, 32)
        Me.GainMinLabel.Name = "GainMinLabel"
        Me.GainMinLabel.Size = New System.Drawing.Size(24, 16)
        Me.GainMinLabel.TabIndex = 1
        Me.GainMinLabel.Text = "Min"
        '
        'GainTrackBar
        '
        Me.GainTrackBar.Location = New System.Drawing.Point(24, 16)
        Me.GainTrackBar.Name = "GainTrackBar"
        Me.GainTrackBar.Size = New System.Drawing.Size(208, 42)
        Me.GainTrackBar.TabIndex = 0
        '
        'ShutterGroupBox
        '
        Me.ShutterGroupBox.Controls.Add(Me.ShutterSpeedDoubleTextBox)
        Me.ShutterGroupBox.Controls.Add(Me.ShutterSettingIntegerTextBox)
        Me.ShutterGroupBox.Controls.Add(Me.ShutterAutoCheckBox)
        Me.ShutterGroupBox.Controls.Add(Me.ShutterSecLabel)
        Me.ShutterGroupBox.Controls.Add(Me.ShutterSpeedLabel)
        Me.ShutterGroupBox.Controls.Add(Me.ShutterSettingLabel)
        Me.ShutterGroupBox.Controls.Add(Me.ShutterMaxLabel)
        Me.ShutterGroupBox.Controls.Add(Me.ShutterMinLabel)
        Me.ShutterGroupBox.Controls.Add(Me.ShutterTrackBar)
        Me.ShutterGroupBox.Location = New System.Drawing.Point(8, 8)
        Me.ShutterGroupBox.Name = "ShutterGroupBox"
        Me.ShutterGroupBox.Size = New System.Drawing.Size(256, 72)
        Me.ShutterGroupBox.TabIndex = 3
        Me.ShutterGroupBox.TabStop = False
        Me.ShutterGroupBox.Text = "Electronic Shutter"
        '
        'ShutterSpeedDoubleTextBox
        '
        Me.ShutterSpeedDoubleTextBox.Location = New System.Drawing.Point(120, 48)
        Me.ShutterSpeedDoubleTextBox.Name = "ShutterSpeedDoubleTextBox"
        Me.ShutterSpeedDoubleTextBox.Size = New System.Drawing.Size(52, 20)
        Me.ShutterSpeedDoubleTextBox.TabIndex = 10
        Me.ShutterSpeedDoubleTextBox.Text = "0"
        '
        'ShutterSettingIntegerTextBox
        '
        Me.ShutterSettingIntegerTextBox.Location = New System.Drawing.Point(48, 48)
        Me.ShutterSettingIntegerTextBox.Name = "ShutterSettingIntegerTextBox"
        Me.ShutterSettingIntegerTextBox.Size = New System.Drawing.Size(30, 20)
        Me.ShutterSettingIntegerTextBox.TabIndex = 2
        Me.ShutterSettingIntegerTextBox.Text = "0"
        '
        'ShutterAutoCheckBox
        '
        Me.ShutterAutoCheckBox.Location = New System.Drawing.Point(205, 50)
        Me.ShutterAutoCheckBox.Name = "ShutterAutoCheckBox"
        Me.ShutterAutoCheckBox.Size = New System.Drawing.Size(46, 16)
        Me.ShutterAutoCheckBox.TabIndex = 8
        Me.ShutterAutoCheckBox.Text = "Auto"
        '
        'ShutterSecLabel
        '
        Me.ShutterSecLabel.Location = New System.Drawing.Point(172, 51)
        Me.ShutterSecLabel.Name = "ShutterSecLabel"
        Me.ShutterSecLabel.Size = New System.Drawing.Size(24, 16)
        Me.ShutterSecLabel.TabIndex = 7
        Me.ShutterSecLabel.Text = "sec."
        '
        'ShutterSpeedLabel
        '
        Me.ShutterSpeedLabel.Location = New System.Drawing.Point(85, 51)
        Me.ShutterSpeedLabel.Name = "ShutterSpeedLabel"
        Me.ShutterSpeedLabel.Size = New System.Drawing.Size(40, 16)
        Me.ShutterSpeedLabel.TabIndex = 5
        Me.ShutterSpeedLabel.Text = "Speed"
        '
        'ShutterSettingLabel
        '
        Me.ShutterSettingLabel.Location = New System.Drawing.Point(8, 51)
        Me.ShutterSettingLabel.Name = "ShutterSettingLabel"
        Me.ShutterSettingLabel.Size = New System.Drawing.Size(40, 16)
        Me.ShutterSettingLabel.TabIndex = 3
        Me.ShutterSettingLabel.Text = "Setting"
        '
        'ShutterMaxLabel
        '
        Me.ShutterMaxLabel.Location = New System.Drawing.Point(224, 32)
        Me.ShutterMaxLabel.Name = "ShutterMaxLabel"
        Me.ShutterMaxLabel.Size = New System.Drawing.Size(29, 16)
        Me.ShutterMaxLabel.TabIndex = 2
        Me.ShutterMaxLabel.Text = "Max"
        '
        'ShutterMinLabel
        '
        Me.ShutterMinLabel.Location = New System.Drawing.Point(8, 32)
        Me.ShutterMinLabel.Name = "ShutterMinLabel"
        Me.ShutterMinLabel.Size = New System.Drawing.Size(24, 16)
        Me.ShutterMinLabel.TabIndex = 1
        Me.ShutterMinLabel.Text = "Min"
        '
        'ShutterTrackBar
        '
        Me.ShutterTrackBar.Location = New System.Drawing.Point(24, 16)
        Me.ShutterTrackBar.Name = "ShutterTrackBar"
        Me.ShutterTrackBar.Size = New System.Drawing.Size(208, 42)
        Me.ShutterTrackBar.TabIndex = 0
        '
        'VideoTabPage
        '
        Me.VideoTabPage.Controls.Add(Me.VideoTabHideButton)
        Me.VideoTabPage.Controls.Add(Me.DefaultButton)
        Me.VideoTabPage.Controls.Add(Me.SaveButton)
        Me.VideoTabPage.Controls.Add(Me.PlaybackGroupBox)
        Me.VideoTabPage.Controls.Add(Me.FrameBufferGroupBox)
        Me.VideoTabPage.Location = New System.Drawing.Point(4, 40)
        Me.VideoTabPage.Name = "VideoTabPage"
        Me.VideoTabPage.Size = New System.Drawing.Size(272, 268)
        Me.VideoTabPage.TabIndex = 3
        Me.VideoTabPage.Text = "Video"
        '
        'VideoTabHideButton
        '
        Me.VideoTabHideButton.Location = New System.Drawing.Point(192, 244)
        Me.VideoTabHideButton.Name = "VideoTabHideButton"
        Me.VideoTabHideButton.Size = New System.Drawing.Size(54, 20)
        Me.VideoTabHideButton.TabIndex = 107
        Me.VideoTabHideButton.Text = "Hide Me"
        '
        'DefaultButton
        '
        Me.DefaultButton.Location = New System.Drawing.Point(24, 244)
        Me.DefaultButton.Name = "DefaultButton"
        Me.DefaultButton.Size = New System.Drawing.Size(48, 20)
        Me.DefaultButton.TabIndex = 106
        Me.DefaultButton.Text = "Default"
        '
        'SaveButton
        '
        Me.SaveButton.Location = New System.Drawing.Point(108, 244)
        Me.SaveButton.Name = "SaveButton"
        Me.SaveButton.Size = New System.Drawing.Size(48, 20)
        Me.SaveButton.TabIndex = 105
        Me.SaveButton.Text = "Save"
        '
        'PlaybackGroupBox
        '
        Me.PlaybackGroupBox.Controls.Add(Me.ContinuousPlayCheckBox)
        Me.PlaybackGroupBox.Controls.Add(Me.PercentLabel)
        Me.PlaybackGroupBox.Controls.Add(Me.PlaybackSpeedLabel)
        Me.PlaybackGroupBox.Controls.Add(Me.PlaybackSpeedCaptionLabel)
        Me.PlaybackGroupBox.Controls.Add(Me.ReverseButton)
        Me.PlaybackGroupBox.Controls.Add(Me.PreviousButton)
        Me.PlaybackGroupBox.Controls.Add(Me.PlaybackStopButton)
        Me.PlaybackGroupBox.Controls.Add(Me.NextButton)
        Me.PlaybackGroupBox.Controls.Add(Me.PlayButton)
        Me.PlaybackGroupBox.Controls.Add(Me.CurrentFrameLabel)
        Me.PlaybackGroupBox.Controls.Add(Me.LastFrameLabel)
        Me.PlaybackGroupBox.Controls.Add(Me.FirstFrameLabel)
        Me.PlaybackGroupBox.Controls.Add(Me.SeekTrackBar)
        Me.PlaybackGroupBox.Location = New System.Drawing.Point(8, 4)
        Me.PlaybackGroupBox.Name = "PlaybackGroupBox"
        Me.PlaybackGroupBox.Size = New System.Drawing.Size(256, 112)
        Me.PlaybackGroupBox.TabIndex = 104
        Me.PlaybackGroupBox.TabStop = False
        Me.PlaybackGroupBox.Text = "Playback"
        '
        'ContinuousPlayCheckBox
        '
        Me.ContinuousPlayCheckBox.Location = New System.Drawing.Point(8, 92)
        Me.ContinuousPlayCheckBox.Name = "ContinuousPlayCheckBox"
        Me.ContinuousPlayCheckBox.Size = New System.Drawing.Size(106, 14)
        Me.ContinuousPlayCheckBox.TabIndex = 98
        Me.ContinuousPlayCheckBox.Text = "Continuous Play"
        '
        'PercentLabel
        '
        Me.PercentLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.PercentLabel.Location = New System.Drawing.Point(236, 92)
        Me.PercentLabel.Name = "PercentLabel"
        Me.PercentLabel.Size = New System.Drawing.Size(10, 14)
        Me.PercentLabel.TabIndex = 97
        Me.PercentLabel.Text = "%"
        '
        'PlaybackSpeedLabel
        '
        Me.PlaybackSpeedLabel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PlaybackSpeedLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.PlaybackSpeedLabel.ForeColor = System.Drawing.Color.Blue
        Me.PlaybackSpeedLabel.Location = New System.Drawing.Point(210, 92)
        Me.PlaybackSpeedLabel.Name = "PlaybackSpeedLabel"
        Me.PlaybackSpeedLabel.Size = New System.Drawing.Size(29, 14)
        Me.PlaybackSpeedLabel.TabIndex = 96
        Me.PlaybackSpeedLabel.Text = "100"
        Me.PlaybackSpeedLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PlaybackSpeedCaptionLabel
        '
        Me.PlaybackSpeedCaptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.PlaybackSpeedCaptionLabel.Location = New System.Drawing.Point(118, 92)
        Me.PlaybackSpeedCaptionLabel.Name = "PlaybackSpeedCaptionLabel"
        Me.PlaybackSpeedCaptionLabel.Size = New System.Drawing.Size(98, 14)
        Me.PlaybackSpeedCaptionLabel.TabIndex = 95
        Me.PlaybackSpeedCaptionLabel.Text = "Playback Speed at"
        '
        'ReverseButton
        '
        Me.ReverseButton.Location = New System.Drawing.Point(202, 68)
        Me.ReverseButton.Name = "ReverseButton"
        Me.ReverseButton.Size = New System.Drawing.Size(36, 18)
        Me.ReverseButton.TabIndex = 8
        Me.ReverseButton.Text = "Rev"
        '
        'PreviousButton
        '
        Me.PreviousButton.Location = New System.Drawing.Point(156, 68)
        Me.PreviousButton.Name = "PreviousButton"
        Me.PreviousButton.Size = New System.Drawing.Size(36, 18)
        Me.PreviousButton.TabIndex = 7
        Me.PreviousButton.Text = "Prev"
        '
        'PlaybackStopButton
        '
        Me.PlaybackStopButton.Location = New System.Drawing.Point(110, 68)
        Me.PlaybackStopButton.Name = "PlaybackStopButton"
        Me.PlaybackStopButton.Size = New System.Drawing.Size(36, 18)
        Me.PlaybackStopButton.TabIndex = 6
        Me.PlaybackStopButton.Text = "Stop"
        '
        'NextButton
        '
        Me.NextButton.Location = New System.Drawing.Point(64, 68)
        Me.NextButton.Name = "NextButton"
        Me.NextButton.Size = New System.Drawing.Size(36, 18)
        Me.NextButton.TabIndex = 5
        Me.NextButton.Text = "Next"
        '
        'PlayButton
        '
        Me.PlayButton.Location = New System.Drawing.Point(18, 68)
        Me.PlayButton.Name = "PlayButton"
        Me.PlayButton.Size = New System.Drawing.Size(36, 18)
        Me.PlayButton.TabIndex = 4
        Me.PlayButton.Text = "Play"
        '
        'CurrentFrameLabel
        '
        Me.CurrentFrameLabel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CurrentFrameLabel.Location = New System.Drawing.Point(96, 16)
        Me.CurrentFrameLabel.Name = "CurrentFrameLabel"
        Me.CurrentFrameLabel.Size = New System.Drawing.Size(64, 14)
        Me.CurrentFrameLabel.TabIndex = 3
        Me.CurrentFrameLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LastFrameLabel
        '
        Me.LastFrameLabel.Location = New System.Drawing.Point(184, 16)
        Me.LastFrameLabel.Name = "LastFrameLabel"
        Me.LastFrameLabel.Size = New System.Drawing.Size(64, 14)
        Me.LastFrameLabel.TabIndex = 2
        Me.LastFrameLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'FirstFrameLabel
        '
        Me.FirstFrameLabel.Location = New System.Drawing.Point(8, 16)
        Me.FirstFrameLabel.Name = "FirstFrameLabel"
        Me.FirstFrameLabel.Size = New System.Drawing.Size(64, 14)
        Me.FirstFrameLabel.TabIndex = 1
        '
        'SeekTrackBar
        '
        Me.SeekTrackBar.Location = New System.Drawing.Point(8, 32)
        Me.SeekTrackBar.Name = "SeekTrackBar"
        Me.SeekTrackBar.Size = New System.Drawing.Size(240, 42)
        Me.SeekTrackBar.TabIndex = 0
        '
        'FrameBufferGroupBox
        '
        Me.FrameBufferGroupBox.Controls.Add(Me.PlayTimeLabel)
        Me.FrameBufferGroupBox.Controls.Add(Me.CacheResultsCheckBox)
        Me.FrameBufferGroupBox.Controls.Add(Me.TotalUsageLabel)
        Me.FrameBufferGroupBox.Controls.Add(Me.EachFrameLabel)
        Me.FrameBufferGroupBox.Controls.Add(Me.FramesLabel)
        Me.FrameBufferGroupBox.Controls.Add(Me.BufferSizeIntegerTextBox)
        Me.FrameBufferGroupBox.Controls.Add(Me.BufferLabel)
        Me.FrameBufferGroupBox.Location = New System.Drawing.Point(8, 120)
        Me.FrameBufferGroupBox.Name = "FrameBufferGroupBox"
        Me.FrameBufferGroupBox.Size = New System.Drawing.Size(256, 104)
        Me.FrameBufferGroupBox.TabIndex = 103
        Me.FrameBufferGroupBox.TabStop = False
        Me.FrameBufferGroupBox.Text = "Frame Buffer"
        '
        'PlayTimeLabel
        '
        Me.PlayTimeLabel.Location = New System.Drawing.Point(32, 66)
        Me.PlayTimeLabel.Name = "PlayTimeLabel"
        Me.PlayTimeLabel.Size = New System.Drawing.Size(200, 14)
        Me.PlayTimeLabel.TabIndex = 6
        Me.PlayTimeLabel.Text = "____ sec Play Time"
        '
        'CacheResultsCheckBox
        '
        Me.CacheResultsCheckBox.Location = New System.Drawing.Point(32, 84)
        Me.CacheResultsCheckBox.Name = "CacheResultsCheckBox"
        Me.CacheResultsCheckBox.Size = New System.Drawing.Size(209, 14)
        Me.CacheResultsCheckBox.TabIndex = 5
        Me.CacheResultsCheckBox.Text = "Cache the Results of All Calculations"
        '
        'TotalUsageLabel
        '
        Me.TotalUsageLabel.Location = New System.Drawing.Point(32, 50)
        Me.TotalUsageLabel.Name = "TotalUsageLabel"
        Me.TotalUsageLabel.Size = New System.Drawing.Size(200, 14)
        Me.TotalUsageLabel.TabIndex = 4
        Me.TotalUsageLabel.Text = "Total Memory Usage ____ MB"
        '
        'EachFrameLabel
        '
        Me.EachFrameLabel.Location = New System.Drawing.Point(32, 34)
        Me.EachFrameLabel.Name = "EachFrameLabel"
        Me.EachFrameLabel.Size = New System.Drawing.Size(200, 14)
        Me.EachFrameLabel.TabIndex = 3
        Me.EachFrameLabel.Text = "Each Frame Occupies ____ kB"
        '
        'FramesLabel
        '
        Me.FramesLabel.Location = New System.Drawing.Point(116, 16)
        Me.FramesLabel.Name = "FramesLabel"
        Me.FramesLabel.Size = New System.Drawing.Size(44, 14)
        Me.FramesLabel.TabIndex = 2
        Me.FramesLabel.Text = "Frames"
        '
        'BufferSizeIntegerTextBox
        '
        Me.BufferSizeIntegerTextBox.Location = New System.Drawing.Point(70, 13)
        Me.BufferSizeIntegerTextBox.Name = "BufferSizeIntegerTextBox"
        Me.BufferSizeIntegerTextBox.Size = New System.Drawing.Size(40, 20)
        Me.BufferSizeIntegerTextBox.TabIndex = 1
        Me.BufferSizeIntegerTextBox.Text = "10"
        '
        'BufferLabel
        '
        Me.BufferLabel.Location = New System.Drawing.Point(32, 16)
        Me.BufferLabel.Name = "BufferLabel"
        Me.BufferLabel.Size = New System.Drawing.Size(36, 14)
        Me.BufferLabel.TabIndex = 0
        Me.BufferLabel.Text = "Buffer"
        '
        'NoiseTabPage
        '
        Me.NoiseTabPage.Controls.Add(Me.NoiseTabHideButton)
        Me.NoiseTabPage.Controls.Add(Me.AutomaticZeroLabel)
        Me.NoiseTabPage.Controls.Add(Me.AutomaticZeroCaptionLabel)
        Me.NoiseTabPage.Controls.Add(Me.SNRGroupBox)
        Me.NoiseTabPage.Controls.Add(Me.SubtractReferenceGroupBox)
        Me.NoiseTabPage.Controls.Add(Me.SpatialFilteringLabel)
        Me.NoiseTabPage.Controls.Add(Me.SpatialFilteringCaptionLabel)
        Me.NoiseTabPage.Controls.Add(Me.AverageFramesGroupBox)
        Me.NoiseTabPage.Location = New System.Drawing.Point(4, 40)
        Me.NoiseTabPage.Name = "NoiseTabPage"
        Me.NoiseTabPage.Size = New System.Drawing.Size(272, 268)
        Me.NoiseTabPage.TabIndex = 2
        Me.NoiseTabPage.Text = "Noise Control"
        '
        'NoiseTabHideButton
        '
        Me.NoiseTabHideButton.Location = New System.Drawing.Point(192, 228)
        Me.NoiseTabHideButton.Name = "NoiseTabHideButton"
        Me.NoiseTabHideButton.Size = New System.Drawing.Size(58, 20)
        Me.NoiseTabHideButton.TabIndex = 45
        Me.NoiseTabHideButton.Text = "Hide Me"
        '
        'AutomaticZeroLabel
        '
        Me.AutomaticZeroLabel.ActiveLinkColor = System.Drawing.Color.Blue
        Me.AutomaticZeroLabel.Location = New System.Drawing.Point(221, 196)
        Me.AutomaticZeroLabel.Name = "AutomaticZeroLabel"
        Me.AutomaticZeroLabel.Size = New System.Drawing.Size(50, 14)
        Me.AutomaticZeroLabel.TabIndex = 44
        Me.AutomaticZeroLabel.TabStop = True
        Me.AutomaticZeroLabel.Text = "Off"
        '
        'AutomaticZeroCaptionLabel
        '
        Me.AutomaticZeroCaptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.AutomaticZeroCaptionLabel.Location = New System.Drawing.Point(140, 196)
        Me.AutomaticZeroCaptionLabel.Name = "AutomaticZeroCaptionLabel"
        Me.AutomaticZeroCaptionLabel.Size = New System.Drawing.Size(88, 14)
        Me.AutomaticZeroCaptionLabel.TabIndex = 43
        Me.AutomaticZeroCaptionLabel.Text = "Automatic Zero -"
        '
        'SNRGroupBox
        '
        Me.SNRGroupBox.Controls.Add(Me.SNRCountingLabel)
        Me.SNRGroupBox.Controls.Add(Me.FixedPatternNoiseLabel)
        Me.SNRGroupBox.Controls.Add(Me.TemporalSNRLabel)
        Me.SNRGroupBox.Controls.Add(Me.SNRButton)
        Me.SNRGroupBox.Controls.Add(Me.dBLabel2)
        Me.SNRGroupBox.Controls.Add(Me.dBLabel1)
        Me.SNRGroupBox.Controls.Add(Me.FixedPatternNoiseCaptionLabel)
        Me.SNRGroupBox.Controls.Add(Me.TemporalSNRCaptionLabel)
        Me.SNRGroupBox.Location = New System.Drawing.Point(8, 112)
        Me.SNRGroupBox.Name = "SNRGroupBox"
        Me.SNRGroupBox.Size = New System.Drawing.Size(123, 124)
        Me.SNRGroupBox.TabIndex = 40
        Me.SNRGroupBox.TabStop = False
        Me.SNRGroupBox.Text = "Measure SNR"
        '
        'SNRCountingLabel
        '
        Me.SNRCountingLabel.Location = New System.Drawing.Point(52, 98)
        Me.SNRCountingLabel.Name = "SNRCountingLabel"
        Me.SNRCountingLabel.Size = New System.Drawing.Size(32, 14)
        Me.SNRCountingLabel.TabIndex = 11
        Me.SNRCountingLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'FixedPatternNoiseLabel
        '
        Me.FixedPatternNoiseLabel.Location = New System.Drawing.Point(28, 78)
        Me.FixedPatternNoiseLabel.Name = "FixedPatternNoiseLabel"
        Me.FixedPatternNoiseLabel.Size = New System.Drawing.Size(60, 14)
        Me.FixedPatternNoiseLabel.TabIndex = 10
        Me.FixedPatternNoiseLabel.Text = "0.0"
        Me.FixedPatternNoiseLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TemporalSNRLabel
        '
        Me.TemporalSNRLabel.Location = New System.Drawing.Point(28, 46)
        Me.TemporalSNRLabel.Name = "TemporalSNRLabel"
        Me.TemporalSNRLabel.Size = New System.Drawing.Size(60, 14)
        Me.TemporalSNRLabel.TabIndex = 9
        Me.TemporalSNRLabel.Text = "0.0"
        Me.TemporalSNRLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'SNRButton
        '
        Me.SNRButton.Location = New System.Drawing.Point(12, 96)
        Me.SNRButton.Name = "SNRButton"
        Me.SNRButton.Size = New System.Drawing.Size(30, 18)
        Me.SNRButton.TabIndex = 0
        Me.SNRButton.Text = "Go"
        '
        'dBLabel2
        '
        Me.dBLabel2.Location = New System.Drawing.Point(88, 78)
        Me.dBLabel2.Name = "dBLabel2"
        Me.dBLabel2.Size = New System.Drawing.Size(18, 16)
        Me.dBLabel2.TabIndex = 7
        Me.dBLabel2.Text = "dB"
        '
        'dBLabel1
        '
        Me.dBLabel1.Location = New System.Drawing.Point(88, 46)
        Me.dBLabel1.Name = "dBLabel1"
        Me.dBLabel1.Size = New System.Drawing.Size(18, 16)
        Me.dBLabel1.TabIndex = 6
        Me.dBLabel1.Text = "dB"
        '
        'FixedPatternNoiseCaptionLabel
        '
        Me.FixedPatternNoiseCaptionLabel.Location = New System.Drawing.Point(4, 64)
        Me.FixedPatternNoiseCaptionLabel.Name = "FixedPatternNoiseCaptionLabel"
        Me.FixedPatternNoiseCaptionLabel.Size = New System.Drawing.Size(107, 14)
        Me.FixedPatternNoiseCaptionLabel.TabIndex = 5
        Me.FixedPatternNoiseCaptionLabel.Text = "Fixed Pattern Noise:"
        '
        'TemporalSNRCaptionLabel
        '
        Me.TemporalSNRCaptionLabel.Location = New System.Drawing.Point(4, 32)
        Me.TemporalSNRCaptionLabel.Name = "TemporalSNRCaptionLabel"
        Me.TemporalSNRCaptionLabel.Size = New System.Drawing.Size(82, 14)
        Me.TemporalSNRCaptionLabel.TabIndex = 2
        Me.TemporalSNRCaptionLabel.Text = "Temporal SNR:"
        '
        'SubtractReferenceGroupBox
        '
        Me.SubtractReferenceGroupBox.Controls.Add(Me.AcquireReferenceGroupBox)
        Me.SubtractReferenceGroupBox.Controls.Add(Me.SubtractReferenceCheckBox)
        Me.SubtractReferenceGroupBox.Location = New System.Drawing.Point(140, 4)
        Me.SubtractReferenceGroupBox.Name = "SubtractReferenceGroupBox"
        Me.SubtractReferenceGroupBox.Size = New System.Drawing.Size(123, 172)
        Me.SubtractReferenceGroupBox.TabIndex = 39
        Me.SubtractReferenceGroupBox.TabStop = False
        Me.SubtractReferenceGroupBox.Text = "Subtract Reference"
        '
        'AcquireReferenceGroupBox
        '
        Me.AcquireReferenceGroupBox.Controls.Add(Me.FramesIntegerTextBox)
        Me.AcquireReferenceGroupBox.Controls.Add(Me.FrameCountingLabel)
        Me.AcquireReferenceGroupBox.Controls.Add(Me.WillTakeLabel)
        Me.AcquireReferenceGroupBox.Controls.Add(Me.FramesLabel2)
        Me.AcquireReferenceGroupBox.Controls.Add(Me.ReferenceAverageLabel)
        Me.AcquireReferenceGroupBox.Controls.Add(Me.AcquireReferenceButton)
        Me.AcquireReferenceGroupBox.Location = New System.Drawing.Point(8, 48)
        Me.AcquireReferenceGroupBox.Name = "AcquireReferenceGroupBox"
        Me.AcquireReferenceGroupBox.Size = New System.Drawing.Size(106, 116)
        Me.AcquireReferenceGroupBox.TabIndex = 1
        Me.AcquireReferenceGroupBox.TabStop = False
        Me.AcquireReferenceGroupBox.Text = "Acquire Reference"
        '
        'FramesIntegerTextBox
        '
        Me.FramesIntegerTextBox.Location = New System.Drawing.Point(20, 44)
        Me.FramesIntegerTextBox.Name = "FramesIntegerTextBox"
        Me.FramesIntegerTextBox.Size = New System.Drawing.Size(36, 20)
        Me.FramesIntegerTextBox.TabIndex = 9
        Me.FramesIntegerTextBox.Text = "32"
        Me.FramesIntegerTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'FrameCountingLabel
        '
        Me.FrameCountingLabel.Location = New System.Drawing.Point(52, 90)
        Me.FrameCountingLabel.Name = "FrameCountingLabel"
        Me.FrameCountingLabel.Size = New System.Drawing.Size(32, 14)
        Me.FrameCountingLabel.TabIndex = 8
        Me.FrameCountingLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'WillTakeLabel
        '
        Me.WillTakeLabel.Location = New System.Drawing.Point(4, 68)
        Me.WillTakeLabel.Name = "WillTakeLabel"
        Me.WillTakeLabel.Size = New System.Drawing.Size(98, 14)
        Me.WillTakeLabel.TabIndex = 7
        Me.WillTakeLabel.Text = "Will take ___ sec."
        '
        'FramesLabel2
        '
        Me.FramesLabel2.Location = New System.Drawing.Point(60, 48)
        Me.FramesLabel2.Name = "FramesLabel2"
        Me.FramesLabel2.Size = New System.Drawing.Size(43, 14)
        Me.FramesLabel2.TabIndex = 6
        Me.FramesLabel2.Text = "Frames"
        '
        'ReferenceAverageLabel
        '
        Me.ReferenceAverageLabel.Location = New System.Drawing.Point(4, 30)
        Me.ReferenceAverageLabel.Name = "ReferenceAverageLabel"
        Me.ReferenceAverageLabel.Size = New System.Drawing.Size(50, 14)
        Me.ReferenceAverageLabel.TabIndex = 4
        Me.ReferenceAverageLabel.Text = "Average:"
        '
        'AcquireReferenceButton
        '
        Me.AcquireReferenceButton.Location = New System.Drawing.Point(12, 88)
        Me.AcquireReferenceButton.Name = "AcquireReferenceButton"
        Me.AcquireReferenceButton.Size = New System.Drawing.Size(30, 18)
        Me.AcquireReferenceButton.TabIndex = 0
        Me.AcquireReferenceButton.Text = "Go"
        '
        'SubtractReferenceCheckBox
        '
        Me.SubtractReferenceCheckBox.Location = New System.Drawing.Point(16, 32)
        Me.SubtractReferenceCheckBox.Name = "SubtractReferenceCheckBox"
        Me.SubtractReferenceCheckBox.Size = New System.Drawing.Size(63, 14)
        Me.SubtractReferenceCheckBox.TabIndex = 0
        Me.SubtractReferenceCheckBox.Text = "On / Off"
        '
        'SpatialFilteringLabel
        '
        Me.SpatialFilteringLabel.ActiveLinkColor = System.Drawing.Color.Blue
        Me.SpatialFilteringLabel.Location = New System.Drawing.Point(221, 182)
        Me.SpatialFilteringLabel.Name = "SpatialFilteringLabel"
        Me.SpatialFilteringLabel.Size = New System.Drawing.Size(50, 14)
        Me.SpatialFilteringLabel.TabIndex = 42
        Me.SpatialFilteringLabel.TabStop = True
        Me.SpatialFilteringLabel.Text = "None"
        '
        'SpatialFilteringCaptionLabel
        '
        Me.SpatialFilteringCaptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.SpatialFilteringCaptionLabel.Location = New System.Drawing.Point(140, 182)
        Me.SpatialFilteringCaptionLabel.Name = "SpatialFilteringCaptionLabel"
        Me.SpatialFilteringCaptionLabel.Size = New System.Drawing.Size(89, 14)
        Me.SpatialFilteringCaptionLabel.TabIndex = 41
        Me.SpatialFilteringCaptionLabel.Text = "Spatial Filtering -"
        '
        'AverageFramesGroupBox
        '
        Me.AverageFramesGroupBox.Controls.Add(Me.FramesLabel1)
        Me.AverageFramesGroupBox.Controls.Add(Me.AverageFramesNumericUpDown)
        Me.AverageFramesGroupBox.Controls.Add(Me.AverageFramesComboBox)
        Me.AverageFramesGroupBox.Location = New System.Drawing.Point(8, 4)
        Me.AverageFramesGroupBox.Name = "AverageFramesGroupBox"
        Me.AverageFramesGroupBox.Size = New System.Drawing.Size(123, 104)
        Me.AverageFramesGroupBox.TabIndex = 38
        Me.AverageFramesGroupBox.TabStop = False
        Me.AverageFramesGroupBox.Text = "Average Frames"
        '
        'FramesLabel1
        '
        Me.FramesLabel1.Location = New System.Drawing.Point(50, 51)
        Me.FramesLabel1.Name = "FramesLabel1"
        Me.FramesLabel1.Size = New System.Drawing.Size(43, 14)
        Me.FramesLabel1.TabIndex = 2
        Me.FramesLabel1.Text = "Frames"
        '
        'AverageFramesNumericUpDown
        '
        Me.AverageFramesNumericUpDown.Location = New System.Drawing.Point(4, 48)
        Me.AverageFramesNumericUpDown.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.AverageFramesNumericUpDown.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.AverageFramesNumericUpDown.Name = "AverageFramesNumericUpDown"
        Me.AverageFramesNumericUpDown.Size = New System.Drawing.Size(44, 20)
        Me.AverageFramesNumericUpDown.TabIndex = 1
        Me.AverageFramesNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.AverageFramesNumericUpDown.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'AverageFramesComboBox
        '
        Me.AverageFramesComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AverageFramesComboBox.Location = New System.Drawing.Point(4, 20)
        Me.AverageFramesComboBox.Name = "AverageFramesComboBox"
        Me.AverageFramesComboBox.Size = New System.Drawing.Size(116, 21)
        Me.AverageFramesComboBox.TabIndex = 0
        '
        'RegionOfInterestTabPage
        '
        Me.RegionOfInterestTabPage.Controls.Add(Me.ROITrackingGroupBox)
        Me.RegionOfInterestTabPage.Controls.Add(Me.ROITabHideButton)
        Me.RegionOfInterestTabPage.Controls.Add(Me.ROISizeXGroupBox)
        Me.RegionOfInterestTabPage.Controls.Add(Me.ROICenterGroupBox)
        Me.RegionOfInterestTabPage.Location = New System.Drawing.Point(4, 40)
        Me.RegionOfInterestTabPage.Name = "RegionOfInterestTabPage"
        Me.RegionOfInterestTabPage.Size = New System.Drawing.Size(272, 268)
        Me.RegionOfInterestTabPage.TabIndex = 4
        Me.RegionOfInterestTabPage.Text = "Region of Interest"
        '
        'ROITrackingGroupBox
        '
        Me.ROITrackingGroupBox.Controls.Add(Me.ROIEnableCheckBox)
        Me.ROITrackingGroupBox.Controls.Add(Me.ROICenterComboBox)
        Me.ROITrackingGroupBox.Location = New System.Drawing.Point(176, 15)
        Me.ROITrackingGroupBox.Name = "ROITrackingGroupBox"
        Me.ROITrackingGroupBox.Size = New System.Drawing.Size(88, 82)
        Me.ROITrackingGroupBox.TabIndex = 109
        Me.ROITrackingGroupBox.TabStop = False
        '
        'ROIEnableCheckBox
        '
        Me.ROIEnableCheckBox.Location = New System.Drawing.Point(8, 56)
        Me.ROIEnableCheckBox.Name = "ROIEnableCheckBox"
        Me.ROIEnableCheckBox.Size = New System.Drawing.Size(72, 24)
        Me.ROIEnableCheckBox.TabIndex = 5
        Me.ROIEnableCheckBox.Text = "Enabled"
        '
        'ROICenterComboBox
        '
        Me.ROICenterComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ROICenterComboBox.Enabled = False
        Me.ROICenterComboBox.Items.AddRange(New Object() {"Manual", "Centroid", "Peak"})
        Me.ROICenterComboBox.Location = New System.Drawing.Point(8, 22)
        Me.ROICenterComboBox.Name = "ROICenterComboBox"
        Me.ROICenterComboBox.Size = New System.Drawing.Size(72, 21)
        Me.ROICenterComboBox.TabIndex = 4
        '
        'ROITabHideButton
        '
        Me.ROITabHideButton.Location = New System.Drawing.Point(192, 116)
        Me.ROITabHideButton.Name = "ROITabHideButton"
        Me.ROITabHideButton.Size = New System.Drawing.Size(54, 20)
        Me.ROITabHideButton.TabIndex = 108
        Me.ROITabHideButton.Text = "Hide Me"
        '
        'ROISizeXGroupBox
        '
        Me.ROISizeXGroupBox.Controls.Add(Me.ROISizeYDoubleTextBox)
        Me.ROISizeXGroupBox.Controls.Add(Me.ROISizeYLabel)
        Me.ROISizeXGroupBox.Controls.Add(Me.ROISizeXDoubleTextBox)
        Me.ROISizeXGroupBox.Controls.Add(Me.ROISizeXLabel)
        Me.ROISizeXGroupBox.Location = New System.Drawing.Point(8, 80)
        Me.ROISizeXGroupBox.Name = "ROISizeXGroupBox"
        Me.ROISizeXGroupBox.Size = New System.Drawing.Size(162, 64)
        Me.ROISizeXGroupBox.TabIndex = 1
        Me.ROISizeXGroupBox.TabStop = False
        Me.ROISizeXGroupBox.Text = "Size"
        '
        'ROISizeYDoubleTextBox
        '
        Me.ROISizeYDoubleTextBox.Location = New System.Drawing.Point(88, 32)
        Me.ROISizeYDoubleTextBox.Name = "ROISizeYDoubleTextBox"
        Me.ROISizeYDoubleTextBox.Size = New System.Drawing.Size(68, 20)
        Me.ROISizeYDoubleTextBox.TabIndex = 14
        Me.ROISizeYDoubleTextBox.Text = "1"
        Me.ROISizeYDoubleTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ROISizeYLabel
        '
        Me.ROISizeYLabel.Location = New System.Drawing.Point(96, 16)
        Me.ROISizeYLabel.Name = "ROISizeYLabel"
        Me.ROISizeYLabel.Size = New System.Drawing.Size(48, 23)
        Me.ROISizeYLabel.TabIndex = 13
        Me.ROISizeYLabel.Text = "Y (mm)"
        '
        'ROISizeXDoubleTextBox
        '
        Me.ROISizeXDoubleTextBox.Location = New System.Drawing.Point(8, 32)
        Me.ROISizeXDoubleTextBox.Name = "ROISizeXDoubleTextBox"
        Me.ROISizeXDoubleTextBox.Size = New System.Drawing.Size(68, 20)
        Me.ROISizeXDoubleTextBox.TabIndex = 12
        Me.ROISizeXDoubleTextBox.Text = "1"
        Me.ROISizeXDoubleTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ROISizeXLabel
        '
        Me.ROISizeXLabel.Location = New System.Drawing.Point(16, 16)
        Me.ROISizeXLabel.Name = "ROISizeXLabel"
        Me.ROISizeXLabel.Size = New System.Drawing.Size(48, 23)
        Me.ROISizeXLabel.TabIndex = 0
        Me.ROISizeXLabel.Text = "X (mm)"
        '
        'ROICenterGroupBox
        '
        Me.ROICenterGroupBox.Controls.Add(Me.ROICenterYDoubleTextBox)
        Me.ROICenterGroupBox.Controls.Add(Me.ROICenterYLabel)
        Me.ROICenterGroupBox.Controls.Add(Me.ROICenterXDoubleTextBox)
        Me.ROICenterGroupBox.Controls.Add(Me.ROICenterXLabel)
        Me.ROICenterGroupBox.Location = New System.Drawing.Point(8, 16)
        Me.ROICenterGroupBox.Name = "ROICenterGroupBox"
        Me.ROICenterGroupBox.Size = New System.Drawing.Size(162, 64)
        Me.ROICenterGroupBox.TabIndex = 0
        Me.ROICenterGroupBox.TabStop = False
        Me.ROICenterGroupBox.Text = "Center Location"
        '
        'ROICenterYDoubleTextBox
        '
        Me.ROICenterYDoubleTextBox.Location = New System.Drawing.Point(88, 32)
        Me.ROICenterYDoubleTextBox.Name = "ROICenterYDoubleTextBox"
        Me.ROICenterYDoubleTextBox.Size = New System.Drawing.Size(68, 20)
        Me.ROICenterYDoubleTextBox.TabIndex = 14
        Me.ROICenterYDoubleTextBox.Text = "0"
        Me.ROICenterYDoubleTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ROICenterYLabel
        '
        Me.ROICenterYLabel.Location = New System.Drawing.Point(96, 16)
        Me.ROICenterYLabel.Name = "ROICenterYLabel"
        Me.ROICenterYLabel.Size = New System.Drawing.Size(48, 23)
        Me.ROICenterYLabel.TabIndex = 13
        Me.ROICenterYLabel.Text = "Y (mm)"
        '
        'ROICenterXDoubleTextBox
        '
        Me.ROICenterXDoubleTextBox.Location = New System.Drawing.Point(8, 32)
        Me.ROICenterXDoubleTextBox.Name = "ROICenterXDoubleTextBox"
        Me.ROICenterXDoubleTextBox.Size = New System.Drawing.Size(68, 20)
        Me.ROICenterXDoubleTextBox.TabIndex = 12
        Me.ROICenterXDoubleTextBox.Text = "0"
        Me.ROICenterXDoubleTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ROICenterXLabel
        '
        Me.ROICenterXLabel.Location = New System.Drawing.Point(16, 16)
        Me.ROICenterXLabel.Name = "ROICenterXLabel"
        Me.ROICenterXLabel.Size = New System.Drawing.Size(48, 23)
        Me.ROICenterXLabel.TabIndex = 0
        Me.ROICenterXLabel.Text = "X (mm)"
        '
        'HideButton
        '
        Me.HideButton.Location = New System.Drawing.Point(224, 336)
        Me.HideButton.Name = "HideButton"
        Me.HideButton.Size = New System.Drawing.Size(64, 24)
        Me.HideButton.TabIndex = 1
        Me.HideButton.Text = "Hide"
        '
        'AddButton
        '
        Me.AddButton.Location = New System.Drawing.Point(152, 336)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(64, 24)
        Me.AddButton.TabIndex = 2
        Me.AddButton.Text = "Add"
        '
        'StartButton
        '
        Me.StartButton.Location = New System.Drawing.Point(8, 336)
        Me.StartButton.Name = "StartButton"
        Me.StartButton.Size = New System.Drawing.Size(64, 24)
        Me.StartButton.TabIndex = 3
        Me.StartButton.Text = "Start"
        '
        'StopButton
        '
        Me.StopButton.Location = New System.Drawing.Point(80, 336)
        Me.StopButton.Name = "StopButton"
        Me.StopButton.Size = New System.Drawing.Size(64, 24)
        Me.StopButton.TabIndex = 4
        Me.StopButton.Text = "Stop"
        '
        'ControlPanel
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(296, 368)
        Me.Controls.Add(Me.StopButton)
        Me.Controls.Add(Me.StartButton)
        Me.Controls.Add(Me.AddButton)
        Me.Controls.Add(Me.HideButton)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "ControlPanel"
        Me.Text = "Control Panel"
        Me.TabControl1.ResumeLayout(False)
        Me.CameraFormatTabPage.ResumeLayout(False)
        Me.FrameRateGroupBox.ResumeLayout(False)
        Me.OpticalScalingFactorGroupBox.ResumeLayout(False)
        Me.TriggerGroupBox.ResumeLayout(False)
        CType(Me.StrobeDelayNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.VideoFormatGroupBox.ResumeLayout(False)
        Me.CameraExposureTabPage.ResumeLayout(False)
        Me.DarkLevelGroupBox.ResumeLayout(False)
        CType(Me.DarkLevelTrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GainGroupBox.ResumeLayout(False)
        CType(Me.GainTrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ShutterGroupBox.ResumeLayout(False)
        CType(Me.ShutterTrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.VideoTabPage.ResumeLayout(False)
        Me.PlaybackGroupBox.ResumeLayout(False)
        CType(Me.SeekTrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FrameBufferGroupBox.ResumeLayout(False)
        Me.NoiseTabPage.ResumeLayout(False)
        Me.SNRGroupBox.ResumeLayout(False)
        Me.SubtractReferenceGroupBox.ResumeLayout(False)
        Me.AcquireReferenceGroupBox.ResumeLayout(False)
        Me.AverageFramesGroupBox.ResumeLayout(False)
        CType(Me.AverageFramesNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RegionOfInterestTabPage.ResumeLayout(False)
        Me.ROITrackingGroupBox.ResumeLayout(False)
        Me.ROISizeXGroupBox.ResumeLayout(False)
        Me.ROICenterGroupBox.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
