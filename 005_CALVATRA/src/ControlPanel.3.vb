Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices.Marshal
Imports System.Threading
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports Microsoft.VisualBasic.Compatibility
Imports CALVATRA.Video

Partial Friend Class ControlPanel
    Inherits System.Windows.Forms.Form
#Region "Instance Variables"

    'init var: true if it is necessary at load time to glean the table for self-mangaged embedded displays
    '(meaning displays that were not explicitly managed by ControlPanel in the mSControlObjects and
    'must be re-created at load time).

    'This is the scaling factor for the image
    'Example: If a 8x8 field of view is displayed on a 200x200
    'pixel screen, then the mdScalingFactorX = mdScalingFactorY=24.999 pixels/camera pixel
    'Value that is equal to 1 are not given a zero (0) dimension. They will be calculted at
    'run time.
    ' is 24.9999 etc.  Default value is 1

    'Tell if the code in the Optical Scaling page should be enables
    'False = Disabled - we are switching and the parent is Continuous
    'True = Enabled - We are switching and the parent is Discrete

#End Region


#Region "Initialization and Cleanup"


#Region "unpacking"

    'Let ControlPanel itself, at Display Manager Create time, glean the "self-managed"
    'displays for which it will write info in the CPstate file.

    'This way, let us not create infinite recursion by having the creation of self-managing
    'displays initiated from the load events of the display manager itself.

    'And toward this end, let us do the (at xinit time) creation of self-managing displays
    'in a way that is not too dependent on the load mechanisms of the self-managing displays.

    Protected Overridable Sub InitUnpack(ByVal tbl As Hashtable)

        '(control attributes) "Sub InitUnpack" "ByVal tbl as Hashtable"

        Try
            ' Each setting is restored in its own Try, so a mistyped or out-of-range value for one
            ' key is logged and only that key is skipped. A missing key leaves the current control
            ' or field value in place.
            If tbl.Contains("Left") Then
                Left = CType(ExtractSettingFromHashtable(tbl, "Left"), Integer)
            End If
        Catch exc As System.Exception
            ' The non-short-circuit And requires both flags to be True before anything is written
            ' to the error log.
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(exc, Me, "InitUnpack 0")
            End If
        End Try
        Try
            If tbl.Contains("Top") Then
                Top = CType(ExtractSettingFromHashtable(tbl, "Top"), Integer)
            End If
        Catch exc As System.Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(exc, Me, "InitUnpack 1")
            End If
        End Try

        Try
            If tbl.Contains("DefaultCursorX") Then
                mDefaultCursor.X = CDbl(ExtractSettingFromHashtable(tbl, "DefaultCursorX"))
            End If
        Catch exc As System.Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(exc, Me, "InitUnpack 2")
            End If
        End Try
        Try
            If tbl.Contains("DefaultCursorY") Then
                mDefaultCursor.Y = CDbl(ExtractSettingFromHashtable(tbl, "DefaultCursorY"))
            End If
        Catch exc As System.Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(exc, Me, "InitUnpack 3")
            End If
        End Try


        'Camera Format tab(s)
        Try
            ' The five tab flags share one pattern. False removes the page and enables the
            ' matching mAddDlg button. True adds the page if it is absent and disables that
            ' button. As a result the dialog offers only the pages that are not already shown.
            If tbl.Contains("CameraFormatTab") Then
                Dim bTemp As Boolean = CType(ExtractSettingFromHashtable(tbl, "CameraFormatTab"), Boolean)

                Select Case bTemp
                    Case False
                        'The object is turned off so remove it.
                        If TabControl1.Controls.Contains(CameraFormatTabPage) Then
                            'remove the tab control
                            TabControl1.Controls.Remove(CameraFormatTabPage)
                        End If
                        'enable the add control button
                        mAddDlg.CameraFormatButton.Enabled = True
                    Case True
                        'Add the tab to the tab control
                        If Not TabControl1.Controls.Contains(CameraFormatTabPage) Then
                            ' Controls.Add appends the page, so re-added pages follow the pages
                            ' already present, in the order these blocks run: camera format,
                            ' exposure, noise, video, then region of interest.
                            TabControl1.Controls.Add(CameraFormatTabPage)
                        End If
                        'disable the add button (no effect on the user)
                        mAddDlg.CameraFormatButton.Enabled = False
                    Case Else
                        'do nothing

                End Select

            End If
        Catch exc As System.Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(exc, Me, "InitUnpack 4")
            End If
        End Try

        'Camera Exposure Tab
        Try
            If tbl.Contains("CameraExposureTab") Then
                Dim bTemp As Boolean = CType(ExtractSettingFromHashtable(tbl, "CameraExposureTab"), Boolean)

                Select Case bTemp
                    Case False
                        'The object is turned off so remove it.
                        If TabControl1.Controls.Contains(CameraExposureTabPage) Then
                            'remove the tab control
                            TabControl1.Controls.Remove(CameraExposureTabPage)
                        End If
                        'enable the add control button
                        mAddDlg.CameraExposureButton.Enabled = True
                    Case True
                        'Add the tab to the tab control
                        If Not TabControl1.Controls.Contains(CameraExposureTabPage) Then
                            TabControl1.Controls.Add(CameraExposureTabPage)
                        End If
                        'disable the add button (no effect on the user)
                        mAddDlg.CameraExposureButton.Enabled = False
                    Case Else
                        'do nothing

                End Select
            End If
        Catch exc As System.Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(exc, Me, "InitUnpack 5")
            End If
        End Try

        'Noise Tab
        Try
            If tbl.Contains("NoiseTab") Then
                Dim bTemp As Boolean = CType(ExtractSettingFromHashtable(tbl, "NoiseTab"), Boolean)

                Select Case bTemp
                    Case False
                        'The object is turned off so remove it.
                        If TabControl1.Controls.Contains(NoiseTabPage) Then
                            'remove the tab control
                            TabControl1.Controls.Remove(NoiseTabPage)
                        End If
                        'enable the add control button
                        mAddDlg.NoiseControlButton.Enabled = True
                    Case True
                        'Add the tab to the tab control
                        If Not TabControl1.Controls.Contains(NoiseTabPage) Then
                            TabControl1.Controls.Add(NoiseTabPage)
                        End If
                        'disable the add button (no effect on the user)
                        mAddDlg.NoiseControlButton.Enabled = False
                    Case Else
                        'do nothing

                End Select

            End If
        Catch exc As System.Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(exc, Me, "InitUnpack 6")
            End If
        End Try

        'Video Tab
        Try
            If tbl.Contains("VideoTab") Then
                Dim bTemp As Boolean = CType(ExtractSettingFromHashtable(tbl, "VideoTab"), Boolean)

                Select Case bTemp
                    Case False
                        'The object is turned off so remove it.
                        If TabControl1.Controls.Contains(VideoTabPage) Then
                            'remove the tab control
                            TabControl1.Controls.Remove(VideoTabPage)
                        End If
                        'enable the add control button
                        mAddDlg.VideoDataControlButton.Enabled = True
                    Case True
                        'Add the tab to the tab control
                        If Not TabControl1.Controls.Contains(VideoTabPage) Then
                            TabControl1.Controls.Add(VideoTabPage)
                        End If
                        'disable the add button (no effect on the user)
                        mAddDlg.VideoDataControlButton.Enabled = False
                    Case Else
                        'do nothing

                End Select

            End If
        Catch exc As System.Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(exc, Me, "InitUnpack 7")
            End If
        End Try

        'Region of interest tab
        Try
            If tbl.Contains("RegionOfInterestTab") Then
                Dim bTemp As Boolean = CType(ExtractSettingFromHashtable(tbl, "RegionOfInterestTab"), Boolean)

                Select Case bTemp
                    Case False
                        'The object is turned off so remove it.
                        If TabControl1.Controls.Contains(RegionOfInterestTabPage) Then
                            'remove the tab control
                            TabControl1.Controls.Remove(RegionOfInterestTabPage)
                        End If
                        'Enable the add control button
                        mAddDlg.RegionOfInterestButton.Enabled = True
                    Case True
                        'Add the tab to the tab control
                        If Not TabControl1.Controls.Contains(RegionOfInterestTabPage) Then
                            TabControl1.Controls.Add(RegionOfInterestTabPage)
                        End If
                        'disable the add button (no effect on the user)
                        mAddDlg.RegionOfInterestButton.Enabled = False
                    Case Else
                        'do nothing
                End Select
            End If
        Catch exc As System.Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(exc, Me, "InitUnpack 8")
            End If
        End Try

        Try
            If tbl.Contains("OpticalScalingFactorMode") Then
                ' With Option Strict Off, the Integer from the table converts implicitly to
                ' OpticalScalingMode. The mode takes effect on the controls only later, when
                ' DisplayOpticalScalingFactorControls is called.
                mOpticalScalingFactorMode = CType(ExtractSettingFromHashtable(tbl, "OpticalScalingFactorMode"), Integer)
            End If
        Catch exc As System.Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(exc, Me, "InitUnpack 9")
            End If
        End Try

        Try
            If tbl.Contains("EnlargedReduced") Then
                ' SelectedIndex accepts -1, which clears the selection, and the next line turns
                ' that into 0. An index at or beyond Items.Count throws and is logged, leaving the
                ' earlier selection. Example: a saved -1 becomes 0, while a saved 5 with three
                ' items leaves the selection unchanged.
                EnlargedReducedComboBox.SelectedIndex = CType(ExtractSettingFromHashtable(tbl, "EnlargedReduced"), Integer)
                If EnlargedReducedComboBox.SelectedIndex < 0 Then EnlargedReducedComboBox.SelectedIndex = 0
            End If
        Catch exc As System.Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(exc, Me, "InitUnpack 10")
            End If
        End Try

        Try
            If tbl.Contains("EnlargedReducedY") Then
                EnlargedReducedYComboBox.SelectedIndex = CType(ExtractSettingFromHashtable(tbl, "EnlargedReducedY"), Integer)
                If EnlargedReducedYComboBox.SelectedIndex < 0 Then EnlargedReducedYComboBox.SelectedIndex = 0
            End If
        Catch exc As System.Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(exc, Me, "InitUnpack 11")
            End If
        End Try

        Try
            ' Example: a saved 25 puts 25 in the box and in mdScalingFactorX, then runs the
            ' handler with 25. If the key is absent and the box holds 1, nothing happens. If the
            ' key is absent but the box holds 3, the handler runs with 3 and mdScalingFactorX is
            ' left as it was.
            If tbl.Contains("ScalingFactorX") Then
                'Set the dimension variable
                ScalingFactorDoubleTextBox.Value = CType(ExtractSettingFromHashtable(tbl, "ScalingFactorX"), Double)
                mdScalingFactorX = ScalingFactorDoubleTextBox.Value
            End If
            'We will update the dimension in all cases
            If ScalingFactorDoubleTextBox.Value <> 1 Then
                ' The value-changed handler is called directly with the current box value rather
                ' than through an event. A value of exactly 1 is treated as the default and
                ' skipped.
                ScalingFactorDoubleTextBox_ValueChanged(ScalingFactorDoubleTextBox.Value)
            End If
        Catch exc As System.Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(exc, Me, "InitUnpack 12")
            End If
        End Try

        Try
            If tbl.Contains("ScalingFactorY") Then
                'Set the dimension variable
                ScalingFactorYDoubleTextBox.Value = CType(ExtractSettingFromHashtable(tbl, "ScalingFactorY"), Double)
                mdScalingFactorY = ScalingFactorYDoubleTextBox.Value
            End If
            'We will update the dimension in all cases
            If ScalingFactorYDoubleTextBox.Value <> 1 Then
                ScalingFactorYDoubleTextBox_ValueChanged(ScalingFactorYDoubleTextBox.Value)
            End If
        Catch exc As System.Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(exc, Me, "InitUnpack 13")
            End If
        End Try
        ' This runs after the mode and both scaling factors have been restored, so the optical
        ' scaling controls are shown for the restored mode. It is outside any Try.
        DisplayOpticalScalingFactorControls(mOpticalScalingFactorMode)

        Try
            If tbl.Contains("RegionOfInterestCenter") Then
                ROICenterComboBox.SelectedIndex = CType(ExtractSettingFromHashtable(tbl, "RegionOfInterestCenter"), Integer)
                If ROICenterComboBox.SelectedIndex < 0 Then ROICenterComboBox.SelectedIndex = 0
            End If
        Catch exc As System.Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(exc, Me, "InitUnpack 14")
            End If
        End Try

        Try
            If tbl.Contains("RegionOfInterestEnable") Then
                ROIEnableCheckBox.Checked = CType(ExtractSettingFromHashtable(tbl, "RegionOfInterestEnable"), Boolean)
            End If
        Catch exc As System.Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(exc, Me, "InitUnpack 15")
            End If
        End Try

        Try
            If tbl.Contains("RegionOfInterestCenterX") Then
                ' The region-of-interest centre and size are copied straight into their boxes. No
                ' range check is made here.
                ROICenterXDoubleTextBox.Value = CType(ExtractSettingFromHashtable(tbl, "RegionOfInterestCenterX"), Double)
            End If
        Catch exc As System.Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(exc, Me, "InitUnpack 16")
            End If
        End Try

        'Same as above
        Try
            If tbl.Contains("RegionOfInterestCenterY") Then
                ROICenterYDoubleTextBox.Value = CType(ExtractSettingFromHashtable(tbl, "RegionOfInterestCenterY"), Double)
            End If
        Catch exc As System.Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(exc, Me, "InitUnpack 16")
            End If
        End Try

        Try
            If tbl.Contains("RegionOfInterestSizeX") Then
                ROISizeXDoubleTextBox.Value = CType(ExtractSettingFromHashtable(tbl, "RegionOfInterestSizeX"), Double)
            End If
        Catch exc As System.Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(exc, Me, "InitUnpack 17")
            End If
        End Try

        Try
            If tbl.Contains("RegionOfInterestSizeY") Then
                ROISizeYDoubleTextBox.Value = CType(ExtractSettingFromHashtable(tbl, "RegionOfInterestSizeY"), Double)
            End If
        Catch exc As System.Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(exc, Me, "InitUnpack 18")
            End If
        End Try

        Try
            If tbl.Contains("AverageFrames") Then
                ' The same index rule as the enlarged/reduced boxes applies: -1 becomes 0, and an
                ' index past the item list throws and is logged.
                AverageFramesComboBox.SelectedIndex = CType(ExtractSettingFromHashtable(tbl, "AverageFrames"), Integer)
                If AverageFramesComboBox.SelectedIndex < 0 Then AverageFramesComboBox.SelectedIndex = 0
            End If
        Catch exc As System.Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(exc, Me, "InitUnpack 19")
            End If
        End Try

        Try
            If tbl.Contains("AverageFramesNumeric") Then
                ' NumericUpDown.Value throws ArgumentOutOfRangeException for a value outside
                ' Minimum..Maximum. In that case the saved count is logged and the control keeps
                ' its value.
                AverageFramesNumericUpDown.Value = CType(ExtractSettingFromHashtable(tbl, "AverageFramesNumeric"), Decimal)
            End If
        Catch exc As System.Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(exc, Me, "InitUnpack 20")
            End If
        End Try

        Try
            If tbl.Contains("ContinuousPlay") Then
                ContinuousPlayCheckBox.Checked = CType(ExtractSettingFromHashtable(tbl, "ContinuousPlay"), Boolean)
            End If
        Catch exc As System.Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(exc, Me, "InitUnpack 21")
            End If
        End Try

        Try
            If tbl.Contains("PlaybackSpeed") Then
                PlaybackSpeed = CType(ExtractSettingFromHashtable(tbl, "PlaybackSpeed"), Integer)
            End If
        Catch exc As System.Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(exc, Me, "InitUnpack 21")
            End If
        End Try

    End Sub

    'At the beginning of the process of ControlPanel's creation, a centralized Display Manager MDI window
    'folder is opened up as a linker mechanism between various windows. When this process is complete only
    'independent MDI windows exist. ControlPanel begins a process in which it creates dependent windows.
    'The only problem is that some of these independent windows may have loaded their center MDI folder
    'manager with special data related to the dependent windows that ControlPanel is in the process of
    'creating.  What INITUNPACK must do is to access the center MDI folder mechanism and perform the minimum
    'allocation of its contents to the newly created ControlPanel dependent windows.

    'We choose to allow the ccreation of ControlPanel-dependent controls to proceed in two steps:
    '1) Find out what objects must be created and create them and organize them.
    '2) Every time a control is created, let it handle its own InitUnpack.

    'There are two main groups of objects that must be created
    ' type 1) controls whose existence is managed in the ctrl panel SControlObject mechanism.
    'type 2) ControlPanel's own built-in direct "real estate"

    '(control attributes) "Private Sub InitUnpackDisplay"

    Friend Overridable Sub InitUnpackDisplay()

        'If InitnackDisplay was called explicitly (or implicitly) already late enough in the process so that
        'GleanUnpackedDisplayObjects has already achieved its purpose, then don't call it again.
        If mInitUnpackGleaned Then
            ' The flag is read before the lock is taken. Once gleaning has run, every later call
            ' returns at once without touching the table or the index.
            Exit Sub
        End If

        If LogErrors And LogMonitorWaits Then
            LogMonitorWaitToErrorLog(Me, Me, "InitUnpackDisplay")
        End If
        ' The lock is on the form itself, so concurrent calls take turns reading and advancing
        ' mInitUnpackDisplayIndex. Enter sits before the Try, so the Exit in Finally only runs
        ' once the lock is held.
        System.Threading.Monitor.Enter(Me)
        ' index keeps the number read on this call. The field is advanced right after the lookup,
        ' so if building the display later fails, the next call still moves on to the next entry.
        Dim index As Integer = mInitUnpackDisplayIndex
        Try
            If LogErrors And LogMonitorWaits Then
                LogMonitorEnteredToErrorLog(Me, Me, "InitUnpackDisplay")
            End If

            Dim CtrlHt As Hashtable

            ' Example: the first call, with index 0, looks up "Object0". If that entry is present,
            ' one display is built and shown, and the index becomes 1. The first call that finds
            ' no entry hands over to GleanUnpackedDisplayObjects.
            CtrlHt = CType(ExtractSettingFromHashtable(mInitTable, "Object" & mInitUnpackDisplayIndex), Hashtable)
            mInitUnpackDisplayIndex = index + 1
            If CtrlHt Is Nothing Then
                'if we've made it through all of the displays, then let's get all the
                'unpacked self-managed displays.
                GleanUnpackedDisplayObjects()
                ' Exit Sub inside the Try still runs the Finally block, so the monitor is released
                ' on this path too.
                Exit Sub
            End If

            ' Type.GetType resolves the "Type" string. A name from another assembly must be
            ' assembly-qualified. An unknown name gives Nothing, CreateInstance then throws, and
            ' the exception is logged.
            Dim typ As String = CType(Globals.ExtractSettingFromHashtable(CtrlHt, "Type"), String)
            Dim args As Object() = New Object() {Me, CtrlHt}
            ' CreateInstance looks for a constructor that accepts (ControlPanel, Hashtable), so
            ' every display type named in the table needs one and must convert to Display. The
            ' nested table is passed in so the display can read its own settings.
            Dim ctrl As Display = CType(Activator.CreateInstance(Type.GetType(typ), args), Display)
            ' The display gets this form's MDI parent, so it opens as a sibling child window
            ' rather than inside this form.
            ctrl.MdiParent = MdiParent
            ctrl.Show()

            Dim Key As String
            Key = CType(Globals.ExtractSettingFromHashtable(CtrlHt, "Key"), String)
            If Key Is Nothing Then
                Key = "Object" & index
            End If

            ' SortedList.Add throws when the key is already present. The catch logs it, and the
            ' display that was already shown stays open but is not held in mSControlObject.
            mSControlObject.Add(Key, ctrl)
        Catch exc As System.Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(exc, Me, "InitUnpackDisplay")
            End If
        Finally
            System.Threading.Monitor.Exit(Me)
            If LogErrors And LogMonitorWaits Then
                LogMonitorExitToErrorLog(Me, Me, "InitUnpackDisplay")
            End If
        End Try

    End Sub
    'INITUNPACKDISPLAY fetches the embedded displays that must be supplied to ControlPanel already created and loaded when ControlPanel is created.
    'The ControlPanel programmer cannot add this set to MDIFolder at SetContent time because not enough is loaded yet.

    Private Sub GleanUnpackedDisplayObjects() 'probably should be called ResolveUnpacking in Control.  Sometimes a class will have to invoke InitUnpackDisplayObjects itself.
        'This subroutine is to be invoked only once.
        If mInitUnpackGleaned Then
            Exit Sub
        End If
        'This concludes the multiple-invocation check.
        mInitUnpackGleaned = True

        'The simple functional heart of this subroutine.
        '==================================
        Try
            ' The keys are copied into an ArrayList, so the loop walks a snapshot rather than the
            ' live key collection. Hashtable key order is not defined, so the displays are created
            ' in no fixed order.
            Dim Keys As ArrayList = New ArrayList
            Keys.AddRange(mInitTable.Keys)

            Dim key As String
            Dim h As Hashtable

            For Each key In Keys
                ' Only entries whose name starts with "Object" and whose lookup gives a Hashtable
                ' are built. Each one is built the same way as in InitUnpackDisplay.
                If key.StartsWith("Object") Then
                    h = CType(ExtractSettingFromHashtable(mInitTable, key), Hashtable)
                    If Not IsNothing(h) Then
                        Dim typ As String = CType(Globals.ExtractSettingFromHashtable(h, "Type"), String)
                        Dim args As Object() = New Object() {Me, h}
                        Dim ctrl As Display = CType(Activator.CreateInstance(Type.GetType(typ), args), Display)
                        ctrl.MdiParent = MdiParent
                        ctrl.Show()
                        Dim newKey As String = CType(Globals.ExtractSettingFromHashtable(h, "Key"), String)
                        If newKey Is Nothing Then
                            ' Without a "Key" setting, the table name itself (for example
                            ' "Object2") becomes the key in mSControlObject.
                            newKey = key
                        End If
                        ' A single Try covers the whole loop. A failure on any entry, such as a
                        ' key that SortedList.Add already holds, is logged and ends the loop for
                        ' all remaining keys.
                        mSControlObject.Add(newKey, ctrl)
                    End If
                End If
            Next
        Catch exc As System.Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(exc, Me, "GleanUnpackedDisplayObjects")
            End If
        End Try

    End Sub


    'GleanUnpackedDisplayObject is the subroutine that examines the lookaside table and finds the creation contexts for the "controls that live by themselves" (that is
    'independent self-managing displays) and reinitializes them by invoking their own InitUnpack subroutines. This gives
    'the reinitializing responsibility to the control itself rather than to the ControlPanel class.

