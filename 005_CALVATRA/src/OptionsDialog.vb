''' <summary>
''' The dialog copies the global logging, CSV culture, startup, alignment, trigger and
''' percent-of-peak settings into its controls when it is constructed. It writes them back to the
''' globals only in OKButton_Click, so Cancel leaves every global untouched. The alignment choice is
''' never written back here; it is exposed only through the Alignment property.
''' </summary>
Public Class OptionsDialog

    ''' <summary>
    ''' Created in code rather than in the designer. It stays hidden and is swapped in over
    ''' SettablePercentOfPeakLabel while the user edits the value.
    ''' </summary>
    Private WithEvents mSettablePercentOfPeakTB As New DoubleTextBox()
    ''' <summary>
    ''' Set only by the overload that takes a Form1. OKButton_Click calls it when the Write to Log
    ''' choice differs from the current logging state.
    ''' </summary>
    Private mBoss As Form1
    ''' <summary>
    ''' Set from the user's Yes/No answer after each change of the percent of peak, and read through
    ''' UpdateDefaultPercOfPeak.
    ''' </summary>
    Private mbUpdateAllDisplays As Boolean = False
    ''' <summary>
    ''' Working copy of the percent of peak. It is committed to
    ''' Common.gl_dDefaultSettablePercentOfPeak only on OK, so Cancel discards any edit.
    ''' </summary>
    Private mdTmpDefaultSettablePercentOfPeak As Double

    Sub New()
        MyBase.New()
        InitializeComponent()
        ' Must run after InitializeComponent, because it reads and adds to the designer's
        ' controls.
        NewInitialization()
    End Sub

    Friend Sub New(ByVal boss As Form1)
        Me.New()
        Me.mBoss = boss
    End Sub

    Private Sub NewInitialization()
        Me.LogCheckBox.Checked = Globals.LogErrors
        Me.ExceptionsCheckBox.Checked = Globals.LogExceptions
        Me.FrameUpdatesCheckBox.Checked = Globals.LogFrameUpdates
        Me.ThreadInfoCheckBox.Checked = Globals.LogThreadInfo
        Me.CameraFunctionCallsCheckBox.Checked = Globals.LogCameraFunctionCalls
        Me.ReturnsFromCameraFunctionsCheckBox.Checked = Globals.LogReturnsFromCameraFunctionCalls
        Me.MonitorWaitsCheckBox.Checked = Globals.LogMonitorWaits
        Me.MutexWaitsCheckBox.Checked = Globals.LogMutexWaits
        Me.ReaderWriterLockWaitsCheckBox.Checked = Globals.LogReaderWriterLockWaits
        Me.MainWindowEventsCheckBox.Checked = Globals.LogMainFormEvents
        Me.FlushLogCheckBox.Checked = Globals.FlushLog
        Me.ShowDialogCheckBox.Checked = Globals.ShowDialogOnError
        ' The two culture buttons are set from the same flag with opposite values, so exactly one
        ' of them is checked.
        Me.EnglishRadioButton.Checked = Not gl_bCsvLocalCulture
        Me.LocalRadioButton.Checked = gl_bCsvLocalCulture
        Me.StartupCheckBox.Checked = gl_bStartUpWithLast

        Me.AxisAlignmentCheckBox.Checked = gl_bMasterControl
        Me.BeamAxisRadioButton.Checked = gl_MasterAlignment = Global.AxisAligned.MajorMinor
        Me.DefaultXYRadioButton.Checked = gl_MasterAlignment = Global.AxisAligned.DefaultXY

        ' Every preference other than KeepPresentShutter selects Set Shutter, so one of the two
        ' trigger buttons is always checked.
        If Common.gl_EnteringExtTriggerPref = EnteringExtTrigger.KeepPresentShutter Then
            Me.KeepPresentRadioButton.Checked = True
        Else
            Me.SetShutterRadioButton.Checked = True
        End If

        ' The range and the "f1" format match the label text; for example, 50 is shown as "50.0".
        Me.mSettablePercentOfPeakTB.MinValue = 0.1
        Me.mSettablePercentOfPeakTB.MaxValue = 99.9
        Me.mSettablePercentOfPeakTB.FormatString = "f1"
        Me.mSettablePercentOfPeakTB.Location = New Point(18, 22)
        Me.mSettablePercentOfPeakTB.Width = 27
        Me.mSettablePercentOfPeakTB.TabIndex = 5
        ' Placed at (18,22) in the same group box, over the label at (19,24), so swapping
        ' visibility looks like editing in place.
        Me.DefaultPercofpeakGroupBox.Controls.AddRange(New System.Windows.Forms.Control() {Me.mSettablePercentOfPeakTB})
        Me.mSettablePercentOfPeakTB.Hide()
        Me.SettablePercentOfPeakLabel.Text = Common.gl_dDefaultSettablePercentOfPeak.ToString("f1")
        Me.mdTmpDefaultSettablePercentOfPeak = Common.gl_dDefaultSettablePercentOfPeak
    End Sub

    ''' <summary>
    ''' Combines the checkbox with the radio pair into four results: checked with Beam Axis gives
    ''' BeamAxis, and unchecked with Default XY gives LocalXY. If neither radio is checked, no
    ''' branch returns, and the enum's default value comes back.
    ''' </summary>
    Public ReadOnly Property Alignment() As AlignmentType
        Get
            If Me.AxisAlignmentCheckBox.Checked Then
                If Me.BeamAxisRadioButton.Checked Then
                    Return AlignmentType.BeamAxis
                ElseIf Me.DefaultXYRadioButton.Checked Then
                    Return AlignmentType.DefaultXY
                End If
            Else
                If Me.BeamAxisRadioButton.Checked Then
                    Return AlignmentType.LocalBeamAxis
                ElseIf Me.DefaultXYRadioButton.Checked Then
                    Return AlignmentType.LocalXY
                End If
            End If

        End Get
    End Property

    Public ReadOnly Property UpdateDefaultPercOfPeak() As Boolean
        Get
            Return Me.mbUpdateAllDisplays
        End Get
    End Property

    ''' <summary>
    ''' Only True has an effect: it attaches the same warning tooltip to all four alignment
    ''' controls. Setting False removes nothing.
    ''' </summary>
    Public WriteOnly Property DisplayDistinctMessage() As Boolean
        Set(ByVal Value As Boolean)
            If Value Then
                Dim strMessage As String
                Dim objToolTip As New ToolTip()
                ' The tip appears after 10 ms of hovering and stays for 10 seconds.
                objToolTip.AutoPopDelay = 10000
                objToolTip.InitialDelay = 10
                objToolTip.ReshowDelay = 500
                objToolTip.ShowAlways = True
                strMessage = "Switching out of Align all Displays to DefaultXY" & Chr(13) & _
                "will cause the distinct Optical Scale factors" & Chr(13) & _
                "to revert back to one scale factor only"
                objToolTip.SetToolTip(Me.BeamAxisRadioButton, strMessage)
                objToolTip.SetToolTip(Me.DefaultXYRadioButton, strMessage)
                objToolTip.SetToolTip(Me.AxisAlignmentCheckBox, strMessage)
                objToolTip.SetToolTip(Me.AxisAlignmentGroupBox, strMessage)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Seeds the editor from the working copy rather than the global, so an edit made earlier in
    ''' this dialog is what the user sees.
    ''' </summary>
    Private Sub SettablePercentOfPeakLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SettablePercentOfPeakLabel.Click
        Me.mSettablePercentOfPeakTB.Value = Me.mdTmpDefaultSettablePercentOfPeak
        Me.SettablePercentOfPeakLabel.Hide()
        Me.mSettablePercentOfPeakTB.Show()
        Me.mSettablePercentOfPeakTB.Focus()
    End Sub

    ''' <summary>
    ''' Only a real change updates the working copy and asks the question. In every case the editor
    ''' is swapped back for the label.
    ''' </summary>
    Private Sub mSettablePercentOfPeakTB_ValueChanged(ByVal value As Double) Handles mSettablePercentOfPeakTB.ValueChanged
        Dim dr As DialogResult

        If Me.mdTmpDefaultSettablePercentOfPeak <> value Then
            Me.mdTmpDefaultSettablePercentOfPeak = value
            Me.SettablePercentOfPeakLabel.Text = value.ToString("f1")
            dr = MessageBox.Show(Me, "Apply new percent of peak to presently displayed numeric results panels?", _
                "Options", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
            ' Each change overwrites the flag, so the last answer wins: Yes and then No leaves it
            ' False.
            Me.mbUpdateAllDisplays = (dr = DialogResult.Yes)
        End If
        Me.mSettablePercentOfPeakTB.Hide()
        Me.SettablePercentOfPeakLabel.Show()
    End Sub

    ''' <summary>
    ''' Leaving the editor without a ValueChanged restores the label showing the previous value.
    ''' </summary>
    Private Sub mSettablePercentOfPeakTB_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles mSettablePercentOfPeakTB.LostFocus
        Me.mSettablePercentOfPeakTB.Hide()
        Me.SettablePercentOfPeakLabel.Show()
    End Sub

    Private Sub OpenDeviceManagerButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenDeviceManagerButton.Click
        Const DOUBLE_QUOTE As String = Chr(34)
        Dim strAppFullName As String = ""
        Dim strAppTarget As String = ""

        Try
            ' The quotes keep a system path that contains spaces as a single argument.
            strAppFullName = DOUBLE_QUOTE & Environment.SystemDirectory & "\rundll32.exe" & DOUBLE_QUOTE
            strAppTarget = "devmgr.dll DeviceManager_Execute"
            ' Waits up to 30000 ms for rundll32 to exit, which blocks the dialog meanwhile.
            Shell(strAppFullName & " " & strAppTarget, AppWinStyle.Hide, True, 30000)
        Catch ex As Exception
            ' The exception is written only when both error logging and exception logging are on.
            ' Otherwise it is swallowed.
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "OpenDeviceManager")
            End If
        End Try

    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click

        ' Globals.LogErrors is never assigned here. mBoss is called only when the Write to Log box
        ' differs from the current Globals.LogErrors value: stopping happens before the detail
        ' flags are stored, and starting happens after.
        If Globals.LogErrors And (Not Me.LogCheckBox.Checked) Then
            mBoss.StopErrorLogging()
        End If
        Globals.LogExceptions = Me.ExceptionsCheckBox.Checked
        Globals.LogFrameUpdates = Me.FrameUpdatesCheckBox.Checked
        Globals.LogThreadInfo = Me.ThreadInfoCheckBox.Checked
        Globals.LogCameraFunctionCalls = Me.CameraFunctionCallsCheckBox.Checked
        Globals.LogReturnsFromCameraFunctionCalls = Me.ReturnsFromCameraFunctionsCheckBox.Checked
        Globals.LogMonitorWaits = Me.MonitorWaitsCheckBox.Checked
        Globals.LogMutexWaits = Me.MutexWaitsCheckBox.Checked
        Globals.LogReaderWriterLockWaits = Me.ReaderWriterLockWaitsCheckBox.Checked
        Globals.LogMainFormEvents = Me.MainWindowEventsCheckBox.Checked
        Globals.FlushLog = Me.FlushLogCheckBox.Checked
        If Me.LogCheckBox.Checked And (Not Globals.LogErrors) Then
            mBoss.StartErrorLogging()
        End If

        Globals.ShowDialogOnError = Me.ShowDialogCheckBox.Checked

        gl_bCsvLocalCulture = Me.LocalRadioButton.Checked
        gl_bStartUpWithLast = Me.StartupCheckBox.Checked

        If Me.KeepPresentRadioButton.Checked Then
            Common.gl_EnteringExtTriggerPref = EnteringExtTrigger.KeepPresentShutter
        Else
            Common.gl_EnteringExtTriggerPref = EnteringExtTrigger.SetShutter
        End If

        ' Stores the working copy, which still equals the global if no edit was made.
        Common.gl_dDefaultSettablePercentOfPeak = Me.mdTmpDefaultSettablePercentOfPeak

        ' OKButton has no DialogResult in the designer, so this assignment is what closes the
        ' modal dialog with OK.
        Me.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Repeats the DialogResult.Cancel that the designer already gives CancelButton.
    ''' </summary>
    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

End Class
