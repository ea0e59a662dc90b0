Partial Class NumericPassFailDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents MaxTotalPower As System.Windows.Forms.NumericUpDown
    Friend WithEvents MinTotalPower As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CBPeakPowerDensity As System.Windows.Forms.CheckBox
    Friend WithEvents CBTotalPower As System.Windows.Forms.CheckBox
    Friend WithEvents cancel As System.Windows.Forms.Button
    Friend WithEvents ok As System.Windows.Forms.Button
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents CBUserPer As System.Windows.Forms.CheckBox
    Friend WithEvents CB13_5Per As System.Windows.Forms.CheckBox
    Friend WithEvents CBKnifeEdge As System.Windows.Forms.CheckBox
    Friend WithEvents CBPeakLocation As System.Windows.Forms.CheckBox
    Friend WithEvents CBCentroidLocation As System.Windows.Forms.CheckBox
    Friend WithEvents MaxY4Sigma As System.Windows.Forms.NumericUpDown
    Friend WithEvents MaxX4Sigma As System.Windows.Forms.NumericUpDown
    Friend WithEvents MinY4Sigma As System.Windows.Forms.NumericUpDown
    Friend WithEvents MinX4Sigma As System.Windows.Forms.NumericUpDown
    Friend WithEvents CB4Sigma As System.Windows.Forms.CheckBox
    Friend WithEvents MaxYKnifeEdge As System.Windows.Forms.NumericUpDown
    Friend WithEvents MaxXKnifeEdge As System.Windows.Forms.NumericUpDown
    Friend WithEvents MinYKnifeEdge As System.Windows.Forms.NumericUpDown
    Friend WithEvents MinXKnifeEdge As System.Windows.Forms.NumericUpDown
    Friend WithEvents MaxY13_5Per As System.Windows.Forms.NumericUpDown
    Friend WithEvents MaxX13_5Per As System.Windows.Forms.NumericUpDown
    Friend WithEvents MinY13_5Per As System.Windows.Forms.NumericUpDown
    Friend WithEvents MinX13_5Per As System.Windows.Forms.NumericUpDown
    Friend WithEvents MaxYUserPer As System.Windows.Forms.NumericUpDown
    Friend WithEvents MaxXUserPer As System.Windows.Forms.NumericUpDown
    Friend WithEvents MinYUserPer As System.Windows.Forms.NumericUpDown
    Friend WithEvents MinXUserPer As System.Windows.Forms.NumericUpDown
    Friend WithEvents MaxPeakPowerDensity As System.Windows.Forms.NumericUpDown
    Friend WithEvents MinPeakPowerDensity As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents MaxPeakToAverage As System.Windows.Forms.NumericUpDown
    Friend WithEvents MinPeakToAverage As System.Windows.Forms.NumericUpDown
    Friend WithEvents CBPeakToAverage As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents MaxEllipticity As System.Windows.Forms.NumericUpDown
    Friend WithEvents MinEllipticity As System.Windows.Forms.NumericUpDown
    Friend WithEvents CBEllipticity As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents MaxRotation As System.Windows.Forms.NumericUpDown
    Friend WithEvents MinRotation As System.Windows.Forms.NumericUpDown
    Friend WithEvents CBRotation As System.Windows.Forms.CheckBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents MaxYPeakLocation As System.Windows.Forms.NumericUpDown
    Friend WithEvents MaxYCentroidLocation As System.Windows.Forms.NumericUpDown
    Friend WithEvents MaxXPeakLocation As System.Windows.Forms.NumericUpDown
    Friend WithEvents MaxXCentroidLocation As System.Windows.Forms.NumericUpDown
    Friend WithEvents MinYPeakLocation As System.Windows.Forms.NumericUpDown
    Friend WithEvents MinYCentroidLocation As System.Windows.Forms.NumericUpDown
    Friend WithEvents MinXPeakLocation As System.Windows.Forms.NumericUpDown
    Friend WithEvents MinXCentroidLocation As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents GPBeamWidthX As System.Windows.Forms.GroupBox
    Friend WithEvents GPBeamWidthY As System.Windows.Forms.GroupBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.MaxYUserPer = New System.Windows.Forms.NumericUpDown
        Me.MaxY13_5Per = New System.Windows.Forms.NumericUpDown
        Me.MaxYKnifeEdge = New System.Windows.Forms.NumericUpDown
        Me.MaxY4Sigma = New System.Windows.Forms.NumericUpDown
        Me.MaxXUserPer = New System.Windows.Forms.NumericUpDown
        Me.MaxX13_5Per = New System.Windows.Forms.NumericUpDown
        Me.MaxXKnifeEdge = New System.Windows.Forms.NumericUpDown
        Me.MaxX4Sigma = New System.Windows.Forms.NumericUpDown
        Me.MaxPeakPowerDensity = New System.Windows.Forms.NumericUpDown
        Me.MaxTotalPower = New System.Windows.Forms.NumericUpDown
        Me.MinYUserPer = New System.Windows.Forms.NumericUpDown
        Me.MinY13_5Per = New System.Windows.Forms.NumericUpDown
        Me.MinYKnifeEdge = New System.Windows.Forms.NumericUpDown
        Me.MinY4Sigma = New System.Windows.Forms.NumericUpDown
        Me.MinXUserPer = New System.Windows.Forms.NumericUpDown
        Me.MinX13_5Per = New System.Windows.Forms.NumericUpDown
        Me.MinXKnifeEdge = New System.Windows.Forms.NumericUpDown
        Me.MinX4Sigma = New System.Windows.Forms.NumericUpDown
        Me.MinPeakPowerDensity = New System.Windows.Forms.NumericUpDown
        Me.MinTotalPower = New System.Windows.Forms.NumericUpDown
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.CBUserPer = New System.Windows.Forms.CheckBox
        Me.CB13_5Per = New System.Windows.Forms.CheckBox
        Me.CBKnifeEdge = New System.Windows.Forms.CheckBox
        Me.CB4Sigma = New System.Windows.Forms.CheckBox
        Me.CBPeakLocation = New System.Windows.Forms.CheckBox
        Me.CBCentroidLocation = New System.Windows.Forms.CheckBox
        Me.CBPeakPowerDensity = New System.Windows.Forms.CheckBox
        Me.CBTotalPower = New System.Windows.Forms.CheckBox
        Me.cancel = New System.Windows.Forms.Button
        Me.ok = New System.Windows.Forms.Button
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.GPBeamWidthX = New System.Windows.Forms.GroupBox
        Me.GPBeamWidthY = New System.Windows.Forms.GroupBox
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.MaxPeakToAverage = New System.Windows.Forms.NumericUpDown
        Me.MinPeakToAverage = New System.Windows.Forms.NumericUpDown
        Me.CBPeakToAverage = New System.Windows.Forms.CheckBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.MaxEllipticity = New System.Windows.Forms.NumericUpDown
        Me.MinEllipticity = New System.Windows.Forms.NumericUpDown
        Me.CBEllipticity = New System.Windows.Forms.CheckBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.MaxRotation = New System.Windows.Forms.NumericUpDown
        Me.MinRotation = New System.Windows.Forms.NumericUpDown
        Me.CBRotation = New System.Windows.Forms.CheckBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.MaxYPeakLocation = New System.Windows.Forms.NumericUpDown
        Me.MaxYCentroidLocation = New System.Windows.Forms.NumericUpDown
        Me.MaxXPeakLocation = New System.Windows.Forms.NumericUpDown
        Me.MaxXCentroidLocation = New System.Windows.Forms.NumericUpDown
        Me.MinYPeakLocation = New System.Windows.Forms.NumericUpDown
        Me.MinYCentroidLocation = New System.Windows.Forms.NumericUpDown
        Me.MinXPeakLocation = New System.Windows.Forms.NumericUpDown
        Me.MinXCentroidLocation = New System.Windows.Forms.NumericUpDown
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        CType(Me.MaxYUserPer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MaxY13_5Per, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MaxYKnifeEdge, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MaxY4Sigma, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MaxXUserPer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MaxX13_5Per, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MaxXKnifeEdge, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MaxX4Sigma, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MaxPeakPowerDensity, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MaxTotalPower, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MinYUserPer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MinY13_5Per, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MinYKnifeEdge, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MinY4Sigma, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MinXUserPer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MinX13_5Per, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MinXKnifeEdge, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MinX4Sigma, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MinPeakPowerDensity, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MinTotalPower, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GPBeamWidthY.SuspendLayout()
        CType(Me.MaxPeakToAverage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MinPeakToAverage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MaxEllipticity, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MinEllipticity, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MaxRotation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MinRotation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MaxYPeakLocation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MaxYCentroidLocation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MaxXPeakLocation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MaxXCentroidLocation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MinYPeakLocation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MinYCentroidLocation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MinXPeakLocation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MinXCentroidLocation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label17
        '
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.Label17.Location = New System.Drawing.Point(168, 376)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(48, 16)
        Me.Label17.TabIndex = 137
        Me.Label17.Text = "mm"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label15
        '
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.Label15.Location = New System.Drawing.Point(168, 352)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(48, 16)
        Me.Label15.TabIndex = 135
        Me.Label15.Text = "mm"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label13
        '
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.Label13.Location = New System.Drawing.Point(168, 328)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(48, 16)
        Me.Label13.TabIndex = 133
        Me.Label13.Text = "mm"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.Label11.Location = New System.Drawing.Point(168, 304)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(48, 16)
        Me.Label11.TabIndex = 131
        Me.Label11.Text = "mm"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.Label9.Location = New System.Drawing.Point(168, 224)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(48, 16)
        Me.Label9.TabIndex = 129
        Me.Label9.Text = "mm"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.Label7.Location = New System.Drawing.Point(168, 200)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(48, 16)
        Me.Label7.TabIndex = 127
        Me.Label7.Text = "mm"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.Label5.Location = New System.Drawing.Point(168, 66)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 16)
        Me.Label5.TabIndex = 125
        Me.Label5.Text = "W/cm^2"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.Label4.Location = New System.Drawing.Point(168, 42)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(48, 16)
        Me.Label4.TabIndex = 124
        Me.Label4.Text = "mW"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.Label3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label3.Location = New System.Drawing.Point(168, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(40, 16)
        Me.Label3.TabIndex = 123
        Me.Label3.Text = "Units"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MaxYUserPer
        '
        Me.MaxYUserPer.DecimalPlaces = 3
        Me.MaxYUserPer.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MaxYUserPer.Location = New System.Drawing.Point(576, 376)
        Me.MaxYUserPer.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MaxYUserPer.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MaxYUserPer.Name = "MaxYUserPer"
        Me.MaxYUserPer.Size = New System.Drawing.Size(72, 20)
        Me.MaxYUserPer.TabIndex = 36
        Me.MaxYUserPer.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MaxYUserPer.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MaxY13_5Per
        '
        Me.MaxY13_5Per.DecimalPlaces = 3
        Me.MaxY13_5Per.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MaxY13_5Per.Location = New System.Drawing.Point(576, 352)
        Me.MaxY13_5Per.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MaxY13_5Per.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MaxY13_5Per.Name = "MaxY13_5Per"
        Me.MaxY13_5Per.Size = New System.Drawing.Size(72, 20)
        Me.MaxY13_5Per.TabIndex = 31
        Me.MaxY13_5Per.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MaxY13_5Per.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MaxYKnifeEdge
        '
        Me.MaxYKnifeEdge.DecimalPlaces = 3
        Me.MaxYKnifeEdge.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MaxYKnifeEdge.Location = New System.Drawing.Point(576, 328)
        Me.MaxYKnifeEdge.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MaxYKnifeEdge.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MaxYKnifeEdge.Name = "MaxYKnifeEdge"
        Me.MaxYKnifeEdge.Size = New System.Drawing.Size(72, 20)
        Me.MaxYKnifeEdge.TabIndex = 26
        Me.MaxYKnifeEdge.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MaxYKnifeEdge.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MaxY4Sigma
        '
        Me.MaxY4Sigma.DecimalPlaces = 3
        Me.MaxY4Sigma.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MaxY4Sigma.Location = New System.Drawing.Point(576, 304)
        Me.MaxY4Sigma.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MaxY4Sigma.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MaxY4Sigma.Name = "MaxY4Sigma"
        Me.MaxY4Sigma.Size = New System.Drawing.Size(72, 20)
        Me.MaxY4Sigma.TabIndex = 21
        Me.MaxY4Sigma.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MaxY4Sigma.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MaxXUserPer
        '
        Me.MaxXUserPer.DecimalPlaces = 3
        Me.MaxXUserPer.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MaxXUserPer.Location = New System.Drawing.Point(352, 376)
        Me.MaxXUserPer.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MaxXUserPer.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MaxXUserPer.Name = "MaxXUserPer"
        Me.MaxXUserPer.Size = New System.Drawing.Size(72, 20)
        Me.MaxXUserPer.TabIndex = 34
        Me.MaxXUserPer.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MaxXUserPer.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MaxX13_5Per
        '
        Me.MaxX13_5Per.DecimalPlaces = 3
        Me.MaxX13_5Per.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MaxX13_5Per.Location = New System.Drawing.Point(352, 352)
        Me.MaxX13_5Per.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MaxX13_5Per.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MaxX13_5Per.Name = "MaxX13_5Per"
        Me.MaxX13_5Per.Size = New System.Drawing.Size(72, 20)
        Me.MaxX13_5Per.TabIndex = 29
        Me.MaxX13_5Per.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MaxX13_5Per.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MaxXKnifeEdge
        '
        Me.MaxXKnifeEdge.DecimalPlaces = 3
        Me.MaxXKnifeEdge.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MaxXKnifeEdge.Location = New System.Drawing.Point(352, 328)
        Me.MaxXKnifeEdge.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MaxXKnifeEdge.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MaxXKnifeEdge.Name = "MaxXKnifeEdge"
        Me.MaxXKnifeEdge.Size = New System.Drawing.Size(72, 20)
        Me.MaxXKnifeEdge.TabIndex = 24
        Me.MaxXKnifeEdge.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MaxXKnifeEdge.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MaxX4Sigma
        '
        Me.MaxX4Sigma.DecimalPlaces = 3
        Me.MaxX4Sigma.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MaxX4Sigma.Location = New System.Drawing.Point(352, 304)
        Me.MaxX4Sigma.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MaxX4Sigma.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MaxX4Sigma.Name = "MaxX4Sigma"
        Me.MaxX4Sigma.Size = New System.Drawing.Size(72, 20)
        Me.MaxX4Sigma.TabIndex = 19
        Me.MaxX4Sigma.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MaxX4Sigma.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MaxPeakPowerDensity
        '
        Me.MaxPeakPowerDensity.DecimalPlaces = 3
        Me.MaxPeakPowerDensity.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MaxPeakPowerDensity.Location = New System.Drawing.Point(352, 66)
        Me.MaxPeakPowerDensity.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MaxPeakPowerDensity.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MaxPeakPowerDensity.Name = "MaxPeakPowerDensity"
        Me.MaxPeakPowerDensity.Size = New System.Drawing.Size(72, 20)
        Me.MaxPeakPowerDensity.TabIndex = 6
        Me.MaxPeakPowerDensity.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MaxPeakPowerDensity.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MaxTotalPower
        '
        Me.MaxTotalPower.DecimalPlaces = 3
        Me.MaxTotalPower.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MaxTotalPower.Location = New System.Drawing.Point(352, 42)
        Me.MaxTotalPower.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MaxTotalPower.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MaxTotalPower.Name = "MaxTotalPower"
        Me.MaxTotalPower.Size = New System.Drawing.Size(72, 20)
        Me.MaxTotalPower.TabIndex = 3
        Me.MaxTotalPower.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MaxTotalPower.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MinYUserPer
        '
        Me.MinYUserPer.DecimalPlaces = 3
        Me.MinYUserPer.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MinYUserPer.Location = New System.Drawing.Point(464, 376)
        Me.MinYUserPer.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MinYUserPer.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MinYUserPer.Name = "MinYUserPer"
        Me.MinYUserPer.Size = New System.Drawing.Size(72, 20)
        Me.MinYUserPer.TabIndex = 35
        Me.MinYUserPer.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MinYUserPer.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MinY13_5Per
        '
        Me.MinY13_5Per.DecimalPlaces = 3
        Me.MinY13_5Per.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MinY13_5Per.Location = New System.Drawing.Point(464, 352)
        Me.MinY13_5Per.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MinY13_5Per.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MinY13_5Per.Name = "MinY13_5Per"
        Me.MinY13_5Per.Size = New System.Drawing.Size(72, 20)
        Me.MinY13_5Per.TabIndex = 30
        Me.MinY13_5Per.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MinY13_5Per.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MinYKnifeEdge
        '
        Me.MinYKnifeEdge.DecimalPlaces = 3
        Me.MinYKnifeEdge.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MinYKnifeEdge.Location = New System.Drawing.Point(464, 328)
        Me.MinYKnifeEdge.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MinYKnifeEdge.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MinYKnifeEdge.Name = "MinYKnifeEdge"
        Me.MinYKnifeEdge.Size = New System.Drawing.Size(72, 20)
        Me.MinYKnifeEdge.TabIndex = 25
        Me.MinYKnifeEdge.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MinYKnifeEdge.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MinY4Sigma
        '
        Me.MinY4Sigma.DecimalPlaces = 3
        Me.MinY4Sigma.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MinY4Sigma.Location = New System.Drawing.Point(464, 304)
        Me.MinY4Sigma.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MinY4Sigma.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MinY4Sigma.Name = "MinY4Sigma"
        Me.MinY4Sigma.Size = New System.Drawing.Size(72, 20)
        Me.MinY4Sigma.TabIndex = 20
        Me.MinY4Sigma.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MinY4Sigma.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MinXUserPer
        '
        Me.MinXUserPer.DecimalPlaces = 3
        Me.MinXUserPer.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MinXUserPer.Location = New System.Drawing.Point(240, 376)
        Me.MinXUserPer.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MinXUserPer.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MinXUserPer.Name = "MinXUserPer"
        Me.MinXUserPer.Size = New System.Drawing.Size(72, 20)
        Me.MinXUserPer.TabIndex = 33
        Me.MinXUserPer.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MinXUserPer.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MinX13_5Per
        '
        Me.MinX13_5Per.DecimalPlaces = 3
        Me.MinX13_5Per.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MinX13_5Per.Location = New System.Drawing.Point(240, 352)
        Me.MinX13_5Per.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MinX13_5Per.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MinX13_5Per.Name = "MinX13_5Per"
        Me.MinX13_5Per.Size = New System.Drawing.Size(72, 20)
        Me.MinX13_5Per.TabIndex = 28
        Me.MinX13_5Per.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MinX13_5Per.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MinXKnifeEdge
        '
        Me.MinXKnifeEdge.DecimalPlaces = 3
        Me.MinXKnifeEdge.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MinXKnifeEdge.Location = New System.Drawing.Point(240, 328)
        Me.MinXKnifeEdge.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MinXKnifeEdge.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MinXKnifeEdge.Name = "MinXKnifeEdge"
        Me.MinXKnifeEdge.Size = New System.Drawing.Size(72, 20)
        Me.MinXKnifeEdge.TabIndex = 23
        Me.MinXKnifeEdge.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MinXKnifeEdge.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MinX4Sigma
        '
        Me.MinX4Sigma.DecimalPlaces = 3
        Me.MinX4Sigma.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MinX4Sigma.Location = New System.Drawing.Point(240, 304)
        Me.MinX4Sigma.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MinX4Sigma.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MinX4Sigma.Name = "MinX4Sigma"
        Me.MinX4Sigma.Size = New System.Drawing.Size(72, 20)
        Me.MinX4Sigma.TabIndex = 18
        Me.MinX4Sigma.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MinX4Sigma.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MinPeakPowerDensity
        '
        Me.MinPeakPowerDensity.DecimalPlaces = 3
        Me.MinPeakPowerDensity.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MinPeakPowerDensity.Location = New System.Drawing.Point(240, 66)
        Me.MinPeakPowerDensity.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MinPeakPowerDensity.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MinPeakPowerDensity.Name = "MinPeakPowerDensity"
        Me.MinPeakPowerDensity.Size = New System.Drawing.Size(72, 20)
        Me.MinPeakPowerDensity.TabIndex = 5
        Me.MinPeakPowerDensity.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MinPeakPowerDensity.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MinTotalPower
        '
        Me.MinTotalPower.DecimalPlaces = 3
        Me.MinTotalPower.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MinTotalPower.Location = New System.Drawing.Point(240, 42)
        Me.MinTotalPower.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MinTotalPower.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MinTotalPower.Name = "MinTotalPower"
        Me.MinTotalPower.Size = New System.Drawing.Size(72, 20)
        Me.MinTotalPower.TabIndex = 2
        Me.MinTotalPower.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MinTotalPower.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(352, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 16)
        Me.Label2.TabIndex = 94
        Me.Label2.Text = "Maximum"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(240, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 16)
        Me.Label1.TabIndex = 93
        Me.Label1.Text = "Minimum"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CBUserPer
        '
        Me.CBUserPer.Location = New System.Drawing.Point(16, 376)
        Me.CBUserPer.Name = "CBUserPer"
        Me.CBUserPer.Size = New System.Drawing.Size(136, 16)
        Me.CBUserPer.TabIndex = 32
        Me.CBUserPer.Text = "%"
        '
        'CB13_5Per
        '
        Me.CB13_5Per.Location = New System.Drawing.Point(16, 352)
        Me.CB13_5Per.Name = "CB13_5Per"
        Me.CB13_5Per.Size = New System.Drawing.Size(136, 16)
        Me.CB13_5Per.TabIndex = 27
        Me.CB13_5Per.Text = "13.5%"
        '
        'CBKnifeEdge
        '
        Me.CBKnifeEdge.Location = New System.Drawing.Point(16, 328)
        Me.CBKnifeEdge.Name = "CBKnifeEdge"
        Me.CBKnifeEdge.Size = New System.Drawing.Size(136, 16)
        Me.CBKnifeEdge.TabIndex = 22
        Me.CBKnifeEdge.Text = "Knife Edge"
        '
        'CB4Sigma
        '
        Me.CB4Sigma.Location = New System.Drawing.Point(16, 304)
        Me.CB4Sigma.Name = "CB4Sigma"
        Me.CB4Sigma.Size = New System.Drawing.Size(136, 16)
        Me.CB4Sigma.TabIndex = 17
        Me.CB4Sigma.Text = "4 Sigma"
        '
        'CBPeakLocation
        '
        Me.CBPeakLocation.Location = New System.Drawing.Point(16, 224)
        Me.CBPeakLocation.Name = "CBPeakLocation"
        Me.CBPeakLocation.Size = New System.Drawing.Size(136, 16)
        Me.CBPeakLocation.TabIndex = 12
        Me.CBPeakLocation.Text = "Peak"
        '
        'CBCentroidLocation
        '
        Me.CBCentroidLocation.Location = New System.Drawing.Point(16, 200)
        Me.CBCentroidLocation.Name = "CBCentroidLocation"
        Me.CBCentroidLocation.Size = New System.Drawing.Size(136, 16)
        Me.CBCentroidLocation.TabIndex = 7
        Me.CBCentroidLocation.Text = "Centroid"
        '
        'CBPeakPowerDensity
        '
        Me.CBPeakPowerDensity.Location = New System.Drawing.Point(16, 66)
        Me.CBPeakPowerDensity.Name = "CBPeakPowerDensity"
        Me.CBPeakPowerDensity.Size = New System.Drawing.Size(136, 16)
        Me.CBPeakPowerDensity.TabIndex = 4
        Me.CBPeakPowerDensity.Text = "Peak Power Density"
        '
        'CBTotalPower
        '
        Me.CBTotalPower.Location = New System.Drawing.Point(16, 42)
        Me.CBTotalPower.Name = "CBTotalPower"
        Me.CBTotalPower.Size = New System.Drawing.Size(136, 16)
        Me.CBTotalPower.TabIndex = 1
        Me.CBTotalPower.Text = "Total Power"
        '
        'cancel
        '
        Me.cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cancel.Location = New System.Drawing.Point(360, 424)
        Me.cancel.Name = "cancel"
        Me.cancel.Size = New System.Drawing.Size(96, 32)
        Me.cancel.TabIndex = 38
        Me.cancel.Text = "Cancel"
        '
        'ok
        '
        Me.ok.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.ok.Location = New System.Drawing.Point(208, 424)
        Me.ok.Name = "ok"
        Me.ok.Size = New System.Drawing.Size(96, 32)
        Me.ok.TabIndex = 37
        Me.ok.Text = "OK"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(352, 288)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(72, 16)
        Me.Label12.TabIndex = 142
        Me.Label12.Text = "Maximum"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(240, 288)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(72, 16)
        Me.Label14.TabIndex = 141
        Me.Label14.Text = "Minimum"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(576, 184)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(72, 16)
        Me.Label16.TabIndex = 144
        Me.Label16.Text = "Maximum"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(464, 288)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(72, 16)
        Me.Label18.TabIndex = 143
        Me.Label18.Text = "Minimum"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GPBeamWidthX
        '
        Me.GPBeamWidthX.Location = New System.Drawing.Point(224, 272)
        Me.GPBeamWidthX.Name = "GPBeamWidthX"
        Me.GPBeamWidthX.Size = New System.Drawing.Size(216, 136)
        Me.GPBeamWidthX.TabIndex = 145
        Me.GPBeamWidthX.TabStop = False
        Me.GPBeamWidthX.Text = "X"
        '
        'GPBeamWidthY
        '
        Me.GPBeamWidthY.Controls.Add(Me.Label23)
        Me.GPBeamWidthY.Location = New System.Drawing.Point(448, 272)
        Me.GPBeamWidthY.Name = "GPBeamWidthY"
        Me.GPBeamWidthY.Size = New System.Drawing.Size(216, 136)
        Me.GPBeamWidthY.TabIndex = 146
        Me.GPBeamWidthY.TabStop = False
        Me.GPBeamWidthY.Text = "Y"
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(128, 16)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(72, 16)
        Me.Label23.TabIndex = 170
        Me.Label23.Text = "Maximum"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.Label6.Location = New System.Drawing.Point(168, 90)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 16)
        Me.Label6.TabIndex = 150
        Me.Label6.Text = "--"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MaxPeakToAverage
        '
        Me.MaxPeakToAverage.DecimalPlaces = 3
        Me.MaxPeakToAverage.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MaxPeakToAverage.Location = New System.Drawing.Point(352, 90)
        Me.MaxPeakToAverage.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MaxPeakToAverage.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MaxPeakToAverage.Name = "MaxPeakToAverage"
        Me.MaxPeakToAverage.Size = New System.Drawing.Size(72, 20)
        Me.MaxPeakToAverage.TabIndex = 149
        Me.MaxPeakToAverage.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MaxPeakToAverage.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MinPeakToAverage
        '
        Me.MinPeakToAverage.DecimalPlaces = 3
        Me.MinPeakToAverage.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MinPeakToAverage.Location = New System.Drawing.Point(240, 90)
        Me.MinPeakToAverage.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MinPeakToAverage.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MinPeakToAverage.Name = "MinPeakToAverage"
        Me.MinPeakToAverage.Size = New System.Drawing.Size(72, 20)
        Me.MinPeakToAverage.TabIndex = 148
        Me.MinPeakToAverage.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MinPeakToAverage.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'CBPeakToAverage
        '
        Me.CBPeakToAverage.Location = New System.Drawing.Point(16, 90)
        Me.CBPeakToAverage.Name = "CBPeakToAverage"
        Me.CBPeakToAverage.Size = New System.Drawing.Size(136, 16)
        Me.CBPeakToAverage.TabIndex = 147
        Me.CBPeakToAverage.Text = "Peak To Average"
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.Label8.Location = New System.Drawing.Point(168, 114)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(56, 16)
        Me.Label8.TabIndex = 154
        Me.Label8.Text = "--"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MaxEllipticity
        '
        Me.MaxEllipticity.DecimalPlaces = 3
        Me.MaxEllipticity.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MaxEllipticity.Location = New System.Drawing.Point(352, 114)
        Me.MaxEllipticity.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MaxEllipticity.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MaxEllipticity.Name = "MaxEllipticity"
        Me.MaxEllipticity.Size = New System.Drawing.Size(72, 20)
        Me.MaxEllipticity.TabIndex = 153
        Me.MaxEllipticity.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MaxEllipticity.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MinEllipticity
        '
        Me.MinEllipticity.DecimalPlaces = 3
        Me.MinEllipticity.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MinEllipticity.Location = New System.Drawing.Point(240, 114)
        Me.MinEllipticity.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MinEllipticity.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MinEllipticity.Name = "MinEllipticity"
        Me.MinEllipticity.Size = New System.Drawing.Size(72, 20)
        Me.MinEllipticity.TabIndex = 152
        Me.MinEllipticity.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MinEllipticity.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'CBEllipticity
        '
        Me.CBEllipticity.Location = New System.Drawing.Point(16, 114)
        Me.CBEllipticity.Name = "CBEllipticity"
        Me.CBEllipticity.Size = New System.Drawing.Size(136, 16)
        Me.CBEllipticity.TabIndex = 151
        Me.CBEllipticity.Text = "Ellipticity"
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.Label10.Location = New System.Drawing.Point(168, 138)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(56, 16)
        Me.Label10.TabIndex = 158
        Me.Label10.Text = "deg."
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MaxRotation
        '
        Me.MaxRotation.DecimalPlaces = 3
        Me.MaxRotation.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MaxRotation.Location = New System.Drawing.Point(352, 138)
        Me.MaxRotation.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MaxRotation.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MaxRotation.Name = "MaxRotation"
        Me.MaxRotation.Size = New System.Drawing.Size(72, 20)
        Me.MaxRotation.TabIndex = 157
        Me.MaxRotation.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MaxRotation.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MinRotation
        '
        Me.MinRotation.DecimalPlaces = 3
        Me.MinRotation.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MinRotation.Location = New System.Drawing.Point(240, 138)
        Me.MinRotation.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MinRotation.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MinRotation.Name = "MinRotation"
        Me.MinRotation.Size = New System.Drawing.Size(72, 20)
        Me.MinRotation.TabIndex = 156
        Me.MinRotation.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MinRotation.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'CBRotation
        '
        Me.CBRotation.Location = New System.Drawing.Point(16, 138)
        Me.CBRotation.Name = "CBRotation"
        Me.CBRotation.Size = New System.Drawing.Size(136, 16)
        Me.CBRotation.TabIndex = 155
        Me.CBRotation.Text = "Azimuth"
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(352, 184)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(72, 16)
        Me.Label19.TabIndex = 142
        Me.Label19.Text = "Maximum"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(240, 184)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(72, 16)
        Me.Label20.TabIndex = 141
        Me.Label20.Text = "Minimum"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(464, 184)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(72, 16)
        Me.Label21.TabIndex = 143
        Me.Label21.Text = "Minimum"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MaxYPeakLocation
        '
        Me.MaxYPeakLocation.DecimalPlaces = 3
        Me.MaxYPeakLocation.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MaxYPeakLocation.Location = New System.Drawing.Point(576, 224)
        Me.MaxYPeakLocation.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MaxYPeakLocation.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MaxYPeakLocation.Name = "MaxYPeakLocation"
        Me.MaxYPeakLocation.Size = New System.Drawing.Size(72, 20)
        Me.MaxYPeakLocation.TabIndex = 166
        Me.MaxYPeakLocation.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MaxYPeakLocation.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MaxYCentroidLocation
        '
        Me.MaxYCentroidLocation.DecimalPlaces = 3
        Me.MaxYCentroidLocation.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MaxYCentroidLocation.Location = New System.Drawing.Point(576, 200)
        Me.MaxYCentroidLocation.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MaxYCentroidLocation.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MaxYCentroidLocation.Name = "MaxYCentroidLocation"
        Me.MaxYCentroidLocation.Size = New System.Drawing.Size(72, 20)
        Me.MaxYCentroidLocation.TabIndex = 162
        Me.MaxYCentroidLocation.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MaxYCentroidLocation.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MaxXPeakLocation
        '
        Me.MaxXPeakLocation.DecimalPlaces = 3
        Me.MaxXPeakLocation.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MaxXPeakLocation.Location = New System.Drawing.Point(352, 224)
        Me.MaxXPeakLocation.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MaxXPeakLocation.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MaxXPeakLocation.Name = "MaxXPeakLocation"
        Me.MaxXPeakLocation.Size = New System.Drawing.Size(72, 20)
        Me.MaxXPeakLocation.TabIndex = 164
        Me.MaxXPeakLocation.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MaxXPeakLocation.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MaxXCentroidLocation
        '
        Me.MaxXCentroidLocation.DecimalPlaces = 3
        Me.MaxXCentroidLocation.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MaxXCentroidLocation.Location = New System.Drawing.Point(352, 200)
        Me.MaxXCentroidLocation.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MaxXCentroidLocation.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MaxXCentroidLocation.Name = "MaxXCentroidLocation"
        Me.MaxXCentroidLocation.Size = New System.Drawing.Size(72, 20)
        Me.MaxXCentroidLocation.TabIndex = 160
        Me.MaxXCentroidLocation.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MaxXCentroidLocation.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MinYPeakLocation
        '
        Me.MinYPeakLocation.DecimalPlaces = 3
        Me.MinYPeakLocation.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MinYPeakLocation.Location = New System.Drawing.Point(464, 224)
        Me.MinYPeakLocation.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MinYPeakLocation.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MinYPeakLocation.Name = "MinYPeakLocation"
        Me.MinYPeakLocation.Size = New System.Drawing.Size(72, 20)
        Me.MinYPeakLocation.TabIndex = 165
        Me.MinYPeakLocation.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MinYPeakLocation.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MinYCentroidLocation
        '
        Me.MinYCentroidLocation.DecimalPlaces = 3
        Me.MinYCentroidLocation.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MinYCentroidLocation.Location = New System.Drawing.Point(464, 200)
        Me.MinYCentroidLocation.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MinYCentroidLocation.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MinYCentroidLocation.Name = "MinYCentroidLocation"
        Me.MinYCentroidLocation.Size = New System.Drawing.Size(72, 20)
        Me.MinYCentroidLocation.TabIndex = 161
        Me.MinYCentroidLocation.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MinYCentroidLocation.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MinXPeakLocation
        '
        Me.MinXPeakLocation.DecimalPlaces = 3
        Me.MinXPeakLocation.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MinXPeakLocation.Location = New System.Drawing.Point(240, 224)
        Me.MinXPeakLocation.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MinXPeakLocation.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MinXPeakLocation.Name = "MinXPeakLocation"
        Me.MinXPeakLocation.Size = New System.Drawing.Size(72, 20)
        Me.MinXPeakLocation.TabIndex = 163
        Me.MinXPeakLocation.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MinXPeakLocation.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MinXCentroidLocation
        '
        Me.MinXCentroidLocation.DecimalPlaces = 3
        Me.MinXCentroidLocation.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MinXCentroidLocation.Location = New System.Drawing.Point(240, 200)
        Me.MinXCentroidLocation.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MinXCentroidLocation.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MinXCentroidLocation.Name = "MinXCentroidLocation"
        Me.MinXCentroidLocation.Size = New System.Drawing.Size(72, 20)
        Me.MinXCentroidLocation.TabIndex = 159
        Me.MinXCentroidLocation.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MinXCentroidLocation.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'GroupBox3
        '
        Me.GroupBox3.Location = New System.Drawing.Point(224, 168)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(216, 88)
        Me.GroupBox3.TabIndex = 168
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "X"
        '
        'GroupBox4
        '
        Me.GroupBox4.Location = New System.Drawing.Point(448, 168)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(216, 88)
        Me.GroupBox4.TabIndex = 169
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Y"
        '
        'Label22
        '
        Me.Label22.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label22.Location = New System.Drawing.Point(16, 176)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(64, 16)
        Me.Label22.TabIndex = 170
        Me.Label22.Text = "Location"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label24
        '
        Me.Label24.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label24.Location = New System.Drawing.Point(16, 280)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(88, 16)
        Me.Label24.TabIndex = 171
        Me.Label24.Text = "Beam Width"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NumericPassFailDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(672, 463)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.MaxYPeakLocation)
        Me.Controls.Add(Me.MaxYCentroidLocation)
        Me.Controls.Add(Me.MaxXPeakLocation)
        Me.Controls.Add(Me.MaxXCentroidLocation)
        Me.Controls.Add(Me.MinYPeakLocation)
        Me.Controls.Add(Me.MinYCentroidLocation)
        Me.Controls.Add(Me.MinXPeakLocation)
        Me.Controls.Add(Me.MinXCentroidLocation)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.MaxRotation)
        Me.Controls.Add(Me.MinRotation)
        Me.Controls.Add(Me.CBRotation)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.MaxEllipticity)
        Me.Controls.Add(Me.MinEllipticity)
        Me.Controls.Add(Me.CBEllipticity)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.MaxPeakToAverage)
        Me.Controls.Add(Me.MinPeakToAverage)
        Me.Controls.Add(Me.CBPeakToAverage)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.MaxYUserPer)
        Me.Controls.Add(Me.MaxY13_5Per)
        Me.Controls.Add(Me.MaxYKnifeEdge)
        Me.Controls.Add(Me.MaxY4Sigma)
        Me.Controls.Add(Me.MaxXUserPer)
        Me.Controls.Add(Me.MaxX13_5Per)
        Me.Controls.Add(Me.MaxXKnifeEdge)
        Me.Controls.Add(Me.MaxX4Sigma)
        Me.Controls.Add(Me.MaxPeakPowerDensity)
        Me.Controls.Add(Me.MaxTotalPower)
        Me.Controls.Add(Me.MinYUserPer)
        Me.Controls.Add(Me.MinY13_5Per)
        Me.Controls.Add(Me.MinYKnifeEdge)
        Me.Controls.Add(Me.MinY4Sigma)
        Me.Controls.Add(Me.MinXUserPer)
        Me.Controls.Add(Me.MinX13_5Per)
        Me.Controls.Add(Me.MinXKnifeEdge)
        Me.Controls.Add(Me.MinX4Sigma)
        Me.Controls.Add(Me.MinPeakPowerDensity)
        Me.Controls.Add(Me.MinTotalPower)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CBUserPer)
        Me.Controls.Add(Me.CB13_5Per)
        Me.Controls.Add(Me.CBKnifeEdge)
        Me.Controls.Add(Me.CB4Sigma)
        Me.Controls.Add(Me.CBPeakLocation)
        Me.Controls.Add(Me.CBCentroidLocation)
        Me.Controls.Add(Me.CBPeakPowerDensity)
        Me.Controls.Add(Me.CBTotalPower)
        Me.Controls.Add(Me.cancel)
        Me.Controls.Add(Me.ok)
        Me.Controls.Add(Me.GPBeamWidthX)
        Me.Controls.Add(Me.GPBeamWidthY)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox4)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "NumericPassFailDialog"
        Me.ShowInTaskbar = False
        Me.Text = "Numeric Pass / Fail Setup"
        CType(Me.MaxYUserPer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MaxY13_5Per, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MaxYKnifeEdge, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MaxY4Sigma, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MaxXUserPer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MaxX13_5Per, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MaxXKnifeEdge, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MaxX4Sigma, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MaxPeakPowerDensity, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MaxTotalPower, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MinYUserPer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MinY13_5Per, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MinYKnifeEdge, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MinY4Sigma, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MinXUserPer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MinX13_5Per, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MinXKnifeEdge, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MinX4Sigma, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MinPeakPowerDensity, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MinTotalPower, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GPBeamWidthY.ResumeLayout(False)
        CType(Me.MaxPeakToAverage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MinPeakToAverage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MaxEllipticity, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MinEllipticity, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MaxRotation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MinRotation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MaxYPeakLocation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MaxYCentroidLocation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MaxXPeakLocation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MaxXCentroidLocation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MinYPeakLocation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MinYCentroidLocation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MinXPeakLocation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MinXCentroidLocation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
