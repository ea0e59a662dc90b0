Partial Class TopHatFitTabPage
    Inherits TwoDGraphTabPage

    Friend WithEvents InclinationCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents HelpLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents ReadoutGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents StdDevOverMeanCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents StdDeviationCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents MinorRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents MaxOverMinCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents MajorRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents MinimumCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents GBPassFail As System.Windows.Forms.GroupBox
    Friend WithEvents XRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents PassFailSetupButton As System.Windows.Forms.Button
    Friend WithEvents CBPassFailEnable As System.Windows.Forms.CheckBox
    Friend WithEvents AutoFitCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents FitPercentCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents YRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents WidthHeightCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents MeanCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents AxisGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents MaximumCheckBox As System.Windows.Forms.CheckBox

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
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
        Me.AxisGroupBox = New System.Windows.Forms.GroupBox
        Me.MinorRadioButton = New System.Windows.Forms.RadioButton
        Me.MajorRadioButton = New System.Windows.Forms.RadioButton
        Me.YRadioButton = New System.Windows.Forms.RadioButton
        Me.XRadioButton = New System.Windows.Forms.RadioButton
        Me.AutoFitCheckBox = New System.Windows.Forms.CheckBox
        Me.ReadoutGroupBox = New System.Windows.Forms.GroupBox
        Me.InclinationCheckBox = New System.Windows.Forms.CheckBox
        Me.StdDevOverMeanCheckBox = New System.Windows.Forms.CheckBox
        Me.StdDeviationCheckBox = New System.Windows.Forms.CheckBox
        Me.MaxOverMinCheckBox = New System.Windows.Forms.CheckBox
        Me.MinimumCheckBox = New System.Windows.Forms.CheckBox
        Me.MaximumCheckBox = New System.Windows.Forms.CheckBox
        Me.MeanCheckBox = New System.Windows.Forms.CheckBox
        Me.WidthHeightCheckBox = New System.Windows.Forms.CheckBox
        Me.FitPercentCheckBox = New System.Windows.Forms.CheckBox
        Me.GBPassFail = New System.Windows.Forms.GroupBox
        Me.PassFailSetupButton = New System.Windows.Forms.Button
        Me.CBPassFailEnable = New System.Windows.Forms.CheckBox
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
        Me.MinorRadioButton.Location = New System.Drawing.Point(56, 30)
        Me.MinorRadioButton.Name = "MinorRadioButton"
        Me.MinorRadioButton.Size = New System.Drawing.Size(56, 14)
        Me.MinorRadioButton.TabIndex = 5
        Me.MinorRadioButton.Text = "Minor"
        '
        'MajorRadioButton
        '
        Me.MajorRadioButton.Checked = True
        Me.MajorRadioButton.Location = New System.Drawing.Point(56, 14)
        Me.MajorRadioButton.Name = "MajorRadioButton"
        Me.MajorRadioButton.Size = New System.Drawing.Size(56, 14)
        Me.MajorRadioButton.TabIndex = 4
        Me.MajorRadioButton.TabStop = True
        Me.MajorRadioButton.Text = "Major"
        '
        'YRadioButton
        '
        Me.YRadioButton.Location = New System.Drawing.Point(8, 30)
        Me.YRadioButton.Name = "YRadioButton"
        Me.YRadioButton.Size = New System.Drawing.Size(40, 14)
        Me.YRadioButton.TabIndex = 3
        Me.YRadioButton.Text = "Y"
        '
        'XRadioButton
        '
        Me.XRadioButton.Checked = True
        Me.XRadioButton.Location = New System.Drawing.Point(8, 14)
        Me.XRadioButton.Name = "XRadioButton"
        Me.XRadioButton.Size = New System.Drawing.Size(40, 14)
        Me.XRadioButton.TabIndex = 2
        Me.XRadioButton.TabStop = True
        Me.XRadioButton.Text = "X"
        '
        'AutoFitCheckBox
        '
        Me.AutoFitCheckBox.Location = New System.Drawing.Point(14, 212)
        Me.AutoFitCheckBox.Name = "AutoFitCheckBox"
        Me.AutoFitCheckBox.Size = New System.Drawing.Size(64, 14)
        Me.AutoFitCheckBox.TabIndex = 57
        Me.AutoFitCheckBox.Text = "Auto Fit"
        '
        'ReadoutGroupBox
        '
        Me.ReadoutGroupBox.Controls.Add(Me.InclinationCheckBox)
        Me.ReadoutGroupBox.Controls.Add(Me.StdDevOverMeanCheckBox)
        Me.ReadoutGroupBox.Controls.Add(Me.StdDeviationCheckBox)
        Me.ReadoutGroupBox.Controls.Add(Me.MaxOverMinCheckBox)
        Me.ReadoutGroupBox.Controls.Add(Me.MinimumCheckBox)
        Me.ReadoutGroupBox.Controls.Add(Me.MaximumCheckBox)
        Me.ReadoutGroupBox.Controls.Add(Me.MeanCheckBox)
        Me.ReadoutGroupBox.Controls.Add(Me.WidthHeightCheckBox)
        Me.ReadoutGroupBox.Controls.Add(Me.FitPercentCheckBox)
        Me.ReadoutGroupBox.Location = New System.Drawing.Point(140, 56)
        Me.ReadoutGroupBox.Name = "ReadoutGroupBox"
        Me.ReadoutGroupBox.Size = New System.Drawing.Size(123, 160)
        Me.ReadoutGroupBox.TabIndex = 58
        Me.ReadoutGroupBox.TabStop = False
        Me.ReadoutGroupBox.Text = "Readout"
        '
        'InclinationCheckBox
        '
        Me.InclinationCheckBox.Location = New System.Drawing.Point(8, 142)
        Me.InclinationCheckBox.Name = "InclinationCheckBox"
        Me.InclinationCheckBox.Size = New System.Drawing.Size(113, 16)
        Me.InclinationCheckBox.TabIndex = 8
        Me.InclinationCheckBox.Text = "Inclination"
        '
        'StdDevOverMeanCheckBox
        '
        Me.StdDevOverMeanCheckBox.Location = New System.Drawing.Point(8, 126)
        Me.StdDevOverMeanCheckBox.Name = "StdDevOverMeanCheckBox"
        Me.StdDevOverMeanCheckBox.Size = New System.Drawing.Size(113, 16)
        Me.StdDevOverMeanCheckBox.TabIndex = 7
        Me.StdDevOverMeanCheckBox.Text = "StdDev/Mean"
        '
        'StdDeviationCheckBox
        '
        Me.StdDeviationCheckBox.Location = New System.Drawing.Point(8, 110)
        Me.StdDeviationCheckBox.Name = "StdDeviationCheckBox"
        Me.StdDeviationCheckBox.Size = New System.Drawing.Size(113, 16)
        Me.StdDeviationCheckBox.TabIndex = 6
        Me.StdDeviationCheckBox.Text = "Std Deviation"
        '
        'MaxOverMinCheckBox
        '
        Me.MaxOverMinCheckBox.Location = New System.Drawing.Point(8, 94)
        Me.MaxOverMinCheckBox.Name = "MaxOverMinCheckBox"
        Me.MaxOverMinCheckBox.Size = New System.Drawing.Size(113, 16)
        Me.MaxOverMinCheckBox.TabIndex = 5
        Me.MaxOverMinCheckBox.Text = "Max/Min"
        '
        'MinimumCheckBox
        '
        Me.MinimumCheckBox.Location = New System.Drawing.Point(8, 78)
        Me.MinimumCheckBox.Name = "MinimumCheckBox"
        Me.MinimumCheckBox.Size = New System.Drawing.Size(113, 16)
        Me.MinimumCheckBox.TabIndex = 4
        Me.MinimumCheckBox.Text = "Minimum"
        '
        'MaximumCheckBox
        '
        Me.MaximumCheckBox.Location = New System.Drawing.Point(8, 62)
        Me.MaximumCheckBox.Name = "MaximumCheckBox"
        Me.MaximumCheckBox.Size = New System.Drawing.Size(113, 16)
        Me.MaximumCheckBox.TabIndex = 3
        Me.MaximumCheckBox.Text = "Maximum"
        '
        'MeanCheckBox
        '
        Me.MeanCheckBox.Location = New System.Drawing.Point(8, 46)
        Me.MeanCheckBox.Name = "MeanCheckBox"
        Me.MeanCheckBox.Size = New System.Drawing.Size(113, 16)
        Me.MeanCheckBox.TabIndex = 2
        Me.MeanCheckBox.Text = "Mean"
        '
        'WidthHeightCheckBox
        '
        Me.WidthHeightCheckBox.Location = New System.Drawing.Point(8, 30)
        Me.WidthHeightCheckBox.Name = "WidthHeightCheckBox"
        Me.WidthHeightCheckBox.Size = New System.Drawing.Size(113, 16)
        Me.WidthHeightCheckBox.TabIndex = 1
        Me.WidthHeightCheckBox.Text = "Width"
        '
        'FitPercentCheckBox
        '
        Me.FitPercentCheckBox.Location = New System.Drawing.Point(8, 14)
        Me.FitPercentCheckBox.Name = "FitPercentCheckBox"
        Me.FitPercentCheckBox.Size = New System.Drawing.Size(113, 16)
        Me.FitPercentCheckBox.TabIndex = 0
        Me.FitPercentCheckBox.Text = "Top Hat Fit"
        '
        'GBPassFail
        '
        Me.GBPassFail.Controls.Add(Me.PassFailSetupButton)
        Me.GBPassFail.Controls.Add(Me.CBPassFailEnable)
        Me.GBPassFail.Location = New System.Drawing.Point(8, 182)
        Me.GBPassFail.Name = "GBPassFail"
        Me.GBPassFail.Size = New System.Drawing.Size(123, 28)
        Me.GBPassFail.TabIndex = 86
        Me.GBPassFail.TabStop = False
        '
        'PassFailSetupButton
        '
        Me.PassFailSetupButton.Location = New System.Drawing.Point(86, 10)
        Me.PassFailSetupButton.Name = "PassFailSetupButton"
        Me.PassFailSetupButton.Size = New System.Drawing.Size(32, 14)
        Me.PassFailSetupButton.TabIndex = 1
        Me.PassFailSetupButton.Text = "..."
        Me.PassFailSetupButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CBPassFailEnable
        '
        Me.CBPassFailEnable.Location = New System.Drawing.Point(6, 8)
        Me.CBPassFailEnable.Name = "CBPassFailEnable"
        Me.CBPassFailEnable.Size = New System.Drawing.Size(70, 16)
        Me.CBPassFailEnable.TabIndex = 0
        Me.CBPassFailEnable.Text = "Pass/Fail"
        '
        'HelpLinkLabel
        '
        Me.HelpLinkLabel.LinkColor = System.Drawing.Color.Red
        Me.HelpLinkLabel.Location = New System.Drawing.Point(90, 212)
        Me.HelpLinkLabel.Name = "HelpLinkLabel"
        Me.HelpLinkLabel.Size = New System.Drawing.Size(28, 14)
        Me.HelpLinkLabel.TabIndex = 115
        Me.HelpLinkLabel.TabStop = True
        Me.HelpLinkLabel.Text = "Help"
        '
        'TopHatFitTabPage
        '
        Me.ClientSize = New System.Drawing.Size(272, 270)
        Me.Controls.Add(Me.HelpLinkLabel)
        Me.Controls.Add(Me.GBPassFail)
        Me.Controls.Add(Me.ReadoutGroupBox)
        Me.Controls.Add(Me.AutoFitCheckBox)
        Me.Controls.Add(Me.AxisGroupBox)
        Me.Name = "TopHatFitTabPage"
        Me.Text = "Top Hat Fit"
        Me.AxisGroupBox.ResumeLayout(False)
        Me.ReadoutGroupBox.ResumeLayout(False)
        Me.GBPassFail.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
