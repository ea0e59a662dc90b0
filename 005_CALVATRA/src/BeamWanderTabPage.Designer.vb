Partial Class BeamWanderTabPage
    Inherits System.Windows.Forms.TabPage

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents MeanCentroidCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents StdDevCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DistanceFromLastCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DistanceFromMeanCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents LargestPtoPCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ReadoutGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents DistanceLabel As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents LimitLabel As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents LimitTimeLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents ClearButton As System.Windows.Forms.Button
    Friend WithEvents CenterButton As System.Windows.Forms.Button
    Friend WithEvents DecenterButton As System.Windows.Forms.Button
    Friend WithEvents PrintButton As System.Windows.Forms.Button
    Friend WithEvents SaveButton As System.Windows.Forms.Button
    Friend WithEvents FreezeButton As System.Windows.Forms.Button
    Friend WithEvents LogDataGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents LogSetupButton As System.Windows.Forms.Button
    Friend WithEvents LogDisplayNameLabel As System.Windows.Forms.Label
    Friend WithEvents LogDataCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents CentroidLocationCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents CentroidLabel As System.Windows.Forms.Label
    Friend WithEvents RateLabel As System.Windows.Forms.Label
    Friend WithEvents RateDisplayLabel As System.Windows.Forms.Label
    Friend WithEvents LogTypeContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents LimitUnitsContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents UnitsLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents UnitsContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents LogTypeLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents LimitIntegerTextBox As CALVATRA.IntegerTextBox
    Friend WithEvents RateHScrollBar As System.Windows.Forms.HScrollBar
    Friend WithEvents LabelDistanceToLaser As System.Windows.Forms.Label
    Friend WithEvents DistanceSetupButton As System.Windows.Forms.Button
    Friend WithEvents AutoScaleCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents LogProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents PeriodLabel As System.Windows.Forms.Label
    Friend WithEvents PeriodIntegerTextBox As CALVATRA.IntegerTextBox
    Friend WithEvents PeriodTimeLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents PeriodUnitsContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents TypeLabel As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ReadoutGroupBox = New System.Windows.Forms.GroupBox
        Me.DistanceLabel = New System.Windows.Forms.Label
        Me.LargestPtoPCheckBox = New System.Windows.Forms.CheckBox
        Me.DistanceFromMeanCheckBox = New System.Windows.Forms.CheckBox
        Me.DistanceFromLastCheckBox = New System.Windows.Forms.CheckBox
        Me.StdDevCheckBox = New System.Windows.Forms.CheckBox
        Me.MeanCentroidCheckBox = New System.Windows.Forms.CheckBox
        Me.CentroidLocationCheckBox = New System.Windows.Forms.CheckBox
        Me.CentroidLabel = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.PeriodIntegerTextBox = New CALVATRA.IntegerTextBox
        Me.LimitIntegerTextBox = New CALVATRA.IntegerTextBox
        Me.RateDisplayLabel = New System.Windows.Forms.Label
        Me.PeriodTimeLabel = New System.Windows.Forms.LinkLabel
        Me.RateHScrollBar = New System.Windows.Forms.HScrollBar
        Me.LimitTimeLabel = New System.Windows.Forms.LinkLabel
        Me.RateLabel = New System.Windows.Forms.Label
        Me.PeriodLabel = New System.Windows.Forms.Label
        Me.LimitLabel = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.AutoScaleCheckBox = New System.Windows.Forms.CheckBox
        Me.DecenterButton = New System.Windows.Forms.Button
        Me.CenterButton = New System.Windows.Forms.Button
        Me.ClearButton = New System.Windows.Forms.Button
        Me.UnitsLabel = New System.Windows.Forms.LinkLabel
        Me.PrintButton = New System.Windows.Forms.Button
        Me.SaveButton = New System.Windows.Forms.Button
        Me.FreezeButton = New System.Windows.Forms.Button
        Me.LogDataGroupBox = New System.Windows.Forms.GroupBox
        Me.LogProgressBar = New System.Windows.Forms.ProgressBar
        Me.LogTypeLabel = New System.Windows.Forms.LinkLabel
        Me.LogSetupButton = New System.Windows.Forms.Button
        Me.LogDisplayNameLabel = New System.Windows.Forms.Label
        Me.LogDataCheckBox = New System.Windows.Forms.CheckBox
        Me.TypeLabel = New System.Windows.Forms.Label
        Me.LogTypeContextMenu = New System.Windows.Forms.ContextMenu
        Me.LimitUnitsContextMenu = New System.Windows.Forms.ContextMenu
        Me.PeriodUnitsContextMenu = New System.Windows.Forms.ContextMenu
        Me.UnitsContextMenu = New System.Windows.Forms.ContextMenu
        Me.LabelDistanceToLaser = New System.Windows.Forms.Label
        Me.DistanceSetupButton = New System.Windows.Forms.Button
        Me.ReadoutGroupBox.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.LogDataGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'ReadoutGroupBox
        '
        Me.ReadoutGroupBox.Controls.Add(Me.DistanceLabel)
        Me.ReadoutGroupBox.Controls.Add(Me.LargestPtoPCheckBox)
        Me.ReadoutGroupBox.Controls.Add(Me.DistanceFromMeanCheckBox)
        Me.ReadoutGroupBox.Controls.Add(Me.DistanceFromLastCheckBox)
        Me.ReadoutGroupBox.Controls.Add(Me.StdDevCheckBox)
        Me.ReadoutGroupBox.Controls.Add(Me.MeanCentroidCheckBox)
        Me.ReadoutGroupBox.Controls.Add(Me.CentroidLocationCheckBox)
        Me.ReadoutGroupBox.Controls.Add(Me.CentroidLabel)
        Me.ReadoutGroupBox.Location = New System.Drawing.Point(6, 4)
        Me.ReadoutGroupBox.Name = "ReadoutGroupBox"
        Me.ReadoutGroupBox.Size = New System.Drawing.Size(266, 80)
        Me.ReadoutGroupBox.TabIndex = 0
        Me.ReadoutGroupBox.TabStop = False
        Me.ReadoutGroupBox.Text = "Readout"
        '
        'DistanceLabel
        '
        Me.DistanceLabel.Location = New System.Drawing.Point(128, 16)
        Me.DistanceLabel.Name = "DistanceLabel"
        Me.DistanceLabel.Size = New System.Drawing.Size(72, 14)
        Me.DistanceLabel.TabIndex = 7
        Me.DistanceLabel.Text = "Distance"
        '
        'LargestPtoPCheckBox
        '
        Me.LargestPtoPCheckBox.Location = New System.Drawing.Point(128, 62)
        Me.LargestPtoPCheckBox.Name = "LargestPtoPCheckBox"
        Me.LargestPtoPCheckBox.Size = New System.Drawing.Size(128, 14)
        Me.LargestPtoPCheckBox.TabIndex = 6
        Me.LargestPtoPCheckBox.Text = "Max point to point"
        '
        'DistanceFromMeanCheckBox
        '
        Me.DistanceFromMeanCheckBox.Location = New System.Drawing.Point(128, 46)
        Me.DistanceFromMeanCheckBox.Name = "DistanceFromMeanCheckBox"
        Me.DistanceFromMeanCheckBox.Size = New System.Drawing.Size(128, 14)
        Me.DistanceFromMeanCheckBox.TabIndex = 5
        Me.DistanceFromMeanCheckBox.Text = "From mean centroid"
        '
        'DistanceFromLastCheckBox
        '
        Me.DistanceFromLastCheckBox.Location = New System.Drawing.Point(128, 30)
        Me.DistanceFromLastCheckBox.Name = "DistanceFromLastCheckBox"
        Me.DistanceFromLastCheckBox.Size = New System.Drawing.Size(128, 14)
        Me.DistanceFromLastCheckBox.TabIndex = 4
        Me.DistanceFromLastCheckBox.Text = "From last centroid"
        '
        'StdDevCheckBox
        '
        Me.StdDevCheckBox.Location = New System.Drawing.Point(8, 62)
        Me.StdDevCheckBox.Name = "StdDevCheckBox"
        Me.StdDevCheckBox.Size = New System.Drawing.Size(82, 14)
        Me.StdDevCheckBox.TabIndex = 3
        Me.StdDevCheckBox.Text = "Std Dev"
        '
        'MeanCentroidCheckBox
        '
        Me.MeanCentroidCheckBox.Location = New System.Drawing.Point(8, 46)
        Me.MeanCentroidCheckBox.Name = "MeanCentroidCheckBox"
        Me.MeanCentroidCheckBox.Size = New System.Drawing.Size(82, 14)
        Me.MeanCentroidCheckBox.TabIndex = 2
        Me.MeanCentroidCheckBox.Text = "Mean"
        '
        'CentroidLocationCheckBox
        '
        Me.CentroidLocationCheckBox.Location = New System.Drawing.Point(8, 30)
        Me.CentroidLocationCheckBox.Name = "CentroidLocationCheckBox"
        Me.CentroidLocationCheckBox.Size = New System.Drawing.Size(82, 14)
        Me.CentroidLocationCheckBox.TabIndex = 1
        Me.CentroidLocationCheckBox.Text = "Location"
        '
        'CentroidLabel
        '
        Me.CentroidLabel.Location = New System.Drawing.Point(8, 16)
        Me.CentroidLabel.Name = "CentroidLabel"
        Me.CentroidLabel.Size = New System.Drawing.Size(72, 14)
        Me.CentroidLabel.TabIndex = 1
        Me.CentroidLabel.Text = "Centroid"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.PeriodIntegerTextBox)
        Me.GroupBox1.Controls.Add(Me.LimitIntegerTextBox)
        Me.GroupBox1.Controls.Add(Me.RateDisplayLabel)
        Me.GroupBox1.Controls.Add(Me.PeriodTimeLabel)
        Me.GroupBox1.Controls.Add(Me.RateHScrollBar)
        Me.GroupBox1.Controls.Add(Me.LimitTimeLabel)
        Me.GroupBox1.Controls.Add(Me.RateLabel)
        Me.GroupBox1.Controls.Add(Me.PeriodLabel)
        Me.GroupBox1.Controls.Add(Me.LimitLabel)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 86)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(178, 82)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Tracking"
        '
        'PeriodIntegerTextBox
        '
        Me.PeriodIntegerTextBox.Location = New System.Drawing.Point(64, 36)
        Me.PeriodIntegerTextBox.Name = "PeriodIntegerTextBox"
        Me.PeriodIntegerTextBox.Size = New System.Drawing.Size(40, 20)
        Me.PeriodIntegerTextBox.TabIndex = 11
        Me.PeriodIntegerTextBox.Text = "20"
        Me.PeriodIntegerTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LimitIntegerTextBox
        '
        Me.LimitIntegerTextBox.Location = New System.Drawing.Point(64, 14)
        Me.LimitIntegerTextBox.Name = "LimitIntegerTextBox"
        Me.LimitIntegerTextBox.Size = New System.Drawing.Size(40, 20)
        Me.LimitIntegerTextBox.TabIndex = 10
        Me.LimitIntegerTextBox.Text = "10"
        Me.LimitIntegerTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RateDisplayLabel
        '
        Me.RateDisplayLabel.Location = New System.Drawing.Point(96, 60)
        Me.RateDisplayLabel.Name = "RateDisplayLabel"
        Me.RateDisplayLabel.Size = New System.Drawing.Size(76, 14)
        Me.RateDisplayLabel.TabIndex = 9
        Me.RateDisplayLabel.Text = "Every update"
        '
        'PeriodTimeLabel
        '
        Me.PeriodTimeLabel.ActiveLinkColor = System.Drawing.Color.Blue
        Me.PeriodTimeLabel.Location = New System.Drawing.Point(112, 38)
        Me.PeriodTimeLabel.Name = "PeriodTimeLabel"
        Me.PeriodTimeLabel.Size = New System.Drawing.Size(48, 14)
        Me.PeriodTimeLabel.TabIndex = 8
        Me.PeriodTimeLabel.TabStop = True
        Me.PeriodTimeLabel.Text = "Seconds"
        '
        'RateHScrollBar
        '
        Me.RateHScrollBar.Location = New System.Drawing.Point(36, 60)
        Me.RateHScrollBar.Name = "RateHScrollBar"
        Me.RateHScrollBar.Size = New System.Drawing.Size(60, 14)
        Me.RateHScrollBar.TabIndex = 12
        '
        'LimitTimeLabel
        '
        Me.LimitTimeLabel.ActiveLinkColor = System.Drawing.Color.Blue
        Me.LimitTimeLabel.Location = New System.Drawing.Point(112, 16)
        Me.LimitTimeLabel.Name = "LimitTimeLabel"
        Me.LimitTimeLabel.Size = New System.Drawing.Size(48, 14)
        Me.LimitTimeLabel.TabIndex = 5
        Me.LimitTimeLabel.TabStop = True
        Me.LimitTimeLabel.Text = "Seconds"
        '
        'RateLabel
        '
        Me.RateLabel.Location = New System.Drawing.Point(4, 60)
        Me.RateLabel.Name = "RateLabel"
        Me.RateLabel.Size = New System.Drawing.Size(32, 14)
        Me.RateLabel.TabIndex = 4
        Me.RateLabel.Text = "Rate"
        '
        'PeriodLabel
        '
        Me.PeriodLabel.Location = New System.Drawing.Point(4, 38)
        Me.PeriodLabel.Name = "PeriodLabel"
        Me.PeriodLabel.Size = New System.Drawing.Size(52, 14)
        Me.PeriodLabel.TabIndex = 3
        Me.PeriodLabel.Text = "Period"
        '
        'LimitLabel
        '
        Me.LimitLabel.Location = New System.Drawing.Point(4, 16)
        Me.LimitLabel.Name = "LimitLabel"
        Me.LimitLabel.Size = New System.Drawing.Size(32, 14)
        Me.LimitLabel.TabIndex = 2
        Me.LimitLabel.Text = "Limit"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.AutoScaleCheckBox)
        Me.GroupBox2.Controls.Add(Me.DecenterButton)
        Me.GroupBox2.Controls.Add(Me.CenterButton)
        Me.GroupBox2.Controls.Add(Me.ClearButton)
        Me.GroupBox2.Location = New System.Drawing.Point(184, 86)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(88, 102)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Control"
        '
        'AutoScaleCheckBox
        '
        Me.AutoScaleCheckBox.Location = New System.Drawing.Point(8, 80)
        Me.AutoScaleCheckBox.Name = "AutoScaleCheckBox"
        Me.AutoScaleCheckBox.Size = New System.Drawing.Size(78, 16)
        Me.AutoScaleCheckBox.TabIndex = 3
        Me.AutoScaleCheckBox.Text = "AutoScale"
        '
        'DecenterButton
        '
        Me.DecenterButton.Location = New System.Drawing.Point(10, 56)
        Me.DecenterButton.Name = "DecenterButton"
        Me.DecenterButton.Size = New System.Drawing.Size(64, 18)
        Me.DecenterButton.TabIndex = 2
        Me.DecenterButton.Text = "Decenter"
        '
        'CenterButton
        '
        Me.CenterButton.Location = New System.Drawing.Point(10, 36)
        Me.CenterButton.Name = "CenterButton"
        Me.CenterButton.Size = New System.Drawing.Size(64, 18)
        Me.CenterButton.TabIndex = 1
        Me.CenterButton.Text = "Center"
        '
        'ClearButton
        '
        Me.ClearButton.Location = New System.Drawing.Point(10, 16)
        Me.ClearButton.Name = "ClearButton"
        Me.ClearButton.Size = New System.Drawing.Size(64, 18)
        Me.ClearButton.TabIndex = 0
        Me.ClearButton.Text = "Clear"
        '
        'UnitsLabel
        '
        Me.UnitsLabel.ActiveLinkColor = System.Drawing.Color.Blue
        Me.UnitsLabel.Location = New System.Drawing.Point(192, 192)
        Me.UnitsLabel.Name = "UnitsLabel"
        Me.UnitsLabel.Size = New System.Drawing.Size(72, 14)
        Me.UnitsLabel.TabIndex = 6
        Me.UnitsLabel.TabStop = True
        Me.UnitsLabel.Text = "Microradians"
        '
        'PrintButton
        '
        Me.PrintButton.Location = New System.Drawing.Point(191, 244)
        Me.PrintButton.Name = "PrintButton"
        Me.PrintButton.Size = New System.Drawing.Size(58, 20)
        Me.PrintButton.TabIndex = 56
        Me.PrintButton.Text = "Print"
        '
        'SaveButton
        '
        Me.SaveButton.Location = New System.Drawing.Point(107, 244)
        Me.SaveButton.Name = "SaveButton"
        Me.SaveButton.Size = New System.Drawing.Size(58, 20)
        Me.SaveButton.TabIndex = 55
        Me.SaveButton.Text = "Save"
        '
        'FreezeButton
        '
        Me.FreezeButton.Location = New System.Drawing.Point(23, 244)
        Me.FreezeButton.Name = "FreezeButton"
        Me.FreezeButton.Size = New System.Drawing.Size(58, 20)
        Me.FreezeButton.TabIndex = 54
        Me.FreezeButton.Text = "Freeze"
        '
        'LogDataGroupBox
        '
        Me.LogDataGroupBox.Controls.Add(Me.LogProgressBar)
        Me.LogDataGroupBox.Controls.Add(Me.LogTypeLabel)
        Me.LogDataGroupBox.Controls.Add(Me.LogSetupButton)
        Me.LogDataGroupBox.Controls.Add(Me.LogDisplayNameLabel)
        Me.LogDataGroupBox.Controls.Add(Me.LogDataCheckBox)
        Me.LogDataGroupBox.Controls.Add(Me.TypeLabel)
        Me.LogDataGroupBox.Location = New System.Drawing.Point(6, 170)
        Me.LogDataGroupBox.Name = "LogDataGroupBox"
        Me.LogDataGroupBox.Size = New System.Drawing.Size(178, 54)
        Me.LogDataGroupBox.TabIndex = 3
        Me.LogDataGroupBox.TabStop = False
        Me.LogDataGroupBox.Text = "Log Data"
        '
        'LogProgressBar
        '
        Me.LogProgressBar.Location = New System.Drawing.Point(64, 14)
        Me.LogProgressBar.Name = "LogProgressBar"
        Me.LogProgressBar.Size = New System.Drawing.Size(104, 14)
        Me.LogProgressBar.TabIndex = 8
        '
        'LogTypeLabel
        '
        Me.LogTypeLabel.ActiveLinkColor = System.Drawing.Color.Blue
        Me.LogTypeLabel.Location = New System.Drawing.Point(30, 36)
        Me.LogTypeLabel.Name = "LogTypeLabel"
        Me.LogTypeLabel.Size = New System.Drawing.Size(24, 14)
        Me.LogTypeLabel.TabIndex = 7
        Me.LogTypeLabel.TabStop = True
        Me.LogTypeLabel.Text = "csv"
        '
        'LogSetupButton
        '
        Me.LogSetupButton.Location = New System.Drawing.Point(151, 34)
        Me.LogSetupButton.Name = "LogSetupButton"
        Me.LogSetupButton.Size = New System.Drawing.Size(24, 16)
        Me.LogSetupButton.TabIndex = 1
        Me.LogSetupButton.Text = "..."
        '
        'LogDisplayNameLabel
        '
        Me.LogDisplayNameLabel.Location = New System.Drawing.Point(46, 36)
        Me.LogDisplayNameLabel.Name = "LogDisplayNameLabel"
        Me.LogDisplayNameLabel.Size = New System.Drawing.Size(106, 14)
        Me.LogDisplayNameLabel.TabIndex = 4
        Me.LogDisplayNameLabel.Text = "WL1234567_0001"
        Me.LogDisplayNameLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LogDataCheckBox
        '
        Me.LogDataCheckBox.Location = New System.Drawing.Point(8, 14)
        Me.LogDataCheckBox.Name = "LogDataCheckBox"
        Me.LogDataCheckBox.Size = New System.Drawing.Size(48, 16)
        Me.LogDataCheckBox.TabIndex = 0
        Me.LogDataCheckBox.Text = "Log"
        '
        'TypeLabel
        '
        Me.TypeLabel.Location = New System.Drawing.Point(2, 36)
        Me.TypeLabel.Name = "TypeLabel"
        Me.TypeLabel.Size = New System.Drawing.Size(32, 14)
        Me.TypeLabel.TabIndex = 59
        Me.TypeLabel.Text = "Type:"
        '
        'LabelDistanceToLaser
        '
        Me.LabelDistanceToLaser.Location = New System.Drawing.Point(192, 208)
        Me.LabelDistanceToLaser.Name = "LabelDistanceToLaser"
        Me.LabelDistanceToLaser.Size = New System.Drawing.Size(64, 14)
        Me.LabelDistanceToLaser.TabIndex = 58
        Me.LabelDistanceToLaser.Text = "13.25 mm"
        '
        'DistanceSetupButton
        '
        Me.DistanceSetupButton.Location = New System.Drawing.Point(248, 208)
        Me.DistanceSetupButton.Name = "DistanceSetupButton"
        Me.DistanceSetupButton.Size = New System.Drawing.Size(24, 16)
        Me.DistanceSetupButton.TabIndex = 53
        Me.DistanceSetupButton.Text = "..."
        '
        'BeamWanderTabPage
        '
        Me.ClientSize = New System.Drawing.Size(273, 270)
        Me.Controls.Add(Me.DistanceSetupButton)
        Me.Controls.Add(Me.LabelDistanceToLaser)
        Me.Controls.Add(Me.LogDataGroupBox)
        Me.Controls.Add(Me.PrintButton)
        Me.Controls.Add(Me.SaveButton)
        Me.Controls.Add(Me.FreezeButton)
        Me.Controls.Add(Me.UnitsLabel)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ReadoutGroupBox)
        Me.Name = "BeamWanderTabPage"
        Me.Text = "Beam Wander"
        Me.ReadoutGroupBox.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.LogDataGroupBox.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
