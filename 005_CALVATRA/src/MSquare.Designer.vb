Partial Class MSquare
    Inherits CALVATRA.Display

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents YLabel As System.Windows.Forms.Label
    Friend WithEvents XLabel As System.Windows.Forms.Label
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents AxCWGraph1 As AxCWUIControlsLib.AxCWGraph
    Friend WithEvents WaistWidthLabel As System.Windows.Forms.Label
    Friend WithEvents WaistWidthXLabel As System.Windows.Forms.Label
    Friend WithEvents WaistLocationYLabel As System.Windows.Forms.Label
    Friend WithEvents WaistLocationXLabel As System.Windows.Forms.Label
    Friend WithEvents WaistLocationLabel As System.Windows.Forms.Label
    Friend WithEvents M2YLabel As System.Windows.Forms.Label
    Friend WithEvents M2XLabel As System.Windows.Forms.Label
    Friend WithEvents M2Label As System.Windows.Forms.Label
    Friend WithEvents DivergenceYLabel As System.Windows.Forms.Label
    Friend WithEvents DivergenceXLabel As System.Windows.Forms.Label
    Friend WithEvents DivergenceLabel As System.Windows.Forms.Label
    Friend WithEvents RayleighYLabel As System.Windows.Forms.Label
    Friend WithEvents RayleighXLabel As System.Windows.Forms.Label
    Friend WithEvents RayleighLabel As System.Windows.Forms.Label
    Friend WithEvents WaistWidthYLabel As System.Windows.Forms.Label
    Friend WithEvents AngleofRotationYLabel As System.Windows.Forms.Label
    Friend WithEvents AngleofRotationXLabel As System.Windows.Forms.Label
    Friend WithEvents AngleofRotationLabel As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents WaveLengthLabel As System.Windows.Forms.Label
    Friend WithEvents SaveButton As System.Windows.Forms.Button
    Friend WithEvents StartButton As System.Windows.Forms.Button
    Friend WithEvents PrintButton As System.Windows.Forms.Button
    Friend WithEvents LaserLocationLabel As System.Windows.Forms.Label
    Friend WithEvents FocalLengthLabel As System.Windows.Forms.Label
    Friend WithEvents WavelengthDoubleTextBox As CALVATRA.DoubleTextBox
    Friend WithEvents FocalLengthDoubleTextBox As CALVATRA.DoubleTextBox
    Friend WithEvents LaserLocationDoubleTextBox As CALVATRA.DoubleTextBox
    Friend WithEvents ZLocationDoubleTextBox As CALVATRA.DoubleTextBox
    Friend WithEvents ZLocationLabel As System.Windows.Forms.Label
    Friend WithEvents ISOWarningLabel As System.Windows.Forms.Label
    Friend WithEvents ShowCurrentMeasurementCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents UndoButton As System.Windows.Forms.Button
    Friend WithEvents StoreButton As System.Windows.Forms.Button
    Friend WithEvents SkipButton As System.Windows.Forms.Button
    Friend WithEvents CurrentWidthXLabel As System.Windows.Forms.Label
    Friend WithEvents MSquareResultsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents MeasuredResultsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents MeasuredWaistWidthLabel As System.Windows.Forms.Label
    Friend WithEvents MeasuredWaistWidthYLabel As System.Windows.Forms.Label
    Friend WithEvents MeasuredWaistLocationYLabel As System.Windows.Forms.Label
    Friend WithEvents MeasuredWaistLocationXLabel As System.Windows.Forms.Label
    Friend WithEvents MeasuredWaistLocationLabel As System.Windows.Forms.Label
    Friend WithEvents MeasuredDivergenceYLabel As System.Windows.Forms.Label
    Friend WithEvents MeasuredDivergenceXLabel As System.Windows.Forms.Label
    Friend WithEvents MeasuredDivergenceLabel As System.Windows.Forms.Label
    Friend WithEvents MeasuredRayleighYLabel As System.Windows.Forms.Label
    Friend WithEvents MeasuredRayleighXLabel As System.Windows.Forms.Label
    Friend WithEvents MeasuredWaistWidthXLabel As System.Windows.Forms.Label
    Friend WithEvents MeasuredRayleighLabel As System.Windows.Forms.Label
    Friend WithEvents SetupGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents FilterCountIntegerTextBox As CALVATRA.IntegerTextBox
    Friend WithEvents FilterCountLabel As System.Windows.Forms.Label
    Friend WithEvents CurrentMeasurementGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents CurrentCaptionZLabel As System.Windows.Forms.Label
    Friend WithEvents CurrentZLabel As System.Windows.Forms.Label
    Friend WithEvents CurrentStdDevLabel As System.Windows.Forms.Label
    Friend WithEvents CurrentWidthLabel As System.Windows.Forms.Label
    Friend WithEvents CurrentStdDevXLabel As System.Windows.Forms.Label
    Friend WithEvents CurrentWidthYLabel As System.Windows.Forms.Label
    Friend WithEvents CurrentStdDevYLabel As System.Windows.Forms.Label
    Friend WithEvents InstructionsRichTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents DetailedLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents TheoryLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents CurrentMeasHelpButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GlossaryLinkLabel As System.Windows.Forms.LinkLabel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MSquare))
        Me.WaistWidthLabel = New System.Windows.Forms.Label
        Me.WaistWidthXLabel = New System.Windows.Forms.Label
        Me.WaistWidthYLabel = New System.Windows.Forms.Label
        Me.YLabel = New System.Windows.Forms.Label
        Me.XLabel = New System.Windows.Forms.Label
        Me.WaistLocationYLabel = New System.Windows.Forms.Label
        Me.WaistLocationXLabel = New System.Windows.Forms.Label
        Me.WaistLocationLabel = New System.Windows.Forms.Label
        Me.M2YLabel = New System.Windows.Forms.Label
        Me.M2XLabel = New System.Windows.Forms.Label
        Me.M2Label = New System.Windows.Forms.Label
        Me.DivergenceYLabel = New System.Windows.Forms.Label
        Me.DivergenceXLabel = New System.Windows.Forms.Label
        Me.DivergenceLabel = New System.Windows.Forms.Label
        Me.RayleighYLabel = New System.Windows.Forms.Label
        Me.RayleighXLabel = New System.Windows.Forms.Label
        Me.RayleighLabel = New System.Windows.Forms.Label
        Me.AngleofRotationYLabel = New System.Windows.Forms.Label
        Me.AngleofRotationXLabel = New System.Windows.Forms.Label
        Me.AngleofRotationLabel = New System.Windows.Forms.Label
        Me.UnitsLabel = New System.Windows.Forms.Label
        Me.AxCWGraph1 = New AxCWUIControlsLib.AxCWGraph
        Me.MSquareResultsGroupBox = New System.Windows.Forms.GroupBox
        Me.ISOWarningLabel = New System.Windows.Forms.Label
        Me.MeasuredResultsGroupBox = New System.Windows.Forms.GroupBox
        Me.MeasuredWaistWidthLabel = New System.Windows.Forms.Label
        Me.MeasuredWaistWidthYLabel = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.MeasuredWaistLocationYLabel = New System.Windows.Forms.Label
        Me.MeasuredWaistLocationXLabel = New System.Windows.Forms.Label
        Me.MeasuredWaistLocationLabel = New System.Windows.Forms.Label
        Me.MeasuredDivergenceYLabel = New System.Windows.Forms.Label
        Me.MeasuredDivergenceXLabel = New System.Windows.Forms.Label
        Me.MeasuredDivergenceLabel = New System.Windows.Forms.Label
        Me.MeasuredRayleighYLabel = New System.Windows.Forms.Label
        Me.MeasuredRayleighXLabel = New System.Windows.Forms.Label
        Me.MeasuredWaistWidthXLabel = New System.Windows.Forms.Label
        Me.MeasuredRayleighLabel = New System.Windows.Forms.Label
        Me.SetupGroupBox = New System.Windows.Forms.GroupBox
        Me.LaserLocationDoubleTextBox = New CALVATRA.DoubleTextBox
        Me.FocalLengthDoubleTextBox = New CALVATRA.DoubleTextBox
        Me.WavelengthDoubleTextBox = New CALVATRA.DoubleTextBox
        Me.LaserLocationLabel = New System.Windows.Forms.Label
        Me.FocalLengthLabel = New System.Windows.Forms.Label
        Me.WaveLengthLabel = New System.Windows.Forms.Label
        Me.StartButton = New System.Windows.Forms.Button
        Me.SaveButton = New System.Windows.Forms.Button
        Me.PrintButton = New System.Windows.Forms.Button
        Me.FilterCountIntegerTextBox = New CALVATRA.IntegerTextBox
        Me.ShowCurrentMeasurementCheckBox = New System.Windows.Forms.CheckBox
        Me.ZLocationDoubleTextBox = New CALVATRA.DoubleTextBox
        Me.FilterCountLabel = New System.Windows.Forms.Label
        Me.ZLocationLabel = New System.Windows.Forms.Label
        Me.UndoButton = New System.Windows.Forms.Button
        Me.StoreButton = New System.Windows.Forms.Button
        Me.SkipButton = New System.Windows.Forms.Button
        Me.CurrentMeasurementGroupBox = New System.Windows.Forms.GroupBox
        Me.CurrentMeasHelpButton = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.CurrentStdDevYLabel = New System.Windows.Forms.Label
        Me.CurrentWidthYLabel = New System.Windows.Forms.Label
        Me.CurrentStdDevLabel = New System.Windows.Forms.Label
        Me.CurrentWidthLabel = New System.Windows.Forms.Label
        Me.CurrentCaptionZLabel = New System.Windows.Forms.Label
        Me.CurrentZLabel = New System.Windows.Forms.Label
        Me.CurrentStdDevXLabel = New System.Windows.Forms.Label
        Me.CurrentWidthXLabel = New System.Windows.Forms.Label
        Me.DetailedLinkLabel = New System.Windows.Forms.LinkLabel
        Me.InstructionsRichTextBox = New System.Windows.Forms.RichTextBox
        Me.TheoryLinkLabel = New System.Windows.Forms.LinkLabel
        Me.GlossaryLinkLabel = New System.Windows.Forms.LinkLabel
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        CType(Me.AxCWGraph1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MSquareResultsGroupBox.SuspendLayout()
        Me.MeasuredResultsGroupBox.SuspendLayout()
        Me.SetupGroupBox.SuspendLayout()
        Me.CurrentMeasurementGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'mSupervisor
        '
        Me.mSupervisor.ClientSize = New System.Drawing.Size(296, 344)
        Me.mSupervisor.Location = New System.Drawing.Point(66, 87)
        Me.mSupervisor.Name = "mSupervisor"
        '
        'WaistWidthLabel
        '
        Me.WaistWidthLabel.Location = New System.Drawing.Point(8, 64)
        Me.WaistWidthLabel.Name = "WaistWidthLabel"
        Me.WaistWidthLabel.Size = New System.Drawing.Size(112, 16)
        Me.WaistWidthLabel.TabIndex = 0
        Me.WaistWidthLabel.Text = "Waist Width (mm)"
        '
        'WaistWidthXLabel
        '
        Me.WaistWidthXLabel.Location = New System.Drawing.Point(128, 64)
        Me.WaistWidthXLabel.Name = "WaistWidthXLabel"
        Me.WaistWidthXLabel.Size = New System.Drawing.Size(48, 16)
        Me.WaistWidthXLabel.TabIndex = 1
        Me.WaistWidthXLabel.Text = "WaistWidthXLabel"
        '
        'WaistWidthYLabel
        '
        Me.WaistWidthYLabel.Location = New System.Drawing.Point(176, 64)
        Me.WaistWidthYLabel.Name = "WaistWidthYLabel"
        Me.WaistWidthYLabel.Size = New System.Drawing.Size(48, 16)
        Me.WaistWidthYLabel.TabIndex = 2
        Me.WaistWidthYLabel.Text = "WaistWidthYLabel"
        '
        'YLabel
        '
        Me.YLabel.Location = New System.Drawing.Point(176, 16)
        Me.YLabel.Name = "YLabel"
        Me.YLabel.Size = New System.Drawing.Size(48, 16)
        Me.YLabel.TabIndex = 4
        Me.YLabel.Text = "Y"
        '
        'XLabel
        '
        Me.XLabel.Location = New System.Drawing.Point(128, 16)
        Me.XLabel.Name = "XLabel"
        Me.XLabel.Size = New System.Drawing.Size(48, 16)
        Me.XLabel.TabIndex = 3
        Me.XLabel.Text = "X"
        '
        'WaistLocationYLabel
        '
        Me.WaistLocationYLabel.Location = New System.Drawing.Point(176, 80)
        Me.WaistLocationYLabel.Name = "WaistLocationYLabel"
        Me.WaistLocationYLabel.Size = New System.Drawing.Size(48, 16)
        Me.WaistLocationYLabel.TabIndex = 7
        Me.WaistLocationYLabel.Text = "WaistLocationYLabel"
        '
        'WaistLocationXLabel
        '
        Me.WaistLocationXLabel.Location = New System.Drawing.Point(128, 80)
        Me.WaistLocationXLabel.Name = "WaistLocationXLabel"
        Me.WaistLocationXLabel.Size = New System.Drawing.Size(48, 16)
        Me.WaistLocationXLabel.TabIndex = 6
        Me.WaistLocationXLabel.Text = "WaistLocationXLabel"
        '
        'WaistLocationLabel
        '
        Me.WaistLocationLabel.Location = New System.Drawing.Point(8, 80)
        Me.WaistLocationLabel.Name = "WaistLocationLabel"
        Me.WaistLocationLabel.Size = New System.Drawing.Size(120, 16)
        Me.WaistLocationLabel.TabIndex = 5
        Me.WaistLocationLabel.Text = "Waist Location (mm)"
        '
        'M2YLabel
        '
        Me.M2YLabel.Location = New System.Drawing.Point(176, 32)
        Me.M2YLabel.Name = "M2YLabel"
        Me.M2YLabel.Size = New System.Drawing.Size(48, 16)
        Me.M2YLabel.TabIndex = 10
        Me.M2YLabel.Text = "M2YLabel"
        '
        'M2XLabel
        '
        Me.M2XLabel.Location = New System.Drawing.Point(128, 32)
        Me.M2XLabel.Name = "M2XLabel"
        Me.M2XLabel.Size = New System.Drawing.Size(48, 16)
        Me.M2XLabel.TabIndex = 9
        Me.M2XLabel.Text = "M2XLabel"
        '
        'M2Label
        '
        Me.M2Label.Location = New System.Drawing.Point(8, 32)
        Me.M2Label.Name = "M2Label"
        Me.M2Label.Size = New System.Drawing.Size(112, 16)
        Me.M2Label.TabIndex = 8
        Me.M2Label.Text = "M²"
        '
        'DivergenceYLabel
        '
        Me.DivergenceYLabel.Location = New System.Drawing.Point(176, 48)
        Me.DivergenceYLabel.Name = "DivergenceYLabel"
        Me.DivergenceYLabel.Size = New System.Drawing.Size(48, 16)
        Me.DivergenceYLabel.TabIndex = 13
        Me.DivergenceYLabel.Text = "DivergenceYLabel"
        '
        'DivergenceXLabel
        '
        Me.DivergenceXLabel.Location = New System.Drawing.Point(128, 48)
        Me.DivergenceXLabel.Name = "DivergenceXLabel"
        Me.DivergenceXLabel.Size = New System.Drawing.Size(48, 16)
        Me.DivergenceXLabel.TabIndex = 12
        Me.DivergenceXLabel.Text = "DivergenceXLabel"
        '
        'DivergenceLabel
        '
        Me.DivergenceLabel.Location = New System.Drawing.Point(8, 48)
        Me.DivergenceLabel.Name = "DivergenceLabel"
        Me.DivergenceLabel.Size = New System.Drawing.Size(112, 16)
        Me.DivergenceLabel.TabIndex = 11
        Me.DivergenceLabel.Text = "Divergence (mrad)"
        '
        'RayleighYLabel
        '
        Me.RayleighYLabel.Location = New System.Drawing.Point(176, 96)
        Me.RayleighYLabel.Name = "RayleighYLabel"
        Me.RayleighYLabel.Size = New System.Drawing.Size(48, 16)
        Me.RayleighYLabel.TabIndex = 16
        Me.RayleighYLabel.Text = "RayleighYLabel"
        '
        'RayleighXLabel
        '
        Me.RayleighXLabel.Location = New System.Drawing.Point(128, 96)
        Me.RayleighXLabel.Name = "RayleighXLabel"
        Me.RayleighXLabel.Size = New System.Drawing.Size(48, 16)
        Me.RayleighXLabel.TabIndex = 15
        Me.RayleighXLabel.Text = "RayleighXLabel"
        '
        'RayleighLabel
        '
        Me.RayleighLabel.Location = New System.Drawing.Point(8, 96)
        Me.RayleighLabel.Name = "RayleighLabel"
        Me.RayleighLabel.Size = New System.Drawing.Size(120, 16)
        Me.RayleighLabel.TabIndex = 14
        Me.RayleighLabel.Text = "Rayleigh Range (mm)"
        '
        'AngleofRotationYLabel
        '
        Me.AngleofRotationYLabel.Location = New System.Drawing.Point(176, 112)
        Me.AngleofRotationYLabel.Name = "AngleofRotationYLabel"
        Me.AngleofRotationYLabel.Size = New System.Drawing.Size(48, 16)
        Me.AngleofRotationYLabel.TabIndex = 19
        '
        'AngleofRotationXLabel
        '
        Me.AngleofRotationXLabel.Location = New System.Drawing.Point(128, 112)
        Me.AngleofRotationXLabel.Name = "AngleofRotationXLabel"
        Me.AngleofRotationXLabel.Size = New System.Drawing.Size(48, 16)
        Me.AngleofRotationXLabel.TabIndex = 18
        '
        'AngleofRotationLabel
        '
        Me.AngleofRotationLabel.Location = New System.Drawing.Point(8, 112)
        Me.AngleofRotationLabel.Name = "AngleofRotationLabel"
        Me.AngleofRotationLabel.Size = New System.Drawing.Size(120, 16)
        Me.AngleofRotationLabel.TabIndex = 17
        Me.AngleofRotationLabel.Text = "Angle of Rotation (deg)"
        '
        'UnitsLabel
        '
        Me.UnitsLabel.Location = New System.Drawing.Point(8, 16)
        Me.UnitsLabel.Name = "UnitsLabel"
        Me.UnitsLabel.Size = New System.Drawing.Size(88, 16)
        Me.UnitsLabel.TabIndex = 20
        Me.UnitsLabel.Text = "Units"
        Me.UnitsLabel.Visible = False
        '
        'AxCWGraph1
        '
        Me.AxCWGraph1.Location = New System.Drawing.Point(0, 0)
        Me.AxCWGraph1.Name = "AxCWGraph1"
        Me.AxCWGraph1.OcxState = CType(resources.GetObject("AxCWGraph1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxCWGraph1.Size = New System.Drawing.Size(440, 320)
        Me.AxCWGraph1.TabIndex = 21
        '
        'MSquareResultsGroupBox
        '
        Me.MSquareResultsGroupBox.Controls.Add(Me.AngleofRotationYLabel)
        Me.MSquareResultsGroupBox.Controls.Add(Me.AngleofRotationXLabel)
        Me.MSquareResultsGroupBox.Controls.Add(Me.AngleofRotationLabel)
        Me.MSquareResultsGroupBox.Controls.Add(Me.UnitsLabel)
        Me.MSquareResultsGroupBox.Controls.Add(Me.WaistWidthLabel)
        Me.MSquareResultsGroupBox.Controls.Add(Me.WaistWidthYLabel)
        Me.MSquareResultsGroupBox.Controls.Add(Me.YLabel)
        Me.MSquareResultsGroupBox.Controls.Add(Me.XLabel)
        Me.MSquareResultsGroupBox.Controls.Add(Me.WaistLocationYLabel)
        Me.MSquareResultsGroupBox.Controls.Add(Me.WaistLocationXLabel)
        Me.MSquareResultsGroupBox.Controls.Add(Me.WaistLocationLabel)
        Me.MSquareResultsGroupBox.Controls.Add(Me.M2YLabel)
        Me.MSquareResultsGroupBox.Controls.Add(Me.M2XLabel)
        Me.MSquareResultsGroupBox.Controls.Add(Me.M2Label)
        Me.MSquareResultsGroupBox.Controls.Add(Me.DivergenceYLabel)
        Me.MSquareResultsGroupBox.Controls.Add(Me.DivergenceXLabel)
        Me.MSquareResultsGroupBox.Controls.Add(Me.DivergenceLabel)
        Me.MSquareResultsGroupBox.Controls.Add(Me.RayleighYLabel)
        Me.MSquareResultsGroupBox.Controls.Add(Me.RayleighXLabel)
        Me.MSquareResultsGroupBox.Controls.Add(Me.WaistWidthXLabel)
        Me.MSquareResultsGroupBox.Controls.Add(Me.RayleighLabel)
        Me.MSquareResultsGroupBox.Controls.Add(Me.ISOWarningLabel)
        Me.MSquareResultsGroupBox.Location = New System.Drawing.Point(440, -2)
        Me.MSquareResultsGroupBox.Name = "MSquareResultsGroupBox"
        Me.MSquareResultsGroupBox.Size = New System.Drawing.Size(232, 154)
        Me.MSquareResultsGroupBox.TabIndex = 22
        Me.MSquareResultsGroupBox.TabStop = False
        Me.MSquareResultsGroupBox.Text = "M² Results"
        '
        'ISOWarningLabel
        '
        Me.ISOWarningLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.ISOWarningLabel.ForeColor = System.Drawing.Color.Red
        Me.ISOWarningLabel.Location = New System.Drawing.Point(3, 128)
        Me.ISOWarningLabel.Name = "ISOWarningLabel"
        Me.ISOWarningLabel.Size = New System.Drawing.Size(221, 32)
        Me.ISOWarningLabel.TabIndex = 21
        Me.ISOWarningLabel.Text = "NOTE: Results obtained not in compliance with ISO 11146 standard"
        '
        'MeasuredResultsGroupBox
        '
        Me.MeasuredResultsGroupBox.Controls.Add(Me.MeasuredWaistWidthLabel)
        Me.MeasuredResultsGroupBox.Controls.Add(Me.MeasuredWaistWidthYLabel)
        Me.MeasuredResultsGroupBox.Controls.Add(Me.Label7)
        Me.MeasuredResultsGroupBox.Controls.Add(Me.Label8)
        Me.MeasuredResultsGroupBox.Controls.Add(Me.MeasuredWaistLocationYLabel)
        Me.MeasuredResultsGroupBox.Controls.Add(Me.MeasuredWaistLocationXLabel)
        Me.MeasuredResultsGroupBox.Controls.Add(Me.MeasuredWaistLocationLabel)
        Me.MeasuredResultsGroupBox.Controls.Add(Me.MeasuredDivergenceYLabel)
        Me.MeasuredResultsGroupBox.Controls.Add(Me.MeasuredDivergenceXLabel)
        Me.MeasuredResultsGroupBox.Controls.Add(Me.MeasuredDivergenceLabel)
        Me.MeasuredResultsGroupBox.Controls.Add(Me.MeasuredRayleighYLabel)
        Me.MeasuredResultsGroupBox.Controls.Add(Me.MeasuredRayleighXLabel)
        Me.MeasuredResultsGroupBox.Controls.Add(Me.MeasuredWaistWidthXLabel)
        Me.MeasuredResultsGroupBox.Controls.Add(Me.MeasuredRayleighLabel)
        Me.MeasuredResultsGroupBox.Location = New System.Drawing.Point(440, 152)
        Me.MeasuredResultsGroupBox.Name = "MeasuredResultsGroupBox"
        Me.MeasuredResultsGroupBox.Size = New System.Drawing.Size(232, 104)
        Me.MeasuredResultsGroupBox.TabIndex = 23
        Me.MeasuredResultsGroupBox.TabStop = False
        Me.MeasuredResultsGroupBox.Text = "Curve Fitting Results"
        '
        'MeasuredWaistWidthLabel
        '
        Me.MeasuredWaistWidthLabel.Location = New System.Drawing.Point(8, 32)
        Me.MeasuredWaistWidthLabel.Name = "MeasuredWaistWidthLabel"
        Me.MeasuredWaistWidthLabel.Size = New System.Drawing.Size(112, 16)
        Me.MeasuredWaistWidthLabel.TabIndex = 0
        Me.MeasuredWaistWidthLabel.Text = "Waist Width (mm)"
        '
        'MeasuredWaistWidthYLabel
        '
        Me.MeasuredWaistWidthYLabel.Location = New System.Drawing.Point(176, 32)
        Me.MeasuredWaistWidthYLabel.Name = "MeasuredWaistWidthYLabel"
        Me.MeasuredWaistWidthYLabel.Size = New System.Drawing.Size(48, 16)
        Me.MeasuredWaistWidthYLabel.TabIndex = 2
        Me.MeasuredWaistWidthYLabel.Text = "MeasuredWaistWidthYLabel"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(176, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(48, 16)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "Y"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(128, 16)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(48, 16)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "X"
        '
        'MeasuredWaistLocationYLabel
        '
        Me.MeasuredWaistLocationYLabel.Location = New System.Drawing.Point(176, 64)
        Me.MeasuredWaistLocationYLabel.Name = "MeasuredWaistLocationYLabel"
        Me.MeasuredWaistLocationYLabel.Size = New System.Drawing.Size(48, 16)
        Me.MeasuredWaistLocationYLabel.TabIndex = 7
        Me.MeasuredWaistLocationYLabel.Text = "MeasuredWaistLocationYLabel"
        '
        'MeasuredWaistLocationXLabel
        '
        Me.MeasuredWaistLocationXLabel.Location = New System.Drawing.Point(128, 64)
        Me.MeasuredWaistLocationXLabel.Name = "MeasuredWaistLocationXLabel"
        Me.MeasuredWaistLocationXLabel.Size = New System.Drawing.Size(48, 16)
        Me.MeasuredWaistLocationXLabel.TabIndex = 6
        Me.MeasuredWaistLocationXLabel.Text = "MeasuredWaistLocationXLabel"
        '
        'MeasuredWaistLocationLabel
        '
        Me.MeasuredWaistLocationLabel.Location = New System.Drawing.Point(8, 64)
        Me.MeasuredWaistLocationLabel.Name = "MeasuredWaistLocationLabel"
        Me.MeasuredWaistLocationLabel.Size = New System.Drawing.Size(160, 16)
        Me.MeasuredWaistLocationLabel.TabIndex = 5
        Me.MeasuredWaistLocationLabel.Text = "Waist Location (mm)"
        '
        'MeasuredDivergenceYLabel
        '
        Me.MeasuredDivergenceYLabel.Location = New System.Drawing.Point(176, 48)
        Me.MeasuredDivergenceYLabel.Name = "MeasuredDivergenceYLabel"
        Me.MeasuredDivergenceYLabel.Size = New System.Drawing.Size(48, 16)
        Me.MeasuredDivergenceYLabel.TabIndex = 13
        Me.MeasuredDivergenceYLabel.Text = "MeasuredDivergenceXLabel"
        '
        'MeasuredDivergenceXLabel
        '
        Me.MeasuredDivergenceXLabel.Location = New System.Drawing.Point(128, 48)
        Me.MeasuredDivergenceXLabel.Name = "MeasuredDivergenceXLabel"
        Me.MeasuredDivergenceXLabel.Size = New System.Drawing.Size(48, 16)
        Me.MeasuredDivergenceXLabel.TabIndex = 12
        Me.MeasuredDivergenceXLabel.Text = "MeasuredDivergenceXLabel"
        '
        'MeasuredDivergenceLabel
        '
        Me.MeasuredDivergenceLabel.Location = New System.Drawing.Point(8, 48)
        Me.MeasuredDivergenceLabel.Name = "MeasuredDivergenceLabel"
        Me.MeasuredDivergenceLabel.Size = New System.Drawing.Size(160, 16)
        Me.MeasuredDivergenceLabel.TabIndex = 11
        Me.MeasuredDivergenceLabel.Text = "Divergence (mrad)"
        '
        'MeasuredRayleighYLabel
        '
        Me.MeasuredRayleighYLabel.Location = New System.Drawing.Point(176, 80)
        Me.MeasuredRayleighYLabel.Name = "MeasuredRayleighYLabel"
        Me.MeasuredRayleighYLabel.Size = New System.Drawing.Size(48, 16)
        Me.MeasuredRayleighYLabel.TabIndex = 16
        Me.MeasuredRayleighYLabel.Text = "MeasuredRayleighYLabel"
        '
        'MeasuredRayleighXLabel
        '
        Me.MeasuredRayleighXLabel.Location = New System.Drawing.Point(128, 80)
        Me.MeasuredRayleighXLabel.Name = "MeasuredRayleighXLabel"
        Me.MeasuredRayleighXLabel.Size = New System.Drawing.Size(48, 16)
        Me.MeasuredRayleighXLabel.TabIndex = 15
        Me.MeasuredRayleighXLabel.Text = "MeasuredRayleighXLabel"
        '
        'MeasuredWaistWidthXLabel
        '
        Me.MeasuredWaistWidthXLabel.Location = New System.Drawing.Point(128, 32)
        Me.MeasuredWaistWidthXLabel.Name = "MeasuredWaistWidthXLabel"
        Me.MeasuredWaistWidthXLabel.Size = New System.Drawing.Size(48, 16)
        Me.MeasuredWaistWidthXLabel.TabIndex = 1
        Me.MeasuredWaistWidthXLabel.Text = "MeasuredWaistWidthXLabel"
        '
        'MeasuredRayleighLabel
        '
        Me.MeasuredRayleighLabel.Location = New System.Drawing.Point(8, 80)
        Me.MeasuredRayleighLabel.Name = "MeasuredRayleighLabel"
        Me.MeasuredRayleighLabel.Size = New System.Drawing.Size(160, 16)
        Me.MeasuredRayleighLabel.TabIndex = 14
        Me.MeasuredRayleighLabel.Text = "Rayleigh Range (mm)"
        '
        'SetupGroupBox
        '
        Me.SetupGroupBox.Controls.Add(Me.LaserLocationDoubleTextBox)
        Me.SetupGroupBox.Controls.Add(Me.FocalLengthDoubleTextBox)
        Me.SetupGroupBox.Controls.Add(Me.WavelengthDoubleTextBox)
        Me.SetupGroupBox.Controls.Add(Me.LaserLocationLabel)
        Me.SetupGroupBox.Controls.Add(Me.FocalLengthLabel)
        Me.SetupGroupBox.Controls.Add(Me.WaveLengthLabel)
        Me.SetupGroupBox.Controls.Add(Me.StartButton)
        Me.SetupGroupBox.Location = New System.Drawing.Point(440, 256)
        Me.SetupGroupBox.Name = "SetupGroupBox"
        Me.SetupGroupBox.Size = New System.Drawing.Size(232, 112)
        Me.SetupGroupBox.TabIndex = 24
        Me.SetupGroupBox.TabStop = False
        Me.SetupGroupBox.Text = "Overall Parameters"
        '
        'LaserLocationDoubleTextBox
        '
        Me.LaserLocationDoubleTextBox.Location = New System.Drawing.Point(136, 54)
        Me.LaserLocationDoubleTextBox.Name = "LaserLocationDoubleTextBox"
        Me.LaserLocationDoubleTextBox.Size = New System.Drawing.Size(34, 20)
        Me.LaserLocationDoubleTextBox.TabIndex = 14
        Me.LaserLocationDoubleTextBox.Text = "0"
        Me.LaserLocationDoubleTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'FocalLengthDoubleTextBox
        '
        Me.FocalLengthDoubleTextBox.Location = New System.Drawing.Point(136, 34)
        Me.FocalLengthDoubleTextBox.Name = "FocalLengthDoubleTextBox"
        Me.FocalLengthDoubleTextBox.Size = New System.Drawing.Size(34, 20)
        Me.FocalLengthDoubleTextBox.TabIndex = 13
        Me.FocalLengthDoubleTextBox.Text = "1"
        Me.FocalLengthDoubleTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'WavelengthDoubleTextBox
        '
        Me.WavelengthDoubleTextBox.Location = New System.Drawing.Point(136, 14)
        Me.WavelengthDoubleTextBox.Name = "WavelengthDoubleTextBox"
        Me.WavelengthDoubleTextBox.Size = New System.Drawing.Size(34, 20)
        Me.WavelengthDoubleTextBox.TabIndex = 12
        Me.WavelengthDoubleTextBox.Text = "1"
        Me.WavelengthDoubleTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LaserLocationLabel
        '
        Me.LaserLocationLabel.Location = New System.Drawing.Point(8, 56)
        Me.LaserLocationLabel.Name = "LaserLocationLabel"
        Me.LaserLocationLabel.Size = New System.Drawing.Size(112, 16)
        Me.LaserLocationLabel.TabIndex = 2
        Me.LaserLocationLabel.Text = "Laser Location (mm)"
        '
        'FocalLengthLabel
        '
        Me.FocalLengthLabel.Location = New System.Drawing.Point(8, 36)
        Me.FocalLengthLabel.Name = "FocalLengthLabel"
        Me.FocalLengthLabel.Size = New System.Drawing.Size(104, 16)
        Me.FocalLengthLabel.TabIndex = 1
        Me.FocalLengthLabel.Text = "Focal Length (mm)"
        '
        'WaveLengthLabel
        '
        Me.WaveLengthLabel.Location = New System.Drawing.Point(8, 16)
        Me.WaveLengthLabel.Name = "WaveLengthLabel"
        Me.WaveLengthLabel.Size = New System.Drawing.Size(104, 16)
        Me.WaveLengthLabel.TabIndex = 0
        Me.WaveLengthLabel.Text = "Wavelength (nm)"
        '
        'StartButton
        '
        Me.StartButton.Location = New System.Drawing.Point(8, 80)
        Me.StartButton.Name = "StartButton"
        Me.StartButton.Size = New System.Drawing.Size(112, 24)
        Me.StartButton.TabIndex = 26
        Me.StartButton.Text = "Start Process"
        '
        'SaveButton
        '
        Me.SaveButton.Location = New System.Drawing.Point(488, 568)
        Me.SaveButton.Name = "SaveButton"
        Me.SaveButton.Size = New System.Drawing.Size(64, 24)
        Me.SaveButton.TabIndex = 27
        Me.SaveButton.Text = "Save"
        '
        'PrintButton
        '
        Me.PrintButton.Location = New System.Drawing.Point(560, 568)
        Me.PrintButton.Name = "PrintButton"
        Me.PrintButton.Size = New System.Drawing.Size(64, 24)
        Me.PrintButton.TabIndex = 25
        Me.PrintButton.Text = "Print"
        '
        'FilterCountIntegerTextBox
        '
        Me.FilterCountIntegerTextBox.Location = New System.Drawing.Point(136, 32)
        Me.FilterCountIntegerTextBox.Name = "FilterCountIntegerTextBox"
        Me.FilterCountIntegerTextBox.Size = New System.Drawing.Size(36, 20)
        Me.FilterCountIntegerTextBox.TabIndex = 12
        Me.FilterCountIntegerTextBox.Text = "0"
        Me.FilterCountIntegerTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ShowCurrentMeasurementCheckBox
        '
        Me.ShowCurrentMeasurementCheckBox.Checked = True
        Me.ShowCurrentMeasurementCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShowCurrentMeasurementCheckBox.Location = New System.Drawing.Point(8, 72)
        Me.ShowCurrentMeasurementCheckBox.Name = "ShowCurrentMeasurementCheckBox"
        Me.ShowCurrentMeasurementCheckBox.Size = New System.Drawing.Size(168, 16)
        Me.ShowCurrentMeasurementCheckBox.TabIndex = 13
        Me.ShowCurrentMeasurementCheckBox.Text = "Show Current Measurement"
        '
        'ZLocationDoubleTextBox
        '
        Me.ZLocationDoubleTextBox.Location = New System.Drawing.Point(136, 16)
        Me.ZLocationDoubleTextBox.Name = "ZLocationDoubleTextBox"
        Me.ZLocationDoubleTextBox.Size = New System.Drawing.Size(36, 20)
        Me.ZLocationDoubleTextBox.TabIndex = 11
        Me.ZLocationDoubleTextBox.Text = "0"
        Me.ZLocationDoubleTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'FilterCountLabel
        '
        Me.FilterCountLabel.Location = New System.Drawing.Point(8, 32)
        Me.FilterCountLabel.Name = "FilterCountLabel"
        Me.FilterCountLabel.Size = New System.Drawing.Size(104, 16)
        Me.FilterCountLabel.TabIndex = 1
        Me.FilterCountLabel.Text = "Number of filters"
        '
        'ZLocationLabel
        '
        Me.ZLocationLabel.Location = New System.Drawing.Point(8, 16)
        Me.ZLocationLabel.Name = "ZLocationLabel"
        Me.ZLocationLabel.Size = New System.Drawing.Size(128, 16)
        Me.ZLocationLabel.TabIndex = 0
        Me.ZLocationLabel.Text = "Camera Position (mm)"
        '
        'UndoButton
        '
        Me.UndoButton.Enabled = False
        Me.UndoButton.Location = New System.Drawing.Point(120, 144)
        Me.UndoButton.Name = "UndoButton"
        Me.UndoButton.Size = New System.Drawing.Size(48, 20)
        Me.UndoButton.TabIndex = 17
        Me.UndoButton.Text = "Undo"
        '
        'StoreButton
        '
        Me.StoreButton.Enabled = False
        Me.StoreButton.Location = New System.Drawing.Point(8, 144)
        Me.StoreButton.Name = "StoreButton"
        Me.StoreButton.Size = New System.Drawing.Size(48, 20)
        Me.StoreButton.TabIndex = 14
        Me.StoreButton.Text = "Store"
        '
        'SkipButton
        '
        Me.SkipButton.Enabled = False
        Me.SkipButton.Location = New System.Drawing.Point(64, 144)
        Me.SkipButton.Name = "SkipButton"
        Me.SkipButton.Size = New System.Drawing.Size(48, 20)
        Me.SkipButton.TabIndex = 16
        Me.SkipButton.Text = "Skip"
        '
        'CurrentMeasurementGroupBox
        '
        Me.CurrentMeasurementGroupBox.Controls.Add(Me.CurrentMeasHelpButton)
        Me.CurrentMeasurementGroupBox.Controls.Add(Me.Label1)
        Me.CurrentMeasurementGroupBox.Controls.Add(Me.Label2)
        Me.CurrentMeasurementGroupBox.Controls.Add(Me.CurrentStdDevYLabel)
        Me.CurrentMeasurementGroupBox.Controls.Add(Me.CurrentWidthYLabel)
        Me.CurrentMeasurementGroupBox.Controls.Add(Me.CurrentStdDevLabel)
        Me.CurrentMeasurementGroupBox.Controls.Add(Me.CurrentWidthLabel)
        Me.CurrentMeasurementGroupBox.Controls.Add(Me.CurrentCaptionZLabel)
        Me.CurrentMeasurementGroupBox.Controls.Add(Me.CurrentZLabel)
        Me.CurrentMeasurementGroupBox.Controls.Add(Me.CurrentStdDevXLabel)
        Me.CurrentMeasurementGroupBox.Controls.Add(Me.CurrentWidthXLabel)
        Me.CurrentMeasurementGroupBox.Controls.Add(Me.StoreButton)
        Me.CurrentMeasurementGroupBox.Controls.Add(Me.SkipButton)
        Me.CurrentMeasurementGroupBox.Controls.Add(Me.UndoButton)
        Me.CurrentMeasurementGroupBox.Controls.Add(Me.FilterCountIntegerTextBox)
        Me.CurrentMeasurementGroupBox.Controls.Add(Me.ZLocationDoubleTextBox)
        Me.CurrentMeasurementGroupBox.Controls.Add(Me.FilterCountLabel)
        Me.CurrentMeasurementGroupBox.Controls.Add(Me.ZLocationLabel)
        Me.CurrentMeasurementGroupBox.Controls.Add(Me.ShowCurrentMeasurementCheckBox)
        Me.CurrentMeasurementGroupBox.Location = New System.Drawing.Point(440, 368)
        Me.CurrentMeasurementGroupBox.Name = "CurrentMeasurementGroupBox"
        Me.CurrentMeasurementGroupBox.Size = New System.Drawing.Size(232, 176)
        Me.CurrentMeasurementGroupBox.TabIndex = 113
        Me.CurrentMeasurementGroupBox.TabStop = False
        Me.CurrentMeasurementGroupBox.Text = "Current Measurement"
        '
        'CurrentMeasHelpButton
        '
        Me.CurrentMeasHelpButton.Location = New System.Drawing.Point(176, 144)
        Me.CurrentMeasHelpButton.Name = "CurrentMeasHelpButton"
        Me.CurrentMeasHelpButton.Size = New System.Drawing.Size(48, 20)
        Me.CurrentMeasHelpButton.TabIndex = 121
        Me.CurrentMeasHelpButton.Text = "Help"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(168, 88)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 16)
        Me.Label1.TabIndex = 120
        Me.Label1.Text = "Y"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(128, 88)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 16)
        Me.Label2.TabIndex = 119
        Me.Label2.Text = "X"
        '
        'CurrentStdDevYLabel
        '
        Me.CurrentStdDevYLabel.Location = New System.Drawing.Point(168, 120)
        Me.CurrentStdDevYLabel.Name = "CurrentStdDevYLabel"
        Me.CurrentStdDevYLabel.Size = New System.Drawing.Size(40, 16)
        Me.CurrentStdDevYLabel.TabIndex = 118
        Me.CurrentStdDevYLabel.Text = "CurrentStdDevYLabel"
        '
        'CurrentWidthYLabel
        '
        Me.CurrentWidthYLabel.Location = New System.Drawing.Point(168, 104)
        Me.CurrentWidthYLabel.Name = "CurrentWidthYLabel"
        Me.CurrentWidthYLabel.Size = New System.Drawing.Size(40, 16)
        Me.CurrentWidthYLabel.TabIndex = 117
        Me.CurrentWidthYLabel.Text = "CurrentWidthYLabel"
        '
        'CurrentStdDevLabel
        '
        Me.CurrentStdDevLabel.Location = New System.Drawing.Point(8, 120)
        Me.CurrentStdDevLabel.Name = "CurrentStdDevLabel"
        Me.CurrentStdDevLabel.Size = New System.Drawing.Size(112, 16)
        Me.CurrentStdDevLabel.TabIndex = 116
        Me.CurrentStdDevLabel.Text = "Std Dev"
        '
        'CurrentWidthLabel
        '
        Me.CurrentWidthLabel.Location = New System.Drawing.Point(8, 104)
        Me.CurrentWidthLabel.Name = "CurrentWidthLabel"
        Me.CurrentWidthLabel.Size = New System.Drawing.Size(112, 16)
        Me.CurrentWidthLabel.TabIndex = 115
        Me.CurrentWidthLabel.Text = "Divergence Angle"
        '
        'CurrentCaptionZLabel
        '
        Me.CurrentCaptionZLabel.Location = New System.Drawing.Point(8, 56)
        Me.CurrentCaptionZLabel.Name = "CurrentCaptionZLabel"
        Me.CurrentCaptionZLabel.Size = New System.Drawing.Size(112, 16)
        Me.CurrentCaptionZLabel.TabIndex = 114
        Me.CurrentCaptionZLabel.Text = "Z-location (mm)"
        '
        'CurrentZLabel
        '
        Me.CurrentZLabel.Location = New System.Drawing.Point(136, 56)
        Me.CurrentZLabel.Name = "CurrentZLabel"
        Me.CurrentZLabel.Size = New System.Drawing.Size(48, 16)
        Me.CurrentZLabel.TabIndex = 113
        Me.CurrentZLabel.Text = "Current"
        '
        'CurrentStdDevXLabel
        '
        Me.CurrentStdDevXLabel.Location = New System.Drawing.Point(128, 120)
        Me.CurrentStdDevXLabel.Name = "CurrentStdDevXLabel"
        Me.CurrentStdDevXLabel.Size = New System.Drawing.Size(48, 16)
        Me.CurrentStdDevXLabel.TabIndex = 112
        Me.CurrentStdDevXLabel.Text = "CurrentStdDevXLabel"
        '
        'CurrentWidthXLabel
        '
        Me.CurrentWidthXLabel.Location = New System.Drawing.Point(128, 104)
        Me.CurrentWidthXLabel.Name = "CurrentWidthXLabel"
        Me.CurrentWidthXLabel.Size = New System.Drawing.Size(48, 16)
        Me.CurrentWidthXLabel.TabIndex = 111
        Me.CurrentWidthXLabel.Text = "CurrentWidthXLabel"
        '
        'DetailedLinkLabel
        '
        Me.DetailedLinkLabel.Location = New System.Drawing.Point(8, 584)
        Me.DetailedLinkLabel.Name = "DetailedLinkLabel"
        Me.DetailedLinkLabel.Size = New System.Drawing.Size(72, 16)
        Me.DetailedLinkLabel.TabIndex = 114
        Me.DetailedLinkLabel.TabStop = True
        Me.DetailedLinkLabel.Text = "More..."
        '
        'InstructionsRichTextBox
        '
        Me.InstructionsRichTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.InstructionsRichTextBox.Location = New System.Drawing.Point(0, 328)
        Me.InstructionsRichTextBox.Name = "InstructionsRichTextBox"
        Me.InstructionsRichTextBox.Size = New System.Drawing.Size(440, 256)
        Me.InstructionsRichTextBox.TabIndex = 115
        Me.InstructionsRichTextBox.Text = ""
        '
        'TheoryLinkLabel
        '
        Me.TheoryLinkLabel.Location = New System.Drawing.Point(156, 584)
        Me.TheoryLinkLabel.Name = "TheoryLinkLabel"
        Me.TheoryLinkLabel.Size = New System.Drawing.Size(120, 16)
        Me.TheoryLinkLabel.TabIndex = 116
        Me.TheoryLinkLabel.TabStop = True
        Me.TheoryLinkLabel.Text = "Theory of Operation"
        '
        'GlossaryLinkLabel
        '
        Me.GlossaryLinkLabel.Location = New System.Drawing.Point(352, 584)
        Me.GlossaryLinkLabel.Name = "GlossaryLinkLabel"
        Me.GlossaryLinkLabel.Size = New System.Drawing.Size(72, 16)
        Me.GlossaryLinkLabel.TabIndex = 117
        Me.GlossaryLinkLabel.TabStop = True
        Me.GlossaryLinkLabel.Text = "Glossary"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Red
        Me.Label3.Location = New System.Drawing.Point(0, 304)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(48, 14)
        Me.Label3.TabIndex = 118
        Me.Label3.Text = "X - Red"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Blue
        Me.Label4.Location = New System.Drawing.Point(384, 304)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(48, 14)
        Me.Label4.TabIndex = 119
        Me.Label4.Text = "Y - Blue"
        '
        'MSquare
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(674, 607)
        Me.Controls.Add(Me.DetailedLinkLabel)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.GlossaryLinkLabel)
        Me.Controls.Add(Me.TheoryLinkLabel)
        Me.Controls.Add(Me.InstructionsRichTextBox)
        Me.Controls.Add(Me.CurrentMeasurementGroupBox)
        Me.Controls.Add(Me.SaveButton)
        Me.Controls.Add(Me.PrintButton)
        Me.Controls.Add(Me.SetupGroupBox)
        Me.Controls.Add(Me.MSquareResultsGroupBox)
        Me.Controls.Add(Me.AxCWGraph1)
        Me.Controls.Add(Me.MeasuredResultsGroupBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "MSquare"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "MSquare"
        CType(Me.AxCWGraph1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MSquareResultsGroupBox.ResumeLayout(False)
        Me.MeasuredResultsGroupBox.ResumeLayout(False)
        Me.SetupGroupBox.ResumeLayout(False)
        Me.CurrentMeasurementGroupBox.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
