Partial Class OptionsDialog
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Private WithEvents OKButton As System.Windows.Forms.Button
    Private WithEvents CancelButton As System.Windows.Forms.Button
    Private WithEvents TabControl1 As System.Windows.Forms.TabControl
    Private WithEvents GeneralTabPage As System.Windows.Forms.TabPage
    Private WithEvents LogTabPage As System.Windows.Forms.TabPage
    Private WithEvents ExceptionsCheckBox As System.Windows.Forms.CheckBox
    Private WithEvents ThreadInfoCheckBox As System.Windows.Forms.CheckBox
    Private WithEvents CameraFunctionCallsCheckBox As System.Windows.Forms.CheckBox
    Private WithEvents ReturnsFromCameraFunctionsCheckBox As System.Windows.Forms.CheckBox
    Private WithEvents MutexWaitsCheckBox As System.Windows.Forms.CheckBox
    Private WithEvents ReaderWriterLockWaitsCheckBox As System.Windows.Forms.CheckBox
    Private WithEvents FlushLogCheckBox As System.Windows.Forms.CheckBox
    Private WithEvents MonitorWaitsCheckBox As System.Windows.Forms.CheckBox
    Private WithEvents FrameUpdatesCheckBox As System.Windows.Forms.CheckBox
    Private WithEvents CsvFileCultureGroupBox As System.Windows.Forms.GroupBox
    Private WithEvents EnglishRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents LocalRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents MainWindowEventsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents StartUpGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents StartupCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents AxisAlignmentGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents KeepPresentRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents AxisAlignmentCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents OpenDeviceManagerButton As System.Windows.Forms.Button
    Friend WithEvents DefaultXYRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents SettablePercentOfPeakLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents BeamAxisRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents SettablePercentOfPeakCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents DefaultPercofpeakGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents TriggerModeGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents LabelTriggerOption As System.Windows.Forms.Label
    Friend WithEvents ShowDialogCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents OnErrorGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents SetShutterRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents LogCheckBox As System.Windows.Forms.CheckBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.GeneralTabPage = New System.Windows.Forms.TabPage()
        Me.TriggerModeGroupBox = New System.Windows.Forms.GroupBox()
        Me.SetShutterRadioButton = New System.Windows.Forms.RadioButton()
        Me.KeepPresentRadioButton = New System.Windows.Forms.RadioButton()
        Me.LabelTriggerOption = New System.Windows.Forms.Label()
        Me.AxisAlignmentGroupBox = New System.Windows.Forms.GroupBox()
        Me.BeamAxisRadioButton = New System.Windows.Forms.RadioButton()
        Me.DefaultXYRadioButton = New System.Windows.Forms.RadioButton()
        Me.AxisAlignmentCheckBox = New System.Windows.Forms.CheckBox()
        Me.StartUpGroupBox = New System.Windows.Forms.GroupBox()
        Me.StartupCheckBox = New System.Windows.Forms.CheckBox()
        Me.CsvFileCultureGroupBox = New System.Windows.Forms.GroupBox()
        Me.LocalRadioButton = New System.Windows.Forms.RadioButton()
        Me.EnglishRadioButton = New System.Windows.Forms.RadioButton()
        Me.DefaultPercofpeakGroupBox = New System.Windows.Forms.GroupBox()
        Me.SettablePercentOfPeakCaptionLabel = New System.Windows.Forms.Label()
        Me.SettablePercentOfPeakLabel = New System.Windows.Forms.LinkLabel()
        Me.LogTabPage = New System.Windows.Forms.TabPage()
        Me.OnErrorGroupBox = New System.Windows.Forms.GroupBox()
        Me.ShowDialogCheckBox = New System.Windows.Forms.CheckBox()
        Me.LogCheckBox = New System.Windows.Forms.CheckBox()
        Me.MainWindowEventsCheckBox = New System.Windows.Forms.CheckBox()
        Me.FrameUpdatesCheckBox = New System.Windows.Forms.CheckBox()
        Me.MonitorWaitsCheckBox = New System.Windows.Forms.CheckBox()
        Me.FlushLogCheckBox = New System.Windows.Forms.CheckBox()
        Me.ReaderWriterLockWaitsCheckBox = New System.Windows.Forms.CheckBox()
        Me.MutexWaitsCheckBox = New System.Windows.Forms.CheckBox()
        Me.ReturnsFromCameraFunctionsCheckBox = New System.Windows.Forms.CheckBox()
        Me.CameraFunctionCallsCheckBox = New System.Windows.Forms.CheckBox()
        Me.ThreadInfoCheckBox = New System.Windows.Forms.CheckBox()
        Me.ExceptionsCheckBox = New System.Windows.Forms.CheckBox()
        Me.OpenDeviceManagerButton = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.GeneralTabPage.SuspendLayout()
        Me.TriggerModeGroupBox.SuspendLayout()
        Me.AxisAlignmentGroupBox.SuspendLayout()
        Me.StartUpGroupBox.SuspendLayout()
        Me.CsvFileCultureGroupBox.SuspendLayout()
        Me.DefaultPercofpeakGroupBox.SuspendLayout()
        Me.LogTabPage.SuspendLayout()
        Me.OnErrorGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'OKButton
        '
        Me.OKButton.Location = New System.Drawing.Point(128, 304)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(72, 24)
        Me.OKButton.TabIndex = 1
        Me.OKButton.Text = "OK"
        '
        'CancelButton
        '
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(208, 304)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(72, 24)
        Me.CancelButton.TabIndex = 2
        Me.CancelButton.Text = "Cancel"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.GeneralTabPage)
        Me.TabControl1.Controls.Add(Me.LogTabPage)
        Me.TabControl1.Location = New System.Drawing.Point(8, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(272, 288)
        Me.TabControl1.TabIndex = 3
        '
        'GeneralTabPage
        '
        Me.GeneralTabPage.Controls.Add(Me.TriggerModeGroupBox)
        Me.GeneralTabPage.Controls.Add(Me.AxisAlignmentGroupBox)
        Me.GeneralTabPage.Controls.Add(Me.StartUpGroupBox)
        Me.GeneralTabPage.Controls.Add(Me.CsvFileCultureGroupBox)
        Me.GeneralTabPage.Controls.Add(Me.DefaultPercofpeakGroupBox)
        Me.GeneralTabPage.Location = New System.Drawing.Point(4, 22)
        Me.GeneralTabPage.Name = "GeneralTabPage"
        Me.GeneralTabPage.Size = New System.Drawing.Size(264, 262)
        Me.GeneralTabPage.TabIndex = 0
        Me.GeneralTabPage.Text = "General"
        '
        'TriggerModeGroupBox
        '
        Me.TriggerModeGroupBox.Controls.Add(Me.SetShutterRadioButton)
        Me.TriggerModeGroupBox.Controls.Add(Me.KeepPresentRadioButton)
        Me.TriggerModeGroupBox.Controls.Add(Me.LabelTriggerOption)
        Me.TriggerModeGroupBox.Location = New System.Drawing.Point(8, 180)
        Me.TriggerModeGroupBox.Name = "TriggerModeGroupBox"
        Me.TriggerModeGroupBox.Size = New System.Drawing.Size(248, 72)
        Me.TriggerModeGroupBox.TabIndex = 5
        Me.TriggerModeGroupBox.TabStop = False
        Me.TriggerModeGroupBox.Text = "Trigger Mode Behaviour"
        '
        'SetShutterRadioButton
        '
        Me.SetShutterRadioButton.Location = New System.Drawing.Point(8, 32)
        Me.SetShutterRadioButton.Name = "SetShutterRadioButton"
        Me.SetShutterRadioButton.Size = New System.Drawing.Size(224, 16)
        Me.SetShutterRadioButton.TabIndex = 5
        Me.SetShutterRadioButton.Text = "Set Shutter to 3mS"
        '
        'KeepPresentRadioButton
        '
        Me.KeepPresentRadioButton.Location = New System.Drawing.Point(8, 48)
        Me.KeepPresentRadioButton.Name = "KeepPresentRadioButton"
        Me.KeepPresentRadioButton.Size = New System.Drawing.Size(224, 16)
        Me.KeepPresentRadioButton.TabIndex = 6
        Me.KeepPresentRadioButton.Text = "Keep present Shutter setting"
        '
        'LabelTriggerOption
        '
        Me.LabelTriggerOption.Location = New System.Drawing.Point(8, 16)
        Me.LabelTriggerOption.Name = "LabelTriggerOption"
        Me.LabelTriggerOption.Size = New System.Drawing.Size(192, 16)
        Me.LabelTriggerOption.TabIndex = 4
        Me.LabelTriggerOption.Text = "When entering external Trigger Mode"
        '
        'AxisAlignmentGroupBox
        '
        Me.AxisAlignmentGroupBox.Controls.Add(Me.BeamAxisRadioButton)
        Me.AxisAlignmentGroupBox.Controls.Add(Me.DefaultXYRadioButton)
        Me.AxisAlignmentGroupBox.Controls.Add(Me.AxisAlignmentCheckBox)
        Me.AxisAlignmentGroupBox.Location = New System.Drawing.Point(8, 64)
        Me.AxisAlignmentGroupBox.Name = "AxisAlignmentGroupBox"
        Me.AxisAlignmentGroupBox.Size = New System.Drawing.Size(248, 66)
        Me.AxisAlignmentGroupBox.TabIndex = 3
        Me.AxisAlignmentGroupBox.TabStop = False
        Me.AxisAlignmentGroupBox.Text = "Display Alignment"
        '
        'BeamAxisRadioButton
        '
        Me.BeamAxisRadioButton.Location = New System.Drawing.Point(120, 40)
        Me.BeamAxisRadioButton.Name = "BeamAxisRadioButton"
        Me.BeamAxisRadioButton.Size = New System.Drawing.Size(80, 16)
        Me.BeamAxisRadioButton.TabIndex = 3
        Me.BeamAxisRadioButton.Text = "Beam Axis"
        '
        'DefaultXYRadioButton
        '
        Me.DefaultXYRadioButton.Location = New System.Drawing.Point(24, 40)
        Me.DefaultXYRadioButton.Name = "DefaultXYRadioButton"
        Me.DefaultXYRadioButton.Size = New System.Drawing.Size(80, 16)
        Me.DefaultXYRadioButton.TabIndex = 2
        Me.DefaultXYRadioButton.Text = "Default XY"
        '
        'AxisAlignmentCheckBox
        '
        Me.AxisAlignmentCheckBox.Location = New System.Drawing.Point(8, 18)
        Me.AxisAlignmentCheckBox.Name = "AxisAlignmentCheckBox"
        Me.AxisAlignmentCheckBox.Size = New System.Drawing.Size(192, 16)
        Me.AxisAlignmentCheckBox.TabIndex = 0
        Me.AxisAlignmentCheckBox.Text = "Align all Displays to :"
        '
        'StartUpGroupBox
        '
        Me.StartUpGroupBox.Controls.Add(Me.StartupCheckBox)
        Me.StartUpGroupBox.Location = New System.Drawing.Point(8, 136)
        Me.StartUpGroupBox.Name = "StartUpGroupBox"
        Me.StartUpGroupBox.Size = New System.Drawing.Size(248, 38)
        Me.StartUpGroupBox.TabIndex = 2
        Me.StartUpGroupBox.TabStop = False
        Me.StartUpGroupBox.Text = "StartUp"
        '
        'StartupCheckBox
        '
        Me.StartupCheckBox.Location = New System.Drawing.Point(8, 16)
        Me.StartupCheckBox.Name = "StartupCheckBox"
        Me.StartupCheckBox.Size = New System.Drawing.Size(200, 16)
        Me.StartupCheckBox.TabIndex = 0
        Me.StartupCheckBox.Text = "Start application with last settings"
        '
        'CsvFileCultureGroupBox
        '
        Me.CsvFileCultureGroupBox.Controls.Add(Me.LocalRadioButton)
        Me.CsvFileCultureGroupBox.Controls.Add(Me.EnglishRadioButton)
        Me.CsvFileCultureGroupBox.Location = New System.Drawing.Point(136, 8)
        Me.CsvFileCultureGroupBox.Name = "CsvFileCultureGroupBox"
        Me.CsvFileCultureGroupBox.Size = New System.Drawing.Size(120, 52)
        Me.CsvFileCultureGroupBox.TabIndex = 1
        Me.CsvFileCultureGroupBox.TabStop = False
        Me.CsvFileCultureGroupBox.Text = ".csv File Culture"
        '
        'LocalRadioButton
        '
        Me.LocalRadioButton.Location = New System.Drawing.Point(8, 32)
        Me.LocalRadioButton.Name = "LocalRadioButton"
        Me.LocalRadioButton.Size = New System.Drawing.Size(56, 16)
        Me.LocalRadioButton.TabIndex = 1
        Me.LocalRadioButton.Text = "Local"
        '
        'EnglishRadioButton
        '
        Me.EnglishRadioButton.Location = New System.Drawing.Point(8, 16)
        Me.EnglishRadioButton.Name = "EnglishRadioButton"
        Me.EnglishRadioButton.Size = New System.Drawing.Size(80, 16)
        Me.EnglishRadioButton.TabIndex = 0
        Me.EnglishRadioButton.Text = "English-US"
        '
        'DefaultPercofpeakGroupBox
        '
        Me.DefaultPercofpeakGroupBox.Controls.Add(Me.SettablePercentOfPeakCaptionLabel)
        Me.DefaultPercofpeakGroupBox.Controls.Add(Me.SettablePercentOfPeakLabel)
        Me.DefaultPercofpeakGroupBox.Location = New System.Drawing.Point(8, 8)
        Me.DefaultPercofpeakGroupBox.Name = "DefaultPercofpeakGroupBox"
        Me.DefaultPercofpeakGroupBox.Size = New System.Drawing.Size(120, 52)
        Me.DefaultPercofpeakGroupBox.TabIndex = 7
        Me.DefaultPercofpeakGroupBox.TabStop = False
        Me.DefaultPercofpeakGroupBox.Text = "Default % of peak"
        '
        'SettablePercentOfPeakCaptionLabel
        '
        Me.SettablePercentOfPeakCaptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.SettablePercentOfPeakCaptionLabel.Location = New System.Drawing.Point(48, 24)
        Me.SettablePercentOfPeakCaptionLabel.Name = "SettablePercentOfPeakCaptionLabel"
        Me.SettablePercentOfPeakCaptionLabel.Size = New System.Drawing.Size(60, 14)
        Me.SettablePercentOfPeakCaptionLabel.TabIndex = 54
        Me.SettablePercentOfPeakCaptionLabel.Text = "% of Peak"
        '
        'SettablePercentOfPeakLabel
        '
        Me.SettablePercentOfPeakLabel.ActiveLinkColor = System.Drawing.Color.Blue
        Me.SettablePercentOfPeakLabel.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.SettablePercentOfPeakLabel.Location = New System.Drawing.Point(19, 24)
        Me.SettablePercentOfPeakLabel.Name = "SettablePercentOfPeakLabel"
        Me.SettablePercentOfPeakLabel.Size = New System.Drawing.Size(28, 14)
        Me.SettablePercentOfPeakLabel.TabIndex = 53
        Me.SettablePercentOfPeakLabel.TabStop = True
        Me.SettablePercentOfPeakLabel.Text = "50.0"
        '
        'LogTabPage
        '
        Me.LogTabPage.Controls.Add(Me.OpenDeviceManagerButton)
        Me.LogTabPage.Controls.Add(Me.OnErrorGroupBox)
        Me.LogTabPage.Controls.Add(Me.MainWindowEventsCheckBox)
        Me.LogTabPage.Controls.Add(Me.FrameUpdatesCheckBox)
        Me.LogTabPage.Controls.Add(Me.MonitorWaitsCheckBox)
        Me.LogTabPage.Controls.Add(Me.FlushLogCheckBox)
        Me.LogTabPage.Controls.Add(Me.ReaderWriterLockWaitsCheckBox)
        Me.LogTabPage.Controls.Add(Me.MutexWaitsCheckBox)
        Me.LogTabPage.Controls.Add(Me.ReturnsFromCameraFunctionsCheckBox)
        Me.LogTabPage.Controls.Add(Me.CameraFunctionCallsCheckBox)
        Me.LogTabPage.Controls.Add(Me.ThreadInfoCheckBox)
        Me.LogTabPage.Controls.Add(Me.ExceptionsCheckBox)
        Me.LogTabPage.Location = New System.Drawing.Point(4, 22)
        Me.LogTabPage.Name = "LogTabPage"
        Me.LogTabPage.Size = New System.Drawing.Size(264, 262)
        Me.LogTabPage.TabIndex = 1
        Me.LogTabPage.Text = "Log"
        '
        'OnErrorGroupBox
        '
        Me.OnErrorGroupBox.Controls.Add(Me.ShowDialogCheckBox)
        Me.OnErrorGroupBox.Controls.Add(Me.LogCheckBox)
        Me.OnErrorGroupBox.Location = New System.Drawing.Point(16, 8)
        Me.OnErrorGroupBox.Name = "OnErrorGroupBox"
        Me.OnErrorGroupBox.Size = New System.Drawing.Size(104, 52)
        Me.OnErrorGroupBox.TabIndex = 10
        Me.OnErrorGroupBox.TabStop = False
        Me.OnErrorGroupBox.Text = "On Error"
        '
        'ShowDialogCheckBox
        '
        Me.ShowDialogCheckBox.Location = New System.Drawing.Point(8, 32)
        Me.ShowDialogCheckBox.Name = "ShowDialogCheckBox"
        Me.ShowDialogCheckBox.Size = New System.Drawing.Size(88, 16)
        Me.ShowDialogCheckBox.TabIndex = 1
        Me.ShowDialogCheckBox.Text = "Show Dialog"
        '
        'LogCheckBox
        '
        Me.LogCheckBox.Location = New System.Drawing.Point(8, 16)
        Me.LogCheckBox.Name = "LogCheckBox"
        Me.LogCheckBox.Size = New System.Drawing.Size(88, 16)
        Me.LogCheckBox.TabIndex = 0
        Me.LogCheckBox.Text = "Write to Log"
        '
        'MainWindowEventsCheckBox
        '
        Me.MainWindowEventsCheckBox.Location = New System.Drawing.Point(16, 192)
        Me.MainWindowEventsCheckBox.Name = "MainWindowEventsCheckBox"
        Me.MainWindowEventsCheckBox.Size = New System.Drawing.Size(200, 16)
        Me.MainWindowEventsCheckBox.TabIndex = 8
        Me.MainWindowEventsCheckBox.Text = "Main Window Events"
        '
        'FrameUpdatesCheckBox
        '
        Me.FrameUpdatesCheckBox.Location = New System.Drawing.Point(16, 80)
        Me.FrameUpdatesCheckBox.Name = "FrameUpdatesCheckBox"
        Me.FrameUpdatesCheckBox.Size = New System.Drawing.Size(200, 16)
        Me.FrameUpdatesCheckBox.TabIndex = 1
        Me.FrameUpdatesCheckBox.Text = "Frame Updates"
        '
        'MonitorWaitsCheckBox
        '
        Me.MonitorWaitsCheckBox.Location = New System.Drawing.Point(16, 144)
        Me.MonitorWaitsCheckBox.Name = "MonitorWaitsCheckBox"
        Me.MonitorWaitsCheckBox.Size = New System.Drawing.Size(200, 16)
        Me.MonitorWaitsCheckBox.TabIndex = 5
        Me.MonitorWaitsCheckBox.Text = "Monitor Waits"
        '
        'FlushLogCheckBox
        '
        Me.FlushLogCheckBox.Location = New System.Drawing.Point(16, 208)
        Me.FlushLogCheckBox.Name = "FlushLogCheckBox"
        Me.FlushLogCheckBox.Size = New System.Drawing.Size(200, 16)
        Me.FlushLogCheckBox.TabIndex = 9
        Me.FlushLogCheckBox.Text = "Flush Log Every Write"
        '
        'ReaderWriterLockWaitsCheckBox
        '
        Me.ReaderWriterLockWaitsCheckBox.Location = New System.Drawing.Point(16, 176)
        Me.ReaderWriterLockWaitsCheckBox.Name = "ReaderWriterLockWaitsCheckBox"
        Me.ReaderWriterLockWaitsCheckBox.Size = New System.Drawing.Size(200, 16)
        Me.ReaderWriterLockWaitsCheckBox.TabIndex = 7
        Me.ReaderWriterLockWaitsCheckBox.Text = "ReaderWriterLock Waits"
        '
        'MutexWaitsCheckBox
        '
        Me.MutexWaitsCheckBox.Location = New System.Drawing.Point(16, 160)
        Me.MutexWaitsCheckBox.Name = "MutexWaitsCheckBox"
        Me.MutexWaitsCheckBox.Size = New System.Drawing.Size(200, 16)
        Me.MutexWaitsCheckBox.TabIndex = 6
        Me.MutexWaitsCheckBox.Text = "Mutex Waits"
        '
        'ReturnsFromCameraFunctionsCheckBox
        '
        Me.ReturnsFromCameraFunctionsCheckBox.Location = New System.Drawing.Point(16, 128)
        Me.ReturnsFromCameraFunctionsCheckBox.Name = "ReturnsFromCameraFunctionsCheckBox"
        Me.ReturnsFromCameraFunctionsCheckBox.Size = New System.Drawing.Size(200, 16)
        Me.ReturnsFromCameraFunctionsCheckBox.TabIndex = 4
        Me.ReturnsFromCameraFunctionsCheckBox.Text = "Returns from Camera Functions"
        '
        'CameraFunctionCallsCheckBox
        '
        Me.CameraFunctionCallsCheckBox.Location = New System.Drawing.Point(16, 112)
        Me.CameraFunctionCallsCheckBox.Name = "CameraFunctionCallsCheckBox"
        Me.CameraFunctionCallsCheckBox.Size = New System.Drawing.Size(200, 16)
        Me.CameraFunctionCallsCheckBox.TabIndex = 3
        Me.CameraFunctionCallsCheckBox.Text = "Camera Function Calls"
        '
        'ThreadInfoCheckBox
        '
        Me.ThreadInfoCheckBox.Location = New System.Drawing.Point(16, 96)
        Me.ThreadInfoCheckBox.Name = "ThreadInfoCheckBox"
        Me.ThreadInfoCheckBox.Size = New System.Drawing.Size(200, 16)
        Me.ThreadInfoCheckBox.TabIndex = 2
        Me.ThreadInfoCheckBox.Text = "Thread Info"
        '
        'ExceptionsCheckBox
        '
        Me.ExceptionsCheckBox.Location = New System.Drawing.Point(16, 64)
        Me.ExceptionsCheckBox.Name = "ExceptionsCheckBox"
        Me.ExceptionsCheckBox.Size = New System.Drawing.Size(200, 16)
        Me.ExceptionsCheckBox.TabIndex = 0
        Me.ExceptionsCheckBox.Text = "Exceptions"
        '
        'OpenDeviceManagerButton
        '
        Me.OpenDeviceManagerButton.Location = New System.Drawing.Point(128, 24)
        Me.OpenDeviceManagerButton.Name = "OpenDeviceManagerButton"
        Me.OpenDeviceManagerButton.Size = New System.Drawing.Size(128, 24)
        Me.OpenDeviceManagerButton.TabIndex = 11
        Me.OpenDeviceManagerButton.Text = "Open Device Manager"
        '
        'OptionsDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(290, 335)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.OKButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(220, 110)
        Me.Name = "OptionsDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Options"
        Me.TabControl1.ResumeLayout(False)
        Me.GeneralTabPage.ResumeLayout(False)
        Me.TriggerModeGroupBox.ResumeLayout(False)
        Me.AxisAlignmentGroupBox.ResumeLayout(False)
        Me.StartUpGroupBox.ResumeLayout(False)
        Me.CsvFileCultureGroupBox.ResumeLayout(False)
        Me.DefaultPercofpeakGroupBox.ResumeLayout(False)
        Me.LogTabPage.ResumeLayout(False)
        Me.OnErrorGroupBox.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
