''' <summary>
''' Acts as the control surface for a BeamWander object: each handler pushes the user's choice into
''' mBoss, which holds the settings and data, and updates the matching label or button here. The
''' constructor taking the BeamWander must be used, because it sets mBoss and builds the four
''' context menus that the link labels open; the parameterless one leaves both undone. Almost every
''' settings change also unchecks LogDataCheckBox, whose handler sets mBoss.LogData to False, so
''' changing what or how the page measures stops any running log. The Freeze button's caption
''' doubles as the freeze state.
''' </summary>
Public Class BeamWanderTabPage

    ''' <summary>
    ''' Set only by the BeamWander constructor; every handler below reads or writes through it.
    ''' </summary>
    Private mBoss As BeamWander
    ''' <summary>
    ''' Filled from the MenuItem that MenuItems.Add returns, in the order the items appear in each
    ''' menu.
    ''' </summary>
    Private mUnitsMicronsMenuItem, mUnitsMicroradiansMenuItem As MenuItem
    Private mLimitHoursMenuItem, mLimitMinutesMenuItem, mLimitSecondsMenuItem As MenuItem
    Private mPeriodHoursMenuItem, mPeriodMinutesMenuItem, mPeriodSecondsMenuItem As MenuItem
    Private mLogTypeCsvMenuItem, mLogTypeTextMenuItem As MenuItem
    ''' <summary>
    ''' Copied into the log setup dialog and read back from it on OK; nothing else in this class
    ''' acts on it.
    ''' </summary>
    Public mbFreezeWhenFinishedLogging As Boolean = False

    ''' <summary>
    ''' Builds the controls only; mBoss stays Nothing and the context menus stay empty.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Calls Me.New first so the context menus exist before items are added to them.
    ''' </summary>
    Friend Sub New(ByVal boss As BeamWander)
        Me.New()
        Me.mBoss = boss

        mUnitsMicronsMenuItem = Me.UnitsContextMenu.MenuItems.Add("Microns", AddressOf UnitsMicrons)
        mUnitsMicroradiansMenuItem = Me.UnitsContextMenu.MenuItems.Add("Microradians", AddressOf UnitsMicroradians)

        mLimitHoursMenuItem = Me.LimitUnitsContextMenu.MenuItems.Add("Hours", AddressOf LimitHours)
        mLimitMinutesMenuItem = Me.LimitUnitsContextMenu.MenuItems.Add("Minutes", AddressOf LimitMinutes)
        mLimitSecondsMenuItem = Me.LimitUnitsContextMenu.MenuItems.Add("Seconds", AddressOf LimitSeconds)

        mPeriodHoursMenuItem = Me.PeriodUnitsContextMenu.MenuItems.Add("Hours", AddressOf PeriodHours)
        mPeriodMinutesMenuItem = Me.PeriodUnitsContextMenu.MenuItems.Add("Minutes", AddressOf PeriodMinutes)
        mPeriodSecondsMenuItem = Me.PeriodUnitsContextMenu.MenuItems.Add("Seconds", AddressOf PeriodSeconds)

        mLogTypeCsvMenuItem = Me.LogTypeContextMenu.MenuItems.Add("Type csv", AddressOf LogTypeCsv)
        mLogTypeTextMenuItem = Me.LogTypeContextMenu.MenuItems.Add("Type text", AddressOf LogTypeText)
    End Sub
    ''' <summary>
    ''' Toggles rather than only freezing: if the caption already reads Unfreeze, a call unfreezes
    ''' and lets TreatUnfreeze refresh the readout, exactly as FreezeButton_Click does.
    ''' </summary>
    Public Sub FreezeAfterLogFinished()
        If Me.FreezeButton.Text = "Freeze" Then
            Me.FreezeButton.Text = "Unfreeze"
            mBoss.Freeze = True
        Else
            Me.FreezeButton.Text = "Freeze"
            mBoss.Freeze = False
            mBoss.TreatUnfreeze()
        End If
    End Sub

    ''' <summary>
    ''' Units 0 is microns and 1 is microradians; the laser distance label and its setup button are
    ''' enabled only for microradians.
    ''' </summary>
    Private Sub UnitsMicrons(ByVal sender As Object, ByVal e As EventArgs)
        mBoss.Units = 0
        UnitsLabel.Text = "Microns"
        Me.LabelDistanceToLaser.Enabled = False
        Me.DistanceSetupButton.Enabled = False
        ' Setting Checked raises CheckedChanged only when the value actually changes, so this
        ' stops logging if it was on and does nothing otherwise; the same line recurs in the other
        ' settings handlers.
        Me.LogDataCheckBox.Checked = False
    End Sub
    Private Sub UnitsMicroradians(ByVal sender As Object, ByVal e As EventArgs)
        mBoss.Units = 1
        UnitsLabel.Text = "Microradians"
        Me.LabelDistanceToLaser.Enabled = True
        Me.DistanceSetupButton.Enabled = True
        Me.LogDataCheckBox.Checked = False
    End Sub
    ''' <summary>
    ''' The limit and period handlers share one code for TimeDuration.nUnits: 0 hours, 1 minutes, 2
    ''' seconds.
    ''' </summary>
    Private Sub LimitHours(ByVal sender As Object, ByVal e As EventArgs)
        Dim td As New UtilFun.TimeDuration
        LimitTimeLabel.Text = "Hours"
        LimitIntegerTextBox.MaxValue = 500
        LimitIntegerTextBox.minValue = 1
        ' The reset test uses the same 1 to 500 range as the box, so a value already valid for
        ' hours is kept.
        If LimitIntegerTextBox.Value < 1 Or LimitIntegerTextBox.Value > 500 Then
            LimitIntegerTextBox.Value = 6
        End If
        ' A fresh TimeDuration is built and assigned whole, so mBoss.LimitDuration always gets
        ' value and units together.
        td.nValue = LimitIntegerTextBox.Value
        td.nUnits = 0
        mBoss.LimitDuration = td

        Me.LogDataCheckBox.Checked = False

    End Sub
    Private Sub LimitMinutes(ByVal sender As Object, ByVal e As EventArgs)
        Dim td As New UtilFun.TimeDuration
        LimitTimeLabel.Text = "Minutes"
        LimitIntegerTextBox.MaxValue = 100
        LimitIntegerTextBox.minValue = 1
        If LimitIntegerTextBox.Value < 1 Or LimitIntegerTextBox.Value > 100 Then
            LimitIntegerTextBox.Value = 1
        End If
        td.nValue = LimitIntegerTextBox.Value
        td.nUnits = 1
        mBoss.LimitDuration = td

        Me.LogDataCheckBox.Checked = False

    End Sub
    ''' <summary>
    ''' Seconds has a floor of 10: with 5 in the box, switching to seconds sets it to 10.
    ''' </summary>
    Private Sub LimitSeconds(ByVal sender As Object, ByVal e As EventArgs)
        Dim td As New UtilFun.TimeDuration
        LimitTimeLabel.Text = "Seconds"
        LimitIntegerTextBox.MaxValue = 100
        LimitIntegerTextBox.minValue = 10
        If LimitIntegerTextBox.Value < 10 Or LimitIntegerTextBox.Value > 100 Then
            LimitIntegerTextBox.Value = 10
        End If
        td.nValue = LimitIntegerTextBox.Value
        td.nUnits = 2
        mBoss.LimitDuration = td

        LogDataCheckBox.Checked = False

    End Sub
    ''' <summary>
    ''' Hours here uses the same 1 to 500 range for both the box limits and the reset test, like
    ''' LimitHours.
    ''' </summary>
    Private Sub PeriodHours(ByVal sender As Object, ByVal e As EventArgs)
        Dim td As New UtilFun.TimeDuration
        PeriodTimeLabel.Text = "Hours"
        PeriodIntegerTextBox.MaxValue = 500
        PeriodIntegerTextBox.minValue = 1
        If PeriodIntegerTextBox.Value < 1 Or PeriodIntegerTextBox.Value > 500 Then
            PeriodIntegerTextBox.Value = 1
        End If
        td.nValue = PeriodIntegerTextBox.Value
        td.nUnits = 0
        mBoss.PeriodDuration = td

        LogDataCheckBox.Checked = False

    End Sub
    Private Sub PeriodMinutes(ByVal sender As Object, ByVal e As EventArgs)
        Dim td As New UtilFun.TimeDuration
        PeriodTimeLabel.Text = "Minutes"
        PeriodIntegerTextBox.MaxValue = 100
        PeriodIntegerTextBox.minValue = 1
        If PeriodIntegerTextBox.Value < 1 Or PeriodIntegerTextBox.Value > 100 Then
            PeriodIntegerTextBox.Value = 1
        End If
        td.nValue = PeriodIntegerTextBox.Value
        td.nUnits = 1
        mBoss.PeriodDuration = td

        LogDataCheckBox.Checked = False
    End Sub
    Private Sub PeriodSeconds(ByVal sender As Object, ByVal e As EventArgs)
        Dim td As New UtilFun.TimeDuration
        PeriodTimeLabel.Text = "Seconds"
        PeriodIntegerTextBox.MaxValue = 100
        PeriodIntegerTextBox.minValue = 1
        If PeriodIntegerTextBox.Value < 1 Or PeriodIntegerTextBox.Value > 100 Then
            PeriodIntegerTextBox.Value = 1
        End If
        td.nValue = PeriodIntegerTextBox.Value
        td.nUnits = 2
        mBoss.PeriodDuration = td
        LogDataCheckBox.Checked = False

    End Sub
    ''' <summary>
    ''' LogType 0 is csv and 1 is text; LogSetupButton_Click picks the file filter from this value.
    ''' </summary>
    Private Sub LogTypeCsv(ByVal sender As Object, ByVal e As EventArgs)
        mBoss.LogType = 0
        LogTypeLabel.Text = "csv"
        LogDataCheckBox.Checked = False

    End Sub
    Private Sub LogTypeText(ByVal sender As Object, ByVal e As EventArgs)
        mBoss.LogType = 1
        LogTypeLabel.Text = "text"
        LogDataCheckBox.Checked = False

    End Sub


    ''' <summary>
    ''' Each readout checkbox passes its new state straight to the matching BeamWander method.
    ''' </summary>
    Private Sub CentroidLocationCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CentroidLocationCheckBox.CheckedChanged
        mBoss.CentroidLocationChecked(CentroidLocationCheckBox.Checked)
        LogDataCheckBox.Checked = False

    End Sub

    Private Sub MeanCentroidCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MeanCentroidCheckBox.CheckedChanged
        mBoss.MeanCentroidLocationChecked(MeanCentroidCheckBox.Checked)
        LogDataCheckBox.Checked = False

    End Sub

    Private Sub StdDevCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StdDevCheckBox.CheckedChanged
        mBoss.StdDevChecked(StdDevCheckBox.Checked)
        LogDataCheckBox.Checked = False

    End Sub


    Private Sub DistanceFromLastCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DistanceFromLastCheckBox.CheckedChanged
        mBoss.DistanceFromLastChecked(DistanceFromLastCheckBox.Checked)
        LogDataCheckBox.Checked = False

    End Sub


    Private Sub DistanceFromMeanCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DistanceFromMeanCheckBox.CheckedChanged
        mBoss.DistanceFromMeanChecked(DistanceFromMeanCheckBox.Checked)
        LogDataCheckBox.Checked = False

    End Sub

    Private Sub LargestPtoPCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LargestPtoPCheckBox.CheckedChanged
        mBoss.LargestPtoPCheckBoxChecked(LargestPtoPCheckBox.Checked)
        LogDataCheckBox.Checked = False

    End Sub

    ''' <summary>
    ''' Point (0, 0) is relative to the label, so the menu opens over its top-left corner.
    ''' </summary>
    Private Sub UnitsChoiceLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UnitsLabel.Click
        UnitsContextMenu.Show(UnitsLabel, New Point(0, 0))
    End Sub

    Private Sub LimitTimeLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LimitTimeLabel.Click
        LimitUnitsContextMenu.Show(LimitTimeLabel, New Point(0, 0))
    End Sub

    Private Sub LogTypeLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogTypeLabel.Click
        LogTypeContextMenu.Show(LogTypeLabel, New Point(0, 0))
    End Sub


    Private Sub PeriodTimeLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PeriodTimeLabel.Click
        PeriodUnitsContextMenu.Show(PeriodTimeLabel, New Point(0, 0))
    End Sub

    ''' <summary>
    ''' e.NewValue is the position the bar is moving to; the Value property takes it only after this
    ''' event. Worked: 0 gives "Every update", 1 gives "Every 1 sec", 5 gives "Every 5 secs".
    ''' </summary>
    Private Sub RateHScrollBar_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles RateHScrollBar.Scroll

        Dim rateValue As Integer = e.NewValue
        If rateValue = 0 Then
            Me.RateDisplayLabel.Text = "Every update"
        ElseIf rateValue = 1 Then
            Me.RateDisplayLabel.Text = "Every " + rateValue.ToString + " sec"
        Else
            Me.RateDisplayLabel.Text = "Every " + rateValue.ToString + " secs"
        End If
        mBoss.RateValue = rateValue
        Me.LogDataCheckBox.Checked = False

    End Sub

    ''' <summary>
    ''' Only the number changes; the units come from mBoss's current PeriodDuration. Worked: period
    ''' in minutes (nUnits 1) and the user enters 30, giving {30, 1}.
    ''' </summary>
    Private Sub PeriodIntegerTextBox_ValueChanged(ByVal value As Integer) Handles PeriodIntegerTextBox.ValueChanged
        'we need to collect the units (hours, minutes or seconds)
        'integer and pass to mBoss
        Dim td As New UtilFun.TimeDuration
        td.nValue = value
        td.nUnits = mBoss.PeriodDuration.nUnits
        mBoss.PeriodDuration = td

        LogDataCheckBox.Checked = False

    End Sub


    Private Sub LimitIntegerTextBox_ValueChanged(ByVal value As Integer) Handles LimitIntegerTextBox.ValueChanged
        Dim td As New UtilFun.TimeDuration
        td.nValue = value
        td.nUnits = mBoss.LimitDuration.nUnits
        mBoss.LimitDuration = td

        LogDataCheckBox.Checked = False

    End Sub


    ''' <summary>
    ''' Unlike the settings handlers, clearing leaves logging running.
    ''' </summary>
    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        mBoss.Clear(True)
    End Sub

    ''' <summary>
    ''' Decenter is enabled only when Center returns -1; any other result leaves the button as it
    ''' was.
    ''' </summary>
    Private Sub CenterButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CenterButton.Click

        If mBoss.Center() = -1 Then
            Me.DecenterButton.Enabled = True
        End If

    End Sub


    ''' <summary>
    ''' Mirror of CenterButton_Click: a -1 result disables this same button until a later Center
    ''' returns -1.
    ''' </summary>
    Private Sub DecenterButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DecenterButton.Click

        If mBoss.Decenter() = -1 Then
            Me.DecenterButton.Enabled = False
        End If

    End Sub


    ''' <summary>
    ''' The one place this class writes mBoss.LogData; other handlers stop logging only by
    ''' unchecking this box.
    ''' </summary>
    Private Sub LogDataCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogDataCheckBox.CheckedChanged
        mBoss.LogData = LogDataCheckBox.Checked
    End Sub

    ''' <summary>
    ''' The dialog is seeded with the current log path, the freeze flag and a filter matching
    ''' LogType; while logging is on its selection is disabled. On OK with a path that splits, the
    ''' leaf is shown, the full name stored and any file already there deleted at once; if it does
    ''' not split, only the label is blanked and mBoss keeps its old path.
    ''' </summary>
    Private Sub LogSetupButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogSetupButton.Click
        Dim dlg As New LogSetupDialog
        Dim fileLeaf As String
        Dim fileName As String
        Dim pathName As String

        fileName = mBoss.LogFileFullPathName
        dlg.SelectedFile = fileName
        dlg.FreezeWhenFinished = mbFreezeWhenFinishedLogging
        dlg.mbShowFreezeCheckbox = True
        ' Note that this dialog requires a filename, not just a path.
        If mBoss.LogType = 0 Then
            dlg.StrFilter = "CSV(Comma delimited) (*.csv)|*.csv"
        Else
            dlg.StrFilter = "Text Files (*.txt)|*.txt"
        End If
        If mBoss.LogData Then
            dlg.DisableSelect = True
        End If

        If dlg.ShowDialog() = DialogResult.OK Then

            mbFreezeWhenFinishedLogging = dlg.FreezeWhenFinished
            fileName = dlg.SelectedFile
            If Util.GetPathAndFileName(fileName, pathName, fileLeaf) Then
                ' Display root file name (no extension!!!)
                LogDisplayNameLabel.Text = fileLeaf
                ' Store root file name and path with .txt or .csv filter
                ' and cleared of other filters.
                mBoss.LogFileFullPathName = fileName
                ' Runs whenever OK is pressed, so confirming the current log file again deletes it
                ' too.
                If System.IO.File.Exists(fileName) Then
                    System.IO.File.Delete(fileName)
                End If
            Else
                LogDisplayNameLabel.Text = ""
            End If
        End If
        dlg.Dispose()

    End Sub

    ''' <summary>
    ''' The caption is the state: "Freeze" means live and the click freezes; "Unfreeze" means frozen
    ''' and the click resumes.
    ''' </summary>
    Private Sub FreezeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FreezeButton.Click
        If Me.FreezeButton.Text = "Freeze" Then
            Me.FreezeButton.Text = "Unfreeze"
            mBoss.Freeze = True
        Else
            Me.FreezeButton.Text = "Freeze"
            mBoss.Freeze = False
            'In TreatUnfreeze we check on whether there is new data since the freeze
            'If so, then we update the readout screen with the new data
            mBoss.TreatUnfreeze()
        End If
    End Sub

    ''' <summary>
    ''' Turning AutoScale off re-enables only Center; Decenter stays disabled until a Center call
    ''' returns -1.
    ''' </summary>
    Private Sub AutoScaleCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutoScaleCheckBox.CheckedChanged

        mBoss.AutoScaleChecked(AutoScaleCheckBox.Checked)
        If AutoScaleCheckBox.Checked Then
            Me.CenterButton.Enabled = False
            Me.DecenterButton.Enabled = False
        Else
            Me.CenterButton.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Only the user's part is stored back; the label shows the sum with two decimals. Worked:
    ''' internal 3.25 and input 10 give "13.25mm". Cancel changes nothing and leaves logging
    ''' running.
    ''' </summary>
    Private Sub DistanceSetupButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DistanceSetupButton.Click
        Dim dlg As New DistanceDialog
        dlg.InternalDistance = mBoss.LaserCameraInternalDist
        dlg.InputDistance = mBoss.LaserCameraUserInputDist
        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            mBoss.LaserCameraUserInputDist = dlg.InputDistance
            Dim value As Double
            value = dlg.InputDistance + mBoss.LaserCameraInternalDist
            Me.LabelDistanceToLaser.Text = value.ToString("f2") + "mm"
            LogDataCheckBox.Checked = False
        End If
        dlg.Dispose()
    End Sub

End Class