#End Region

#End Region



#Region "Dispatchers"

#End Region

    ''' <summary>
    ''' Returns Nothing while time averaging is in use, because ThisFrameToFrame clears mThisFrame
    ''' in that mode.
    ''' </summary>
    Friend ReadOnly Property CurrentDisplayFrame() As VideoFrame
        Get
            CurrentDisplayFrame = mThisFrame
        End Get
    End Property

    ' Shared for access by all other sub forms
    Friend ReadOnly Property VideoSource() As Video.VideoSource
        Get
            ' Gives other forms the same source object whose ImageReady event this form handles.
            VideoSource = mVideoSource
        End Get
    End Property

    Friend ReadOnly Property DefaultCursor() As XYCursor
        Get
            DefaultCursor = mDefaultCursor
        End Get
    End Property

    ''' <summary>
    ''' A fixed unit string that does not depend on any setting.
    ''' </summary>
    Friend ReadOnly Property PowerUnitsString() As String
        Get
            PowerUnitsString = "W/cm^2"
        End Get
    End Property

    ''' <summary>
    ''' Overridable, so a derived panel may replace how the start button state is read or set. The
    ''' base version simply forwards to StartButton.Enabled.
    ''' </summary>
    Protected Overridable Property StartButtonEnabled() As Boolean
        Get
            StartButtonEnabled = StartButton.Enabled
        End Get
        Set(ByVal Value As Boolean)
            StartButton.Enabled = Value
        End Set
    End Property

    Protected Overridable Property PlaybackActive() As Boolean
        Get
            PlaybackActive = mPlaybackActive
        End Get

        Set(ByVal Value As Boolean)
            ' Example: setting True records active playback and disables SNRGroupBox, so the SNR
            ' options cannot be changed during playback. Setting False re-enables the group box.
            mPlaybackActive = Value
            If Value = True Then
                SNRGroupBox.Enabled = False
            Else
                SNRGroupBox.Enabled = True
            End If

        End Set

    End Property

#Region "ControlPanel Definitions"

    ''' <summary>
    ''' Makes frame n the source's current raw frame, and what follows depends on the averaging
    ''' method. In frame-count mode the frame is shown at once. In time-averaging mode the display
    ''' waits on the averaging cycle. With any other method only the current raw frame changes.
    ''' </summary>
    Private Sub ThisFrameToFrame(ByVal n As Integer)

        Dim svf As SingleVideoFrame
        svf = mVideoSource.RawFrame(n)
        ' The background-subtraction flag is copied onto the frame before the frame becomes the
        ' source's current raw frame. Anything that reads CurrentRawVideoFrame afterwards
        ' therefore sees the checkbox state.
        svf.SubtractBackground = SubtractReferenceCheckBox.Checked
        mVideoSource.CurrentRawVideoFrame = svf
        'There are now two different snr management cycles depending on the
        'averaging mode
        If mVideoSource.AveragingMethod = AveragingMethods.NoAveraging Then

            ' In frame-count mode the raw frame itself becomes the displayed frame. The SNR cycle
            ' then runs before TriggerTheUpdate signals waiters and refreshes LastFrameIndex.
            mThisFrame = svf

            'Since this allows chance to do TestSNR override
            'eventually to run through the snr proces
            mVideoSource.TriggerSNRCycle()

            'update the display in the derived class
            TriggerTheUpdate()
        ElseIf mVideoSource.AveragingMethod = AveragingMethods.Averaging Then
            'Throw set to null the current but let the video source signal
            mThisFrame = Nothing
            'Trigger the signal that a new frame is being used for averaging
            mVideoSource.TriggerTheAveragingCycle()
        End If  'The alternate mode is averaging
    End Sub

