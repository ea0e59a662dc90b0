Partial Class CWAX3DGraphTabPage
	Inherits System.Windows.Forms.TabPage

	'UserControl overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	Private components As System.ComponentModel.IContainer

	Friend WithEvents WireDensityComboBox As System.Windows.Forms.ComboBox
	Friend WithEvents LineWidthLabel As System.Windows.Forms.Label
	Friend WithEvents PrintButton As System.Windows.Forms.Button
	Friend WithEvents SaveButton As System.Windows.Forms.Button
	Friend WithEvents FreezeButton As System.Windows.Forms.Button
	Friend WithEvents DelayLabel As System.Windows.Forms.LinkLabel
	Friend WithEvents UpdateBehaviorLabel As System.Windows.Forms.LinkLabel
	Friend WithEvents SpatialFilteringLabel As System.Windows.Forms.LinkLabel
	Friend WithEvents FrameAveragingLabel As System.Windows.Forms.LinkLabel
	Friend WithEvents RegionOfInterestLabel As System.Windows.Forms.LinkLabel
	Friend WithEvents ApertureLabel As System.Windows.Forms.LinkLabel
	Friend WithEvents CursorsLabel As System.Windows.Forms.LinkLabel
	Friend WithEvents DelayCaptionLabel As System.Windows.Forms.Label
	Friend WithEvents UpdateBehaviorCaptionLabel As System.Windows.Forms.Label
	Friend WithEvents SpatialFilteringCaptionLabel As System.Windows.Forms.Label
	Friend WithEvents FrameAveragingCaptionLabel As System.Windows.Forms.Label
	Friend WithEvents RegionOfInterestCaptionLabel As System.Windows.Forms.Label
	Friend WithEvents ApertureCaptionLabel As System.Windows.Forms.Label
	Friend WithEvents CursorsCaptionLabel As System.Windows.Forms.Label
	Friend WithEvents ProjectionsLabel As System.Windows.Forms.LinkLabel
	Friend WithEvents ProjectionsCaptionLabel As System.Windows.Forms.Label
	Friend WithEvents PlotStyleLabel As System.Windows.Forms.LinkLabel
	Friend WithEvents PlotStyleCaptionLabel As System.Windows.Forms.Label
	Friend WithEvents ColorMapLabel As System.Windows.Forms.LinkLabel
	Friend WithEvents ColorMapCaptionLabel As System.Windows.Forms.Label
	Friend WithEvents GridPlaneColorLabel As System.Windows.Forms.Label
	Friend WithEvents PlotAreaColorLabel As System.Windows.Forms.Label
	Friend WithEvents GridPlaneColorCaptionLabel As System.Windows.Forms.Label
	Friend WithEvents PlotAreaColorCaptionLabel As System.Windows.Forms.Label
	Friend WithEvents PerspectiveLabel As System.Windows.Forms.LinkLabel
	Friend WithEvents PerspectiveCaptionLabel As System.Windows.Forms.Label
	Friend WithEvents ViewGroupBox As System.Windows.Forms.GroupBox
	Friend WithEvents LatitudeIntegerTextBox As CALVATRA.IntegerTextBox
	Friend WithEvents LatitudeCaptionLabel As System.Windows.Forms.Label
	Friend WithEvents DegLabel1 As System.Windows.Forms.Label
	Friend WithEvents DegLabel2 As System.Windows.Forms.Label
	Friend WithEvents LongitudeCaptionLabel As System.Windows.Forms.Label
	Friend WithEvents DistanceDoubleTextBox As CALVATRA.DoubleTextBox
	Friend WithEvents DistanceCaptionLabel As System.Windows.Forms.Label
	Friend WithEvents DistanceAutoCheckBox As System.Windows.Forms.CheckBox
	Friend WithEvents LongitudeIntegerTextBox As CALVATRA.IntegerTextBox
	Friend WithEvents CenterGroupBox As System.Windows.Forms.GroupBox
	Friend WithEvents CenterZCaptionLabel As System.Windows.Forms.Label
	Friend WithEvents CenterZDoubleTextBox As CALVATRA.DoubleTextBox
	Friend WithEvents CenterYCaptionLabel As System.Windows.Forms.Label
	Friend WithEvents CenterXCaptionLabel As System.Windows.Forms.Label
	Friend WithEvents CenterYDoubleTextBox As CALVATRA.DoubleTextBox
	Friend WithEvents CenterXDoubleTextBox As CALVATRA.DoubleTextBox
	Friend WithEvents WireDensityGroupBox As System.Windows.Forms.GroupBox
	Friend WithEvents WireDensityMethodLabel As System.Windows.Forms.LinkLabel
	Friend WithEvents WireDensityMethodCaptionLabel As System.Windows.Forms.Label
	Friend WithEvents PlotStyleContextMenu As System.Windows.Forms.ContextMenu
	Friend WithEvents ProjectionsContextMenu As System.Windows.Forms.ContextMenu
	Friend WithEvents ColorMapContextMenu As System.Windows.Forms.ContextMenu
	Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
	Friend WithEvents DefaultButton As System.Windows.Forms.Button
	Friend WithEvents methodContextMenu As System.Windows.Forms.ContextMenu
	Friend WithEvents MenuDecimation As System.Windows.Forms.MenuItem
	Friend WithEvents MenuInterpolation As System.Windows.Forms.MenuItem
	Friend WithEvents GridsAxesLabel As System.Windows.Forms.LinkLabel
	Friend WithEvents GridsAxesCaptionLabel As System.Windows.Forms.Label
	Friend WithEvents LineWidthCaptionLabel As System.Windows.Forms.Label
	Friend WithEvents FastDrawLabel As System.Windows.Forms.LinkLabel
	Friend WithEvents FastDrawCaptionLabel As System.Windows.Forms.Label
	Friend WithEvents HelpLinkLabel As System.Windows.Forms.LinkLabel
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.WireDensityComboBox = New System.Windows.Forms.ComboBox()
        Me.GridsAxesLabel = New System.Windows.Forms.LinkLabel()
        Me.GridsAxesCaptionLabel = New System.Windows.Forms.Label()
        Me.LineWidthLabel = New System.Windows.Forms.Label()
        Me.LineWidthCaptionLabel = New System.Windows.Forms.Label()
        Me.PrintButton = New System.Windows.Forms.Button()
        Me.SaveButton = New System.Windows.Forms.Button()
        Me.FreezeButton = New System.Windows.Forms.Button()
        Me.DelayLabel = New System.Windows.Forms.LinkLabel()
        Me.UpdateBehaviorLabel = New System.Windows.Forms.LinkLabel()
        Me.SpatialFilteringLabel = New System.Windows.Forms.LinkLabel()
        Me.FrameAveragingLabel = New System.Windows.Forms.LinkLabel()
        Me.FastDrawLabel = New System.Windows.Forms.LinkLabel()
        Me.RegionOfInterestLabel = New System.Windows.Forms.LinkLabel()
        Me.ApertureLabel = New System.Windows.Forms.LinkLabel()
        Me.CursorsLabel = New System.Windows.Forms.LinkLabel()
        Me.DelayCaptionLabel = New System.Windows.Forms.Label()
        Me.UpdateBehaviorCaptionLabel = New System.Windows.Forms.Label()
        Me.SpatialFilteringCaptionLabel = New System.Windows.Forms.Label()
        Me.FrameAveragingCaptionLabel = New System.Windows.Forms.Label()
        Me.FastDrawCaptionLabel = New System.Windows.Forms.Label()
        Me.RegionOfInterestCaptionLabel = New System.Windows.Forms.Label()
        Me.ApertureCaptionLabel = New System.Windows.Forms.Label()
        Me.CursorsCaptionLabel = New System.Windows.Forms.Label()
        Me.ProjectionsLabel = New System.Windows.Forms.LinkLabel()
        Me.ProjectionsCaptionLabel = New System.Windows.Forms.Label()
        Me.PlotStyleLabel = New System.Windows.Forms.LinkLabel()
        Me.PlotStyleCaptionLabel = New System.Windows.Forms.Label()
        Me.ColorMapLabel = New System.Windows.Forms.LinkLabel()
        Me.ColorMapCaptionLabel = New System.Windows.Forms.Label()
        Me.GridPlaneColorLabel = New System.Windows.Forms.Label()
        Me.PlotAreaColorLabel = New System.Windows.Forms.Label()
        Me.GridPlaneColorCaptionLabel = New System.Windows.Forms.Label()
        Me.PlotAreaColorCaptionLabel = New System.Windows.Forms.Label()
        Me.PerspectiveLabel = New System.Windows.Forms.LinkLabel()
        Me.PerspectiveCaptionLabel = New System.Windows.Forms.Label()
        Me.ViewGroupBox = New System.Windows.Forms.GroupBox()
        Me.DistanceAutoCheckBox = New System.Windows.Forms.CheckBox()
        Me.DistanceCaptionLabel = New System.Windows.Forms.Label()
        Me.DistanceDoubleTextBox = New CALVATRA.DoubleTextBox()
        Me.DegLabel2 = New System.Windows.Forms.Label()
        Me.LongitudeCaptionLabel = New System.Windows.Forms.Label()
        Me.LongitudeIntegerTextBox = New CALVATRA.IntegerTextBox()
        Me.DegLabel1 = New System.Windows.Forms.Label()
        Me.LatitudeCaptionLabel = New System.Windows.Forms.Label()
        Me.LatitudeIntegerTextBox = New CALVATRA.IntegerTextBox()
        Me.CenterGroupBox = New System.Windows.Forms.GroupBox()
        Me.CenterXDoubleTextBox = New CALVATRA.DoubleTextBox()
        Me.CenterYDoubleTextBox = New CALVATRA.DoubleTextBox()
        Me.CenterZCaptionLabel = New System.Windows.Forms.Label()
        Me.CenterZDoubleTextBox = New CALVATRA.DoubleTextBox()
        Me.CenterYCaptionLabel = New System.Windows.Forms.Label()
        Me.CenterXCaptionLabel = New System.Windows.Forms.Label()
        Me.WireDensityGroupBox = New System.Windows.Forms.GroupBox()
        Me.WireDensityMethodLabel = New System.Windows.Forms.LinkLabel()
        Me.WireDensityMethodCaptionLabel = New System.Windows.Forms.Label()
        Me.PlotStyleContextMenu = New System.Windows.Forms.ContextMenu()
        Me.ProjectionsContextMenu = New System.Windows.Forms.ContextMenu()
        Me.ColorMapContextMenu = New System.Windows.Forms.ContextMenu()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.DefaultButton = New System.Windows.Forms.Button()
        Me.methodContextMenu = New System.Windows.Forms.ContextMenu()
        Me.MenuDecimation = New System.Windows.Forms.MenuItem()
        Me.MenuInterpolation = New System.Windows.Forms.MenuItem()
        Me.HelpLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.ViewGroupBox.SuspendLayout()
        Me.CenterGroupBox.SuspendLayout()
        Me.WireDensityGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'WireDensityComboBox
        '
        Me.WireDensityComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.WireDensityComboBox.Location = New System.Drawing.Point(8, 14)
        Me.WireDensityComboBox.Name = "WireDensityComboBox"
        Me.WireDensityComboBox.Size = New System.Drawing.Size(88, 21)
        Me.WireDensityComboBox.TabIndex = 0
        '
        'GridsAxesLabel
        '
        Me.GridsAxesLabel.ActiveLinkColor = System.Drawing.Color.Blue
        Me.GridsAxesLabel.Location = New System.Drawing.Point(210, 126)
        Me.GridsAxesLabel.Name = "GridsAxesLabel"
        Me.GridsAxesLabel.Size = New System.Drawing.Size(61, 14)
        Me.GridsAxesLabel.TabIndex = 84
        Me.GridsAxesLabel.TabStop = True
        Me.GridsAxesLabel.Text = "Off"
        '
        'GridsAxesCaptionLabel
        '
        Me.GridsAxesCaptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.GridsAxesCaptionLabel.Location = New System.Drawing.Point(140, 126)
        Me.GridsAxesCaptionLabel.Name = "GridsAxesCaptionLabel"
        Me.GridsAxesCaptionLabel.Size = New System.Drawing.Size(77, 14)
        Me.GridsAxesCaptionLabel.TabIndex = 83
        Me.GridsAxesCaptionLabel.Text = "Grids && Axes -"
        '
        'LineWidthLabel
        '
        Me.LineWidthLabel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LineWidthLabel.ForeColor = System.Drawing.Color.Blue
        Me.LineWidthLabel.Location = New System.Drawing.Point(200, 140)
        Me.LineWidthLabel.Name = "LineWidthLabel"
        Me.LineWidthLabel.Size = New System.Drawing.Size(71, 14)
        Me.LineWidthLabel.TabIndex = 82
        Me.LineWidthLabel.Text = "0"
        '
        'LineWidthCaptionLabel
        '
        Me.LineWidthCaptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LineWidthCaptionLabel.Location = New System.Drawing.Point(140, 140)
        Me.LineWidthCaptionLabel.Name = "LineWidthCaptionLabel"
        Me.LineWidthCaptionLabel.Size = New System.Drawing.Size(64, 14)
        Me.LineWidthCaptionLabel.TabIndex = 81
        Me.LineWidthCaptionLabel.Text = "Line Width -"
        '
        'PrintButton
        '
        Me.PrintButton.Location = New System.Drawing.Point(140, 244)
        Me.PrintButton.Name = "PrintButton"
        Me.PrintButton.Size = New System.Drawing.Size(58, 20)
        Me.PrintButton.TabIndex = 80
        Me.PrintButton.Text = "Print"
        '
        'SaveButton
        '
        Me.SaveButton.Location = New System.Drawing.Point(74, 244)
        Me.SaveButton.Name = "SaveButton"
        Me.SaveButton.Size = New System.Drawing.Size(58, 20)
        Me.SaveButton.TabIndex = 79
        Me.SaveButton.Text = "Save"
        '
        'FreezeButton
        '
        Me.FreezeButton.Location = New System.Drawing.Point(8, 244)
        Me.FreezeButton.Name = "FreezeButton"
        Me.FreezeButton.Size = New System.Drawing.Size(58, 20)
        Me.FreezeButton.TabIndex = 78
        Me.FreezeButton.Text = "Freeze"
        '
        'DelayLabel
        '
        Me.DelayLabel.ActiveLinkColor = System.Drawing.Color.Blue
        Me.DelayLabel.Location = New System.Drawing.Point(176, 210)
        Me.DelayLabel.Name = "DelayLabel"
        Me.DelayLabel.Size = New System.Drawing.Size(40, 14)
        Me.DelayLabel.TabIndex = 77
        Me.DelayLabel.TabStop = True
        Me.DelayLabel.Text = "None"
        '
        'UpdateBehaviorLabel
        '
        Me.UpdateBehaviorLabel.ActiveLinkColor = System.Drawing.Color.Blue
        Me.UpdateBehaviorLabel.Location = New System.Drawing.Point(228, 196)
        Me.UpdateBehaviorLabel.Name = "UpdateBehaviorLabel"
        Me.UpdateBehaviorLabel.Size = New System.Drawing.Size(43, 14)
        Me.UpdateBehaviorLabel.TabIndex = 76
        Me.UpdateBehaviorLabel.TabStop = True
        Me.UpdateBehaviorLabel.Text = "Default"
        '
        'SpatialFilteringLabel
        '
        Me.SpatialFilteringLabel.ActiveLinkColor = System.Drawing.Color.Blue
        Me.SpatialFilteringLabel.Location = New System.Drawing.Point(221, 182)
        Me.SpatialFilteringLabel.Name = "SpatialFilteringLabel"
        Me.SpatialFilteringLabel.Size = New System.Drawing.Size(50, 14)
        Me.SpatialFilteringLabel.TabIndex = 75
        Me.SpatialFilteringLabel.TabStop = True
        Me.SpatialFilteringLabel.Text = "None"
        '
        'FrameAveragingLabel
        '
        Me.FrameAveragingLabel.ActiveLinkColor = System.Drawing.Color.Blue
        Me.FrameAveragingLabel.Location = New System.Drawing.Point(229, 168)
        Me.FrameAveragingLabel.Name = "FrameAveragingLabel"
        Me.FrameAveragingLabel.Size = New System.Drawing.Size(42, 14)
        Me.FrameAveragingLabel.TabIndex = 74
        Me.FrameAveragingLabel.TabStop = True
        Me.FrameAveragingLabel.Text = "None"
        '
        'FastDrawLabel
        '
        Me.FastDrawLabel.ActiveLinkColor = System.Drawing.Color.Blue
        Me.FastDrawLabel.Location = New System.Drawing.Point(197, 154)
        Me.FastDrawLabel.Name = "FastDrawLabel"
        Me.FastDrawLabel.Size = New System.Drawing.Size(74, 14)
        Me.FastDrawLabel.TabIndex = 73
        Me.FastDrawLabel.TabStop = True
        Me.FastDrawLabel.Text = "On"
        '
        'RegionOfInterestLabel
        '
        Me.RegionOfInterestLabel.ActiveLinkColor = System.Drawing.Color.Blue
        Me.RegionOfInterestLabel.Location = New System.Drawing.Point(101, 210)
        Me.RegionOfInterestLabel.Name = "RegionOfInterestLabel"
        Me.RegionOfInterestLabel.Size = New System.Drawing.Size(38, 14)
        Me.RegionOfInterestLabel.TabIndex = 72
        Me.RegionOfInterestLabel.TabStop = True
        Me.RegionOfInterestLabel.Text = "None"
        '
        'ApertureLabel
        '
        Me.ApertureLabel.ActiveLinkColor = System.Drawing.Color.Blue
        Me.ApertureLabel.Location = New System.Drawing.Point(57, 196)
        Me.ApertureLabel.Name = "ApertureLabel"
        Me.ApertureLabel.Size = New System.Drawing.Size(78, 14)
        Me.ApertureLabel.TabIndex = 71
        Me.ApertureLabel.TabStop = True
        Me.ApertureLabel.Text = "None"
        '
        'CursorsLabel
        '
        Me.CursorsLabel.ActiveLinkColor = System.Drawing.Color.Blue
        Me.CursorsLabel.Location = New System.Drawing.Point(52, 182)
        Me.CursorsLabel.Name = "CursorsLabel"
        Me.CursorsLabel.Size = New System.Drawing.Size(87, 14)
        Me.CursorsLabel.TabIndex = 70
        Me.CursorsLabel.TabStop = True
        Me.CursorsLabel.Text = "None"
        '
        'DelayCaptionLabel
        '
        Me.DelayCaptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.DelayCaptionLabel.Location = New System.Drawing.Point(140, 210)
        Me.DelayCaptionLabel.Name = "DelayCaptionLabel"
        Me.DelayCaptionLabel.Size = New System.Drawing.Size(40, 14)
        Me.DelayCaptionLabel.TabIndex = 69
        Me.DelayCaptionLabel.Text = "Delay -"
        '
        'UpdateBehaviorCaptionLabel
        '
        Me.UpdateBehaviorCaptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.UpdateBehaviorCaptionLabel.Location = New System.Drawing.Point(140, 196)
        Me.UpdateBehaviorCaptionLabel.Name = "UpdateBehaviorCaptionLabel"
        Me.UpdateBehaviorCaptionLabel.Size = New System.Drawing.Size(95, 14)
        Me.UpdateBehaviorCaptionLabel.TabIndex = 68
        Me.UpdateBehaviorCaptionLabel.Text = "Update Behavior -"
        '
        'SpatialFilteringCaptionLabel
        '
        Me.SpatialFilteringCaptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.SpatialFilteringCaptionLabel.Location = New System.Drawing.Point(140, 182)
        Me.SpatialFilteringCaptionLabel.Name = "SpatialFilteringCaptionLabel"
        Me.SpatialFilteringCaptionLabel.Size = New System.Drawing.Size(89, 14)
        Me.SpatialFilteringCaptionLabel.TabIndex = 67
        Me.SpatialFilteringCaptionLabel.Text = "Spatial Filtering -"
        '
        'FrameAveragingCaptionLabel
        '
        Me.FrameAveragingCaptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.FrameAveragingCaptionLabel.Location = New System.Drawing.Point(140, 168)
        Me.FrameAveragingCaptionLabel.Name = "FrameAveragingCaptionLabel"
        Me.FrameAveragingCaptionLabel.Size = New System.Drawing.Size(98, 14)
        Me.FrameAveragingCaptionLabel.TabIndex = 66
        Me.FrameAveragingCaptionLabel.Text = "Frame Averaging -"
        '
        'FastDrawCaptionLabel
        '
        Me.FastDrawCaptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.FastDrawCaptionLabel.Location = New System.Drawing.Point(140, 154)
        Me.FastDrawCaptionLabel.Name = "FastDrawCaptionLabel"
        Me.FastDrawCaptionLabel.Size = New System.Drawing.Size(62, 14)
        Me.FastDrawCaptionLabel.TabIndex = 65
        Me.FastDrawCaptionLabel.Text = "Fast Draw -"
        '
        'RegionOfInterestCaptionLabel
        '
        Me.RegionOfInterestCaptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.RegionOfInterestCaptionLabel.Location = New System.Drawing.Point(8, 210)
        Me.RegionOfInterestCaptionLabel.Name = "RegionOfInterestCaptionLabel"
        Me.RegionOfInterestCaptionLabel.Size = New System.Drawing.Size(100, 14)
        Me.RegionOfInterestCaptionLabel.TabIndex = 64
        Me.RegionOfInterestCaptionLabel.Text = "Region of Interest -"
        '
        'ApertureCaptionLabel
        '
        Me.ApertureCaptionLabel.Location = New System.Drawing.Point(8, 196)
        Me.ApertureCaptionLabel.Name = "ApertureCaptionLabel"
        Me.ApertureCaptionLabel.Size = New System.Drawing.Size(60, 14)
        Me.ApertureCaptionLabel.TabIndex = 63
        Me.ApertureCaptionLabel.Text = "Aperture -"
        '
        'CursorsCaptionLabel
        '
        Me.CursorsCaptionLabel.Location = New System.Drawing.Point(8, 182)
        Me.CursorsCaptionLabel.Name = "CursorsCaptionLabel"
        Me.CursorsCaptionLabel.Size = New System.Drawing.Size(51, 14)
        Me.CursorsCaptionLabel.TabIndex = 62
        Me.CursorsCaptionLabel.Text = "Cursors -"
        '
        'ProjectionsLabel
        '
        Me.ProjectionsLabel.ActiveLinkColor = System.Drawing.Color.Blue
        Me.ProjectionsLabel.Location = New System.Drawing.Point(202, 112)
        Me.ProjectionsLabel.Name = "ProjectionsLabel"
        Me.ProjectionsLabel.Size = New System.Drawing.Size(69, 14)
        Me.ProjectionsLabel.TabIndex = 86
        Me.ProjectionsLabel.TabStop = True
        Me.ProjectionsLabel.Text = "None"
        '
        'ProjectionsCaptionLabel
        '
        Me.ProjectionsCaptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.ProjectionsCaptionLabel.Location = New System.Drawing.Point(140, 112)
        Me.ProjectionsCaptionLabel.Name = "ProjectionsCaptionLabel"
        Me.ProjectionsCaptionLabel.Size = New System.Drawing.Size(67, 14)
        Me.ProjectionsCaptionLabel.TabIndex = 85
        Me.ProjectionsCaptionLabel.Text = "Projections -"
        '
        'PlotStyleLabel
        '
        Me.PlotStyleLabel.ActiveLinkColor = System.Drawing.Color.Blue
        Me.PlotStyleLabel.Location = New System.Drawing.Point(193, 84)
        Me.PlotStyleLabel.Name = "PlotStyleLabel"
        Me.PlotStyleLabel.Size = New System.Drawing.Size(78, 14)
        Me.PlotStyleLabel.TabIndex = 94
        Me.PlotStyleLabel.TabStop = True
        Me.PlotStyleLabel.Text = "Line"
        '
        'PlotStyleCaptionLabel
        '
        Me.PlotStyleCaptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.PlotStyleCaptionLabel.Location = New System.Drawing.Point(140, 84)
        Me.PlotStyleCaptionLabel.Name = "PlotStyleCaptionLabel"
        Me.PlotStyleCaptionLabel.Size = New System.Drawing.Size(59, 14)
        Me.PlotStyleCaptionLabel.TabIndex = 93
        Me.PlotStyleCaptionLabel.Text = "Plot Style -"
        '
        'ColorMapLabel
        '
        Me.ColorMapLabel.ActiveLinkColor = System.Drawing.Color.Blue
        Me.ColorMapLabel.Location = New System.Drawing.Point(66, 140)
        Me.ColorMapLabel.Name = "ColorMapLabel"
        Me.ColorMapLabel.Size = New System.Drawing.Size(73, 14)
        Me.ColorMapLabel.TabIndex = 92
        Me.ColorMapLabel.TabStop = True
        Me.ColorMapLabel.Text = "Rainbow 1"
        '
        'ColorMapCaptionLabel
        '
        Me.ColorMapCaptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.ColorMapCaptionLabel.Location = New System.Drawing.Point(8, 140)
        Me.ColorMapCaptionLabel.Name = "ColorMapCaptionLabel"
        Me.ColorMapCaptionLabel.Size = New System.Drawing.Size(63, 14)
        Me.ColorMapCaptionLabel.TabIndex = 91
        Me.ColorMapCaptionLabel.Text = "Color Map -"
        '
        'GridPlaneColorLabel
        '
        Me.GridPlaneColorLabel.BackColor = System.Drawing.Color.Silver
        Me.GridPlaneColorLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.GridPlaneColorLabel.ForeColor = System.Drawing.Color.Black
        Me.GridPlaneColorLabel.Location = New System.Drawing.Point(100, 168)
        Me.GridPlaneColorLabel.Name = "GridPlaneColorLabel"
        Me.GridPlaneColorLabel.Size = New System.Drawing.Size(20, 12)
        Me.GridPlaneColorLabel.TabIndex = 90
        '
        'PlotAreaColorLabel
        '
        Me.PlotAreaColorLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.PlotAreaColorLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PlotAreaColorLabel.ForeColor = System.Drawing.Color.Black
        Me.PlotAreaColorLabel.Location = New System.Drawing.Point(100, 154)
        Me.PlotAreaColorLabel.Name = "PlotAreaColorLabel"
        Me.PlotAreaColorLabel.Size = New System.Drawing.Size(20, 12)
        Me.PlotAreaColorLabel.TabIndex = 89
        '
        'GridPlaneColorCaptionLabel
        '
        Me.GridPlaneColorCaptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.GridPlaneColorCaptionLabel.Location = New System.Drawing.Point(8, 168)
        Me.GridPlaneColorCaptionLabel.Name = "GridPlaneColorCaptionLabel"
        Me.GridPlaneColorCaptionLabel.Size = New System.Drawing.Size(95, 14)
        Me.GridPlaneColorCaptionLabel.TabIndex = 88
        Me.GridPlaneColorCaptionLabel.Text = "Grid Plane Color"
        '
        'PlotAreaColorCaptionLabel
        '
        Me.PlotAreaColorCaptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.PlotAreaColorCaptionLabel.Location = New System.Drawing.Point(8, 154)
        Me.PlotAreaColorCaptionLabel.Name = "PlotAreaColorCaptionLabel"
        Me.PlotAreaColorCaptionLabel.Size = New System.Drawing.Size(88, 14)
        Me.PlotAreaColorCaptionLabel.TabIndex = 87
        Me.PlotAreaColorCaptionLabel.Text = "Plot Area Color"
        '
        'PerspectiveLabel
        '
        Me.PerspectiveLabel.ActiveLinkColor = System.Drawing.Color.Blue
        Me.PerspectiveLabel.Location = New System.Drawing.Point(205, 98)
        Me.PerspectiveLabel.Name = "PerspectiveLabel"
        Me.PerspectiveLabel.Size = New System.Drawing.Size(66, 14)
        Me.PerspectiveLabel.TabIndex = 96
        Me.PerspectiveLabel.TabStop = True
        Me.PerspectiveLabel.Text = "Off"
        '
        'PerspectiveCaptionLabel
        '
        Me.PerspectiveCaptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.PerspectiveCaptionLabel.Location = New System.Drawing.Point(140, 98)
        Me.PerspectiveCaptionLabel.Name = "PerspectiveCaptionLabel"
        Me.PerspectiveCaptionLabel.Size = New System.Drawing.Size(70, 14)
        Me.PerspectiveCaptionLabel.TabIndex = 95
        Me.PerspectiveCaptionLabel.Text = "Perspective -"
        '
        'ViewGroupBox
        '
        Me.ViewGroupBox.Controls.Add(Me.DistanceAutoCheckBox)
        Me.ViewGroupBox.Controls.Add(Me.DistanceCaptionLabel)
        Me.ViewGroupBox.Controls.Add(Me.DistanceDoubleTextBox)
        Me.ViewGroupBox.Controls.Add(Me.DegLabel2)
        Me.ViewGroupBox.Controls.Add(Me.LongitudeCaptionLabel)
        Me.ViewGroupBox.Controls.Add(Me.LongitudeIntegerTextBox)
        Me.ViewGroupBox.Controls.Add(Me.DegLabel1)
        Me.ViewGroupBox.Controls.Add(Me.LatitudeCaptionLabel)
        Me.ViewGroupBox.Controls.Add(Me.LatitudeIntegerTextBox)
        Me.ViewGroupBox.Location = New System.Drawing.Point(8, 56)
        Me.ViewGroupBox.Name = "ViewGroupBox"
        Me.ViewGroupBox.Size = New System.Drawing.Size(123, 82)
        Me.ViewGroupBox.TabIndex = 97
        Me.ViewGroupBox.TabStop = False
        Me.ViewGroupBox.Text = "View"
        '
        'DistanceAutoCheckBox
        '
        Me.DistanceAutoCheckBox.CheckAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.DistanceAutoCheckBox.Checked = True
        Me.DistanceAutoCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DistanceAutoCheckBox.Location = New System.Drawing.Point(90, 52)
        Me.DistanceAutoCheckBox.Name = "DistanceAutoCheckBox"
        Me.DistanceAutoCheckBox.Size = New System.Drawing.Size(31, 26)
        Me.DistanceAutoCheckBox.TabIndex = 9
        Me.DistanceAutoCheckBox.Text = "Auto"
        Me.DistanceAutoCheckBox.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DistanceCaptionLabel
        '
        Me.DistanceCaptionLabel.Location = New System.Drawing.Point(8, 59)
        Me.DistanceCaptionLabel.Name = "DistanceCaptionLabel"
        Me.DistanceCaptionLabel.Size = New System.Drawing.Size(48, 14)
        Me.DistanceCaptionLabel.TabIndex = 8
        Me.DistanceCaptionLabel.Text = "Distance"
        '
        'DistanceDoubleTextBox
        '
        Me.DistanceDoubleTextBox.Location = New System.Drawing.Point(61, 56)
        Me.DistanceDoubleTextBox.Name = "DistanceDoubleTextBox"
        Me.DistanceDoubleTextBox.Size = New System.Drawing.Size(34, 20)
        Me.DistanceDoubleTextBox.TabIndex = 7
        Me.DistanceDoubleTextBox.Text = "1.1"
        '
        'DegLabel2
        '
        Me.DegLabel2.Location = New System.Drawing.Point(92, 37)
        Me.DegLabel2.Name = "DegLabel2"
        Me.DegLabel2.Size = New System.Drawing.Size(23, 14)
        Me.DegLabel2.TabIndex = 6
        Me.DegLabel2.Text = "deg"
        '
        'LongitudeCaptionLabel
        '
        Me.LongitudeCaptionLabel.Location = New System.Drawing.Point(8, 37)
        Me.LongitudeCaptionLabel.Name = "LongitudeCaptionLabel"
        Me.LongitudeCaptionLabel.Size = New System.Drawing.Size(54, 14)
        Me.LongitudeCaptionLabel.TabIndex = 5
        Me.LongitudeCaptionLabel.Text = "Longitude"
        '
        'LongitudeIntegerTextBox
        '
        Me.LongitudeIntegerTextBox.Location = New System.Drawing.Point(61, 34)
        Me.LongitudeIntegerTextBox.Name = "LongitudeIntegerTextBox"
        Me.LongitudeIntegerTextBox.Size = New System.Drawing.Size(30, 20)
        Me.LongitudeIntegerTextBox.TabIndex = 4
        Me.LongitudeIntegerTextBox.Text = "45"
        Me.LongitudeIntegerTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DegLabel1
        '
        Me.DegLabel1.Location = New System.Drawing.Point(92, 15)
        Me.DegLabel1.Name = "DegLabel1"
        Me.DegLabel1.Size = New System.Drawing.Size(23, 14)
        Me.DegLabel1.TabIndex = 3
        Me.DegLabel1.Text = "deg"
        '
        'LatitudeCaptionLabel
        '
        Me.LatitudeCaptionLabel.Location = New System.Drawing.Point(8, 15)
        Me.LatitudeCaptionLabel.Name = "LatitudeCaptionLabel"
        Me.LatitudeCaptionLabel.Size = New System.Drawing.Size(45, 14)
        Me.LatitudeCaptionLabel.TabIndex = 2
        Me.LatitudeCaptionLabel.Text = "Latitude"
        '
        'LatitudeIntegerTextBox
        '
        Me.LatitudeIntegerTextBox.Location = New System.Drawing.Point(61, 12)
        Me.LatitudeIntegerTextBox.Name = "LatitudeIntegerTextBox"
        Me.LatitudeIntegerTextBox.Size = New System.Drawing.Size(30, 20)
        Me.LatitudeIntegerTextBox.TabIndex = 1
        Me.LatitudeIntegerTextBox.Text = "45"
        Me.LatitudeIntegerTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CenterGroupBox
        '
        Me.CenterGroupBox.Controls.Add(Me.CenterXDoubleTextBox)
        Me.CenterGroupBox.Controls.Add(Me.CenterYDoubleTextBox)
        Me.CenterGroupBox.Controls.Add(Me.CenterZCaptionLabel)
        Me.CenterGroupBox.Controls.Add(Me.CenterZDoubleTextBox)
        Me.CenterGroupBox.Controls.Add(Me.CenterYCaptionLabel)
        Me.CenterGroupBox.Controls.Add(Me.CenterXCaptionLabel)
        Me.CenterGroupBox.Location = New System.Drawing.Point(144, 0)
        Me.CenterGroupBox.Name = "CenterGroupBox"
        Me.CenterGroupBox.Size = New System.Drawing.Size(123, 82)
        Me.CenterGroupBox.TabIndex = 98
        Me.CenterGroupBox.TabStop = False
        Me.CenterGroupBox.Text = "Center"
        '
        'CenterXDoubleTextBox
        '
        Me.CenterXDoubleTextBox.Location = New System.Drawing.Point(26, 12)
        Me.CenterXDoubleTextBox.Name = "CenterXDoubleTextBox"
        Me.CenterXDoubleTextBox.Size = New System.Drawing.Size(64, 20)
        Me.CenterXDoubleTextBox.TabIndex = 10
        Me.CenterXDoubleTextBox.Text = "0"
        '
        'CenterYDoubleTextBox
        '
        Me.CenterYDoubleTextBox.Location = New System.Drawing.Point(26, 34)
        Me.CenterYDoubleTextBox.Name = "CenterYDoubleTextBox"
        Me.CenterYDoubleTextBox.Size = New System.Drawing.Size(64, 20)
        Me.CenterYDoubleTextBox.TabIndex = 9
        Me.CenterYDoubleTextBox.Text = "0"
        '
        'CenterZCaptionLabel
        '
        Me.CenterZCaptionLabel.Location = New System.Drawing.Point(8, 59)
        Me.CenterZCaptionLabel.Name = "CenterZCaptionLabel"
        Me.CenterZCaptionLabel.Size = New System.Drawing.Size(10, 14)
        Me.CenterZCaptionLabel.TabIndex = 8
        Me.CenterZCaptionLabel.Text = "Z"
        '
        'CenterZDoubleTextBox
        '
        Me.CenterZDoubleTextBox.Location = New System.Drawing.Point(26, 56)
        Me.CenterZDoubleTextBox.Name = "CenterZDoubleTextBox"
        Me.CenterZDoubleTextBox.Size = New System.Drawing.Size(64, 20)
        Me.CenterZDoubleTextBox.TabIndex = 7
        Me.CenterZDoubleTextBox.Text = "0"
        '
        'CenterYCaptionLabel
        '
        Me.CenterYCaptionLabel.Location = New System.Drawing.Point(8, 37)
        Me.CenterYCaptionLabel.Name = "CenterYCaptionLabel"
        Me.CenterYCaptionLabel.Size = New System.Drawing.Size(10, 14)
        Me.CenterYCaptionLabel.TabIndex = 5
        Me.CenterYCaptionLabel.Text = "Y"
        '
        'CenterXCaptionLabel
        '
        Me.CenterXCaptionLabel.Location = New System.Drawing.Point(8, 15)
        Me.CenterXCaptionLabel.Name = "CenterXCaptionLabel"
        Me.CenterXCaptionLabel.Size = New System.Drawing.Size(10, 14)
        Me.CenterXCaptionLabel.TabIndex = 2
        Me.CenterXCaptionLabel.Text = "X"
        '
        'WireDensityGroupBox
        '
        Me.WireDensityGroupBox.Controls.Add(Me.WireDensityMethodLabel)
        Me.WireDensityGroupBox.Controls.Add(Me.WireDensityMethodCaptionLabel)
        Me.WireDensityGroupBox.Controls.Add(Me.WireDensityComboBox)
        Me.WireDensityGroupBox.Location = New System.Drawing.Point(8, 0)
        Me.WireDensityGroupBox.Name = "WireDensityGroupBox"
        Me.WireDensityGroupBox.Size = New System.Drawing.Size(123, 54)
        Me.WireDensityGroupBox.TabIndex = 99
        Me.WireDensityGroupBox.TabStop = False
        Me.WireDensityGroupBox.Text = "Wire Density"
        '
        'WireDensityMethodLabel
        '
        Me.WireDensityMethodLabel.ActiveLinkColor = System.Drawing.Color.Blue
        Me.WireDensityMethodLabel.Location = New System.Drawing.Point(49, 36)
        Me.WireDensityMethodLabel.Name = "WireDensityMethodLabel"
        Me.WireDensityMethodLabel.Size = New System.Drawing.Size(72, 14)
        Me.WireDensityMethodLabel.TabIndex = 94
        Me.WireDensityMethodLabel.TabStop = True
        Me.WireDensityMethodLabel.Text = "Decimation"
        '
        'WireDensityMethodCaptionLabel
        '
        Me.WireDensityMethodCaptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.WireDensityMethodCaptionLabel.Location = New System.Drawing.Point(4, 36)
        Me.WireDensityMethodCaptionLabel.Name = "WireDensityMethodCaptionLabel"
        Me.WireDensityMethodCaptionLabel.Size = New System.Drawing.Size(49, 14)
        Me.WireDensityMethodCaptionLabel.TabIndex = 93
        Me.WireDensityMethodCaptionLabel.Text = "Method -"
        '
        'DefaultButton
        '
        Me.DefaultButton.Location = New System.Drawing.Point(206, 244)
        Me.DefaultButton.Name = "DefaultButton"
        Me.DefaultButton.Size = New System.Drawing.Size(58, 20)
        Me.DefaultButton.TabIndex = 100
        Me.DefaultButton.Text = "Default"
        '
        'methodContextMenu
        '
        Me.methodContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuDecimation, Me.MenuInterpolation})
        '
        'MenuDecimation
        '
        Me.MenuDecimation.Index = 0
        Me.MenuDecimation.Text = "Decimation"
        '
        'MenuInterpolation
        '
        Me.MenuInterpolation.Index = 1
        Me.MenuInterpolation.Text = "Averaging"
        '
        'HelpLinkLabel
        '
        Me.HelpLinkLabel.LinkColor = System.Drawing.Color.Red
        Me.HelpLinkLabel.Location = New System.Drawing.Point(224, 210)
        Me.HelpLinkLabel.Name = "HelpLinkLabel"
        Me.HelpLinkLabel.Size = New System.Drawing.Size(28, 14)
        Me.HelpLinkLabel.TabIndex = 116
        Me.HelpLinkLabel.TabStop = True
        Me.HelpLinkLabel.Text = "Help"
        '
        'CWAX3DGraphTabPage
        '
        Me.ClientSize = New System.Drawing.Size(272, 270)
        Me.Controls.Add(Me.HelpLinkLabel)
        Me.Controls.Add(Me.DefaultButton)
        Me.Controls.Add(Me.WireDensityGroupBox)
        Me.Controls.Add(Me.CenterGroupBox)
        Me.Controls.Add(Me.ViewGroupBox)
        Me.Controls.Add(Me.PerspectiveLabel)
        Me.Controls.Add(Me.PerspectiveCaptionLabel)
        Me.Controls.Add(Me.PlotStyleLabel)
        Me.Controls.Add(Me.PlotStyleCaptionLabel)
        Me.Controls.Add(Me.ColorMapLabel)
        Me.Controls.Add(Me.ColorMapCaptionLabel)
        Me.Controls.Add(Me.GridPlaneColorLabel)
        Me.Controls.Add(Me.PlotAreaColorLabel)
        Me.Controls.Add(Me.GridPlaneColorCaptionLabel)
        Me.Controls.Add(Me.PlotAreaColorCaptionLabel)
        Me.Controls.Add(Me.ProjectionsLabel)
        Me.Controls.Add(Me.ProjectionsCaptionLabel)
        Me.Controls.Add(Me.GridsAxesLabel)
        Me.Controls.Add(Me.GridsAxesCaptionLabel)
        Me.Controls.Add(Me.LineWidthLabel)
        Me.Controls.Add(Me.LineWidthCaptionLabel)
        Me.Controls.Add(Me.PrintButton)
        Me.Controls.Add(Me.SaveButton)
        Me.Controls.Add(Me.FreezeButton)
        Me.Controls.Add(Me.DelayLabel)
        Me.Controls.Add(Me.UpdateBehaviorLabel)
        Me.Controls.Add(Me.SpatialFilteringLabel)
        Me.Controls.Add(Me.FrameAveragingLabel)
        Me.Controls.Add(Me.FastDrawLabel)
        Me.Controls.Add(Me.RegionOfInterestLabel)
        Me.Controls.Add(Me.ApertureLabel)
        Me.Controls.Add(Me.CursorsLabel)
        Me.Controls.Add(Me.DelayCaptionLabel)
        Me.Controls.Add(Me.UpdateBehaviorCaptionLabel)
        Me.Controls.Add(Me.SpatialFilteringCaptionLabel)
        Me.Controls.Add(Me.FrameAveragingCaptionLabel)
        Me.Controls.Add(Me.FastDrawCaptionLabel)
        Me.Controls.Add(Me.RegionOfInterestCaptionLabel)
        Me.Controls.Add(Me.ApertureCaptionLabel)
        Me.Controls.Add(Me.CursorsCaptionLabel)
        Me.Name = "CWAX3DGraphTabPage"
        Me.Text = "3D Display"
        Me.ViewGroupBox.ResumeLayout(False)
        Me.CenterGroupBox.ResumeLayout(False)
        Me.WireDensityGroupBox.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
