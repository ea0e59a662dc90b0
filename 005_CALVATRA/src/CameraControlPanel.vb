Imports System.Threading
Imports CALVATRA.Video

''' <summary>
''' Owns exactly one camera for the panel's lifetime and keeps the form's controls in step with it.
''' The camera is opened in the constructor, the saved settings table is applied in Load, and the
''' displays plus the update thread are created on the second Paint. Settings are written back in
''' CloseCamera. Between those points the camera's events (Started, Stopped, SettingChanged and so
''' on) are the only path by which button, trigger and playback states change.
''' </summary>
Friend Class CameraControlPanel
    Inherits ControlPanel

    ''' <summary>
    ''' Created by reflection in OpenCamera from the chosen CameraInfo class. It stays Nothing when
    ''' no camera could be opened, which is why CloseCamera, InitializeControl, RefreshControl and
    ''' ChangeAuto test it before use.
    ''' </summary>
    Private WithEvents mCamera As Camera
    ''' <summary>
    ''' Named mutex whose name is the camera's serial number. OpenCamera only creates the camera
    ''' when this handle was newly created, so a second panel for the same serial is refused.
    ''' Closing it in CloseCamera frees the name for the next panel.
    ''' </summary>
    Private mCameraInUse As Mutex
    ''' <summary>
    ''' Manual-reset event that ZeroBackgroundThread resets before requesting the reference and then
    ''' waits on. The CompatibleBackgroundReferenceFrameAvailable handler sets it.
    ''' </summary>
    Private mGettingBackgroundReference As New ManualResetEvent(False)
    ''' <summary>
    ''' Mirrors the camera's Started and Stopped events, and starts as True. The Add and Launch
    ''' handlers read it: while streaming they give new displays Nothing, otherwise the last
    ''' captured frame. ZeroBackground refuses to run while it is False.
    ''' </summary>
    Private mStreaming As Boolean = True
    ''' <summary>
    ''' True while the camera holds a start/stop lock. The Started and Stopped handlers then skip
    ''' all their UI changes, and the three fields below keep the button states to restore on
    ''' unlock.
    ''' </summary>
    Private mStartStopLocked As Boolean = False
    Private mStartButtonState As Boolean
    Private mStopButtonState As Boolean
    Private mPlaybackState As Boolean
    ''' <summary>
    ''' True for the whole zero-background procedure. StartVideoStream and StopVideoStream do
    ''' nothing while it is set. The AcquireBackgroundReferenceInProgress handler also leaves
    ''' LockControls to ZeroBackgroundThread during that time.
    ''' </summary>
    Private mZeroActive As Boolean = False

    ''' <summary>
    ''' Makes CloseCamera run its body once, even if it is called again during shutdown.
    ''' </summary>
    Private mClosedAlready As Boolean = False
    ''' <summary>
    ''' Set when the camera reports a recognised trigger circuit. Unchecking external trigger
    ''' re-enables the trigger-output option only after this has been seen.
    ''' </summary>
    Private mTriggerComValid As Boolean = False
    ''' <summary>
    ''' Startup sequencing for Paint: -1 before Load, 0 once Load has run, 1 after the first Paint
    ''' has disabled the form, and 2 once Startup has run. At 2 later Paint events do nothing.
    ''' </summary>
    Private mStartupStep As Integer = -1

    ''' <summary>
    ''' Stays True when no usable settings file was read. Startup then creates and lays out the
    ''' default set of displays.
    ''' </summary>
    Private mInitDefault As Boolean = True
    ''' <summary>
    ''' Captured in CloseCamera before the stream is stopped, so the saved "Streaming" key records
    ''' whether the camera was running before shutdown rather than after.
    ''' </summary>
    Private mStreamingForInitPack As Boolean   'set this for the inipack function
    ''' <summary>
    ''' Pending request to switch external triggering back on. It is set when a format, rate or bit
    ''' change, or a stop, had to drop the trigger. TimerRestoreExtTrig_Tick consumes it one second
    ''' later, and Started re-arms that timer while it is set.
    ''' </summary>
    Private mbRestoreTriggerProcOn As Boolean = False
    ''' <summary>
    ''' Frame serial number and timestamp from the previous RateTimer tick. The grab rate is
    ''' computed from the difference to these.
    ''' </summary>
    Private mPrevSer As Integer = 0
    Private mPrevTime As Date

    '   The variable below is set when initialization is read in from disk. It is checked in CameraEnabled.
    '   Without it, Ser8 tends cause CameraEnabled to be called in some circumstances
    Private bUnpacked As Boolean = False

    ''' <summary>
    ''' The designer constructor. The working constructor below chains to it so that
    ''' InitializeComponent runs before any camera work.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' MdiParent is assigned before NewInitialization because OpenCamera shows its dialogs and
    ''' message boxes owned by Me.MdiParent.
    ''' </summary>
    Friend Sub New(ByVal mdiParent As Form, ByVal initFileName As String, ByVal SerialNo As String)
        Me.New()
        Me.MdiParent = mdiParent
        Call NewInitialization(initFileName, SerialNo)
    End Sub

    ''' <summary>
    ''' Opens the camera, then fills mInitTable from a settings file. The file has three fixed
    ''' header lines, then a "SerialNo n" line, then body lines. Body lines are "key=value",
    ''' comments starting with ";", or "name{" blocks closed by a line holding "}". Any failure
    ''' leaves mInitDefault True, and Load and Paint then fall back to default settings and layout.
    ''' </summary>
    Protected Sub NewInitialization(ByVal FileName As String, ByVal SerialNo As String)
        Dim UseInitFile As Boolean = False
        ' The playback group is forced on before and after the base initialisation and camera
        ' open. A delayed recheck is also queued at the end.
        EnsurePlaybackGroupBoxIsEnabled()
        MyBase.NewInitialization()
        Call OpenCamera(SerialNo)
        ' The base class works through mVideoSource, so from here on both fields refer to the same
        ' camera object.
        mVideoSource = mCamera
        EnsurePlaybackGroupBoxIsEnabled()
        '   Sets up mInitTable with ending part of file (or nothing)
        Try
            ' The per-camera default file. For example, a serial of 12345 gives
            ' InitPath\Settings12345.ooi.
            Dim Name As String = InitPath & "\Settings" & mCamera.SerialNumber.ToString & ".ooi"
            ' When the start-up-with-last option is off, the per-camera file is deleted. Unless an
            ' explicit FileName is given, the Open below then throws FileNotFoundException, and
            ' the outer Catch selects the defaults.
            If Not gl_bStartUpWithLast Then
                If System.IO.File.Exists(Name) Then
                    System.IO.File.Delete(Name)
                End If
            End If
            ' An explicit file replaces the per-camera file, and also makes its SerialNo line
            ' subject to the camera check below.
            If FileName <> "" Then
                Name = FileName
                UseInitFile = True
            End If
            ' FileMode.Open throws when the file is missing. That case, like every other failure
            ' in this block, lands in the outer Catch and sets mInitDefault.
            Dim File As IO.Stream = IO.File.Open(Name, IO.FileMode.Open)

            If Not File Is Nothing Then
                Dim sr As System.IO.StreamReader
                sr = New System.IO.StreamReader(File)
                ' The file is assumed usable until a header, read or serial check below sets the
                ' flag back.
                mInitDefault = False
                Dim s0, s1, s2 As String
                Try
                    s0 = sr.ReadLine()
                    s1 = sr.ReadLine()
                    s2 = sr.ReadLine()
                Catch e As Exception
                    If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "NewInitialization 0")
                    sr.Close()
                    mInitDefault = True
                End Try
                ' All three header lines must match exactly, or the key/value loop below is
                ' skipped and defaults are used.
                If Not (s0 = "CALVATRA" And s1 = "CameraControlPanel Init" And s2 = "Version 0000") Then
                    If LogErrors Then Call LogEventToErrorLog("Unrecognized .ooi file", Me, "NewInitialization")
                    sr.Close()
                    mInitDefault = True
                End If
                If UseInitFile Then
                    Try
                        s0 = sr.ReadLine()
                    Catch e As Exception
                        If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "NewInitialization 1")
                        sr.Close()
                        mInitDefault = True
                    End Try
                    ' The serial line must read "SerialNo " followed by the attached camera's
                    ' serial, as SaveConfigurationSettings writes it. Settings saved for another
                    ' camera are rejected with a message.
                    If s0 <> "SerialNo " & mCamera.SerialNumber.ToString Then
                        MessageBox.Show("These settings are for a camera that is not presently attached to the PC", "Camera Mismatch", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        If LogErrors Then Call LogEventToErrorLog("Bad serialno in .ooi file", Me, "NewInitialization")
                        sr.Close()
                        mInitDefault = True
                    End If
                End If
                If Not mInitDefault Then
                    Do
                        Dim line As String = sr.ReadLine
                        If line Is Nothing Then Exit Do
                        ' Only spaces are trimmed, so lines indented with tabs keep their leading
                        ' tab and are stored with it.
                        line = line.TrimStart(" ".ToCharArray)
                        line = line.TrimEnd(" ".ToCharArray)
                        If Not line.StartsWith(";") Then
                            If line.IndexOf("="c) >= 0 Then
                                ' Splitting with a count of 2 keeps any later "=" in the value.
                                ' For example, "Name=a=b" stores the key "Name" with the value
                                ' "a=b".
                                Dim kvpair() As String = line.Split("=".ToCharArray, 2)
                                ' Hashtable.Add throws on a duplicate key. The outer Catch then
                                ' sets mInitDefault True, although the keys already added stay in
                                ' mInitTable.
                                mInitTable.Add(kvpair(0), kvpair(1))
                            ElseIf line.EndsWith("{") Then
                                line = line.TrimEnd("{".ToCharArray)
                                mInitTable.Add(line, InitStreamToSubtable(sr, Name))
                            Else
                                ' Lines with neither "=" nor a trailing "{" are logged and
                                ' skipped; reading continues.
                                If LogErrors Then Call LogEventToErrorLog("Unrecognized line " & line & " in .ooi file " & Name, Me, "NewInitialization")
                            End If
                        End If
                    Loop
                    sr.Close()
                End If
            End If
        Catch e As Exception
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "NewInitialization 2")
            mInitDefault = True
        End Try

        EnsurePlaybackGroupBoxIsEnabled()
        If LogErrors And LogThreadInfo Then Call LogEventToErrorLog("Next line starts WorkItem thread EnsurePlaybackGroupBoxIsEnabled", Me, "NewInitialization")
        ' Runs EnsurePlaybackGroupBoxIsEnabled again on a thread-pool thread after a 500 ms delay,
        ' in case a later stream start has disabled the group in the meantime.
        System.Threading.ThreadPool.QueueUserWorkItem(AddressOf Me.DelayEnsurePlaybackGroupBoxIsEnabled)
        If LogErrors And LogThreadInfo Then Call LogEventToErrorLog("Previous line started thread EnsurePlaybackGroupBoxIsEnabled", Me, "NewInitialization")

    End Sub

    ''' <summary>
    ''' Collects the panel and camera settings into the table that SaveConfigurationSettings writes
    ''' out. The values are written as text with ToString, which is why InitUnpack converts
    ''' everything back with CBool, CInt, CDec or CDbl. The base class adds its own keys after
    ''' "Streaming".
    ''' </summary>
    Protected Overrides Sub InitPack(ByVal tbl As Hashtable)
        Try
            tbl.Add("Streaming", mStreamingForInitPack)
            MyBase.InitPack(tbl)
            'Stream group
            tbl.Add("VideoFormatGroupEnabled", VideoFormatGroupBox.Enabled)
            tbl.Add("VideoFormat", VideoFormatComboBox.SelectedIndex)
            ' Only one bit-depth key is written. If no radio button is checked the key is left
            ' out, and InitUnpack then leaves the bit depth unchanged.
            If Bits10RadioButton.Checked Then
                tbl.Add("Bits", 10)
            ElseIf Bits16RadioButton.Checked Then
                tbl.Add("Bits", 16)
            ElseIf Bits8RadioButton.Checked Then
                tbl.Add("Bits", 8)
            Else
                'don't save this time
            End If
            tbl.Add("FrameRateGroupEnabled", FrameRateGroupBox.Enabled)
            tbl.Add("FrameRate", FrameRateComboBox.SelectedIndex)
            tbl.Add("SingleShotCheckEnabled", SingleShotCheckBox.Enabled)
            tbl.Add("SingleShot", SingleShotCheckBox.Checked)
            'Trigger group
            If EdgeLinkLabel.Text = "Rising" Then
                tbl.Add("Edge", "Rising")
            ElseIf EdgeLinkLabel.Text = "Falling" Then
                tbl.Add("Edge", "Falling")
            End If
            'trigger
            tbl.Add("ExternalTriggerChecked", ExternalTriggerCheckBox.Checked)
            ' The photodiode and pretrigger options are saved only with external triggering on,
            ' and trigger output only with it off. This matches the exclusion
            ' TriggerOutputCheckBox_CheckedChanged enforces.
            If ExternalTriggerCheckBox.Checked Then
                tbl.Add("PhotodiodeAccessoryChecked", PhotodiodeAccessoryCheckBox.Checked)
                tbl.Add("PreTriggerChecked", PreTriggerCheckBox.Checked)
            Else
                tbl.Add("TriggerOutputChecked", TriggerOutputCheckBox.Checked)
            End If
            tbl.Add("StrobeDelay", StrobeDelayNumericUpDown.Value)
            'Exposure
            tbl.Add("ShutterGroupEnabled", ShutterGroupBox.Enabled)
            tbl.Add("GainGroupEnabled", GainGroupBox.Enabled)
            tbl.Add("DarkLevelGroupEnabled", DarkLevelGroupBox.Enabled)
            tbl.Add("ShutterAuto", ShutterAutoCheckBox.Checked)
            tbl.Add("GainAuto", GainAutoCheckBox.Checked)
            tbl.Add("DarkLevelAuto", DarkLevelAutoCheckBox.Checked)
            ' Exposure values are the camera's raw integer settings, not physical units.
            ' InitUnpack sends them back through RequestChangeSetting, which clamps them to the
            ' camera's range.
            tbl.Add("Shutter", mCamera.Setting(CameraProperty.Shutter).value)
            tbl.Add("Gain", mCamera.Setting(CameraProperty.Gain).value)
            tbl.Add("DarkLevel", mCamera.Setting(CameraProperty.DarkLevel).value)
            'params
            tbl.Add("VideoFrameBufferSize", mCamera.VideoFrameBufferSize)
            tbl.Add("EnergyDensityMultiplier", mCamera.EnergyDensityMultiplier)
        Catch e As Exception
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "InitPack")
        End Try
    End Sub
    ''' <summary>
    ''' Applies a settings table to the controls. Each key has its own Try, so one bad or missing
    ''' value does not stop the rest, and an absent key leaves its control unchanged. Setting a
    ''' control fires its event handler, and the handler pushes the value to the camera. So the
    ''' order matters: video format comes before bits and frame rate, and the photodiode state comes
    ''' before the external-trigger state.
    ''' </summary>
    Protected Overrides Sub InitUnpack(ByVal tbl As Hashtable)
        Try
            MyBase.InitUnpack(tbl)
        Catch e As Exception
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "InitUnpack 0")
        End Try
        Try
            If tbl.Contains("VideoFormatGroupEnabled") Then VideoFormatGroupBox.Enabled = CBool(ExtractSettingFromHashtable(tbl, "VideoFormatGroupEnabled"))
        Catch e As Exception
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "InitUnpack 1")
        End Try
        Try
            ' Setting SelectedIndex fires VideoFormatComboBox_SelectedIndexChanged. That handler
            ' changes the camera format only when the selected key differs from the camera's
            ' current one.
            If tbl.Contains("VideoFormat") Then VideoFormatComboBox.SelectedIndex = CInt(ExtractSettingFromHashtable(tbl, "VideoFormat"))
        Catch e As Exception
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "InitUnpack 2")
        End Try
        Try
            If tbl.Contains("Bits") Then
                ' Checking a radio button fires BitsRadioButton_CheckedChanged, which sets the
                ' camera's bit depth. An unknown value such as 12 changes nothing.
                Select Case CInt(ExtractSettingFromHashtable(tbl, "Bits"))
                    Case 16
                        Bits16RadioButton.Checked = True
                    Case 10
                        Bits10RadioButton.Checked = True
                    Case 8
                        Bits8RadioButton.Checked = True
                End Select
            End If
        Catch e As Exception
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "InitUnpack 3")
        End Try
        '        Frame Rate
        Try
            If tbl.Contains("FrameRateGroupEnabled") Then FrameRateGroupBox.Enabled = CBool(ExtractSettingFromHashtable(tbl, "FrameRateGroupEnabled"))
        Catch e As Exception
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "InitUnpack 5")
        End Try
        Try
            If tbl.Contains("FrameRate") Then
                Dim index As Integer = CInt(ExtractSettingFromHashtable(tbl, "FrameRate"))
                ' A saved index of -1, from a combo box with no selection, is clamped to 0 so the
                ' first frame rate is chosen instead of clearing the selection.
                If index < 0 Then
                    index = 0
                End If
                FrameRateComboBox.SelectedIndex = index
            End If
        Catch e As Exception
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "InitUnpack 6")
        End Try
        Try
            If tbl.Contains("SingleShotCheckEnabled") Then SingleShotCheckBox.Enabled = CBool(ExtractSettingFromHashtable(tbl, "SingleShotCheckEnabled"))
        Catch e As Exception
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "InitUnpack 7")
        End Try
        Try
            If tbl.Contains("SingleShot") Then SingleShotCheckBox.Checked = CBool(ExtractSettingFromHashtable(tbl, "SingleShot"))
        Catch e As Exception
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "InitUnpack 8")
        End Try
        'Trigger group
        Try
            If tbl.Contains("TriggerGroupEnabled") Then TriggerGroupBox.Enabled = CBool(ExtractSettingFromHashtable(tbl, "TriggerGroupEnabled"))
        Catch e As Exception
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "InitUnpack 9")
        End Try
        Try
            ' EdgeLinkLabel_TextChanged turns any text other than "Rising" into a falling edge on
            ' the camera.
            If tbl.Contains("Edge") Then
                Dim edge As String = CStr(ExtractSettingFromHashtable(tbl, "Edge"))
                EdgeLinkLabel.Text = edge
            End If
        Catch e As Exception
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "InitUnpack 10")
        End Try
        Try
            ' Checking the photodiode option also forces external trigger on and the edge to
            ' Falling. The ExternalTriggerChecked key, applied next, therefore decides the final
            ' trigger state.
            If tbl.Contains("PhotodiodeAccessoryChecked") Then PhotodiodeAccessoryCheckBox.Checked = CBool(ExtractSettingFromHashtable(tbl, "PhotodiodeAccessoryChecked"))
        Catch e As Exception
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "InitUnpack 11")
        End Try
        Try
            If tbl.Contains("ExternalTriggerChecked") Then ExternalTriggerCheckBox.Checked = CBool(ExtractSettingFromHashtable(tbl, "ExternalTriggerChecked"))
        Catch e As Exception
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "InitUnpack 12")
        End Try
        Try
            If tbl.Contains("PreTriggerChecked") Then PreTriggerCheckBox.Checked = CBool(ExtractSettingFromHashtable(tbl, "PreTriggerChecked"))
        Catch e As Exception
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "InitUnpack 13")
        End Try
        Try
            If tbl.Contains("TriggerOutputChecked") Then TriggerOutputCheckBox.Checked = CBool(ExtractSettingFromHashtable(tbl, "TriggerOutputChecked"))
        Catch e As Exception
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "InitUnpack 14")
        End Try
        Try
            ' NumericUpDown.Value throws when the saved delay lies outside the control's
            ' Minimum–Maximum range. That case is only logged.
            If tbl.Contains("StrobeDelay") Then StrobeDelayNumericUpDown.Value = CDec(ExtractSettingFromHashtable(tbl, "StrobeDelay"))
        Catch e As Exception
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "InitUnpack 15")
        End Try
        'Exposure
        Try
            If tbl.Contains("ShutterGroupEnabled") Then ShutterGroupBox.Enabled = CBool(ExtractSettingFromHashtable(tbl, "ShutterGroupEnabled"))
        Catch e As Exception
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "InitUnpack 16")
        End Try
        Try
            If tbl.Contains("GainGroupEnabled") Then GainGroupBox.Enabled = CBool(ExtractSettingFromHashtable(tbl, "GainGroupEnabled"))
        Catch e As Exception
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "InitUnpack 17")
        End Try
        Try
            If tbl.Contains("DarkLevelGroupEnabled") Then DarkLevelGroupBox.Enabled = CBool(ExtractSettingFromHashtable(tbl, "DarkLevelGroupEnabled"))
        Catch e As Exception
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "InitUnpack 18")
        End Try
        Try
            If tbl.Contains("ShutterAuto") Then ShutterAutoCheckBox.Checked = CBool(ExtractSettingFromHashtable(tbl, "ShutterAuto"))
        Catch e As Exception
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "InitUnpack 19")
        End Try
        Try
            If tbl.Contains("GainAuto") Then GainAutoCheckBox.Checked = CBool(ExtractSettingFromHashtable(tbl, "GainAuto"))
        Catch e As Exception
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "InitUnpack 20")
        End Try
        Try
            If tbl.Contains("DarkLevelAuto") Then DarkLevelAutoCheckBox.Checked = CBool(ExtractSettingFromHashtable(tbl, "DarkLevelAuto"))
        Catch e As Exception
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "InitUnpack 21")
        End Try
        Try
            If tbl.Contains("Shutter") Then RequestChangeSetting(CameraProperty.Shutter, CInt(ExtractSettingFromHashtable(tbl, "Shutter")))
        Catch e As Exception
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "InitUnpack 22")
        End Try
        Try
            If tbl.Contains("Gain") Then RequestChangeSetting(CameraProperty.Gain, CInt(ExtractSettingFromHashtable(tbl, "Gain")))
        Catch e As Exception
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "InitUnpack 23")
        End Try
        Try
            If tbl.Contains("DarkLevel") Then RequestChangeSetting(CameraProperty.DarkLevel, CInt(ExtractSettingFromHashtable(tbl, "DarkLevel")))
        Catch e As Exception
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "InitUnpack 24")
        End Try
        'params
        Try
            If tbl.Contains("VideoFrameBufferSize") Then
                ' The buffer size is read back from the camera after being set, so the text box
                ' and the play-time figure show what the camera actually kept.
                mCamera.VideoFrameBufferSize = CInt(ExtractSettingFromHashtable(tbl, "VideoFrameBufferSize"))
                BufferSizeIntegerTextBox.Value = mCamera.VideoFrameBufferSize
                UpdatePlayTime()
            End If
        Catch e As Exception
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "InitUnpack 25")
        End Try
        Try
            If tbl.Contains("EnergyDensityMultiplier") Then mCamera.EnergyDensityMultiplier = CDbl(ExtractSettingFromHashtable(tbl, "EnergyDensityMultiplier"))
        Catch e As Exception
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "InitUnpack 26")
        End Try

        ' Marks the table as applied. From now on the TriggerCircuitRecognized handler replays the
        ' trigger checkboxes.
        bUnpacked = True
    End Sub

    ''' <summary>
    ''' Reads one brace block recursively, using the same line rules as NewInitialization. It
    ''' returns at the first line without "=" that contains "}" anywhere, or at end of file. For
    ''' example, "A{", "x=1", "B{", "y=2", "}", "}" gives A → {x="1", B → {y="2"}}. A block with no
    ''' closing brace simply runs to end of file.
    ''' </summary>
    Private Function InitStreamToSubtable(ByVal sr As IO.StreamReader, ByVal initFileName As String) As Hashtable
        Dim line As String
        Dim tbl As New Hashtable
        Do
            line = sr.ReadLine
            If line Is Nothing Then Exit Do
            line = line.TrimStart(" ".ToCharArray)
            line = line.TrimEnd(" ".ToCharArray)
            If Not line.StartsWith(";") Then
                If line.IndexOf("="c) >= 0 Then
                    Dim kvpair() As String = line.Split("=".ToCharArray, 2)
                    tbl.Add(kvpair(0), kvpair(1))
                ElseIf line.EndsWith("{") Then
                    line = line.TrimEnd("{".ToCharArray)
                    tbl.Add(line, InitStreamToSubtable(sr, initFileName))
                Else
                    ' The brace test comes after the "=" and "{" tests, so a line such as "x=}" is
                    ' stored as a value rather than ending the block.
                    If line.IndexOf("}"c) >= 0 Then
                        'Exit This Sub
                        Exit Do
                    Else
                        If LogErrors Then Call LogEventToErrorLog("Unrecognized line " & line & " in .ooi file " & initFileName, Me, "InitSubtable")
                    End If
                End If
            End If
        Loop
        'Stream is now after a closing bracket
        Return tbl
    End Function

    ''' <summary>
    ''' Writes a table in the format the reader above parses, indenting each nested level by three
    ''' more spaces. For example, a top-level subtable "Disp" holding x=1 is written as "Disp{", "
    ''' x=1", "}". Hashtable enumeration order is unspecified, so key order in the file can differ
    ''' from packing order. InitUnpack looks keys up by name, so the order does not matter.
    ''' </summary>
    Private Sub InitSubtableToStream(ByVal tbl As Hashtable, ByVal sw As System.IO.StreamWriter, Optional ByVal indent As Integer = 0)
        Dim enm As IDictionaryEnumerator
        Dim Blank As String = Space(indent)
        enm = tbl.GetEnumerator()
        Do While enm.MoveNext
            If TypeOf (enm.Value) Is Hashtable Then
                sw.WriteLine("{0}{1}{{", Blank, enm.Key)
                InitSubtableToStream(CType(enm.Value, Hashtable), sw, indent + 3)
            Else
                sw.WriteLine("{0}{1}={2}", Blank, enm.Key, enm.Value)
            End If
        Loop
        ' Only nested calls write a closing brace, placed at the parent's indent. The top level
        ' has none, and the reader ends it at end of file.
        If indent > 0 Then
            Blank = Space(indent - 3)
            sw.WriteLine("{0}}}", Blank)
        End If
    End Sub
    ''' <summary>
    ''' Writes the current settings to saveFileName: the three header lines, the camera's "SerialNo"
    ''' line, then the packed table. NewInitialization accepts exactly this layout. InitPath is
    ''' created even when the target is elsewhere, because the per-camera default file lives there.
    ''' </summary>
    Friend Sub SaveConfigurationSettings(ByVal saveFileName As String)
        Try
            Dim tbl As New Hashtable
            Call InitPack(tbl)

            If Not System.IO.Directory.Exists(InitPath) Then
                System.IO.Directory.CreateDirectory(InitPath)
            End If
            Dim sb As New System.Text.StringBuilder
            ' File.Create overwrites an existing file of the same name.
            Dim file As System.IO.FileStream = System.IO.File.Create(saveFileName)
            Dim sw As New System.IO.StreamWriter(file)

            sw.WriteLine("CALVATRA")
            sw.WriteLine("CameraControlPanel Init")
            sw.WriteLine("Version 0000")
            sw.WriteLine("SerialNo " & mCamera.SerialNumber.ToString)
            Call InitSubtableToStream(tbl, sw)

            sw.Close()
        Catch e As Exception
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "SaveConfigurationSettings 2")
        End Try
    End Sub

    ''' <summary>
    ''' Runs from Load, after the camera is open and before InitUnpack. It fills the tab pages from
    ''' the camera's capabilities so that the saved values applied next land on controls that are
    ''' already set up.
    ''' </summary>
    Private Sub LateInitialization()

        ' The subtract-reference box starts from the camera's state. When that state is off, the
        ' box stays disabled until a compatible reference frame is reported.
        SubtractReferenceCheckBox.Checked = mCamera.BackgroundSubtractionEnableState
        If Not SubtractReferenceCheckBox.Checked Then
            SubtractReferenceCheckBox.Enabled = False
        End If
        Call InitializeCameraFormatTabPage()
        Call InitializeVideoTabPage()
        Call InitializeNoiseTabPage()
        Call InitializeRegionOfInterestTabPage()
        Me.Text &= " Camera S/N " & mCamera.SerialNumber
        HideButton.Enabled = False
    End Sub

    ''' <summary>
    ''' Runs on the second Paint. With default settings it creates and positions a beam map, two
    ''' line-profile graphs, a results table and a 3-D graph. In every case it then starts the
    ''' background display-update thread running Cycle. Any exception closes the panel through
    ''' CloseMe on a thread-pool thread.
    ''' </summary>
    Private Sub Startup()
        Dim Layout As New StartupLayout
        Try
            If mInitDefault Then
                Call CalcStartupLayout(Layout)
                Me.Top = Layout.ControlPanel.Top
                Me.Left = Layout.ControlPanel.Left
                ' The beam map is the only default display built on the current frame; the others
                ' start with Nothing.
                Dim display2D As TwoDPicture = Add2DDisplay(mCamera.CurrentReadFrame)
                display2D.Top = Layout.TwoDisplay.Top
                display2D.Left = Layout.TwoDisplay.Left
                display2D.ShowDefaultCursors = True
                ' Under master control with major alignment, the beam map and the two profile
                ' graphs are switched to major/minor axes.
                If (gl_bMasterControl And gl_MasterAlignment = AxisAligned.MajorMinor) Then
                    display2D.MajorMinor = True
                End If
                Dim resgraph1 As CWAXProfileGraph = AddCWAXGraph(Nothing)
                resgraph1.Top = Layout.Profile1.Top
                resgraph1.Left = Layout.Profile1.Left
                resgraph1.Width = Layout.Profile1.Width
                resgraph1.Height = Layout.Profile1.Height
                resgraph1.ProfileType = CWAX2DGraph.ProfileTypes.Line
                resgraph1.AxisX = True
                If (gl_bMasterControl And gl_MasterAlignment = AxisAligned.MajorMinor) Then
                    resgraph1.AxisMajor = True
                End If
                Dim resgraph2 As CWAXProfileGraph = AddCWAXGraph(Nothing)
                resgraph2.Top = Layout.Profile2.Top
                resgraph2.Left = Layout.Profile2.Left
                resgraph2.Width = Layout.Profile2.Width
                resgraph2.Height = Layout.Profile2.Height
                resgraph2.ProfileType = CWAX2DGraph.ProfileTypes.Line
                resgraph2.AxisX = False
                resgraph2.AxisY = True
                If (gl_bMasterControl And gl_MasterAlignment = AxisAligned.MajorMinor) Then
                    resgraph2.AxisMinor = True
                End If
                Dim restable As ResultsTable = AddResultsTable(Nothing)
                'put the results table in the bottom corner of the control panel
                Layout.ControlPanel.Top = Me.Top
                Layout.ControlPanel.Height = Me.Height
                Call CalcNumericResultLayout(Layout)
                restable.Top = Layout.Results.Top
                restable.Left = Layout.Results.Left
                restable.Width = Layout.Results.Width
                restable.Height = Layout.Results.Height

                Dim resgraph3d As CWAX3DGraph = AddCWAX3DGraph(Nothing)
                resgraph3d.Left = Layout.ThreeDisplay.Left
                resgraph3d.Top = Layout.ThreeDisplay.Top
                resgraph3d.Width = Layout.ThreeDisplay.Width
                resgraph3d.Height = Layout.ThreeDisplay.Height
            End If
            mContinueThread = True
            ' The thread is a low-priority background thread, so it does not keep the process
            ' alive at exit.
            mStart = New ThreadStart(AddressOf Cycle)
            mThread = New Thread(mStart)
            mThread.Name = "calvatraDisplayUpdate"
            mThread.IsBackground = True
            mThread.Priority = System.Threading.ThreadPriority.BelowNormal
            If LogErrors And LogThreadInfo Then Call LogEventToErrorLog("Next line starts thread ""calvatraDisplayUpdate""", Me, "CameraControlPanel_Load")
            mThread.Start()
            If LogErrors And LogThreadInfo Then Call LogEventToErrorLog("Previous line started thread ""calvatraDisplayUpdate""", Me, "CameraControlPanel_Load")
        Catch e1 As System.Reflection.TargetInvocationException
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e1, Me, "CameraControlPanel_Load 1")
            If ShowDialogOnError Then
                MessageBox.Show(e1.InnerException.[GetType]().ToString() & ": From CameraControlPanel.Load from reflection: " & e1.InnerException.Message)
            End If
            'note that failure of an Init function results in a TargetInvocationException with the FormToCloseException being the InnerException
            'Use new thread because of Application.DoEvents in Form1.WaitForClose
            If LogErrors And LogThreadInfo Then Call LogEventToErrorLog("Next line starts WorkItem thread CloseMe", Me, "CameraControlPanel_Load 0")
            ' CloseMe sleeps and then closes the form, so it is queued to the thread pool rather
            ' than run inside Paint.
            System.Threading.ThreadPool.QueueUserWorkItem(AddressOf Me.CloseMe)
            If LogErrors And LogThreadInfo Then Call LogEventToErrorLog("Previous line started WorkItem thread CloseMe", Me, "CameraControlPanel_Load 0")
        Catch e2 As ApplicationException
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e2, Me, "CameraControlPanel_Load 2")
            'Use new thread because of Application.DoEvents in Form1.WaitForClose
            If LogErrors And LogThreadInfo Then Call LogEventToErrorLog("Next line starts WorkItem thread CloseMe", Me, "CameraControlPanel_Load 1")
            System.Threading.ThreadPool.QueueUserWorkItem(AddressOf Me.CloseMe)
            If LogErrors And LogThreadInfo Then Call LogEventToErrorLog("Previous line started WorkItem thread CloseMe", Me, "CameraControlPanel_Load 1")
        Catch e As Exception
            'note that failure of an Init function results in a FormToCloseException
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "CameraControlPanel_Load 3")
            If ShowDialogOnError Then
                MessageBox.Show(e.GetType().ToString() + ": From CameraControlPanel.Load: " + e.Message)
            End If
            'Use new thread because of Application.DoEvents in Form1.WaitForClose
            If LogErrors And LogThreadInfo Then Call LogEventToErrorLog("Next line starts WorkItem thread CloseMe", Me, "CameraControlPanel_Load 2")
            System.Threading.ThreadPool.QueueUserWorkItem(AddressOf Me.CloseMe)
            If LogErrors And LogThreadInfo Then Call LogEventToErrorLog("Previous line started WorkItem thread CloseMe", Me, "CameraControlPanel_Load 2")
        End Try

    End Sub

    ''' <summary>
    ''' Shuts the camera down once. It records whether the camera was streaming and stops it. It
    ''' saves the per-camera settings file when start-up-with-last is on, clears any pending trigger
    ''' restore, runs the base shutdown, then closes the camera and releases the serial-number
    ''' mutex.
    ''' </summary>
    Protected Overrides Sub CloseCamera()
        If Not mClosedAlready Then
            If Not IsNothing(mCamera) Then
                mStreamingForInitPack = mCamera.IsStreaming
            Else
                mStreamingForInitPack = False
            End If
            '       Note that ZVStop skicks in if the camera is triggered
            Call StopVideoStream()
            '         Initialization is saved in CloseCamera in order to accommodate the case when a
            '         camera is found not to be alive. This results in a FormToCloseException in
            '         Startup that traces back to here. Form1.ChildExited then recognizes the ccp
            '         and deletes it. In this case  we let the user keep any initialization he has
            '         chnaged during the session
            If gl_bStartUpWithLast And Not IsNothing(mCamera) Then
                ' Checking the box fires its handler, so a trigger that was only pending restore
                ' is both written to the camera and saved as on.
                ExternalTriggerCheckBox.Checked = mbRestoreTriggerProcOn
                Me.SaveConfigurationSettings(InitPath & "\Settings" & mCamera.SerialNumber.ToString & ".ooi")
            End If
            TimerRestoreExtTrig.Enabled = False
            mbRestoreTriggerProcOn = False
            MyBase.CloseCamera()
            If Not IsNothing(mCamera) Then
                ' The camera's averaging thread is told to end before the camera itself is closed.
                mCamera.AveragingThreadIsAlive = False
                mCamera.Close()
            End If
            If Not IsNothing(mCameraInUse) Then
                ' Releasing the named mutex lets a later panel for the same serial get CreatedNew
                ' True in OpenCamera.
                mCameraInUse.Close()
            End If
            mClosedAlready = True
        End If

    End Sub

    ''' <summary>
    ''' Start and Stop do nothing during the zero-background procedure or playback. The button state
    ''' then follows the camera's Started and Stopped events rather than the click.
    ''' </summary>
    Friend Sub StartVideoStream()
        If Not mZeroActive And Not mPlaybackActive Then
            If Not IsNothing(mCamera) Then
                mCamera.Start()
            End If
        End If
    End Sub

    Friend Sub StopVideoStream()
        If Not mZeroActive And Not mPlaybackActive Then
            If Not IsNothing(mCamera) Then
                mCamera.Stop()
            End If
        End If

    End Sub

    ''' <summary>
    ''' The procedure blocks on message boxes and on a wait for the reference frame, so it runs on a
    ''' thread-pool thread. A second request while one is active is ignored.
    ''' </summary>
    Friend Sub ZeroBackground()
        If Not mZeroActive Then
            If mStreaming Then
                If LogErrors And LogThreadInfo Then Call LogEventToErrorLog("Next line starts WorkItem thread ZeroBackgroundThread", Me, "ZeroBackground")
                System.Threading.ThreadPool.QueueUserWorkItem(AddressOf Me.ZeroBackgroundThread)
                If LogErrors And LogThreadInfo Then Call LogEventToErrorLog("Previous line started thread ZeroBackgroundThread", Me, "ZeroBackground")
            Else
                MessageBox.Show(Me, "Start the video stream and try again.")
            End If
        End If
    End Sub

    Friend Sub LogCameraInfo()
        mCamera.LogCameraInfo()
    End Sub

    ''' <summary>
    ''' Re-enables the playback group when something left it disabled, and logs that this happened.
    ''' </summary>
    Private Sub EnsurePlaybackGroupBoxIsEnabled()
        If Not PlaybackGroupBox.Enabled Then
            If LogErrors Then Call LogEventToErrorLog("PlaybackGroupBox.Enabled = " & PlaybackGroupBox.Enabled.ToString & ", should be True", Me, "EnsurePlaybackGroupBoxIsEnabled")
            PlaybackGroupBox.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Queued from NewInitialization. It waits half a second so that an immediate stream start has
    ''' settled before the check runs.
    ''' </summary>
    Private Sub DelayEnsurePlaybackGroupBoxIsEnabled(ByVal stateInfo As Object)
        '   BAndaid for streaming starting with Playback controls interlocked- readback happens too fast
        '   After changing mReleaseTime from 100 to 50, I was able to provoke problem, so I changed back to 100
        If LogErrors And LogThreadInfo Then Call LogEventToErrorLog("ThreadIsStarting", Me, "DelayEnsurePlaybackGroupBoxIsEnabled")
        Thread.Sleep(500)
        EnsurePlaybackGroupBoxIsEnabled()
        If LogErrors And LogThreadInfo Then Call LogEventToErrorLog("ThreadIsExiting", Me, "DelayEnsurePlaybackGroupBoxIsEnabled")

    End Sub

    ''' <summary>
    ''' The zero-background sequence. It marks the procedure active and locks the format and
    ''' exposure tabs. It asks for the beam to be blocked and turns external triggering off for the
    ''' duration. It then requests the reference capture and waits for the compatible-frame pulse.
    ''' Afterwards it asks for the beam to be unblocked, restores the trigger and unlocks. WaitOne
    ''' has no timeout, so the thread stays there until the pulse arrives.
    ''' </summary>
    Private Sub ZeroBackgroundThread(ByVal stateInfo As Object)
        If LogErrors And LogThreadInfo Then Call LogEventToErrorLog("ThreadIsStarting", Me, "ZeroBackgroundThread")
        mZeroActive = True
        LockControls(True)
        MessageBox.Show(Me, "Block the laser beam")
        Dim bwastriggerchecked As Boolean = ExternalTriggerCheckBox.Checked
        If bwastriggerchecked Then ExternalTriggerCheckBox.Checked = False
        ' A short pause after switching the trigger off, before the capture is requested.
        Thread.Sleep(200)
        ' The number of reference frames comes from the same Frames box that UpdateWillTake uses
        ' for its time estimate.
        mGettingBackgroundReference.Reset()
        mCamera.AcquireBackgroundReference(FramesIntegerTextBox.Value)
        mGettingBackgroundReference.WaitOne()
        MessageBox.Show(Me, "Now unblock the beam")
        If mCamera.ExternalTriggerAvailable Then ExternalTriggerCheckBox.Enabled = True
        If bwastriggerchecked Then ExternalTriggerCheckBox.Checked = True
        LockControls(False)
        mZeroActive = False
        If LogErrors And LogThreadInfo Then Call LogEventToErrorLog("ThreadIsExiting", Me, "ZeroBackgroundThread")
    End Sub

    '_ Camera Initialization
    Private Function EnumerateBeamStarUSB() As SortedList
        ' Each enumerator returns a SortedList keyed by serial number, held as UInteger, with a
        ' CameraInfo value. OpenCamera merges these lists.
        Return BeamStarUSB.EnumerateCameras()
    End Function

    Private Function EnumeratePtgrey() As SortedList
        Return BC101.EnumerateCameras()
    End Function

    Private Function EnumeratePixelink() As SortedList
        Return BC201.EnumerateCameras()
    End Function


    ''' <summary>
    ''' Finds the attached cameras and chooses one: the given serial, the only camera, or the one
    ''' picked in a dialog. It creates the camera object and then primes the format, frame-rate,
    ''' exposure and trigger controls from it. Every refusal ends in FormToCloseException, which
    ''' closes the panel.
    ''' </summary>
    Private Sub OpenCamera(ByVal Selected As String)
        Try
            Dim count As Integer
            Dim listptgrey As New SortedList
            Dim listbeamstarusb As New SortedList
            Dim list As New SortedList
            ' A failed enumeration is logged and leaves that list empty, so cameras of the other
            ' kind can still be found.
            Try
                listptgrey = EnumeratePtgrey()
            Catch e As System.IO.FileNotFoundException
                If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "OpenCamera 0")
            Catch e As Exception
                If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "OpenCamera 1")
            End Try
            Try
                listbeamstarusb = EnumerateBeamStarUSB()
                ' The USB list is merged into the first list. SortedList.Add throws on a duplicate
                ' serial, and the Catch then stops merging the remaining entries.
                For count = 0 To listbeamstarusb.Count - 1
                    listptgrey.Add(listbeamstarusb.GetKey(count), listbeamstarusb.GetByIndex(count))
                Next
            Catch e As System.IO.FileNotFoundException
                If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "OpenCamera 3")
            Catch e As Exception
                If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "OpenCamera 4")
            End Try

            If listptgrey.Count > 0 Then
                Dim cameraserial As UInteger = Convert.ToUInt32(0)
                Dim camerainfo As CameraInfo
                Dim PickCameraDialog As New PickCameraDialog
                ' A serial passed in must parse as UInteger and be present. Any exception here,
                ' including a parse failure, becomes FormToCloseException.
                If Selected <> "" Then
                    Try
                        cameraserial = Convert.ToUInt32(Selected)
                        If listptgrey.ContainsKey(cameraserial) Then
                            camerainfo = CType(listptgrey(cameraserial), CameraInfo)
                            If LogErrors Then
                                ErrorLogStream.WriteLine("CameraInfo: Class " & camerainfo.CppCameraClass.ToString() _
                            & " Model " & camerainfo.Model.ToString() & " SerialNumber=" _
                            & camerainfo.SerialNumber.ToString() & " IsRunning=" & camerainfo.IsRunning.ToString)
                            End If
                        Else
                            Throw New FormToCloseException(Me)
                        End If
                    Catch e As Exception
                        Throw New FormToCloseException(Me)
                    End Try
                Else
                    ' With more than one camera the user picks one. Cancelling the dialog closes
                    ' the panel.
                    If listptgrey.Count > 1 Then
                        PickCameraDialog.Items = listptgrey
                        Call PickCameraDialog.ShowDialog(Me.MdiParent)
                        If PickCameraDialog.DialogResult = DialogResult.OK Then
                            cameraserial = PickCameraDialog.Selected
                            camerainfo = CType(listptgrey(cameraserial), CameraInfo)
                        Else
                            Throw New FormToCloseException(Me)
                        End If
                    Else
                        ' With exactly one camera it is used without asking.
                        cameraserial = CType(listptgrey.GetKey(0), UInteger)
                        camerainfo = CType(listptgrey(cameraserial), CameraInfo)
                        If LogErrors Then
                            ErrorLogStream.WriteLine("CameraInfo: Class " & camerainfo.CppCameraClass.ToString() & " Model " _
                            & camerainfo.Model.ToString() & " SerialNumber=" & camerainfo.SerialNumber.ToString() _
                            & " IsRunning=" & camerainfo.IsRunning.ToString)
                        End If
                    End If
                End If
                If Not cameraserial.Equals(Convert.ToUInt32(0)) Then
                    Dim CreatedNew As Boolean
                    ' CreatedNew is False when a handle with this serial's name is already open,
                    ' in this process or another.
                    mCameraInUse = New System.Threading.Mutex(False, cameraserial.ToString, CreatedNew)
                    If CreatedNew Then
                        Dim myparameterlist() As Object = New Object() {cameraserial, Me}
                        ' The camera class's constructor receives the serial and this panel.
                        mCamera = CType(Activator.CreateInstance(camerainfo.CppCameraClass, myparameterlist), Camera)
                        If camerainfo.CppCameraClass.ToString() = "Video.BC201" Then
                            'Disable trigger
                            TriggerGroupBox.Enabled = False
                        End If
                        ' Single shot stays disabled until InitializeCameraFormatTabPage enables
                        ' it.
                        SingleShotCheckBox.Enabled = False
                        InitializeCameraPropertiesControl()
                        ' Filling the combo boxes fires their SelectedIndexChanged handlers. They
                        ' find the camera's own keys already selected.
                        FillVideoFormatComboBox(mCamera.VideoFormatList, mCamera.VideoFormatKey)
                        FillFrameRateComboBox(mCamera.FrameRateList, mCamera.FrameRateKey)
                        ' Shutter, gain and dark level start in automatic mode. InitUnpack may
                        ' override this later from the settings file.
                        SetAuto(CameraProperty.Shutter, True)
                        SetAuto(CameraProperty.Gain, True)
                        SetAuto(CameraProperty.DarkLevel, True)
                        'Initialize the external trigger display from the cmaera, even if that consists of 
                        'missing its value because the camera is already playing
                        ExternalTrigger = mCamera.ExternalTrigger
                        ExternalTriggerPolarity = True
                        ' The Start and Stop buttons reflect whether the camera was already
                        ' streaming when it was opened.
                        If mCamera.IsStreaming Then
                            StartButton.Enabled = False
                            StopButton.Enabled = True
                        Else
                            StartButton.Enabled = True
                            StopButton.Enabled = False
                        End If
                    Else
                        'if a camera is open, close it
                        MessageBox.Show(Me.MdiParent, "Camera is already open.")
                        ' A second panel for a camera that is already open closes itself.
                        Throw New FormToCloseException(Me)
                    End If
                End If

            Else
                ' Shown when both enumerations found nothing.
                Dim messagestring As String = "No BeamStar camera detected." & vbNewLine & vbNewLine _
                    & "If the camera is indeed connected, try closing and reopening BeamStar" & vbNewLine & vbNewLine _
                    & "If that doesn't work, try:" & vbNewLine & "1. Close this application." & vbNewLine _
                    & "2. Unplug the camera." & vbNewLine & "3. Reconnect the camera." & vbNewLine _
                    & "4. Reopen the BeamStar application." & vbNewLine & vbNewLine _
                    & "If that doesn't work, for Firewire cameras try:" & vbNewLine & _
                    "From the main menu pick Tools -> Refresh Camera Drivers."
                MessageBox.Show(Me.MdiParent, messagestring, "No Camera", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Throw New FormToCloseException(Me)
            End If
        Catch e As CALVATRA.Video.CameraException
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "OpenCamera 3")
            ' A "NullHandleError" message gets a specific explanation. Any other camera error
            ' shows its own message. Both close the panel.
            If e.Message = "NullHandleError" Then
                MessageBox.Show(Me.MdiParent, "The BeamStar camera is in use. One of the following actions may be necessary:" & vbNewLine & _
                    "1. End the Process ""valsalio.exe"" in the Windows Task Manager." & vbNewLine & _
                    "2. Unplug the camera and plug it in again." & vbNewLine & _
                    "3. Reboot the computer.")
            Else
                MessageBox.Show(Me.MdiParent, e.Message)
            End If
            Throw New FormToCloseException(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Freezes or releases the controls during reference acquisition: automatic exposure is
    ''' interrupted and the format and exposure tabs are disabled while b is True.
    ''' </summary>
    Private Sub LockControls(ByVal b As Boolean)
        mCamera.InterruptAutomaticExposure = b
        CameraFormatTabPage.Enabled = Not b
        CameraExposureTabPage.Enabled = Not b
    End Sub

    Private Sub CameraControlPanel_Load(ByVal sender As Object, _
   ByVal e As System.EventArgs) Handles MyBase.Load
        ' Arms the two-step Paint sequence. Paint does nothing until Load has run.
        mStartupStep = 0
        'Initialize other custom tab pages
        Call LateInitialization()
        ' The saved table is applied only after LateInitialization has prepared the tab pages.
        InitUnpack(mInitTable)
        ' If the camera can trigger externally and single shot is off, the trigger group is
        ' enabled even when the saved table disabled it.
        If mCamera.ExternalTriggerAvailable And Not TriggerGroupBox.Enabled And Not SingleShotCheckBox.Checked Then
            'Happens if Init did not specify that TriggerGroupBox.Enabled should be True
            If LogErrors Then Call LogEventToErrorLog("TriggerGroupBox.Enabled = " & TriggerGroupBox.Enabled.ToString & ", should be True", Me, "CameraControlPanel_Load")
            TriggerGroupBox.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Startup runs only once Load has completed and the form has painted at least once. The first
    ''' Paint disables the form; the second creates the displays, applies display settings and
    ''' starts the stream.
    ''' </summary>
    Private Sub CameraControlPanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        'Initialization must be totally done before startstup loads the display
        If mStartupStep = 0 Then
            mStartupStep = 1
            Me.Enabled = False
        ElseIf mStartupStep = 1 Then
            mStartupStep = 2
            Call Startup()
            InitUnpackDisplay()
            Me.Enabled = True
            Me.Focus()
            ' Master display settings are applied to every display, including those Startup has
            ' just created.
            Call ApplyMasterSettingsToAllDisplays(True)
            If (gl_bMasterControl And gl_MasterAlignment = AxisAligned.DefaultXY) Then
                Call EnableDisableDistinctOpticalScalingFactor(True)
            Else
                Call EnableDisableDistinctOpticalScalingFactor(False)
            End If
            ' The stream starts last, after the displays exist.
            Call StartVideoStream()
        End If

    End Sub

    ''' <summary>
    ''' Computes the default layout from the MDI client area, with the panel at the bottom left and
    ''' a 345-pixel strip reserved on the left. For a width of 1280, the graph width is round(935 ×
    ''' 0.625) = 584 and the gap is 1280 − 345 − 584 − 4 = 347. The graphs start at x = 692 and the
    ''' 3-D view is 347 wide and 373 high. The two profiles split the height, with the vertical
    ''' profile on top.
    ''' </summary>
    Private Sub CalcStartupLayout(ByRef InitialPos As StartupLayout)
        Dim WorkArea As Size
        WorkArea = Me.MdiParent.ClientSize
        Dim wkareah As Integer = CType(Me.MdiParent, Form1).DisplayRectangle.Bottom + Me.MdiParent.Top - CType(Me.MdiParent, Form1).GetToolbarHeight()
        ' The panel's top is computed from the height of a freshly constructed ControlPanel, not
        ' from this panel's height.
        Dim thisp As New ControlPanel
        InitialPos.ControlPanel.Top = CType(Me.MdiParent, Form1).DisplayRectangle.Bottom + Me.MdiParent.Top - thisp.Height
        InitialPos.ControlPanel.Top = InitialPos.ControlPanel.Top - CType(Me.MdiParent, Form1).GetToolbarHeight()
        InitialPos.ControlPanel.Left = 0
        InitialPos.TwoDisplay.Top = 0
        InitialPos.TwoDisplay.Left = 0
        Dim graphw As Integer = CInt(Math.Round((WorkArea.Width - 345) * 0.625))
        Dim gap As Integer = WorkArea.Width - 345 - graphw - 4
        Dim threeDw As Integer
        threeDw = gap + 26
        Dim GraphX As Integer = 345 + gap
        ' Keeps the graphs inside the work area if rounding pushes them past its right edge.
        If GraphX + graphw > WorkArea.Width Then
            graphw = WorkArea.Width - GraphX
        End If
        Dim graphh As Integer = CInt(wkareah / 2)
        InitialPos.Profile1.Top = graphh
        InitialPos.Profile1.Left = GraphX
        InitialPos.Profile1.Width = graphw
        InitialPos.Profile1.Height = graphh
        InitialPos.Profile2.Top = 0
        InitialPos.Profile2.Left = GraphX
        InitialPos.Profile2.Width = graphw
        InitialPos.Profile2.Height = graphh
        InitialPos.ThreeDisplay.Top = 0
        InitialPos.ThreeDisplay.Left = 345
        InitialPos.ThreeDisplay.Width = gap
        InitialPos.ThreeDisplay.Height = threeDw
    End Sub

    ''' <summary>
    ''' Puts a 290 × 300 results table at x = 302 with its bottom level with the panel's bottom. For
    ''' example, a panel top of 600 and height of 368 gives a table top of 668.
    ''' </summary>
    Private Sub CalcNumericResultLayout(ByRef InitialPos As StartupLayout)
        InitialPos.Results.Top = InitialPos.ControlPanel.Top + InitialPos.ControlPanel.Height - 300
        InitialPos.Results.Left = 302
        InitialPos.Results.Width = 290
        InitialPos.Results.Height = 300
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread. It hides the form, waits one second, then closes it.
    ''' </summary>
    Protected Sub CloseMe(ByVal stateInfo As Object)
        If LogErrors And LogThreadInfo Then Call LogEventToErrorLog("ThreadIsStarting", Me, "CloseMe")
        Me.Hide()
        ' give time for the display to be be totally cleared because it ued to 
        ' go blank on exit with the near exit times less than 50 ms. This suggests that the
        ' control pabnel and the display are prcessing on different threads.
        Thread.Sleep(1000)
        Me.Close()
        If LogErrors And LogThreadInfo Then Call LogEventToErrorLog("ThreadIsExiting", Me, "CloseMe")

    End Sub

    ' Start and Stop Buttons
    Private Sub StartButton_Click(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles StartButton.Click
        Call StartVideoStream()
    End Sub

    Private Sub StopButton_Click(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles StopButton.Click
        Call StopVideoStream()
    End Sub

    ''' <summary>
    ''' The new beam map copies the cursor alignment of the first existing beam map, if there is
    ''' one. Displays that fail the cast are logged and skipped.
    ''' </summary>
    Private Sub AddDlg_AddBeamMap() Handles mAddDlg.AddBeamMap
        Dim SControlObject As Object, bFound As Boolean = False, CType2 As CursorAlignedEnum
        Try
            For Each SControlObject In mSControlObject
                Try
                    '   Find first Beam Map and determine its alignment so that the new beam map (if there is one) can match it
                    Dim d As Display = CType(SControlObject.value, Display)
                    If TypeOf d Is TwoDPicture Then
                        CType2 = CType(CType(d, TwoDPicture).CursorAlignedTo, CursorAlignedEnum)
                        bFound = True
                        Exit For
                    End If
                Catch e As Exception
                    If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "AddDlg_AddBeamMap 0")
                End Try
            Next SControlObject
        Catch e As Exception
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "AddDlg_AddBeamMap 1")
        End Try
        ' Unlike the other displays, a beam map is always created on the current frame, even while
        ' streaming.
        Dim display2D As TwoDPicture = Add2DDisplay(mCamera.CurrentReadFrame)
        If bFound Then
            display2D.SetCursorAlignedToBySupervisor(CType2)
        End If
    End Sub
    ' graph
    Private Sub AddDlg_AddProfileGraph() Handles mAddDlg.AddProfileGraph
        ' While capturing or playing back, a new display gets Nothing and waits for the next
        ' frame. When stopped, it is built on the last captured frame.
        If mStreaming Or mPlaybackActive Then
            'mStreaming refers to the capture state, which is not an image that
            'currently exists, so adding a graph without an initial image
            AddCWAXGraph(Nothing)
        Else
            AddCWAXGraph(mCamera.CurrentReadFrame)
        End If
    End Sub
    ' 3d graph
    Private Sub AddDlg_AddCWAX3DGraph() Handles mAddDlg.AddCWAX3DGraph
        If mStreaming Or mPlaybackActive Then
            AddCWAX3DGraph(Nothing)
        Else
            AddCWAX3DGraph(mCamera.CurrentReadFrame)
        End If
    End Sub
    '   Numerical Results
    Private Sub AddDlg_AddResultsTable() Handles mAddDlg.AddResultsTable
        If mStreaming Or mPlaybackActive Then
            AddResultsTable(Nothing)
        Else
            AddResultsTable(mCamera.CurrentReadFrame)
        End If
    End Sub
    ' Gaussian Fit
    Private Sub AddDlg_AddGaussianFit() Handles mAddDlg.AddGaussianFit
        If mStreaming Or mPlaybackActive Then
            AddCWAXGaussianFit(Nothing)
        Else
            AddCWAXGaussianFit(mCamera.CurrentReadFrame)
        End If
    End Sub
    ' TopHat Profile
    Private Sub AddDlg_AddTopHatFit() Handles mAddDlg.AddTopHatFit
        If mStreaming Or mPlaybackActive Then
            AddCWAXTopHatFit(Nothing)
        Else
            AddCWAXTopHatFit(mCamera.CurrentReadFrame)
        End If
    End Sub
    '   M Square
    Private Sub AddDlg_AddMSquare() Handles mAddDlg.AddMSquare
        LaunchMSquare()
    End Sub

    Private Sub AddDlg_AddBeamWander() Handles mAddDlg.AddBeamWander
        LaunchBeamWander()
    End Sub
    Private Sub AddDlg_AddDoublepeak() Handles mAddDlg.AddDoublepeak
        LaunchDoublepeak()
    End Sub

    Friend Overrides Sub LaunchBeamWander()
        If mStreaming Or mPlaybackActive Then
            AddBeamWander(Nothing)
        Else
            AddBeamWander(mCamera.CurrentReadFrame)
        End If
    End Sub

    Friend Sub LaunchMSquare()
        If mStreaming Or mPlaybackActive Then
            AddMSquare(Nothing)
        Else
            AddMSquare(mCamera.CurrentReadFrame)
        End If
    End Sub

    Friend Overrides Sub LaunchDoublepeak()
        If mStreaming Or mPlaybackActive Then
            AddDoublepeak(Nothing)
        Else
            AddDoublepeak(mCamera.CurrentReadFrame)
        End If
    End Sub

    '_ Camera Events
    Private Sub mCamera_AbortAcquireBackgroundReference(ByVal sender As Object, ByVal e As System.EventArgs) Handles mCamera.AbortAcquireBackgroundReference
        ' Clears the zero flag and unlocks the controls when the camera abandons a reference
        ' capture.
        mZeroActive = False
        LockControls(False)
    End Sub

    Private Sub mCamera_FrameRateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mCamera.FrameRateChanged
        UpdatePlayTime()
        UpdateWillTake()
    End Sub

    ''' <summary>
    ''' Runs when the camera starts. It resumes the rate timer and, unless start/stop is locked,
    ''' switches the panel to live mode: the Start button is disabled, the playback controls are
    ''' disabled with the seek bar at its end, and reference acquisition and triggering are enabled.
    ''' </summary>
    Private Sub mCamera_Started(ByVal sender As Object, ByVal e As System.EventArgs) Handles mCamera.Started

        mStreaming = True
        Call EnableRateTimer()
        If Not mStartStopLocked Then
            If mCamera.IsStreaming Then
                StartButtonEnabled = False
            End If
            ' In single shot the Stop button stays disabled.
            If Not SingleShotCheckBox.Checked Then
                StopButton.Enabled = True
            End If
            '           These three statements are temporary for playback point state change
            SeekTrackBar.Enabled = False
            SeekTrackBar.Value = SeekTrackBar.Maximum
            CurrentFrameLabel.ForeColor = SystemColors.ControlText
            PlayButton.Enabled = False
            NextButton.Enabled = False
            PlaybackStopButton.Enabled = False
            PreviousButton.Enabled = False
            ReverseButton.Enabled = False
            ContinuousPlayCheckBox.Enabled = False
            PlaybackSpeedCaptionLabel.Enabled = False
            PlaybackSpeedLabel.Enabled = False
            PercentLabel.Enabled = False
            SaveButton.Enabled = False
            ' Clears the held frame so that nothing from playback stays current during live
            ' capture.
            mThisFrame = Nothing

            AcquireReferenceGroupBox.Enabled = True
            SNRGroupBox.Enabled = True
            If mCamera.ExternalTriggerAvailable Then
                'mbRestoreTriggerProcOn should be false
                'Pump can put camera in software trigger state but external
                'trigger still checked and Start button no longer works
                TriggerGroupBox.Enabled = True
            End If
            ' A trigger dropped by the previous stop is switched back on one second after the
            ' restart.
            If mbRestoreTriggerProcOn Then
                'cam or pump may have turned trigger off
                TimerRestoreExtTrig.Interval = 1000
                TimerRestoreExtTrig.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs when the camera stops. It halts the rate timer and, unless start/stop is locked,
    ''' switches to playback mode. The last frame becomes mThisFrame and the displays are refreshed.
    ''' Reference acquisition and triggering are disabled.
    ''' </summary>
    Private Sub mCamera_Stopped(ByVal sender As Object, ByVal e As System.EventArgs) Handles mCamera.Stopped
        mStreaming = False
        Call DisableRateTimer()
        If Not mStartStopLocked Then
            StartButtonEnabled = True
            If Not mCamera.IsStreaming Then
                StopButton.Enabled = False
            End If
            ContinuousPlayCheckBox.Enabled = True
            DonePlaying()
            PlaybackSpeedCaptionLabel.Enabled = True
            PlaybackSpeedLabel.Enabled = True
            PercentLabel.Enabled = True
            SaveButton.Enabled = True
            mThisFrame = mCamera.CurrentReadFrame
            TriggerTheUpdate()
            AcquireReferenceGroupBox.Enabled = False
            TriggerGroupBox.Enabled = False
            ' Unchecking fires the checkbox handler, which turns camera triggering off. The
            ' restore flag makes the next Started event turn it back on.
            If ExternalTriggerCheckBox.Checked Then
                ExternalTriggerCheckBox.Checked = False
                mbRestoreTriggerProcOn = True
            End If
            Call EnsurePlaybackGroupBoxIsEnabled()
        End If
    End Sub

    Private Sub mCamera_NotifyStopForInsufficientMemory(ByVal sender As Object, ByVal e As System.EventArgs) Handles mCamera.NotifyStopForInsufficientMemory
        MessageBox.Show("Camera stopped because not enough memory is available")
    End Sub

    ''' <summary>
    ''' Acts only when the lock state actually changes. Locking saves the Start, Stop and playback
    ''' states and then disables them. Unlocking restores the saved states and then forces Stop or
    ''' Start on to match whether the camera is streaming.
    ''' </summary>
    Private Sub mCamera_StartStopLock(ByVal sender As Object, ByVal e As BooleanEventArgs) Handles mCamera.StartStopLock
        If mStartStopLocked <> e.Value Then
            mStartStopLocked = e.Value
            If e.Value Then
                mStartButtonState = StartButtonEnabled
                mStopButtonState = StopButton.Enabled
                mPlaybackState = PlaybackGroupBox.Enabled
                StartButtonEnabled = False
                StopButton.Enabled = False
                SeekTrackBar.Enabled = False
            Else
                StartButtonEnabled = mStartButtonState
                StopButton.Enabled = mStopButtonState
                If mCamera.IsStreaming Then
                    StopButton.Enabled = True
                Else
                    StartButton.Enabled = True
                End If
                PlaybackGroupBox.Enabled = mPlaybackState
            End If
        End If
    End Sub

    '   Trial code to test IO pins
    Private Sub TestIOPins(ByVal stateInfo As Object)
        While Not mCamera Is Nothing
            Call mCamera.PutIO(1, True)
            Me.ShutterAutoCheckBox.Checked = mCamera.GetIO(0)
            Me.DarkLevelAutoCheckBox.Checked = mCamera.GetIO(2)
            Thread.Sleep(10)
            Call mCamera.PutIO(1, False)
            Me.ShutterAutoCheckBox.Checked = mCamera.GetIO(0)
            Me.DarkLevelAutoCheckBox.Checked = mCamera.GetIO(2)
            Thread.Sleep(10)
        End While

    End Sub

    Public ReadOnly Property RestoreTrigger() As Boolean
        Get
            Return mbRestoreTriggerProcOn
        End Get
    End Property

    '_ Video
    Protected Overrides Sub InitializeCameraFormatTabPage()

        mAddDlg.CameraFormatButton.Enabled = False
        mAddDlg.CameraExposureButton.Enabled = False
        'Required format
        If mCamera.Is10BitsAvailable Then
            Bits10RadioButton.Checked = True
        ElseIf mCamera.Is8BitsAvailable Then
            Bits8RadioButton.Checked = True
        End If
        Bits16RadioButton.Enabled = mCamera.Is16BitsAvailable
        Bits10RadioButton.Enabled = mCamera.Is10BitsAvailable
        Bits8RadioButton.Enabled = mCamera.Is8BitsAvailable
        Bits10RadioButton.Text = mCamera.MaxPixelBits.ToString
        '        Setting up OpticalScalingControls
        Dim dispmode As OpticalScalingMode
        ' Unequal X and Y magnifications use the full mode: X at index 2 or 3, Y at index 0 or 1.
        ' Equal ones use the simple mode at index 0 or 1. Reduced factors are shown inverted; for
        ' example, 0.5 appears as "reduced 2.0".
        If mVideoSource.XMagnification <> mVideoSource.YMagnification Then
            If mVideoSource.XMagnification >= 1.0 Then
                EnlargedReducedComboBox.SelectedIndex = 2
                ScalingFactorDoubleTextBox.Value = mVideoSource.XMagnification
            Else
                EnlargedReducedComboBox.SelectedIndex = 3
                ScalingFactorDoubleTextBox.Value = 1.0 / mVideoSource.XMagnification
            End If
            If mVideoSource.YMagnification >= 1.0 Then
                EnlargedReducedYComboBox.SelectedIndex = 0 'Enlarged
                ScalingFactorYDoubleTextBox.Value = mVideoSource.YMagnification
            Else
                EnlargedReducedYComboBox.SelectedIndex = 1 'Reduced
                ScalingFactorYDoubleTextBox.Value = 1.0 / mVideoSource.YMagnification
            End If
            dispmode = OpticalScalingMode.Full
        Else
            If mVideoSource.XMagnification >= 1.0 Then
                EnlargedReducedComboBox.SelectedIndex = 0
                ScalingFactorDoubleTextBox.Value = mVideoSource.XMagnification
            Else
                EnlargedReducedComboBox.SelectedIndex = 1
                ScalingFactorDoubleTextBox.Value = 1.0 / mVideoSource.XMagnification
            End If
            dispmode = OpticalScalingMode.Simple

        End If
        Call DisplayOpticalScalingFactorControls(dispmode)
        ' For this model the whole trigger group is hidden.
        If mVideoSource.Model = CameraModel.BC201 Then
            'FYI external trigger checkbox is invisible
            TriggerGroupBox.Hide()
            SingleShotCheckBox.Enabled = True
        Else
            ' For other models the photodiode, pretrigger and trigger-output options stay disabled
            ' until the camera raises TriggerCircuitRecognized.
            SingleShotCheckBox.Enabled = True
            TriggerGroupBox.Enabled = True
            PhotodiodeAccessoryCheckBox.Enabled = False
            PreTriggerCheckBox.Enabled = False
            TriggerOutputCheckBox.Enabled = False
            If Not mCamera.TriggerOutputDelayAvailable Then
                StrobeDelayLabel.Hide()
                StrobeDelayNumericUpDown.Hide()
            Else
                StrobeDelayNumericUpDown.Enabled = False
            End If
            TriggerPeriodLabel.Hide()
            mCamera.VerifyTriggerFirmwareVersion()
        End If


    End Sub

    ''' <summary>
    ''' The getter treats an indeterminate checkbox as on. The setter also enables the edge link
    ''' only while triggering is on.
    ''' </summary>
    Private Property ExternalTrigger() As Boolean
        Get
            Return (ExternalTriggerCheckBox.CheckState <> CheckState.Unchecked)
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                ExternalTriggerCheckBox.CheckState = CheckState.Checked
            Else
                ExternalTriggerCheckBox.CheckState = CheckState.Unchecked
            End If
            EdgeLinkLabel.Enabled = Value
        End Set
    End Property

    ''' <summary>
    ''' Polarity is held as the edge label's text: True means "Rising".
    ''' </summary>
    Private Property ExternalTriggerPolarity() As Boolean
        Get
            Return EdgeLinkLabel.Text = "Rising"
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                EdgeLinkLabel.Text = "Rising"
            Else
                EdgeLinkLabel.Text = "Falling"
            End If
        End Set
    End Property

    '_ Video Format
    Private Sub FillVideoFormatComboBox(ByVal source As SortedList, ByVal key As Object)
        Try
            Dim i As Integer
            VideoFormatComboBox.Items.Clear()
            For i = 0 To source.Count - 1
                VideoFormatComboBox.Items.Add(source.GetByIndex(i))
            Next
            If Not IsNothing(key) Then
                VideoFormatComboBox.SelectedIndex = source.IndexOfKey(key)
            End If
        Catch e As Exception
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "FillVideoFormatComboBox")
        End Try
    End Sub

    ''' <summary>
    ''' A key that is missing or out of range selects the first rate instead. Setting the index
    ''' fires FrameRateComboBox_SelectedIndexChanged, which writes that rate's key to the camera.
    ''' </summary>
    Private Sub FillFrameRateComboBox(ByVal source As SortedList, ByVal key As Object)
        Dim selindex As Integer = 0
        Try
            Dim i As Integer
            FrameRateComboBox.Items.Clear()
            For i = 0 To source.Count - 1
                FrameRateComboBox.Items.Add(source.GetByIndex(i))
            Next
            If Not IsNothing(key) Then
                selindex = source.IndexOfKey(key)
                If selindex < 0 Or selindex > source.Count - 1 Then
                    selindex = 0
                End If
                FrameRateComboBox.SelectedIndex = selindex
            End If
        Catch e As Exception
            'Key (Frame rate) is an integer in the Key list
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "FillFrameRateComboBox")
        End Try
    End Sub

    ''' <summary>
    ''' Changes the camera's frame rate. A trigger that is on is switched off first, with a 200 ms
    ''' pause, and is restored by TimerRestoreExtTrig one second later.
    ''' </summary>
    Private Sub FrameRateComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FrameRateComboBox.SelectedIndexChanged
        Dim bwas As Boolean = False
        If ExternalTriggerCheckBox.Checked Then
            'It's OK to set frame rate on an externally triggered camera even if it is capturing (e.g., with a function generator)
            'and the resulting software breakpoints are only temporary (they will not be sent to the camera until it next
            'receives a trigger. Therefore, in normal operation, there is no need to reset the trigger when the frame rate is changed.
            ExternalTriggerCheckBox.Checked = False
            bwas = True
            Thread.Sleep(200)
        End If
        mCamera.FrameRateKey = mCamera.FrameRateList.GetKey(FrameRateComboBox.SelectedIndex)
        ' A restore already pending is folded into this one, so the timer is restarted and fires
        ' once.
        If mbRestoreTriggerProcOn Then
            TimerRestoreExtTrig.Enabled = False
            mbRestoreTriggerProcOn = False
            bwas = True
        End If
        If bwas Then
            mbRestoreTriggerProcOn = True
            TimerRestoreExtTrig.Interval = 1000
            TimerRestoreExtTrig.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Changes the camera's video format only when the chosen key differs from the camera's current
    ''' one, so refilling the combo with the same selection has no effect. External triggering is
    ''' paused as for a frame-rate change. Background subtraction is switched off before the change.
    ''' </summary>
    Private Sub VideoFormatComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VideoFormatComboBox.SelectedIndexChanged
        Dim bwas As Boolean = False
        If mCamera.VideoFormatKey <> mCamera.VideoFormatList.GetKey(VideoFormatComboBox.SelectedIndex) Then
            If ExternalTriggerCheckBox.Checked Then
                ExternalTriggerCheckBox.Checked = False
                bwas = True
                Thread.Sleep(200)
            End If
            If SubtractReferenceCheckBox.Checked Then
                SubtractReferenceCheckBox.Checked = False
            End If
            '   Sequence requirement: SelectedFormatIndex must be set in the camera before
            '       setting VideoFormatKEy in the camera generates the VideoFormatChanged
            '       event with its Display code that depends on SelectedFormatIndex and the
            '       Frame Setup Complete flag already being TRUE. This is different from 
            '       how the other classCameras work
            mCamera.VideoFormatKey = mCamera.VideoFormatList.GetKey(VideoFormatComboBox.SelectedIndex)
            mCamera.SelectedFormatIndex = VideoFormatComboBox.SelectedIndex
            '   We now deteermine the precense of P2P distances automatically
            '   In those cases where we find pre existing frames from a previous resolution,
            '   we must cancel P2P distances because they are no longer valid.
            '   Those cases result in Calvatra Error 36 from the Display
            Call CancelP2PDistances()
            If mbRestoreTriggerProcOn Then
                TimerRestoreExtTrig.Enabled = False
                mbRestoreTriggerProcOn = False
                bwas = True
            End If
            If bwas Then
                mbRestoreTriggerProcOn = True
                TimerRestoreExtTrig.Interval = 1000
                TimerRestoreExtTrig.Enabled = True
            End If
        End If
    End Sub
    ' Bits
    Private Sub BitsRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bits16RadioButton.CheckedChanged, Bits10RadioButton.CheckedChanged, Bits8RadioButton.CheckedChanged
        ' CheckedChanged fires both for the button being cleared and for the one being checked.
        ' Only the newly checked button acts, so the camera is set once.
        Dim button As RadioButton = CType(sender, RadioButton)
        If button.Checked Then
            Dim bwas As Boolean = False
            If ExternalTriggerCheckBox.Checked Then
                ExternalTriggerCheckBox.Checked = False
                bwas = True
                Thread.Sleep(200)
            End If
            If Bits16RadioButton.Checked Then
                mCamera.NumberOfBits = -12
            End If
            If Bits10RadioButton.Checked Then
                ' The middle button sends the camera's maximum pixel depth, which matches the
                ' label set in InitializeCameraFormatTabPage.
                mCamera.NumberOfBits = mCamera.MaxPixelBits
            End If
            If Bits8RadioButton.Checked Then
                mCamera.NumberOfBits = 8
            End If
            If mbRestoreTriggerProcOn Then
                'cam or pump may have turned trigger off
                TimerRestoreExtTrig.Enabled = False
                mbRestoreTriggerProcOn = False
                bwas = True
            End If
            If bwas Then
                mbRestoreTriggerProcOn = True
                TimerRestoreExtTrig.Interval = 1000
                TimerRestoreExtTrig.Enabled = True
            End If
        End If
    End Sub

    ' Single Shot
    Private Sub SingleShotCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SingleShotCheckBox.CheckedChanged
        ' In single shot the Start button reads "Fire", triggering is disabled and the rate labels
        ' show "N/A". Leaving single shot restores the labels and re-enables the format, rate and
        ' trigger groups.
        mCamera.SingleShot = SingleShotCheckBox.Checked
        If SingleShotCheckBox.Checked Then
            ' Don't let the trigger get checked (it's typically not useful, and it confuses the single shot
            TriggerGroupBox.Enabled = False
            StartButton.Text = "Fire"

            ' Format and rate stay locked only when single shot and external triggering are both
            ' on.
            If ExternalTriggerCheckBox.Checked Then
                VideoFormatGroupBox.Enabled = False
                FrameRateGroupBox.Enabled = False
            End If
            GrabRate.Text = "N/A"
            DisplayRate.Text = "N/A"
        Else
            StartButton.Text = "Start"
            VideoFormatGroupBox.Enabled = True
            FrameRateGroupBox.Enabled = True
            If mCamera.ExternalTriggerAvailable Then
                ' don't let the trigger be checked in single shot mode
                TriggerGroupBox.Enabled = True
            End If
            GrabRate.Text = "0"
            DisplayRate.Text = "0"
        End If
    End Sub

    ''' <summary>
    ''' After a format change, the radio buttons are set from the new depth. 8 bits checks the 8-bit
    ''' button. 10 bits, or 12 bits without padding, checks the middle button. Padded data checks
    ''' the 16-bit button. The frame memory, frame-rate list, dark-level and shutter ranges and each
    ''' beam map's zoom list are then refreshed.
    ''' </summary>
    Private Sub mCamera_VideoFormatChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mCamera.VideoFormatChanged
        Bits8RadioButton.Checked = (mVideoSource.NumberOfBits = 8)
        Bits10RadioButton.Checked = ((mVideoSource.NumberOfBits = 10) Or _
            (mVideoSource.NumberOfBits = 12 And mVideoSource.PaddedBits = False))
        Bits16RadioButton.Checked = mVideoSource.PaddedBits
        Bits16RadioButton.Enabled = mCamera.Is16BitsAvailable
        Bits10RadioButton.Enabled = mCamera.Is10BitsAvailable
        Bits8RadioButton.Enabled = mCamera.Is8BitsAvailable
        Call UpdateEachFrameOccupies()
        FillFrameRateComboBox(mCamera.FrameRateList, mCamera.FrameRateKey)
        InitializeControl(CameraProperty.DarkLevel)
        InitializeControl(CameraProperty.Shutter)
        If mCamera.ExternalTriggerAvailable Then
            TriggerGroupBox.Enabled = True
        Else
            TriggerGroupBox.Enabled = False
        End If
        Dim SControlObject As Object
        ' Only beam maps have zoom lists. Other displays fail the cast and are skipped silently.
        For Each SControlObject In mSControlObject
            Try
                Dim d As Display = CType(SControlObject.Value, Display)
                '   check if beam map
                Try
                    Dim bm As TwoDPicture = CType(d, TwoDPicture)
                    bm.FillZoomComboBox()
                    bm.ReInitializeZoom()
                Catch e2 As InvalidCastException
                    ' not a beam map- ignore
                End Try
            Catch ex As Exception
                If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(ex, Me, "mCamera_VideoFormatChanged")
            End Try
        Next SControlObject
    End Sub

    ' External Trigger
    Private Sub mCamera_ExternalTriggerSwitchedTo(ByVal sender As Object, ByVal e As BooleanEventArgs) Handles mCamera.ExternalTriggerSwitchedTo
        ' The checkbox is cleared whatever value the event carries.
        ExternalTriggerCheckBox.Checked = False
    End Sub

    ''' <summary>
    ''' When the camera recognises a trigger circuit, the trigger options are enabled. Once settings
    ''' have been unpacked, each checkbox is cleared and set back to its value, so that every change
    ''' handler fires and sends the restored state to the camera.
    ''' </summary>
    Private Sub mCamera_TriggerCircuitRecognized(ByVal sender As Object, ByVal e As BooleanEventArgs) Handles mCamera.TriggerCircuitRecognized
        'If e.Value is True, the CircuitRecognized event occurs. The value may go   false if a trigger is constantly absent 
        'and true if the trigger is only intermittently present
        If e.Value Then
            mTriggerComValid = True
            PhotodiodeAccessoryCheckBox.Enabled = True
            PreTriggerCheckBox.Enabled = True
            TriggerOutputCheckBox.Enabled = True
            EdgeLinkLabel.Enabled = True
            If Not mCamera.ExternalTriggerAvailable Then
                TriggerGroupBox.Enabled = False
            End If
            If bUnpacked Then
                'Preserve checkstates even though disabled
                Dim bPhoto As Boolean = PhotodiodeAccessoryCheckBox.Checked
                Dim bExt As Boolean = ExternalTriggerCheckBox.Checked
                Dim bPretrig As Boolean = PreTriggerCheckBox.Checked
                Dim bTriggerOutput As Boolean = TriggerOutputCheckBox.Checked
                PhotodiodeAccessoryCheckBox.Checked = False
                ExternalTriggerCheckBox.Checked = False
                PreTriggerCheckBox.Checked = False
                TriggerOutputCheckBox.Checked = False
                PhotodiodeAccessoryCheckBox.Checked = bPhoto
                ExternalTriggerCheckBox.Checked = bExt
                PreTriggerCheckBox.Checked = bPretrig
                TriggerOutputCheckBox.Checked = bTriggerOutput
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps the trigger options consistent. Turning external triggering on disables single shot
    ''' and trigger output. With the SetShutter preference it also turns auto shutter off and
    ''' requests a 3 ms shutter. Turning it off re-enables format, rate and single shot. The camera
    ''' is told last, after the controls are settled.
    ''' </summary>
    Private Sub ExternalTriggerCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExternalTriggerCheckBox.CheckedChanged
        If ExternalTriggerCheckBox.Checked Then
            SingleShotCheckBox.Enabled = False
            TriggerOutputCheckBox.Checked = False
            TriggerOutputCheckBox.Enabled = False
            If SingleShotCheckBox.Checked Then
                VideoFormatGroupBox.Enabled = False
                FrameRateGroupBox.Enabled = False
            End If
            If gl_EnteringExtTriggerPref = EnteringExtTrigger.SetShutter Then
                ShutterAutoCheckBox.Checked = False
                'Probably the camera is set to called "AUto", If we don't stop it, it will immediateoy take the Min shutter
                'and fail to read teh actual value of Gain and DarkLevel from the camera.
                Thread.Sleep(200)
                ' The duration in seconds is converted to a raw setting by the camera and then
                ' clamped in NewValueToCameraSetting.
                RequestChangePhysical(CameraProperty.Shutter, 0.003)  '3 ms
            End If
            'Otherwise leave it as it is
            mCamera.ContinuouslyQueryTriggerPeriod = False
        Else
            mCamera.ContinuouslyQueryTriggerPeriod = False
            If mTriggerComValid Then
                TriggerOutputCheckBox.Enabled = True
            End If
            VideoFormatGroupBox.Enabled = True
            FrameRateGroupBox.Enabled = True
            SingleShotCheckBox.Enabled = True
            Thread.Sleep(100)
            TriggerPeriodLabel.Hide()

        End If
        mCamera.ExternalTrigger = ExternalTriggerCheckBox.Checked
    End Sub

    '   Sub sets the edge because pressing photodiode on or off sets the edge
    Private Sub PhotodiodeAccessoryCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PhotodiodeAccessoryCheckBox.CheckedChanged
        ' Photodiode use forces external triggering on and a falling edge, and locks the edge link
        ' until the option is cleared.
        If PhotodiodeAccessoryCheckBox.Checked Then
            ExternalTriggerCheckBox.Checked = True
            EdgeLinkLabel.Text = "Falling"
            EdgeLinkLabel.Enabled = False
        Else
            EdgeLinkLabel.Enabled = True
        End If
        mCamera.PhotodiodeBias = PhotodiodeAccessoryCheckBox.Checked
    End Sub

    '   Pretrigger
    Private Sub PreTriggerCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PreTriggerCheckBox.CheckedChanged
        ' Pretrigger needs external triggering, so checking it turns that on. Clearing it leaves
        ' triggering as it is.
        If PreTriggerCheckBox.Checked Then
            ExternalTriggerCheckBox.Checked = True
        End If
        mCamera.PreTrigger = PreTriggerCheckBox.Checked
    End Sub

    Private Sub StrobeDelayUpDown_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles StrobeDelayNumericUpDown.Validated
        '   StrobeDelayNumericUpDown is not defined when the mCamera does not support StrobeDelay
        'For that case, this routine should not be called
        Try
            ' The delay is sent on every value change as well as on validation. The integer
            ' conversion rounds the Decimal value.
            mCamera.StrobeDelay = CInt(StrobeDelayNumericUpDown.Value)
        Catch e2 As System.NullReferenceException
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e2, Me, "StrobeDelayNumericUpDown_Validated")
        End Try
    End Sub

    Private Sub StrobeDelayUpDown_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles StrobeDelayNumericUpDown.ValueChanged
        '   StrobeDelayNumericUpDown is not defined when the mCamera does not support StrobeDelay
        'For that case, this routine should not be called
        Try
            mCamera.StrobeDelay = CInt(StrobeDelayNumericUpDown.Value)
        Catch e2 As System.NullReferenceException
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e2, Me, "StrobeDelayNumericUpDown_ValueChanged")
        End Try
    End Sub

    '   TriggerOutput
    Private Sub TriggerOutputCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TriggerOutputCheckBox.CheckedChanged
        ' Trigger output excludes the photodiode, external trigger and pretrigger options. They
        ' are cleared and disabled, and only the strobe delay becomes editable.
        If TriggerOutputCheckBox.Checked Then
            PhotodiodeAccessoryCheckBox.Checked = False
            ExternalTriggerCheckBox.Checked = False
            PreTriggerCheckBox.Checked = False
            PhotodiodeAccessoryCheckBox.Enabled = False
            ExternalTriggerCheckBox.Enabled = False
            PreTriggerCheckBox.Enabled = False
            StrobeDelayNumericUpDown.Enabled = True
        Else
            PhotodiodeAccessoryCheckBox.Enabled = True
            ExternalTriggerCheckBox.Enabled = True
            PreTriggerCheckBox.Enabled = True
            StrobeDelayNumericUpDown.Enabled = False
        End If
        mCamera.TriggerOutput = TriggerOutputCheckBox.Checked
    End Sub

    '   Displays trigger period
    Private Sub mCamera_HereIsTriggerPeriodMS(ByVal sender As Object, ByVal e As DoubleEventArgs) Handles mCamera.HereIsTriggerPeriodMS
        ' A period of zero or less hides the label.
        If e.Value > 0.0 Then
            TriggerPeriodLabel.Text = "Trigger Period " & e.Value.ToString & " ms"
            TriggerPeriodLabel.Show()
        Else
            TriggerPeriodLabel.Hide()
        End If
    End Sub
    '   To make sure "Falling" is set if it is the only edge available
    Private Sub EdgeLinkLabel_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EdgeLinkLabel.TextChanged
        If EdgeLinkLabel.Text = "Rising" Then
            mCamera.RisingEdge = True
        Else
            mCamera.RisingEdge = False
        End If

    End Sub

    Private Sub EdgeLinkLabel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles EdgeLinkLabel.LinkClicked
        ' Each click toggles between "Rising" and "Falling". The TextChanged handler sends the new
        ' edge to the camera.
        If EdgeLinkLabel.Text = "Rising" Then
            EdgeLinkLabel.Text = "Falling"
        Else
            EdgeLinkLabel.Text = "Rising"
        End If
    End Sub

    '_ Camera Exposure
    Protected Overrides Sub InitializeCameraExposureTabPage()
        mAddDlg.CameraExposureButton.Enabled = False
    End Sub

    '   Support for setting/getting Dark Level, shutter and gain
    '  GetSettings

    Protected Overrides Sub InitializeControl(ByVal camProperty As CameraProperty)
        ' The grey-level count is passed so the control's range matches the current bit depth.
        If Not IsNothing(mCamera) Then
            Dim s As SettingStruct = mCamera.Setting(camProperty)
            InitializeControl(camProperty, s, mCamera.NumberOfGreyLevels)
        End If
    End Sub
    Protected Overrides Sub RefreshControl(ByVal camProperty As CameraProperty)
        If Not IsNothing(mCamera) Then
            Dim s As SettingStruct = mCamera.Setting(camProperty)
            RefreshControl(camProperty, s)
        End If
    End Sub

    ''' <summary>
    ''' Sends a raw setting to the camera, clamped to its Min–Max range; for example, with Min 0 and
    ''' Max 100 a request of 150 becomes 100. The write waits at most 150 ms for the camera's
    ''' video-format mutex and is dropped, with only a log entry, if the wait times out. The control
    ''' is always refreshed from the camera afterwards, so a dropped change shows the camera's value
    ''' again.
    ''' </summary>
    Private Sub NewValueToCameraSetting(ByVal camProperty As CameraProperty, ByVal setting As Integer)
        If Not IsNothing(mCamera) Then
            Dim s As SettingStruct = mCamera.Setting(camProperty)
            ' A request equal to the camera's current value skips the write.
            If s.Value <> setting Then
                s.Value = setting
                If s.Value < s.Min Then s.Value = s.Min
                If s.Value > s.Max Then s.Value = s.Max
                If LogErrors And LogMutexWaits Then Call LogMutexWaitToErrorLog("mVideoFormatMutex", Me, "NewValueToCameraSetting")
                If mCamera.mVideoFormatMutex.WaitOne(150, False) Then
                    If LogErrors And LogMutexWaits Then Call LogGotMutexToErrorLog("mVideoFormatMutex", True, Me, "NewValueToCameraSetting")
                    'make the change
                    mCamera.Setting(camProperty) = s       '   e.g., Shutter in clocks
                    mCamera.mVideoFormatMutex.ReleaseMutex()
                    If LogErrors And LogMutexWaits Then Call LogReleaseMutexToErrorLog("mVideoFormatMutex", Me, "NewValueToCameraSetting")
                Else
                    If LogErrors And LogMutexWaits Then Call LogGotMutexToErrorLog("mVideoFormatMutex", False, Me, "NewValueToCameraSetting")
                End If
            End If
            RefreshControl(camProperty, mCamera.Setting(camProperty))
        End If
    End Sub

    ''' <summary>
    ''' The base class updates the controls, and ChangeAuto then writes the auto flag to the camera.
    ''' </summary>
    Protected Overloads Overrides Sub SetAuto(ByVal camProperty As CameraProperty, ByVal b As Boolean)
        MyBase.SetAuto(camProperty, b)
        ChangeAuto(camProperty, b)
    End Sub

    Private Sub ShutterTrackBar_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShutterTrackBar.ValueChanged
        RequestChangeSetting(CameraProperty.Shutter, ShutterTrackBar.Value)
    End Sub

    Private Sub GainTrackBar_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GainTrackBar.ValueChanged
        RequestChangeSetting(CameraProperty.Gain, GainTrackBar.Value)
    End Sub

    Private Sub DarkLevelTrackBar_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DarkLevelTrackBar.ValueChanged
        RequestChangeSetting(CameraProperty.DarkLevel, DarkLevelTrackBar.Value)
    End Sub

    Private Sub RequestChangeSetting(ByVal camProperty As CameraProperty, ByVal setting As Integer)
        NewValueToCameraSetting(camProperty, setting)
    End Sub

    ''' <summary>
    ''' Converts a physical value to a raw setting: seconds for shutter, dB for gain, a level for
    ''' dark level. Other properties are ignored.
    ''' </summary>
    Private Sub RequestChangePhysical(ByVal camProperty As CameraProperty, ByVal physical As Double)
        If camProperty = CameraProperty.Shutter Then
            NewValueToCameraSetting(camProperty, mCamera.GetShutterSettingFromDuration(physical))
        ElseIf camProperty = CameraProperty.Gain Then
            NewValueToCameraSetting(camProperty, mCamera.GetGainSettingFrom_dB(physical))
        ElseIf camProperty = CameraProperty.DarkLevel Then
            NewValueToCameraSetting(camProperty, mCamera.GetDarkLevelSettingFromLevel(physical))
        End If
    End Sub

    Private Sub ShutterAutoCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShutterAutoCheckBox.CheckedChanged
        SetAuto(CameraProperty.Shutter, ShutterAutoCheckBox.Checked)
    End Sub

    Private Sub GainAutoCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GainAutoCheckBox.CheckedChanged
        SetAuto(CameraProperty.Gain, GainAutoCheckBox.Checked)
    End Sub

    Private Sub DarkLevelAutoCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DarkLevelAutoCheckBox.CheckedChanged
        SetAuto(CameraProperty.DarkLevel, DarkLevelAutoCheckBox.Checked)
    End Sub

    ''' <summary>
    ''' Writes to the camera only when the auto flag actually changes.
    ''' </summary>
    Private Sub ChangeAuto(ByVal camProperty As CameraProperty, ByVal b As Boolean)
        If Not IsNothing(mCamera) Then
            Dim s As SettingStruct = mCamera.Setting(camProperty)
            If s.Auto <> b Then
                s.Auto = b
                mCamera.Setting(camProperty) = s
            End If
        End If
    End Sub

    Private Sub mCamera_SettingChanged(ByVal sender As Object, ByVal e As CameraPropertyEventArgs) Handles mCamera.SettingChanged
        If e.Control = CameraProperty.DarkLevel Then
            RefreshControl(CameraProperty.DarkLevel)
        End If
        If e.Control = CameraProperty.Gain Then
            RefreshControl(CameraProperty.Gain)
        End If
        If e.Control = CameraProperty.Shutter Then
            RefreshControl(CameraProperty.Shutter)
        End If
    End Sub

    Private Sub mCamera_PropertySetChanged(ByVal sender As Object, ByVal e As CameraPropertyEventArgs) Handles mCamera.PropertySetChanged
        If e.Control = CameraProperty.DarkLevel Then
            InitializeControl(CameraProperty.DarkLevel)
        End If
        If e.Control = CameraProperty.Shutter Then
            InitializeControl(CameraProperty.Shutter)
        End If
    End Sub

    Private Sub ShutterSpeedDoubleTextBox_ValueChanged(ByVal value As Double) Handles ShutterSpeedDoubleTextBox.ValueChanged
        RequestChangePhysical(CameraProperty.Shutter, value)
    End Sub

    Private Sub GainDoubleTextBox_ValueChanged(ByVal value As Double) Handles GainDoubleTextBox.ValueChanged
        RequestChangePhysical(CameraProperty.Gain, value)
    End Sub

    Private Sub DarkLevelLevelDoubleTextBox_ValueChanged(ByVal value As Double) Handles DarkLevelLevelDoubleTextBox.ValueChanged
        ' The typed level is multiplied before conversion: by 16 at 12 bits and by 64 at 10 bits.
        ' For example, 5 at 10 bits is sent as 320. Other depths pass unchanged.
        If mVideoSource.NumberOfBits = 12 Then
            value *= 16.0
        ElseIf mVideoSource.NumberOfBits = 10 Then
            value *= 64.0
        End If
        RequestChangePhysical(CameraProperty.DarkLevel, value)

    End Sub

    Private Sub ShutterSettingIntegerTextBox_ValueChanged(ByVal value As Integer) Handles ShutterSettingIntegerTextBox.ValueChanged
        RequestChangeSetting(CameraProperty.Shutter, value)
    End Sub

    Private Sub DarkLevelSettingIntegerTextBox_ValueChanged(ByVal value As Integer) Handles DarkLevelSettingIntegerTextBox.ValueChanged
        RequestChangeSetting(CameraProperty.DarkLevel, value)
    End Sub

    Private Sub GainSettingIntegerTextBox_ValueChanged(ByVal value As Integer) Handles GainSettingIntegerTextBox.ValueChanged
        RequestChangeSetting(CameraProperty.Gain, value)
    End Sub

    '_ Noise
    Protected Overrides Sub InitializeNoiseTabPage()
        MyBase.InitializeNoiseTabPage()
        mAddDlg.NoiseControlButton.Enabled = False
        Call UpdateWillTake()
    End Sub

    ''' <summary>
    ''' Estimates the reference-capture time as frames ÷ rate. Once more than one raw frame exists,
    ''' the rate is the lower of the measured and the nominal rate. For example, 100 frames at 30
    ''' fps shows "Will take 3.3 sec.", since "g2" keeps two significant digits.
    ''' </summary>
    Protected Overrides Sub UpdateWillTake()
        '       The Frame rate reported by the camera is 1.0/(interframe time).
        '       This eventually turns out to be the same as the Trigger rate for the front part of the frames
        '       than cycle. When the frames that cycle grow to exceed the trigger rate buffer, the actual 
        '       acquisition rate is reduced to less than the trigger rate, and remains constant at that lowere rate
        '       even as the trigger rate continees to be increased above that value. as long as we can use Interframetime
        '       to compute rate, we do. Otherwise, we use the frame rate given to us from the camera.
        Dim Rate As Double
        If mCamera.RawFrame.Count > 1 Then
            Rate = Math.Min(mCamera.ActualFrameRate, mCamera.FrameRate)
        Else
            Rate = mCamera.FrameRate
        End If
        Dim TimeRequired As Double = FramesIntegerTextBox.Value / Rate
        Dim s As String = "Will take " & TimeRequired.ToString("g2") & " sec."
        WillTakeLabel.Text = s
    End Sub

    Private Sub FramesIntegerTextBox_ValueChanged(ByVal value As Integer) Handles FramesIntegerTextBox.ValueChanged
        Call UpdateWillTake()
    End Sub

    Private Sub AcquireReferenceButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AcquireReferenceButton.Click
        mCamera.AcquireBackgroundReference(FramesIntegerTextBox.Value)
    End Sub

    Private Sub mCamera_BackgroundSubtractionEnabled(ByVal sender As Object, ByVal e As BooleanEventArgs) Handles mCamera.BackgroundSubtractionEnabled
        SubtractReferenceCheckBox.Checked = e.Value
    End Sub

    ''' <summary>
    ''' While a capture runs, the subtract box, the button and the frame count are disabled.
    ''' Afterwards they are re-enabled and the counter cleared. Controls are locked here only
    ''' outside the zero procedure, which handles its own locking.
    ''' </summary>
    Private Sub mCamera_AcquireBackgroundReferenceInProgress(ByVal sender As Object, ByVal e As BooleanEventArgs) Handles mCamera.AcquireBackgroundReferenceInProgress
        If e.Value Then
            'Going into the AcquireReferenceInProgress loop
            SubtractReferenceCheckBox.Enabled = False
            AcquireReferenceButton.Enabled = False
            FramesIntegerTextBox.Enabled = False
        Else
            'Going out of the AcquireReferenceInProgress loop
            SubtractReferenceCheckBox.Enabled = True               'but if called from within the routine, 
            'SubtractReferenceCheckBox.Enabled passs to application this could result in reentrant execution 
            'in the same thread of the Checckchanged event
            AcquireReferenceButton.Enabled = True
            FramesIntegerTextBox.Enabled = True
            FrameCountingLabel.Text = ""

        End If
        If Not mZeroActive Then
            LockControls(e.Value)

        End If
    End Sub

    ''' <summary>
    ''' The checkbox's enabled state follows the event, and its check follows the camera's
    ''' subtraction state. During the zero procedure a compatible frame also turns subtraction on.
    ''' The wait in ZeroBackgroundThread is then released by setting the event.
    ''' </summary>
    Private Sub mCamera_CompatibleBackgroundReferenceFrameAvailable(ByVal sender As Object, ByVal e As BooleanEventArgs) Handles mCamera.CompatibleBackgroundReferenceFrameAvailable
        '   Three senrios with bValue = 1:
        '   1)  BackgroundSubtractionEnableState == -1 when the reference matches the video, so we set subtraction enabled and check the box
        '   2)  mZeroActive: Add code ?? to set BackgroundSubtractionEnableState prevented you from turning on until you closed the Zero window.
        '       Update: mCamera.SetBackgroundSubtractionEnableState(0~1) does not work unless checkbox is enabled, so Zero works even wthout this
        '   3)  It is entirely possible that the Enable state is enabled while no reference is present but no one touches the checkbox while
        '       BackgroundSubtractionEnabled changes to false & back to true because a matching BackgroundReferenceFrame exists.
        'bValue = 0 instruction to disable subtraction and  remove checkmark
        SubtractReferenceCheckBox.Enabled = e.Value
        SubtractReferenceCheckBox.Checked = mVideoSource.BackgroundSubtractionEnableState

        If mZeroActive And e.Value Then
            mVideoSource.BackgroundSubtractionEnableState = True
            SubtractReferenceCheckBox.Checked = True
        End If
        mGettingBackgroundReference.Set()
    End Sub

    Private Sub mCamera_AcquireBackgroundReferenceFrameCount(ByVal sender As Object, ByVal e As IntegerEventArgs) Handles mCamera.AcquireBackgroundReferenceFrameCount
        FrameCountingLabel.Text = e.Value.ToString
    End Sub


    '_ Video Count
    Protected Overrides Sub InitializeVideoTabPage()
        MyBase.InitializeVideoTabPage()
        ' This panel removes the Video tab that the base class set up.
        If TabControl1.Controls.Contains(VideoTabPage) Then
            TabControl1.Controls.Remove(VideoTabPage)
        End If

    End Sub

    '   Overridden GettingStarted so allowing playbackGB to be enabled
    Protected Overrides Sub DonePlaying()
        ' StartButtonEnabled is set again after the base playback shutdown, so Start is available
        ' once playback ends.
        MyBase.DonePlaying()
        'Disabling is not necessary because a successful click disabled the button
        StartButtonEnabled = True        'enables the grroup box and the button

    End Sub

    ''' <summary>
    ''' Estimates the memory per frame and caps the buffer size to fit in memory. For example, 640 ×
    ''' 480 at one byte per pixel gives 307200 × 0.00289 + 366 = 1253.8, rounded up to 1254 kB. With
    ''' 4 GB of RAM, 4194304 − 131072 = 4063232 kB are usable, so at most 3240 frames. Below 32 MB
    ''' usable, 32 MB is added. The cap is never less than 2 frames.
    ''' </summary>
    Protected Overrides Sub UpdateEachFrameOccupies()
        Dim v As VideoSource = mVideoSource
        Dim xs, ys, bytesperpixel As Integer, kBytesPerFrame, physicalK As Integer
        xs = v.Width
        ys = v.Height
        bytesperpixel = v.BytesPerPixel
        Dim Offset As Double = 0.00289
        If bytesperpixel = 2 Then Offset = 0.00355
        Dim pixelkBytesPerFrame As Double = ys * xs * Offset
        Dim HeaderkB As Double = 366.0
        kBytesPerFrame = CInt(Math.Ceiling(pixelkBytesPerFrame + HeaderkB))
        EachFrameLabel.Text = "Each Frame Occupies " & kBytesPerFrame.ToString & " kB"
        '   Set Max of IntegerTextBox
        Dim bytesperseg As Int64 = Convert.ToInt64(MFC.TotalPhysicalMemory())			'byte
        physicalK = CInt(bytesperseg / 1024 - 128 * 1024)                   'kByte, and use physical - 64 MBytes because that is required remaining for other applications
        '  This is what README suggests. Now use 128 Mb remaining
        If physicalK < 32 * 1024 Then
            physicalK += 32 * 1024
        End If
        Dim maxframes As Integer = CInt(physicalK / kBytesPerFrame)
        If maxframes < 2 Then
            maxframes = 2
        End If
        ' The current value is lowered before MaxValue is reduced, so the box never holds a value
        ' above its new maximum.
        If BufferSizeIntegerTextBox.Value > maxframes Then
            BufferSizeIntegerTextBox.Value = maxframes
        End If
        BufferSizeIntegerTextBox.MaxValue = maxframes
    End Sub

    ''' <summary>
    ''' Fires once per arming, because it disables itself first. It restores triggering only when
    ''' the restore flag is still set, and clears the flag afterwards.
    ''' </summary>
    Private Sub TimerRestoreExtTrig_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerRestoreExtTrig.Tick
        TimerRestoreExtTrig.Enabled = False
        If Not mbRestoreTriggerProcOn Then Exit Sub
        ExternalTriggerCheckBox.Checked = True
        mbRestoreTriggerProcOn = False

    End Sub

    '   Cancel P2P distances to avoid attempts to create images of wrong dimensins 
    '       when video format changes.
    Friend Sub CancelP2PDistances()
        Try
            Dim SControlObject As Object
            For Each SControlObject In mSControlObject
                Try
                    Dim d As Display = CType(SControlObject.value, Display)
                    d.CancelP2PDistances()
                Catch e As Exception
                    If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e, Me, "CancelP2PDistances 0")
                End Try
            Next SControlObject
        Catch e1 As Exception
            If LogErrors And LogExceptions Then Call LogExceptionToErrorLog(e1, Me, "CancelP2PDistances 1")
        End Try
    End Sub

    '   Only called from Form1.ChildExited if the shutdown of the CameraPumpControlPanel is executed by the CameraPump.
    '   This only happens if the
    '   camera becomes unresponsive to the camera pump. Since the cameraPump causes this call back, it does not
    '   call the CameraPump to close.
    Protected Overrides Sub ReportStop(ByRef bNeedToRestart As Boolean, ByRef bReportTriggerOn As Boolean)
        '       3/10/08 Trigger on only for external triggering
        'this the only thing visible to the user (e.g., if we are Playback static we do not have the trigger on because the trigger is off)
        'So we we drop the condition for trigger reported on restart from pump playing, the only thing he can think will change is that
        ' BeamStar can be restarted by the pump
        'so this report will now accurately tell the SW relaed protions to turn the "on" LED green when the report is played back
        'That restoration code will still be conditinoal on Pump. Condition for m_cameracontinue were never co-incident with the pump
        If mCamera.ExternalTriggerAvailable Then
            bReportTriggerOn = ExternalTriggerCheckBox.Checked
        End If
        If mStreaming Then
            Call StopVideoStream()
            bNeedToRestart = True
        Else
            bNeedToRestart = False
            If Not IsNothing(mPlaybackThread) Then
                If mPlaybackThread.IsAlive Then
                    If LogErrors And LogThreadInfo Then Call LogEventToErrorLog("Next line aborts thread ""mPlaybackThread""", Me, "ReportStop")
                    mPlaybackThread.Abort()
                    If LogErrors And LogThreadInfo Then Call LogEventToErrorLog("Previous line aborted thread ""mPlaybackThread""", Me, "ReportStop")
                    DonePlaying()
                End If
            End If
        End If
    End Sub

    Protected Overrides Sub ReportStart()
        Call StartVideoStream()

    End Sub

    ''' <summary>
    ''' Adds pictures of the camera-format and exposure tabs to the HTML report. Only tabs that
    ''' produced an image get a list entry, numbered from 0. The list, even when empty, and three
    ''' blank lines are always added, and the function always returns True.
    ''' </summary>
    Protected Overrides Function ReportBuildControlPanelGraphicPart() As Boolean
        '    Flag variables that someaction was taken- caller uses them to see if views have to be inserted.
        '   Produce Graphic portion of control panel report
        Dim bCamFormat, bExposure As Boolean
        Dim camFormatSi As New Report.strcImageDescription
        Dim exposureSi As New Report.strcImageDescription
        Dim SiList As New SortedList
        Dim Idx As Integer = 0
        '	Camera Format
        Call ReportGetTabInfoGraphical(TabPageType.CameraFormatTabPage, bCamFormat, mReportHtml.GetTmpDirPath, camFormatSi)
        If bCamFormat Then
            SiList.Add(Idx, camFormatSi)
            Idx += 1
        End If
        ' Camera Exposure
        Call ReportGetTabInfoGraphical(TabPageType.CameraExposureTabPage, bExposure, mReportHtml.GetTmpDirPath, exposureSi)
        If bExposure Then
            SiList.Add(Idx, exposureSi)
            Idx += 1
        End If
        '   Need to skip paste is nothing happens or the coding will puts a supurfious newtabpage 
        mReportHtml.AddImageList(SiList)
        SiList.Clear()
        mReportHtml.AddBlankLines(3)
        Return True
    End Function

    ''' <summary>
    ''' Writes the format, bit depth, frame rate, trigger mode, pretrigger state, shutter and gain.
    ''' Plain-text reports pad each label to 21 columns. HTML reports use a two-column table
    ''' instead. The trigger rows appear only for cameras with an external trigger, and the mode
    ''' shows "Photodiode", the edge, or "Off".
    ''' </summary>
    Protected Overrides Function ReportBuildControlPanelTextPart() As Boolean
        '   Build Text portion of Control Panel Report
        Dim Fq As String = """"
        Dim Indent As String = "&nbsp;&nbsp;"
        ' Lines are built with CR separators and split on CR afterwards. Parts that are blank
        ' after trimming are skipped, so the final empty part never reaches the report.
        Dim lineterm As Char = vbCr
        Dim checklength As Integer = 21
        Dim s As String
        Dim ss As String
        If mReportSettings.ReportFormat = Report.ReportFormatEnum.Text Then
            '	Camera Format
            s = Util.CompleteWithBlank("Video Format:", checklength, True) & VideoFormatComboBox.SelectedItem.ToString & vbCr

            s &= Util.CompleteWithBlank("Number of bits:", checklength, True) & mVideoSource.NumberOfBits.ToString & vbCr
            s &= Util.CompleteWithBlank("Frame Rate (fps)", checklength, True) & FrameRateComboBox.SelectedItem.ToString & vbCr
            If mCamera.ExternalTriggerAvailable Then
                If mbReportTriggerOn Then
                    If PhotodiodeAccessoryCheckBox.Checked Then
                        ss = "Photodiode"
                    Else
                        ss = EdgeLinkLabel.Text & " Edge"
                    End If
                Else
                    ss = "Off"
                End If
                s &= Util.CompleteWithBlank("Trigger Mode", checklength, True) & ss & vbCr
                If PreTriggerCheckBox.Checked Then
                    ss = "On"
                Else
                    ss = "Off"
                End If
                s &= Util.CompleteWithBlank("Pretrigger", checklength, True) & ss & vbCr
            End If
            'Camera Exposure
            ss = ShutterSpeedDoubleTextBox.Text
            s &= Util.CompleteWithBlank("Shutter Time (sec)", checklength, True) & ss & vbCr
            ss = GainDoubleTextBox.Text
            s &= Util.CompleteWithBlank("Gain (dB)", checklength, True) & ss & vbCr
            ' Split string based on CR
            Dim strArr As String() = s.Split(lineterm)
            Dim i As Integer
            ' Write each part of string
            For i = 0 To strArr.Length - 1
                s = strArr(i)
                s = s.Trim
                If s <> "" Then mReportText.AddTextLine(strArr(i))
            Next
            mReportText.AddBlankLines(3)
        Else
            s = "<font face=" & Fq & "Arial" & Fq & " size=" & Fq & "2" & Fq & ">"
            Dim ssHtml As String = "<table border=" & Fq & "0" & Fq & ">" & vbCr
            ' Cameraformat
            ssHtml &= "  <tr>" & vbCr
            ssHtml &= "    <td>" & s & "Video Format:" & "</td>" & vbCr
            ssHtml &= "    <td>" & s & VideoFormatComboBox.SelectedItem.ToString & "</td>" & vbCr
            ssHtml &= "  </tr>" & vbCr
            ssHtml &= "  <tr>" & vbCr
            ssHtml &= "    <td>" & s & "Number of bits:" & "</td>" & vbCr
            ssHtml &= "    <td>" & s & mVideoSource.NumberOfBits.ToString & "</td>" & vbCr
            ssHtml &= "  </tr>" & vbCr
            ssHtml &= "  <tr>" & vbCr
            ssHtml &= "    <td>" & s & "Frame Rate (fps)" & "</td>" & vbCr
            ssHtml &= "    <td>" & s & FrameRateComboBox.SelectedItem.ToString & "</td>" & vbCr
            ssHtml &= "  </tr>" & vbCr
            If mCamera.ExternalTriggerAvailable Then
                If mbReportTriggerOn Then
                    If PhotodiodeAccessoryCheckBox.Checked Then
                        ss = "Photodiode"
                    Else
                        ss = EdgeLinkLabel.Text & " Edge"
                    End If
                Else
                    ss = "Off"
                End If
                ssHtml &= "  <tr>" & vbCr
                ssHtml &= "    <td>" & s & "Trigger Mode" & "</td>" & vbCr
                ssHtml &= "    <td>" & s & ss & "</td>" & vbCr
                ssHtml &= "  </tr>" & vbCr
                If PreTriggerCheckBox.Checked Then
                    ss = "On"
                Else
                    ss = "Off"
                End If
                ssHtml &= "  <tr>" & vbCr
                ssHtml &= "    <td>" & s & "Pretrigger" & "</td>" & vbCr
                ssHtml &= "    <td>" & s & ss & "</td>" & vbCr
                ssHtml &= "  </tr>" & vbCr
            End If
            'Camera Exposure
            ss = ShutterSpeedDoubleTextBox.Text
            ssHtml &= "  <tr>" & vbCr
            ssHtml &= "    <td>" & s & "Shutter Time (sec)" & Indent & "</td>" & vbCr
            ssHtml &= "    <td>" & s & ss & "</td>" & vbCr
            ssHtml &= "  </tr>" & vbCr
            ss = GainDoubleTextBox.Text
            ssHtml &= "  <tr>" & vbCr
            ssHtml &= "    <td>" & s & "Gain (dB)" & "</td>" & vbCr
            ssHtml &= "    <td>" & s & ss & "</td>" & vbCr
            ssHtml &= "  </tr>" & vbCr
            ' The trailing LF forms its own part after the split and is dropped as blank.
            ssHtml &= "</table>" & vbCr & vbLf
            ' Split string based on CR
            Dim strArr As String() = ssHtml.Split(lineterm)
            Dim i As Integer
            ' Write each part of string
            For i = 0 To strArr.Length - 1
                s = strArr(i)
                s = s.Trim
                If s <> "" Then mReportHtml.AddFormatedTextLine(strArr(i))
            Next
            mReportHtml.AddBlankLines(3)
        End If
        '   Need to skip paste is nothing happens
        Return (True)
    End Function ' ReportBuildControlPanelTextPart
    Private Sub EnableRateTimer()
        RateTimer.Enabled = True
    End Sub
    Private Sub DisableRateTimer()
        RateTimer.Enabled = False
    End Sub

    ''' <summary>
    ''' Runs every second while the camera streams. The grab rate is frames advanced ÷ elapsed time;
    ''' for example, serials 100 and then 130 one second apart give 1000 ÷ (1000 ÷ 30) = 30.0 fps.
    ''' No new frame gives 0. Rates of 100 or more get no decimals, rates of 10 or more get one, and
    ''' lower rates get two. The display rate is the cycle count since the last tick, which is then
    ''' reset.
    ''' </summary>
    Private Sub RateTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RateTimer.Tick
        Dim dblGrabbedFPS As Double = 0.0
        Dim serial As Integer = 0
        If Not IsNothing(mCamera.CurrentReadFrame) Then
            serial = mCamera.CurrentReadFrame.SerialNumber
            Dim diff As TimeSpan = mCamera.CurrentReadFrame.TimeStamp.Subtract(mPrevTime)
            ' A serial number that has not advanced reports 0 and avoids dividing by zero frames.
            If serial > mPrevSer Then
                dblGrabbedFPS = 1000.0 / (diff.TotalMilliseconds / (serial - mPrevSer))
            Else
                dblGrabbedFPS = 0.0
            End If
            mPrevTime = mCamera.CurrentReadFrame.TimeStamp
        End If

        If dblGrabbedFPS >= 100.0 Then
            GrabRate.Text = dblGrabbedFPS.ToString("f0")
        ElseIf dblGrabbedFPS >= 10.0 Then
            GrabRate.Text = dblGrabbedFPS.ToString("f1")
        Else
            GrabRate.Text = dblGrabbedFPS.ToString("f2")
        End If
        If mFramesInCycle = 0 Then
            DisplayRate.Text = "<1"
        Else
            DisplayRate.Text = mFramesInCycle.ToString
        End If
        mPrevSer = serial
        mFramesInCycle = 0
    End Sub

End Class