#End Region

    ''' <summary>
    ''' Signals mPaused first, so a waiting thread is released even if reading the frames below
    ''' throws. It then sets LastFrameIndex to the key at the last position of RawFrame; for
    ''' example, keys 3, 7 and 12 give 12. With no frames, LastFrameIndex is left unchanged.
    ''' </summary>
    Protected Sub TriggerTheUpdate()
        'Trigger event for derived class
        mPaused.Set()
        'Attempt to get the number of frames in the video
        Try
            Dim iCount As Integer = mVideoSource.RawFrame.Count
            If iCount > 0 Then
                ' The key is converted with CType, so a key that does not convert to Integer
                ' throws. That exception is logged and LastFrameIndex keeps its old value.
                Dim i As Integer = CType(mVideoSource.RawFrame.GetKey(mVideoSource.RawFrame.Count - 1), Integer)
                LastFrameIndex = i
            End If
        Catch exc As System.Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(exc, Me, "TriggerTheUpdate")
            End If
        End Try

    End Sub
    ''' <summary>
    ''' ImageReady takes the same path as a frame shown in frame-count mode, so waiters are released
    ''' and LastFrameIndex is refreshed whenever the source announces a new image.
    ''' </summary>
    Private Sub mVideoSource_ImageReady(ByVal sender As Object, ByVal e As System.EventArgs) Handles mVideoSource.ImageReady
        TriggerTheUpdate()
    End Sub

End Class
