Partial Class GaussianFitTabPage
    Inherits CALVATRA.TwoDGraphTabPage

    'GaussianFitTabPage overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows.Forms Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows.Forms Form Designer
    'It can be modified using the Windows.Forms Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.AxisGroupBox = New System.Windows.Forms.GroupBox
        Me.MinorRadioButton = New System.Windows.Forms.RadioButton
        Me.MajorRadioButton = New System.Windows.Forms.RadioButton
        Me.YRadioButton = New System.Windows.Forms.RadioButton
        Me.XRadioButton = New System.Windows.Forms.RadioButton
        Me.ReadoutGroupBox = New System.Windows.Forms.GroupBox
        Me.ModulationLabel = New System.Windows.Forms.LinkLabel
        Me.ModulationCheckBox = New System.Windows.Forms.CheckBox
        Me.PeakToAverageCheckBox = New System.Windows.Forms.CheckBox
        Me.PeakHeightCheckBox = New System.Windows.Forms.CheckBox
        Me.CorrelationCheckBox = New System.Windows.Forms.CheckBox
        Me.FWHMCheckBox = New System.Windows.Forms.CheckBox
        Me.W2CheckBox = New System.Windows.Forms.CheckBox
        Me.WCheckBox = New System.Windows.Forms.CheckBox
        Me.AutoSubtractBaselineCheckBox = New System.Windows.Forms.CheckBox
        Me.CalculationLimitLabel = New System.Windows.Forms.LinkLabel
        Me.CalculationLimitCaptionLabel = New System.Windows.Forms.Label
        Me.GBPassFail = New System.Windows.Forms.GroupBox
        Me.PassFailSetupButton = New System.Windows.Forms.Button
        Me.CBPassFailEnable = New System.Windows.Forms.CheckBox
        Me.ModulationContextMenu = New System.Windows.Forms.ContextMenu
        Me.ManualMenu = New System.Windows.Forms.MenuItem
        Me.BestMenu = New System.Windows.Forms.MenuItem
        Me.WorstMenu = New System.Windows.Forms.MenuItem
        Me.HelpLinkLabel = New System.Windows.Forms.LinkLabel
        Me.AxisGroupBox.SuspendLayout()
        Me.ReadoutGroupBox.SuspendLayout()
        Me.GBPassFail.SuspendLayout()
        Me.SuspendLayout()
        '
        'AxisGroupBox
        '
        Me.AxisGroupBox.Controls.Add(Me.MinorRadioButton)
        Me.AxisGroupBox.Controls.Add(Me.MajorRadioButton)
        Me.AxisGroupBox.Controls.Add(Me.YRadioButton)
        Me.AxisGroupBox.Controls.Add(Me.XRadioButton)
        Me.AxisGroupBox.Location = New System.Drawing.Point(140, 4)
        Me.AxisGroupBox.Name = "AxisGroupBox"
        Me.AxisGroupBox.Size = New System.Drawing.Size(123, 48)
        Me.AxisGroupBox.TabIndex = 12
        Me.AxisGroupBox.TabStop = False
        Me.AxisGroupBox.Text = "Axis"
        '
        'MinorRadioButton
        '
        Me.MinorRadioButton.Checked = True
        Me.MinorRadioButton.Location = New System.Drawing.Point(56, 30)
        Me.MinorRadioButton.Name = "MinorRadioButton"
        Me.MinorRadioButton.Size = New System.Drawing.Size(56, 16)
        Me.MinorRadioButton.TabIndex = 5
        Me.MinorRadioButton.TabStop = True
        Me.MinorRadioButton.Text = "Minor"
        '
        'MajorRadioButton
        '
        Me.MajorRadioButton.Checked = True
        Me.MajorRadioButton.Location = New System.Drawing.Point(56, 14)
        Me.MajorRadioButton.Name = "MajorRadioButton"
        Me.MajorRadioButton.Size = New System.Drawing.Size(56, 16)
        Me.MajorRadioButton.TabIndex = 4
        Me.MajorRadioButton.TabStop = True
        Me.MajorRadioButton.Text = "Major"
        '
        'YRadioButton
        '
        Me.YRadioButton.Location = New System.Drawing.Point(8, 30)
        Me.YRadioButton.Name = "YRadioButton"
        Me.YRadioButton.Size = New System.Drawing.Size(40, 16)
        Me.YRadioButton.TabIndex = 3
        Me.YRadioButton.Text = "Y"
        '
        'XRadioButton
        '
        Me.XRadioButton.Checked = True
        Me.XRadioButton.Location = New System.Drawing.Point(8, 14)
        Me.XRadioButton.Name = "XRadioButton"
        Me.XRadioButton.Size = New System.Drawing.Size(40, 16)
        Me.XRadioButton.TabIndex = 2
        Me.XRadioButton.TabStop = True
        Me.XRadioButton.Text = "X"
        '
        'ReadoutGroupBox
        '
        Me.ReadoutGroupBox.Controls.Add(Me.ModulationLabel)
        Me.ReadoutGroupBox.Controls.Add(Me.ModulationCheckBox)
        Me.ReadoutGroupBox.Controls.Add(Me.PeakToAverageCheckBox)
        Me.ReadoutGroupBox.Controls.Add(Me.PeakHeightCheckBox)
        Me.ReadoutGroupBox.Controls.Add(Me.CorrelationCheckBox)
        Me.ReadoutGroupBox.Controls.Add(Me.FWHMCheckBox)
        Me.ReadoutGroupBox.Controls.Add(Me.W2CheckBox)
        Me.ReadoutGroupBox.Controls.Add(Me.WCheckBox)
        Me.ReadoutGroupBox.Location = New System.Drawing.Point(140, 56)
        Me.ReadoutGroupBox.Name = "ReadoutGroupBox"
        Me.ReadoutGroupBox.Size = New System.Drawing.Size(123, 126)
        Me.ReadoutGroupBox.TabIndex = 58
        Me.ReadoutGroupBox.TabStop = False
        Me.ReadoutGroupBox.Text = "Readout"
        '
        'ModulationLabel
        '
        Me.ModulationLabel.ActiveLinkColor = System.Drawing.Color.Blue
        Me.ModulationLabel.Location = New System.Drawing.Point(78, 108)
        Me.ModulationLabel.Name = "ModulationLabel"
        Me.ModulationLabel.Size = New System.Drawing.Size(42, 16)
        Me.ModulationLabel.TabIndex = 7
        Me.ModulationLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ModulationCheckBox
        '
        Me.ModulationCheckBox.Location = New System.Drawing.Point(6, 108)
        Me.ModulationCheckBox.Name = "ModulationCheckBox"
        Me.ModulationCheckBox.Size = New System.Drawing.Size(82, 16)
        Me.ModulationCheckBox.TabIndex = 6
        Me.ModulationCheckBox.Text = "Modulation"
        '
        'PeakToAverageCheckBox
        '
        Me.PeakToAverageCheckBox.Location = New System.Drawing.Point(6, 92)
        Me.PeakToAverageCheckBox.Name = "PeakToAverageCheckBox"
        Me.PeakToAverageCheckBox.Size = New System.Drawing.Size(108, 16)
        Me.PeakToAverageCheckBox.TabIndex = 5
        Me.PeakToAverageCheckBox.Text = "Peak to Average"
        '
        'PeakHeightCheckBox
        '
        Me.PeakHeightCheckBox.Location = New System.Drawing.Point(6, 76)
        Me.PeakHeightCheckBox.Name = "PeakHeightCheckBox"
        Me.PeakHeightCheckBox.Size = New System.Drawing.Size(113, 16)
        Me.PeakHeightCheckBox.TabIndex = 4
        Me.PeakHeightCheckBox.Text = "Peak Height"
        '
        'CorrelationCheckBox
        '
        Me.CorrelationCheckBox.Location = New System.Drawing.Point(6, 60)
        Me.CorrelationCheckBox.Name = "CorrelationCheckBox"
        Me.CorrelationCheckBox.Size = New System.Drawing.Size(113, 16)
        Me.CorrelationCheckBox.TabIndex = 3
        Me.CorrelationCheckBox.Text = "Correlation"
        '
        'FWHMCheckBox
        '
        Me.FWHMCheckBox.Location = New System.Drawing.Point(6, 44)
        Me.FWHMCheckBox.Name = "FWHMCheckBox"
        Me.FWHMCheckBox.Size = New System.Drawing.Size(113, 16)
        Me.FWHMCheckBox.TabIndex = 2
        Me.FWHMCheckBox.Text = "FWHM"
        '
        'W2CheckBox
        '
        Me.W2CheckBox.Location = New System.Drawing.Point(6, 28)
        Me.W2CheckBox.Name = "W2CheckBox"
        Me.W2CheckBox.Size = New System.Drawing.Size(113, 16)
        Me.W2CheckBox.TabIndex = 1
        Me.W2CheckBox.Text = "2w"
        '
        'WCheckBox
        '
        Me.WCheckBox.Location = New System.Drawing.Point(6, 12)
        Me.WCheckBox.Name = "WCheckBox"
        Me.WCheckBox.Size = New System.Drawing.Size(113, 16)
        Me.WCheckBox.TabIndex = 0
        Me.WCheckBox.Text = "w"
        '
        'AutoSubtractBaselineCheckBox
        '
        Me.AutoSubtractBaselineCheckBox.Location = New System.Drawing.Point(146, 184)
        Me.AutoSubtractBaselineCheckBox.Name = "AutoSubtractBaselineCheckBox"
        Me.AutoSubtractBaselineCheckBox.Size = New System.Drawing.Size(92, 26)
        Me.AutoSubtractBaselineCheckBox.TabIndex = 57
        Me.AutoSubtractBaselineCheckBox.Text = "Auto Subtract Baseline"
        '
        'CalculationLimitLabel
        '
        Me.CalculationLimitLabel.ActiveLinkColor = System.Drawing.Color.Blue
        Me.CalculationLimitLabel.Font = New System.Drawing.Font("Symbol", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.CalculationLimitLabel.Location = New System.Drawing.Point(234, 208)
        Me.CalculationLimitLabel.Name = "CalculationLimitLabel"
        Me.CalculationLimitLabel.Size = New System.Drawing.Size(28, 16)
        Me.CalculationLimitLabel.TabIndex = 84
        Me.CalculationLimitLabel.TabStop = True
        Me.CalculationLimitLabel.Text = "3 × s"
        '
        'CalculationLimitCaptionLabel
        '
        Me.CalculationLimitCaptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.CalculationLimitCaptionLabel.Location = New System.Drawing.Point(146, 208)
        Me.CalculationLimitCaptionLabel.Name = "CalculationLimitCaptionLabel"
        Me.CalculationLimitCaptionLabel.Size = New System.Drawing.Size(96, 14)
        Me.CalculationLimitCaptionLabel.TabIndex = 83
        Me.CalculationLimitCaptionLabel.Text = "Calculation Limit -"
        '
        'GBPassFail
        '
        Me.GBPassFail.Controls.Add(Me.PassFailSetupButton)
        Me.GBPassFail.Controls.Add(Me.CBPassFailEnable)
        Me.GBPassFail.Location = New System.Drawing.Point(8, 184)
        Me.GBPassFail.Name = "GBPassFail"
        Me.GBPassFail.Size = New System.Drawing.Size(124, 34)
        Me.GBPassFail.TabIndex = 85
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
        'ModulationContextMenu
        '
        Me.ModulationContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ManualMenu, Me.BestMenu, Me.WorstMenu})
        '
        'ManualMenu
        '
        Me.ManualMenu.Index = 0
        Me.ManualMenu.Text = "Manual"
        '
        'BestMenu
        '
        Me.BestMenu.Index = 1
        Me.BestMenu.Text = "Best case"
        '
        'WorstMenu
        '
        Me.WorstMenu.Index = 2
        Me.WorstMenu.Text = "Worst case"
        '
        'HelpLinkLabel
        '
        Me.HelpLinkLabel.LinkColor = System.Drawing.Color.Red
        Me.HelpLinkLabel.Location = New System.Drawing.Point(238, 184)
        Me.HelpLinkLabel.Name = "HelpLinkLabel"
        Me.HelpLinkLabel.Size = New System.Drawing.Size(28, 14)
        Me.HelpLinkLabel.TabIndex = 116
        Me.HelpLinkLabel.TabStop = True
        Me.HelpLinkLabel.Text = "Help"
        '
        'GaussianFitTabPage
        '
        Me.ClientSize = New System.Drawing.Size(272, 270)
        Me.Controls.Add(Me.HelpLinkLabel)
        Me.Controls.Add(Me.GBPassFail)
        Me.Controls.Add(Me.AxisGroupBox)
        Me.Controls.Add(Me.ReadoutGroupBox)
        Me.Controls.Add(Me.AutoSubtractBaselineCheckBox)
        Me.Controls.Add(Me.CalculationLimitLabel)
        Me.Controls.Add(Me.CalculationLimitCaptionLabel)
        Me.Name = "GaussianFitTabPage"
        Me.Text = "Gaussian Fit"
        Me.AxisGroupBox.ResumeLayout(False)
        Me.ReadoutGroupBox.ResumeLayout(False)
        Me.GBPassFail.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents AxisGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents YRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents XRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ReadoutGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents WCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents W2CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents FWHMCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents CorrelationCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents PeakHeightCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents AutoSubtractBaselineCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents CalculationLimitLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents CalculationLimitCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents GBPassFail As System.Windows.Forms.GroupBox
    Friend WithEvents PassFailSetupButton As System.Windows.Forms.Button
    Friend WithEvents CBPassFailEnable As System.Windows.Forms.CheckBox
    Friend WithEvents ModulationCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents PeakToAverageCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ModulationContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents ManualMenu As System.Windows.Forms.MenuItem
    Friend WithEvents BestMenu As System.Windows.Forms.MenuItem
    Friend WithEvents WorstMenu As System.Windows.Forms.MenuItem
    Friend WithEvents ModulationLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents MajorRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents MinorRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents HelpLinkLabel As System.Windows.Forms.LinkLabel
End Class
