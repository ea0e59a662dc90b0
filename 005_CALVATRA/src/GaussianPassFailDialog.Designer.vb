<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class GaussianPassFailDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cancel As System.Windows.Forms.Button
    Friend WithEvents ok As System.Windows.Forms.Button
    Friend WithEvents CBW As System.Windows.Forms.CheckBox
    Friend WithEvents CBPeakHeight As System.Windows.Forms.CheckBox
    Friend WithEvents CB2W As System.Windows.Forms.CheckBox
    Friend WithEvents MaxW As System.Windows.Forms.NumericUpDown
    Friend WithEvents MinW As System.Windows.Forms.NumericUpDown
    Friend WithEvents Max2W As System.Windows.Forms.NumericUpDown
    Friend WithEvents Min2W As System.Windows.Forms.NumericUpDown
    Friend WithEvents MaxFwhm As System.Windows.Forms.NumericUpDown
    Friend WithEvents MinFwhm As System.Windows.Forms.NumericUpDown
    Friend WithEvents MaxCorrelation As System.Windows.Forms.NumericUpDown
    Friend WithEvents MinCorrelation As System.Windows.Forms.NumericUpDown
    Friend WithEvents MaxPeakHeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents MinPeakHeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents CBCorrelation As System.Windows.Forms.CheckBox
    Friend WithEvents CBFwhm As System.Windows.Forms.CheckBox
    Friend WithEvents PeakHeightUnits As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents MaxModulation As System.Windows.Forms.NumericUpDown
    Friend WithEvents MinModulation As System.Windows.Forms.NumericUpDown
    Friend WithEvents MaxPeakToAverage As System.Windows.Forms.NumericUpDown
    Friend WithEvents MinPeakToAverage As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents CBModulation As System.Windows.Forms.CheckBox
    Friend WithEvents CBPeakToAverage As System.Windows.Forms.CheckBox
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.PeakHeightUnits = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.CBPeakHeight = New System.Windows.Forms.CheckBox
        Me.CB2W = New System.Windows.Forms.CheckBox
        Me.CBW = New System.Windows.Forms.CheckBox
        Me.MaxW = New System.Windows.Forms.NumericUpDown
        Me.MinW = New System.Windows.Forms.NumericUpDown
        Me.Max2W = New System.Windows.Forms.NumericUpDown
        Me.Min2W = New System.Windows.Forms.NumericUpDown
        Me.MaxFwhm = New System.Windows.Forms.NumericUpDown
        Me.MinFwhm = New System.Windows.Forms.NumericUpDown
        Me.MaxCorrelation = New System.Windows.Forms.NumericUpDown
        Me.MinCorrelation = New System.Windows.Forms.NumericUpDown
        Me.MaxPeakHeight = New System.Windows.Forms.NumericUpDown
        Me.MinPeakHeight = New System.Windows.Forms.NumericUpDown
        Me.cancel = New System.Windows.Forms.Button
        Me.ok = New System.Windows.Forms.Button
        Me.CBCorrelation = New System.Windows.Forms.CheckBox
        Me.CBFwhm = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.MaxModulation = New System.Windows.Forms.NumericUpDown
        Me.MinModulation = New System.Windows.Forms.NumericUpDown
        Me.MaxPeakToAverage = New System.Windows.Forms.NumericUpDown
        Me.MinPeakToAverage = New System.Windows.Forms.NumericUpDown
        Me.Label6 = New System.Windows.Forms.Label
        Me.CBModulation = New System.Windows.Forms.CheckBox
        Me.CBPeakToAverage = New System.Windows.Forms.CheckBox
        CType(Me.MaxW, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MinW, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Max2W, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Min2W, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MaxFwhm, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MinFwhm, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MaxCorrelation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MinCorrelation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MaxPeakHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MinPeakHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MaxModulation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MinModulation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MaxPeakToAverage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MinPeakToAverage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(304, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 16)
        Me.Label2.TabIndex = 125
        Me.Label2.Text = "Maximum"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(192, 10)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 16)
        Me.Label4.TabIndex = 124
        Me.Label4.Text = "Minimum"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.Label5.Location = New System.Drawing.Point(128, 10)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(40, 16)
        Me.Label5.TabIndex = 126
        Me.Label5.Text = "Units"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PeakHeightUnits
        '
        Me.PeakHeightUnits.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.PeakHeightUnits.Location = New System.Drawing.Point(128, 138)
        Me.PeakHeightUnits.Name = "PeakHeightUnits"
        Me.PeakHeightUnits.Size = New System.Drawing.Size(48, 16)
        Me.PeakHeightUnits.TabIndex = 156
        Me.PeakHeightUnits.Text = "W/cm"
        Me.PeakHeightUnits.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.Label11.Location = New System.Drawing.Point(128, 90)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(48, 16)
        Me.Label11.TabIndex = 154
        Me.Label11.Text = "mm"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.Label9.Location = New System.Drawing.Point(128, 66)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(48, 16)
        Me.Label9.TabIndex = 153
        Me.Label9.Text = "mm"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.Label7.Location = New System.Drawing.Point(128, 42)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(48, 16)
        Me.Label7.TabIndex = 152
        Me.Label7.Text = "mm"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CBPeakHeight
        '
        Me.CBPeakHeight.Location = New System.Drawing.Point(16, 138)
        Me.CBPeakHeight.Name = "CBPeakHeight"
        Me.CBPeakHeight.Size = New System.Drawing.Size(96, 16)
        Me.CBPeakHeight.TabIndex = 13
        Me.CBPeakHeight.Text = "Peak Height"
        '
        'CB2W
        '
        Me.CB2W.Location = New System.Drawing.Point(16, 66)
        Me.CB2W.Name = "CB2W"
        Me.CB2W.Size = New System.Drawing.Size(96, 16)
        Me.CB2W.TabIndex = 4
        Me.CB2W.Text = "2w"
        '
        'CBW
        '
        Me.CBW.Location = New System.Drawing.Point(16, 42)
        Me.CBW.Name = "CBW"
        Me.CBW.Size = New System.Drawing.Size(96, 16)
        Me.CBW.TabIndex = 1
        Me.CBW.Text = "w"
        '
        'MaxW
        '
        Me.MaxW.DecimalPlaces = 3
        Me.MaxW.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MaxW.Location = New System.Drawing.Point(304, 38)
        Me.MaxW.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MaxW.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MaxW.Name = "MaxW"
        Me.MaxW.Size = New System.Drawing.Size(72, 20)
        Me.MaxW.TabIndex = 3
        Me.MaxW.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MaxW.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MinW
        '
        Me.MinW.DecimalPlaces = 3
        Me.MinW.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MinW.Location = New System.Drawing.Point(192, 38)
        Me.MinW.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MinW.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MinW.Name = "MinW"
        Me.MinW.Size = New System.Drawing.Size(72, 20)
        Me.MinW.TabIndex = 2
        Me.MinW.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MinW.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'Max2W
        '
        Me.Max2W.DecimalPlaces = 3
        Me.Max2W.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.Max2W.Location = New System.Drawing.Point(304, 62)
        Me.Max2W.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.Max2W.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.Max2W.Name = "Max2W"
        Me.Max2W.Size = New System.Drawing.Size(72, 20)
        Me.Max2W.TabIndex = 6
        Me.Max2W.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Max2W.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'Min2W
        '
        Me.Min2W.DecimalPlaces = 3
        Me.Min2W.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.Min2W.Location = New System.Drawing.Point(192, 62)
        Me.Min2W.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.Min2W.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.Min2W.Name = "Min2W"
        Me.Min2W.Size = New System.Drawing.Size(72, 20)
        Me.Min2W.TabIndex = 5
        Me.Min2W.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Min2W.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MaxFwhm
        '
        Me.MaxFwhm.DecimalPlaces = 3
        Me.MaxFwhm.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MaxFwhm.Location = New System.Drawing.Point(304, 86)
        Me.MaxFwhm.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MaxFwhm.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MaxFwhm.Name = "MaxFwhm"
        Me.MaxFwhm.Size = New System.Drawing.Size(72, 20)
        Me.MaxFwhm.TabIndex = 9
        Me.MaxFwhm.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MaxFwhm.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MinFwhm
        '
        Me.MinFwhm.DecimalPlaces = 3
        Me.MinFwhm.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MinFwhm.Location = New System.Drawing.Point(192, 86)
        Me.MinFwhm.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MinFwhm.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MinFwhm.Name = "MinFwhm"
        Me.MinFwhm.Size = New System.Drawing.Size(72, 20)
        Me.MinFwhm.TabIndex = 8
        Me.MinFwhm.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MinFwhm.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MaxCorrelation
        '
        Me.MaxCorrelation.DecimalPlaces = 3
        Me.MaxCorrelation.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MaxCorrelation.Location = New System.Drawing.Point(304, 110)
        Me.MaxCorrelation.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MaxCorrelation.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MaxCorrelation.Name = "MaxCorrelation"
        Me.MaxCorrelation.Size = New System.Drawing.Size(72, 20)
        Me.MaxCorrelation.TabIndex = 12
        Me.MaxCorrelation.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MaxCorrelation.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MinCorrelation
        '
        Me.MinCorrelation.DecimalPlaces = 3
        Me.MinCorrelation.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MinCorrelation.Location = New System.Drawing.Point(192, 110)
        Me.MinCorrelation.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MinCorrelation.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MinCorrelation.Name = "MinCorrelation"
        Me.MinCorrelation.Size = New System.Drawing.Size(72, 20)
        Me.MinCorrelation.TabIndex = 11
        Me.MinCorrelation.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MinCorrelation.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MaxPeakHeight
        '
        Me.MaxPeakHeight.DecimalPlaces = 3
        Me.MaxPeakHeight.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MaxPeakHeight.Location = New System.Drawing.Point(304, 134)
        Me.MaxPeakHeight.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MaxPeakHeight.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MaxPeakHeight.Name = "MaxPeakHeight"
        Me.MaxPeakHeight.Size = New System.Drawing.Size(72, 20)
        Me.MaxPeakHeight.TabIndex = 15
        Me.MaxPeakHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MaxPeakHeight.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MinPeakHeight
        '
        Me.MinPeakHeight.DecimalPlaces = 3
        Me.MinPeakHeight.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MinPeakHeight.Location = New System.Drawing.Point(192, 134)
        Me.MinPeakHeight.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MinPeakHeight.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MinPeakHeight.Name = "MinPeakHeight"
        Me.MinPeakHeight.Size = New System.Drawing.Size(72, 20)
        Me.MinPeakHeight.TabIndex = 14
        Me.MinPeakHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MinPeakHeight.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'cancel
        '
        Me.cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cancel.Location = New System.Drawing.Point(216, 224)
        Me.cancel.Name = "cancel"
        Me.cancel.Size = New System.Drawing.Size(96, 32)
        Me.cancel.TabIndex = 23
        Me.cancel.Text = "Cancel"
        '
        'ok
        '
        Me.ok.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.ok.Location = New System.Drawing.Point(72, 224)
        Me.ok.Name = "ok"
        Me.ok.Size = New System.Drawing.Size(96, 32)
        Me.ok.TabIndex = 22
        Me.ok.Text = "OK"
        '
        'CBCorrelation
        '
        Me.CBCorrelation.Location = New System.Drawing.Point(16, 114)
        Me.CBCorrelation.Name = "CBCorrelation"
        Me.CBCorrelation.Size = New System.Drawing.Size(96, 16)
        Me.CBCorrelation.TabIndex = 10
        Me.CBCorrelation.Text = "Correlation"
        '
        'CBFwhm
        '
        Me.CBFwhm.Location = New System.Drawing.Point(16, 90)
        Me.CBFwhm.Name = "CBFwhm"
        Me.CBFwhm.Size = New System.Drawing.Size(96, 16)
        Me.CBFwhm.TabIndex = 7
        Me.CBFwhm.Text = "FWHM"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.Label1.Location = New System.Drawing.Point(128, 114)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 16)
        Me.Label1.TabIndex = 170
        Me.Label1.Text = "--"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.Label3.Location = New System.Drawing.Point(128, 162)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(48, 16)
        Me.Label3.TabIndex = 178
        Me.Label3.Text = "--"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MaxModulation
        '
        Me.MaxModulation.DecimalPlaces = 3
        Me.MaxModulation.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MaxModulation.Location = New System.Drawing.Point(304, 182)
        Me.MaxModulation.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MaxModulation.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MaxModulation.Name = "MaxModulation"
        Me.MaxModulation.Size = New System.Drawing.Size(72, 20)
        Me.MaxModulation.TabIndex = 21
        Me.MaxModulation.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MaxModulation.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MinModulation
        '
        Me.MinModulation.DecimalPlaces = 3
        Me.MinModulation.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MinModulation.Location = New System.Drawing.Point(192, 182)
        Me.MinModulation.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MinModulation.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MinModulation.Name = "MinModulation"
        Me.MinModulation.Size = New System.Drawing.Size(72, 20)
        Me.MinModulation.TabIndex = 20
        Me.MinModulation.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MinModulation.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MaxPeakToAverage
        '
        Me.MaxPeakToAverage.DecimalPlaces = 3
        Me.MaxPeakToAverage.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MaxPeakToAverage.Location = New System.Drawing.Point(304, 158)
        Me.MaxPeakToAverage.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MaxPeakToAverage.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MaxPeakToAverage.Name = "MaxPeakToAverage"
        Me.MaxPeakToAverage.Size = New System.Drawing.Size(72, 20)
        Me.MaxPeakToAverage.TabIndex = 18
        Me.MaxPeakToAverage.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MaxPeakToAverage.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'MinPeakToAverage
        '
        Me.MinPeakToAverage.DecimalPlaces = 3
        Me.MinPeakToAverage.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.MinPeakToAverage.Location = New System.Drawing.Point(192, 158)
        Me.MinPeakToAverage.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MinPeakToAverage.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.MinPeakToAverage.Name = "MinPeakToAverage"
        Me.MinPeakToAverage.Size = New System.Drawing.Size(72, 20)
        Me.MinPeakToAverage.TabIndex = 17
        Me.MinPeakToAverage.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MinPeakToAverage.Value = New Decimal(New Integer() {1234, 0, 0, 196608})
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.Label6.Location = New System.Drawing.Point(128, 186)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(48, 16)
        Me.Label6.TabIndex = 177
        Me.Label6.Text = "%"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CBModulation
        '
        Me.CBModulation.Location = New System.Drawing.Point(16, 186)
        Me.CBModulation.Name = "CBModulation"
        Me.CBModulation.Size = New System.Drawing.Size(96, 16)
        Me.CBModulation.TabIndex = 19
        Me.CBModulation.Text = "Modulation"
        '
        'CBPeakToAverage
        '
        Me.CBPeakToAverage.Location = New System.Drawing.Point(16, 162)
        Me.CBPeakToAverage.Name = "CBPeakToAverage"
        Me.CBPeakToAverage.Size = New System.Drawing.Size(112, 16)
        Me.CBPeakToAverage.TabIndex = 16
        Me.CBPeakToAverage.Text = "Peak to Average"
        '
        'GaussianPassFailDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cancel
        Me.ClientSize = New System.Drawing.Size(386, 271)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.MaxModulation)
        Me.Controls.Add(Me.MinModulation)
        Me.Controls.Add(Me.MaxPeakToAverage)
        Me.Controls.Add(Me.MinPeakToAverage)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.CBModulation)
        Me.Controls.Add(Me.CBPeakToAverage)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cancel)
        Me.Controls.Add(Me.ok)
        Me.Controls.Add(Me.MaxPeakHeight)
        Me.Controls.Add(Me.MinPeakHeight)
        Me.Controls.Add(Me.MaxCorrelation)
        Me.Controls.Add(Me.MinCorrelation)
        Me.Controls.Add(Me.MaxFwhm)
        Me.Controls.Add(Me.MinFwhm)
        Me.Controls.Add(Me.Max2W)
        Me.Controls.Add(Me.Min2W)
        Me.Controls.Add(Me.MaxW)
        Me.Controls.Add(Me.MinW)
        Me.Controls.Add(Me.PeakHeightUnits)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.CBPeakHeight)
        Me.Controls.Add(Me.CB2W)
        Me.Controls.Add(Me.CBW)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.CBCorrelation)
        Me.Controls.Add(Me.CBFwhm)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "GaussianPassFailDialog"
        Me.ShowInTaskbar = False
        Me.Text = "Gaussian Pass / Fail Setup"
        CType(Me.MaxW, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MinW, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Max2W, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Min2W, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MaxFwhm, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MinFwhm, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MaxCorrelation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MinCorrelation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MaxPeakHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MinPeakHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MaxModulation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MinModulation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MaxPeakToAverage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MinPeakToAverage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
