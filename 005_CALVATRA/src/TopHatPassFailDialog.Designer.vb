<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TopHatPassFailDialog
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label2 As System.Windows.Forms.Label

    Friend WithEvents StdDevUnits As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents MaximumUnits As System.Windows.Forms.Label
    Friend WithEvents MaxTopHatFit As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CBStdDevOverMean As System.Windows.Forms.CheckBox
    Friend WithEvents CBInclination As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents MinimumUnits As System.Windows.Forms.Label
    Friend WithEvents MinTopHatFit As System.Windows.Forms.NumericUpDown
    Friend WithEvents CBMean As System.Windows.Forms.CheckBox
    Friend WithEvents MaxMinimum As System.Windows.Forms.NumericUpDown
    Friend WithEvents MinMinimum As System.Windows.Forms.NumericUpDown
    Friend WithEvents MaxMaximum As System.Windows.Forms.NumericUpDown
    Friend WithEvents MinMaximum As System.Windows.Forms.NumericUpDown
    Friend WithEvents CBWidthHeight As System.Windows.Forms.CheckBox
    Friend WithEvents ok As System.Windows.Forms.Button
    Friend WithEvents CBTopHatFit As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents CBMaxOverMin As System.Windows.Forms.CheckBox
    Friend WithEvents cancel As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents MinMaxOverMin As System.Windows.Forms.NumericUpDown
    Friend WithEvents MeanUnits As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents CBMinimum As System.Windows.Forms.CheckBox
    Friend WithEvents MaxMaxOverMin As System.Windows.Forms.NumericUpDown
    Friend WithEvents MinStdDev As System.Windows.Forms.NumericUpDown
    Friend WithEvents MaxStdDev As System.Windows.Forms.NumericUpDown
    Friend WithEvents MinStdDevOverMean As System.Windows.Forms.NumericUpDown
    Friend WithEvents MaxStdDevOverMean As System.Windows.Forms.NumericUpDown
    Friend WithEvents MinInclination As System.Windows.Forms.NumericUpDown
    Friend WithEvents CBStdDev As System.Windows.Forms.CheckBox
    Friend WithEvents MaxMean As System.Windows.Forms.NumericUpDown
    Friend WithEvents MaxInclination As System.Windows.Forms.NumericUpDown
    Friend WithEvents MinWidthHeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents MaxWidthHeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents MinMean As System.Windows.Forms.NumericUpDown
    Friend WithEvents CBMaximum As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cancel = New System.Windows.Forms.Button
        Me.ok = New System.Windows.Forms.Button
        Me.MaxMinimum = New System.Windows.Forms.NumericUpDown
        Me.MinMinimum = New System.Windows.Forms.NumericUpDown
        Me.MaxMaximum = New System.Windows.Forms.NumericUpDown
        Me.MinMaximum = New System.Windows.Forms.NumericUpDown
        Me.MaxMean = New System.Windows.Forms.NumericUpDown
        Me.MinMean = New System.Windows.Forms.NumericUpDown
        Me.MaxWidthHeight = New System.Windows.Forms.NumericUpDown
        Me.MinWidthHeight = New System.Windows.Forms.NumericUpDown
        Me.MaxTopHatFit = New System.Windows.Forms.NumericUpDown
        Me.MinTopHatFit = New System.Windows.Forms.NumericUpDown
        Me.MinimumUnits = New System.Windows.Forms.Label
        Me.MeanUnits = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.CBMinimum = New System.Windows.Forms.CheckBox
        Me.CBWidthHeight = New System.Windows.Forms.CheckBox
        Me.CBTopHatFit = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.CBMaximum = New System.Windows.Forms.CheckBox
        Me.CBMean = New System.Windows.Forms.CheckBox
        Me.MaxInclination = New System.Windows.Forms.NumericUpDown
        Me.MinInclination = New System.Windows.Forms.NumericUpDown
        Me.MaxStdDevOverMean = New System.Windows.Forms.NumericUpDown
        Me.MinStdDevOverMean = New System.Windows.Forms.NumericUpDown
        Me.MaxStdDev = New System.Windows.Forms.NumericUpDown
        Me.MinStdDev = New System.Windows.Forms.NumericUpDown
        Me.MaxMaxOverMin = New System.Windows.Forms.NumericUpDown
        Me.MinMaxOverMin = New System.Windows.Forms.NumericUpDown
        Me.Label3 = New System.Windows.Forms.Label
        Me.StdDevUnits = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.CBStdDev = New System.Windows.Forms.CheckBox
        Me.CBMaxOverMin = New System.Windows.Forms.CheckBox
        Me.CBInclination = New System.Windows.Forms.CheckBox
        Me.CBStdDevOverMean = New System.Windows.Forms.CheckBox
        Me.MaximumUnits = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        CType(Me.MaxMinimum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MinMinimum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MaxMaximum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MinMaximum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MaxMean, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MinMean, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MaxWidthHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MinWidthHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MaxTopHatFit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MinTopHatFit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MaxInclination, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MinInclination, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MaxStdDevOverMean, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MinStdDevOverMean, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MaxStdDev, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MinStdDev, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MaxMaxOverMin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MinMaxOverMin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cancel
        '
        Me.cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cancel.Location = New System.Drawing.Point(224, 272)
        Me.cancel.Name = "cancel"
        Me.cancel.Size = New System.Drawing.Size(96, 32)
        Me.cancel.TabIndex = 29
        Me.cancel.Text = "Cancel"
        '
        'ok
        '
        Me.ok.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.ok.Location = New System.Drawing.Point(72, 272)
        Me.ok.Name = "ok"
        Me.ok.Size = New System.Drawing.Size(96, 32)
        Me.ok.TabIndex = 28
        Me.ok.Text = "OK"
        '
        'MaxMinimum
        '
        Me.MaxMinimum.DecimalPlaces = 3
        Me.MaxMinimum.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MaxMinimum.Location = New System.Drawing.Point(314, 134)
        Me.MaxMinimum.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MaxMinimum.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MaxMinimum.Name = "MaxMinimum"
        Me.MaxMinimum.Size = New System.Drawing.Size(72, 20)
        Me.MaxMinimum.TabIndex = 15
        Me.MaxMinimum.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MaxMinimum.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MinMinimum
        '
        Me.MinMinimum.DecimalPlaces = 3
        Me.MinMinimum.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MinMinimum.Location = New System.Drawing.Point(202, 134)
        Me.MinMinimum.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MinMinimum.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MinMinimum.Name = "MinMinimum"
        Me.MinMinimum.Size = New System.Drawing.Size(72, 20)
        Me.MinMinimum.TabIndex = 14
        Me.MinMinimum.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MinMinimum.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MaxMaximum
        '
        Me.MaxMaximum.DecimalPlaces = 3
        Me.MaxMaximum.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MaxMaximum.Location = New System.Drawing.Point(314, 110)
        Me.MaxMaximum.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MaxMaximum.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MaxMaximum.Name = "MaxMaximum"
        Me.MaxMaximum.Size = New System.Drawing.Size(72, 20)
        Me.MaxMaximum.TabIndex = 12
        Me.MaxMaximum.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MaxMaximum.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MinMaximum
        '
        Me.MinMaximum.DecimalPlaces = 3
        Me.MinMaximum.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MinMaximum.Location = New System.Drawing.Point(202, 110)
        Me.MinMaximum.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MinMaximum.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MinMaximum.Name = "MinMaximum"
        Me.MinMaximum.Size = New System.Drawing.Size(72, 20)
        Me.MinMaximum.TabIndex = 11
        Me.MinMaximum.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MinMaximum.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MaxMean
        '
        Me.MaxMean.DecimalPlaces = 3
        Me.MaxMean.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MaxMean.Location = New System.Drawing.Point(314, 86)
        Me.MaxMean.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MaxMean.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MaxMean.Name = "MaxMean"
        Me.MaxMean.Size = New System.Drawing.Size(72, 20)
        Me.MaxMean.TabIndex = 9
        Me.MaxMean.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MaxMean.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MinMean
        '
        Me.MinMean.DecimalPlaces = 3
        Me.MinMean.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MinMean.Location = New System.Drawing.Point(202, 86)
        Me.MinMean.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MinMean.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MinMean.Name = "MinMean"
        Me.MinMean.Size = New System.Drawing.Size(72, 20)
        Me.MinMean.TabIndex = 8
        Me.MinMean.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MinMean.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MaxWidthHeight
        '
        Me.MaxWidthHeight.DecimalPlaces = 3
        Me.MaxWidthHeight.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MaxWidthHeight.Location = New System.Drawing.Point(314, 62)
        Me.MaxWidthHeight.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MaxWidthHeight.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MaxWidthHeight.Name = "MaxWidthHeight"
        Me.MaxWidthHeight.Size = New System.Drawing.Size(72, 20)
        Me.MaxWidthHeight.TabIndex = 6
        Me.MaxWidthHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MaxWidthHeight.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MinWidthHeight
        '
        Me.MinWidthHeight.DecimalPlaces = 3
        Me.MinWidthHeight.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MinWidthHeight.Location = New System.Drawing.Point(202, 62)
        Me.MinWidthHeight.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MinWidthHeight.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MinWidthHeight.Name = "MinWidthHeight"
        Me.MinWidthHeight.Size = New System.Drawing.Size(72, 20)
        Me.MinWidthHeight.TabIndex = 5
        Me.MinWidthHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MinWidthHeight.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MaxTopHatFit
        '
        Me.MaxTopHatFit.DecimalPlaces = 3
        Me.MaxTopHatFit.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MaxTopHatFit.Location = New System.Drawing.Point(314, 38)
        Me.MaxTopHatFit.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MaxTopHatFit.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MaxTopHatFit.Name = "MaxTopHatFit"
        Me.MaxTopHatFit.Size = New System.Drawing.Size(72, 20)
        Me.MaxTopHatFit.TabIndex = 3
        Me.MaxTopHatFit.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MaxTopHatFit.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MinTopHatFit
        '
        Me.MinTopHatFit.DecimalPlaces = 3
        Me.MinTopHatFit.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MinTopHatFit.Location = New System.Drawing.Point(202, 38)
        Me.MinTopHatFit.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MinTopHatFit.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MinTopHatFit.Name = "MinTopHatFit"
        Me.MinTopHatFit.Size = New System.Drawing.Size(72, 20)
        Me.MinTopHatFit.TabIndex = 2
        Me.MinTopHatFit.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MinTopHatFit.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MinimumUnits
        '
        Me.MinimumUnits.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.MinimumUnits.Location = New System.Drawing.Point(130, 138)
        Me.MinimumUnits.Name = "MinimumUnits"
        Me.MinimumUnits.Size = New System.Drawing.Size(48, 16)
        Me.MinimumUnits.TabIndex = 181
        Me.MinimumUnits.Text = "W/cm"
        Me.MinimumUnits.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MeanUnits
        '
        Me.MeanUnits.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.MeanUnits.Location = New System.Drawing.Point(130, 90)
        Me.MeanUnits.Name = "MeanUnits"
        Me.MeanUnits.Size = New System.Drawing.Size(48, 16)
        Me.MeanUnits.TabIndex = 180
        Me.MeanUnits.Text = "W/cm"
        Me.MeanUnits.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.Label9.Location = New System.Drawing.Point(130, 66)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(48, 16)
        Me.Label9.TabIndex = 179
        Me.Label9.Text = "mm"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.Label7.Location = New System.Drawing.Point(130, 42)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(48, 16)
        Me.Label7.TabIndex = 178
        Me.Label7.Text = "%"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CBMinimum
        '
        Me.CBMinimum.Location = New System.Drawing.Point(16, 138)
        Me.CBMinimum.Name = "CBMinimum"
        Me.CBMinimum.Size = New System.Drawing.Size(110, 16)
        Me.CBMinimum.TabIndex = 13
        Me.CBMinimum.Text = "Minimum"
        '
        'CBWidthHeight
        '
        Me.CBWidthHeight.Location = New System.Drawing.Point(16, 66)
        Me.CBWidthHeight.Name = "CBWidthHeight"
        Me.CBWidthHeight.Size = New System.Drawing.Size(110, 16)
        Me.CBWidthHeight.TabIndex = 4
        Me.CBWidthHeight.Text = "W/H"
        '
        'CBTopHatFit
        '
        Me.CBTopHatFit.Location = New System.Drawing.Point(16, 42)
        Me.CBTopHatFit.Name = "CBTopHatFit"
        Me.CBTopHatFit.Size = New System.Drawing.Size(110, 16)
        Me.CBTopHatFit.TabIndex = 1
        Me.CBTopHatFit.Text = "Top Hat Fit %"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(314, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 16)
        Me.Label2.TabIndex = 171
        Me.Label2.Text = "Maximum"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(202, 10)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 16)
        Me.Label4.TabIndex = 170
        Me.Label4.Text = "Minimum"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.Label5.Location = New System.Drawing.Point(130, 10)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(40, 16)
        Me.Label5.TabIndex = 172
        Me.Label5.Text = "Units"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CBMaximum
        '
        Me.CBMaximum.Location = New System.Drawing.Point(16, 114)
        Me.CBMaximum.Name = "CBMaximum"
        Me.CBMaximum.Size = New System.Drawing.Size(110, 16)
        Me.CBMaximum.TabIndex = 10
        Me.CBMaximum.Text = "Maximum"
        '
        'CBMean
        '
        Me.CBMean.Location = New System.Drawing.Point(16, 90)
        Me.CBMean.Name = "CBMean"
        Me.CBMean.Size = New System.Drawing.Size(110, 16)
        Me.CBMean.TabIndex = 7
        Me.CBMean.Text = "Mean"
        '
        'MaxInclination
        '
        Me.MaxInclination.DecimalPlaces = 3
        Me.MaxInclination.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MaxInclination.Location = New System.Drawing.Point(314, 230)
        Me.MaxInclination.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MaxInclination.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MaxInclination.Name = "MaxInclination"
        Me.MaxInclination.Size = New System.Drawing.Size(72, 20)
        Me.MaxInclination.TabIndex = 27
        Me.MaxInclination.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MaxInclination.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MinInclination
        '
        Me.MinInclination.DecimalPlaces = 3
        Me.MinInclination.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MinInclination.Location = New System.Drawing.Point(202, 230)
        Me.MinInclination.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MinInclination.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MinInclination.Name = "MinInclination"
        Me.MinInclination.Size = New System.Drawing.Size(72, 20)
        Me.MinInclination.TabIndex = 26
        Me.MinInclination.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MinInclination.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MaxStdDevOverMean
        '
        Me.MaxStdDevOverMean.DecimalPlaces = 3
        Me.MaxStdDevOverMean.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MaxStdDevOverMean.Location = New System.Drawing.Point(314, 206)
        Me.MaxStdDevOverMean.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MaxStdDevOverMean.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MaxStdDevOverMean.Name = "MaxStdDevOverMean"
        Me.MaxStdDevOverMean.Size = New System.Drawing.Size(72, 20)
        Me.MaxStdDevOverMean.TabIndex = 24
        Me.MaxStdDevOverMean.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MaxStdDevOverMean.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MinStdDevOverMean
        '
        Me.MinStdDevOverMean.DecimalPlaces = 3
        Me.MinStdDevOverMean.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MinStdDevOverMean.Location = New System.Drawing.Point(202, 206)
        Me.MinStdDevOverMean.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MinStdDevOverMean.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MinStdDevOverMean.Name = "MinStdDevOverMean"
        Me.MinStdDevOverMean.Size = New System.Drawing.Size(72, 20)
        Me.MinStdDevOverMean.TabIndex = 23
        Me.MinStdDevOverMean.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MinStdDevOverMean.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MaxStdDev
        '
        Me.MaxStdDev.DecimalPlaces = 3
        Me.MaxStdDev.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MaxStdDev.Location = New System.Drawing.Point(314, 182)
        Me.MaxStdDev.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MaxStdDev.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MaxStdDev.Name = "MaxStdDev"
        Me.MaxStdDev.Size = New System.Drawing.Size(72, 20)
        Me.MaxStdDev.TabIndex = 21
        Me.MaxStdDev.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MaxStdDev.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MinStdDev
        '
        Me.MinStdDev.DecimalPlaces = 3
        Me.MinStdDev.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MinStdDev.Location = New System.Drawing.Point(202, 182)
        Me.MinStdDev.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MinStdDev.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MinStdDev.Name = "MinStdDev"
        Me.MinStdDev.Size = New System.Drawing.Size(72, 20)
        Me.MinStdDev.TabIndex = 20
        Me.MinStdDev.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MinStdDev.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MaxMaxOverMin
        '
        Me.MaxMaxOverMin.DecimalPlaces = 3
        Me.MaxMaxOverMin.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MaxMaxOverMin.Location = New System.Drawing.Point(314, 158)
        Me.MaxMaxOverMin.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MaxMaxOverMin.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MaxMaxOverMin.Name = "MaxMaxOverMin"
        Me.MaxMaxOverMin.Size = New System.Drawing.Size(72, 20)
        Me.MaxMaxOverMin.TabIndex = 18
        Me.MaxMaxOverMin.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MaxMaxOverMin.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MinMaxOverMin
        '
        Me.MinMaxOverMin.DecimalPlaces = 3
        Me.MinMaxOverMin.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MinMaxOverMin.Location = New System.Drawing.Point(202, 158)
        Me.MinMaxOverMin.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MinMaxOverMin.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MinMaxOverMin.Name = "MinMaxOverMin"
        Me.MinMaxOverMin.Size = New System.Drawing.Size(72, 20)
        Me.MinMaxOverMin.TabIndex = 17
        Me.MinMaxOverMin.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MinMaxOverMin.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.Label3.Location = New System.Drawing.Point(130, 210)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(48, 16)
        Me.Label3.TabIndex = 201
        Me.Label3.Text = "--"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'StdDevUnits
        '
        Me.StdDevUnits.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.StdDevUnits.Location = New System.Drawing.Point(130, 186)
        Me.StdDevUnits.Name = "StdDevUnits"
        Me.StdDevUnits.Size = New System.Drawing.Size(48, 16)
        Me.StdDevUnits.TabIndex = 200
        Me.StdDevUnits.Text = "W/cm"
        Me.StdDevUnits.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.Label8.Location = New System.Drawing.Point(130, 162)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(48, 16)
        Me.Label8.TabIndex = 199
        Me.Label8.Text = "--"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CBStdDev
        '
        Me.CBStdDev.Location = New System.Drawing.Point(16, 186)
        Me.CBStdDev.Name = "CBStdDev"
        Me.CBStdDev.Size = New System.Drawing.Size(110, 16)
        Me.CBStdDev.TabIndex = 19
        Me.CBStdDev.Text = "Std Deviation"
        '
        'CBMaxOverMin
        '
        Me.CBMaxOverMin.Location = New System.Drawing.Point(16, 162)
        Me.CBMaxOverMin.Name = "CBMaxOverMin"
        Me.CBMaxOverMin.Size = New System.Drawing.Size(110, 16)
        Me.CBMaxOverMin.TabIndex = 16
        Me.CBMaxOverMin.Text = "Max / Min"
        '
        'CBInclination
        '
        Me.CBInclination.Location = New System.Drawing.Point(16, 234)
        Me.CBInclination.Name = "CBInclination"
        Me.CBInclination.Size = New System.Drawing.Size(110, 16)
        Me.CBInclination.TabIndex = 25
        Me.CBInclination.Text = "Inclination"
        '
        'CBStdDevOverMean
        '
        Me.CBStdDevOverMean.Location = New System.Drawing.Point(16, 210)
        Me.CBStdDevOverMean.Name = "CBStdDevOverMean"
        Me.CBStdDevOverMean.Size = New System.Drawing.Size(110, 16)
        Me.CBStdDevOverMean.TabIndex = 22
        Me.CBStdDevOverMean.Text = "StdDev / Mean"
        '
        'MaximumUnits
        '
        Me.MaximumUnits.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.MaximumUnits.Location = New System.Drawing.Point(130, 114)
        Me.MaximumUnits.Name = "MaximumUnits"
        Me.MaximumUnits.Size = New System.Drawing.Size(48, 16)
        Me.MaximumUnits.TabIndex = 211
        Me.MaximumUnits.Text = "W/cm"
        Me.MaximumUnits.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.Label10.Location = New System.Drawing.Point(130, 234)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(48, 16)
        Me.Label10.TabIndex = 212
        Me.Label10.Text = "--"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TopHatPassFailDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cancel
        Me.ClientSize = New System.Drawing.Size(402, 327)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.MaximumUnits)
        Me.Controls.Add(Me.MaxInclination)
        Me.Controls.Add(Me.MinInclination)
        Me.Controls.Add(Me.MaxStdDevOverMean)
        Me.Controls.Add(Me.MinStdDevOverMean)
        Me.Controls.Add(Me.MaxStdDev)
        Me.Controls.Add(Me.MinStdDev)
        Me.Controls.Add(Me.MaxMaxOverMin)
        Me.Controls.Add(Me.MinMaxOverMin)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.StdDevUnits)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.CBStdDev)
        Me.Controls.Add(Me.CBMaxOverMin)
        Me.Controls.Add(Me.CBInclination)
        Me.Controls.Add(Me.CBStdDevOverMean)
        Me.Controls.Add(Me.cancel)
        Me.Controls.Add(Me.ok)
        Me.Controls.Add(Me.MaxMinimum)
        Me.Controls.Add(Me.MinMinimum)
        Me.Controls.Add(Me.MaxMaximum)
        Me.Controls.Add(Me.MinMaximum)
        Me.Controls.Add(Me.MaxMean)
        Me.Controls.Add(Me.MinMean)
        Me.Controls.Add(Me.MaxWidthHeight)
        Me.Controls.Add(Me.MinWidthHeight)
        Me.Controls.Add(Me.MaxTopHatFit)
        Me.Controls.Add(Me.MinTopHatFit)
        Me.Controls.Add(Me.MinimumUnits)
        Me.Controls.Add(Me.MeanUnits)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.CBMinimum)
        Me.Controls.Add(Me.CBWidthHeight)
        Me.Controls.Add(Me.CBTopHatFit)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.CBMaximum)
        Me.Controls.Add(Me.CBMean)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "TopHatPassFailDialog"
        Me.ShowInTaskbar = False
        Me.Text = "Top Hat Pass / Fail Setup"
        CType(Me.MaxMinimum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MinMinimum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MaxMaximum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MinMaximum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MaxMean, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MinMean, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MaxWidthHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MinWidthHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MaxTopHatFit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MinTopHatFit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MaxInclination, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MinInclination, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MaxStdDevOverMean, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MinStdDevOverMean, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MaxStdDev, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MinStdDev, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MaxMaxOverMin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MinMaxOverMin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
