Option Strict OFF
Option Explicit ON 

Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports CALVATRA.Video

Partial Friend Class ControlPanel
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Raised once at the very end of CloseCamera, after the Cycle thread has been stopped, the
    ''' playback thread ended and every registered display closed.
    ''' </summary>
    Public Event CameraClosing As CameraClosingEventHandler
    ''' <summary>
    ''' Raised with the new cursor position and its source, either from a child picture through
    ''' OnDefaultCursorMoved or when a new 2D display is opened on a frame.
    ''' </summary>
    Public Event DefaultCursorMoved As DefaultCursorMovedEventHandler

#Region "Playback"

    ''' <summary>
    ''' Runs on its own thread. Precondition: RawFrame holds at least one frame, and SelectedFrame
    ''' is one of its keys. Otherwise GetKey or the Item lookup fails before the loop starts.
    ''' </summary>
    Private Sub PlaybackForward()
        If LogErrors And LogThreadInfo Then
            LogEventToErrorLog("ThreadIsStarting", Me, "PlaybackForward")
        End If
        PlaybackActive = True
        Dim PlayBackSpeed_ As Integer = PlaybackSpeed
        ' RawFrame is a SortedList, so index 0 is the lowest frame number and Count - 1 the
        ' highest. Forward play runs from the lowest to the highest.
        Dim StartFrame_ As Integer = CInt(mVideoSource.RawFrame.GetKey(0))
        Dim EndFrame_ As Integer = CInt(mVideoSource.RawFrame.GetKey(mVideoSource.RawFrame.Count - 1))

        Dim thisFrameNumber_ As Integer = SelectedFrame
        Dim thisFrame_ As VideoFrame = CType(mVideoSource.RawFrame.Item(thisFrameNumber_), VideoFrame)
        Dim startFrame As VideoFrame = CType(mVideoSource.RawFrame.Item(StartFrame_), VideoFrame)
        Dim endFrame As VideoFrame = CType(mVideoSource.RawFrame.Item(EndFrame_), VideoFrame)

        Dim StartFrameTimeStamp As DateTime = startFrame.TimeStamp
        Dim total As TimeSpan = endFrame.TimeStamp.Subtract(StartFrameTimeStamp)
        Dim index As TimeSpan = thisFrame_.TimeStamp.Subtract(StartFrameTimeStamp)
        Dim Nframes As Integer = (EndFrame_ - StartFrame_ + 1)
        ' One full pass lasts N+1 frame slots. This stretches the recorded span by one average
        ' frame gap, so the wrap back to the start is not instant. Example: frames 0..9 recorded
        ' over 900 ms give N=10 and an interval of 11*900/10 = 990 ms.
        Dim interval As TimeSpan = TimeSpan.FromMilliseconds(((Nframes + 1) * total.TotalMilliseconds) / Nframes)
        ' PlaybackSpeed is a percentage. At 100 the interval stays at 990 ms; at 50 it becomes
        ' 1980 ms; at 200 it becomes 495 ms.
        interval = TimeSpan.FromMilliseconds(100 * interval.TotalMilliseconds / PlayBackSpeed_)
        ' Backdates the wall-clock origin by the selected frame's offset, so timing resumes from
        ' that frame rather than from the start of the recording.
        Dim t0 As DateTime = DateTime.Now.Subtract(index)

        ' Caps any single sleep at twice the average per-frame slot. In the 990 ms, 10-frame
        ' example at speed 100, that is 198 ms, so the loop stays responsive to speed and checkbox
        ' changes.
        Dim MaxSleep As Integer = CInt(Math.Round(2 * interval.TotalMilliseconds / Nframes))
        Dim loopthis As Integer
        Dim sleepTime As Integer

        Do
            ' Each outer pass looks for the next frame after the one shown last, and the inner
            ' loop skips forward until it finds one that is not already late.
            loopthis = thisFrameNumber_ + 1
            While True
                ' Past the last frame, continuous play wraps to the first one. Moving t0 on by one
                ' interval makes the new pass's timeline start where the previous one ended.
                If loopthis > EndFrame_ Then
                    If ContinuousPlayCheckBox.Checked Then
                        t0 = t0.Add(interval)
                        loopthis = StartFrame_
                    Else
                        Exit Do 'out of loop and end thread
                    End If
                End If
                ' Frame numbers may have gaps. Missing keys are skipped without any timing check.
                If mVideoSource.RawFrame.ContainsKey(loopthis) Then
                    thisFrame_ = CType(mVideoSource.RawFrame.Item(loopthis), VideoFrame)
                Else
                    loopthis += 1
                    Continue While
                End If
                index = thisFrame_.TimeStamp.Subtract(StartFrameTimeStamp)
                Dim dt As TimeSpan = DateTime.Now.Subtract(t0)

                ' PlaybackSpeed is re-read on every candidate frame, so a change made from the UI
                ' takes effect mid-pass without restarting the thread.
                Dim newPlaybackSpeed As Integer = PlaybackSpeed
                If newPlaybackSpeed <> PlayBackSpeed_ Then
                    Dim t_fraction As Double = dt.TotalMilliseconds / interval.TotalMilliseconds
                    ' Rescales the timeline so the current position keeps the same place in the
                    ' recording. Example: 400 ms in at speed 100, switching to 200: the fraction
                    ' is 0.5 and ds is -200 ms. t0 moves 200 ms later, dt becomes 200 ms, and the
                    ' interval halves.
                    Dim speed_fraction = CDbl(PlayBackSpeed_) / CDbl(newPlaybackSpeed)
                    Dim ds_fraction As Double = speed_fraction - 1.0
                    Dim ds As TimeSpan = TimeSpan.FromMilliseconds(ds_fraction * dt.TotalMilliseconds)
                    interval = TimeSpan.FromMilliseconds(speed_fraction * interval.TotalMilliseconds)
                    t0 = t0.Subtract(ds)
                    dt = DateTime.Now.Subtract(t0)
                    PlayBackSpeed_ = newPlaybackSpeed
                    MaxSleep = CInt(Math.Round(2 * interval.TotalMilliseconds / Nframes))
                End If
                ' Converts the frame's recorded offset into playback time at the current speed.
                ' Example: 300 ms into the recording at speed 200 gives 150 ms.
                index = TimeSpan.FromMilliseconds(100.0 * index.TotalMilliseconds / PlayBackSpeed_)

                ' Time left until this frame is due. A negative value means playback is already
                ' past it, so the frame is dropped and the next one is tried. Example: due at 150
                ' ms with 160 ms elapsed gives -10, so it is skipped.
                Dim sleep_ As TimeSpan = index.Subtract(dt)
                sleepTime = CInt(Math.Round(sleep_.TotalMilliseconds))
                If sleepTime >= 0 Then
                    Exit While
                End If
                loopthis += 1
            End While
            If sleepTime > MaxSleep Then
                sleepTime = MaxSleep
            End If
            Threading.Thread.Sleep(sleepTime)

            ' The reference-subtraction checkbox is copied onto each frame just before it is
            ' published, so toggling it applies from the next frame.
            thisFrame_.SubtractBackground = SubtractReferenceCheckBox.Checked
            Me.mVideoSource.CurrentRawVideoFrame = thisFrame_

            ' NoAveraging pins this frame for Cycle and starts an SNR pass plus a display update.
            ' Averaging clears the pinned frame so Cycle follows the averaged read frame. Any other
            ' averaging method only sets the raw frame.
            Select Case mVideoSource.AveragingMethod
                Case Global.AveragingMethods.NoAveraging
                    mThisFrame = thisFrame_
                    Me.mVideoSource.TriggerSNRCycle()
                    TriggerTheUpdate()
                Case Global.AveragingMethods.Averaging
                    mThisFrame = Nothing
                    Me.mVideoSource.TriggerTheAveragingCycle()
                Case Else
            End Select

            ' Exposure and gain controls are refreshed only while their tab is showing, because
            ' each recorded frame may carry different camera settings.
            If TabControl1.SelectedTab Is CameraExposureTabPage Then
                RefreshControl(Global.CameraProperty.Shutter)
                RefreshControl(Global.CameraProperty.Gain)
                RefreshControl(Global.CameraProperty.DarkLevel)
            End If
            ' The published frame becomes the starting point of the next search and the UI's
            ' selected frame.
            thisFrameNumber_ = loopthis
            SelectedFrame = thisFrameNumber_
        Loop

        ' Reached only when the last frame is passed without continuous play. A thread abort from
        ' CloseCamera does not get here.
        DonePlaying()
        PlaybackActive = False
        If LogErrors And LogThreadInfo Then
            LogEventToErrorLog("ThreadIsExiting", Me, "PlaybackForward")
        End If
    End Sub

    ''' <summary>
    ''' Mirror of PlaybackForward that walks frame numbers downward. The same preconditions apply:
    ''' there is at least one frame, and SelectedFrame is a key.
    ''' </summary>
    Private Sub PlaybackReverse()
        If LogErrors And LogThreadInfo Then
            LogEventToErrorLog("ThreadIsStarting", Me, "PlaybackReverse")
        End If
        PlaybackActive = True
        Dim PlayBackSpeed_ As Integer = PlaybackSpeed
        ' Here "start" is the highest frame number and "end" the lowest, so the timeline origin is
        ' the last recorded frame.
        Dim StartFrame_ As Integer = CInt(mVideoSource.RawFrame.GetKey(mVideoSource.RawFrame.Count - 1))
        Dim EndFrame_ As Integer = CInt(mVideoSource.RawFrame.GetKey(0))

        Dim thisFrameNumber_ As Integer = SelectedFrame
        Dim thisFrame_ As VideoFrame = CType(mVideoSource.RawFrame.Item(thisFrameNumber_), VideoFrame)
        Dim startFrame As VideoFrame = CType(mVideoSource.RawFrame.Item(StartFrame_), VideoFrame)
        Dim endFrame As VideoFrame = CType(mVideoSource.RawFrame.Item(EndFrame_), VideoFrame)
        Dim StartFrameTimeStamp As DateTime = startFrame.TimeStamp
        ' Subtracted in this order so that the span is positive even though playback runs toward
        ' earlier timestamps.
        Dim total As TimeSpan = StartFrameTimeStamp.Subtract(endFrame.TimeStamp)
        ' Negative for any frame before the starting one. For example, with the start at 900 ms
        ' and the selected frame at 600 ms, it is -300 ms.
        Dim index As TimeSpan = thisFrame_.TimeStamp.Subtract(StartFrameTimeStamp)
        Dim Nframes As Integer = (StartFrame_ - EndFrame_ + 1)
        Dim interval As TimeSpan = TimeSpan.FromMilliseconds(((Nframes + 1) * total.TotalMilliseconds) / Nframes)
        interval = TimeSpan.FromMilliseconds(100 * interval.TotalMilliseconds / PlayBackSpeed_)
        ' Adding the negative offset backdates t0, so elapsed time dt starts at the selected
        ' frame's distance back from the starting frame and grows as playback moves back.
        Dim t0 As DateTime = DateTime.Now.Add(index)
        Dim MaxSleep As Integer = CInt(Math.Round(2 * interval.TotalMilliseconds / Nframes))
        Dim loopthis As Integer
        Dim sleepTime As Integer

        Do
            loopthis = thisFrameNumber_ - 1
            While True             'iterate through all frames in the dictionary
                ' Below the lowest frame number, continuous play wraps back to the highest one.
                ' Otherwise the thread ends.
                If loopthis < EndFrame_ Then
                    If ContinuousPlayCheckBox.Checked Then
                        t0 = t0.Add(interval)
                        loopthis = StartFrame_
                    Else
                        Exit Do 'out of loop and end thread
                    End If
                End If
                If mVideoSource.RawFrame.ContainsKey(loopthis) Then
                    thisFrame_ = CType(mVideoSource.RawFrame.Item(loopthis), VideoFrame)
                Else
                    loopthis -= 1
                    Continue While
                End If
                index = thisFrame_.TimeStamp.Subtract(StartFrameTimeStamp)
                Dim dt As TimeSpan = DateTime.Now.Subtract(t0)
                Dim newPlaybackSpeed As Integer = PlaybackSpeed
                If newPlaybackSpeed <> PlayBackSpeed_ Then
                    Dim t_fraction As Double = dt.TotalMilliseconds / interval.TotalMilliseconds
                    Dim speed_fraction = CDbl(PlayBackSpeed_) / CDbl(newPlaybackSpeed)
                    Dim ds_fraction As Double = speed_fraction - 1.0
                    Dim ds As TimeSpan = TimeSpan.FromMilliseconds(ds_fraction * dt.TotalMilliseconds)
                    interval = TimeSpan.FromMilliseconds(speed_fraction * interval.TotalMilliseconds)
                    t0 = t0.Subtract(ds)
                    dt = DateTime.Now.Subtract(t0)
                    PlayBackSpeed_ = newPlaybackSpeed
                    MaxSleep = CInt(Math.Round(2 * interval.TotalMilliseconds / Nframes))
                End If
                ' The scaled offset stays negative, and its magnitude shrinks at higher speeds.
                index = TimeSpan.FromMilliseconds(100.0 * index.TotalMilliseconds / PlayBackSpeed_)
                ' The sign is flipped, so the sleep is the scaled distance back in time minus the
                ' elapsed dt. Example: at speed 100, -300 ms plus 250 ms elapsed gives 50 ms to
                ' wait. A negative result means the frame is late and is skipped.
                Dim sleep_ As TimeSpan = index.Add(dt)
                sleepTime = CInt(-Math.Round(sleep_.TotalMilliseconds))
                If sleepTime >= 0 Then
                    Exit While
                End If
                loopthis -= 1
            End While
            If sleepTime > MaxSleep Then
                sleepTime = MaxSleep
            End If
            Threading.Thread.Sleep(sleepTime)

            thisFrame_.SubtractBackground = SubtractReferenceCheckBox.Checked
            ' From here on, publishing works as in forward play: the pinned frame or the averaging
            ' cycle, the exposure refresh, then the selected frame.
            mVideoSource.CurrentRawVideoFrame = thisFrame_

            Select Case mVideoSource.AveragingMethod
                Case Global.AveragingMethods.NoAveraging
                    mThisFrame = thisFrame_
                    mVideoSource.TriggerSNRCycle()
                    TriggerTheUpdate()
                Case Global.AveragingMethods.Averaging
                    mThisFrame = Nothing
                    Me.mVideoSource.TriggerTheAveragingCycle()
                Case Else
            End Select
            If TabControl1.SelectedTab Is CameraExposureTabPage Then
                RefreshControl(Global.CameraProperty.Shutter)
                RefreshControl(Global.CameraProperty.Gain)
                RefreshControl(Global.CameraProperty.DarkLevel)
            End If
            thisFrameNumber_ = loopthis
            SelectedFrame = thisFrameNumber_
        Loop
        'playback stuff here, cleanup at end 
        DonePlaying()
        PlaybackActive = False
        If LogErrors And LogThreadInfo Then
            LogEventToErrorLog("ThreadIsExiting", Me, "PlaybackReverse")
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Writes the whole video source to a file the user picks. A short text header comes first, and
    ''' the binary-serialized object starts at byte 1024.
    ''' </summary>
    Private Sub FileSaveVideo()
        'this function streams the image data through a BinaryFormatter.
        'that is why the object properties are not expliclty set/read.
        Dim restoreTrigger_ As Boolean = False
        Dim IsSingleFramePanel As Boolean = False
        ' Only the single-camera panel has a trigger to restore. Its RestoreTrigger value is
        ' applied to the external-trigger box once the user confirms, and the box is cleared again
        ' after writing.
        If TypeOf Me Is CameraControlPanel Then
            IsSingleFramePanel = True
            Try
                restoreTrigger_ = CType(Me, CameraControlPanel).RestoreTrigger
            Catch ICE As InvalidCastException
                If LogErrors And LogExceptions Then
                    LogExceptionToErrorLog(ICE, Me, "FileSaveVideo 0")
                End If
            End Try
        End If
        ' Static keeps one dialog per panel instance, so a later save opens with that dialog's
        ' remaining state.
        Static mSaveFileDialog As SaveFileDialog
        Try
            If mSaveFileDialog Is Nothing Then
                mSaveFileDialog = New SaveFileDialog
            End If
            ' The directory is reloaded from the stored video path on every call, and it is stored
            ' again below once a file is chosen.
            mSaveFileDialog.InitialDirectory = Common.GetVideoFilesPath(Me)
            mSaveFileDialog.Filter = "BeamStar Raw Video (*.oor)|*.oor|All files (*.*)|*.*"
            mSaveFileDialog.FilterIndex = 1
            If mSaveFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                If IsSingleFramePanel Then
                    ExternalTriggerCheckBox.Checked = restoreTrigger_
                End If
                Dim strPath As String
                Dim FileName As String
                If Util.GetPathAndFileName(mSaveFileDialog.FileName, strPath, FileName) Then
                    Common.SetVideoFilesPathSettingsToReg(strPath)
                End If
                ' The extension is appended only when the first filter is selected. With "All
                ' files" the name is kept as typed.
                If Not mSaveFileDialog.FileName.ToLower.EndsWith(".oor") Then
                    Select Case mSaveFileDialog.FilterIndex
                        Case 1
                            mSaveFileDialog.FileName &= ".oor"
                    End Select
                End If
                Dim str As Stream = mSaveFileDialog.OpenFile()
                If Not str Is Nothing Then
                    Dim sw As New StreamWriter(str)
                    Try
                        ' Three text lines identify the file type and the format version, padded to
                        ' four digits, such as "Version 0003". They must stay within the first 1024
                        ' bytes, or the serialized data would overwrite them.
                        sw.WriteLine("CALVATRA")
                        sw.WriteLine("Raw Video")
                        sw.WriteLine("Version " & mVideoSource.OORFileVerionNum.ToString("d4"))
                        ' The writer is flushed before the stream is repositioned, so the header bytes
                        ' reach the stream ahead of the seek.
                        sw.Flush()
                        ' The serialized object always starts at a fixed offset, whatever the header
                        ' length, so a reader can seek straight to it.
                        str.Position = 1024
                        Dim bf As New BinaryFormatter
                        bf.Serialize(str, mVideoSource)
                    Finally
                        ' Closing the writer also closes the underlying file stream, after the
                        ' BinaryFormatter has written to it.
                        sw.Close()
                    End Try
                End If
                If IsSingleFramePanel Then
                    ExternalTriggerCheckBox.Checked = False
                End If

            End If
        Catch IE As IOException
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(IE, Me, "FileSaveVideo 0")
            End If
            ' File errors are shown to the user. Other failures are logged and shown as well.
            MessageBox.Show(MdiParent, IE.Message, "File Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch E As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(E, Me, "FileSaveVideo 1")
            End If
            MessageBox.Show(MdiParent, E.Message, "File Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the first entry whose value equals the given display. Nothing happens when the
    ''' display is not registered.
    ''' </summary>
    Friend Sub RemoveControlObject(ByVal d As Display)
        Dim i As Integer
        i = mSControlObject.IndexOfValue(d)
        If i > -1 Then
            mSControlObject.RemoveAt(i)
        End If
    End Sub

#Region "DefaultCursor"
    Friend Sub OnDefaultCursorMoved(ByVal x As Double, ByVal y As Double, ByVal source As TwoDPicture)
        'when child pictures have a mouse down x y is sent to here
        'the default handler places the value of the event(z) is in a variable so
        'it can be retreieved later by child pictures.
        'then the event is propogated to the child pictures.
        Dim tempCursor As XYCursor = CType(mCursor.Item("0"), XYCursor)
        ' The cursor is edited through a local and written back under key "0". The stored value is
        ' updated whether XYCursor is a class or a structure.
        tempCursor.X = x
        tempCursor.Y = y
        mCursor.Item("0") = tempCursor
        RaiseEvent DefaultCursorMoved(x, y, source)
    End Sub

    Private Sub RaiseEventDefaultCursorMoved(ByVal x As Double, ByVal y As Double, ByVal source As Object)
        'all child pics call the next line at start of update
        'if a child changes a value of linkableobject, it updates the linked objects which call this
        'so here we have to make sure that the children do not call others in a cycle
        'by setting a flag, then resett it on the way back in cascade
        RaiseEvent DefaultCursorMoved(x, y, source)
    End Sub
#End Region

    ''' <summary>
    ''' Thread body that pushes one frame at a time to every registered display and to the
    ''' automation object. Each pass holds a reader lock on the frame, so all displays see the same
    ''' image.
    ''' </summary>
    Protected Sub Cycle()
        Dim currentFrame As VideoFrame
        Dim c As Object   'execute this thread until flagged to end
        If LogErrors And LogThreadInfo Then
            LogEventToErrorLog("ThreadIsStarting", Me, "Cycle")
        End If
        Dim d As Display
        ' The loop ends when mContinueThread is cleared or the video source is gone. The flag is
        ' also checked after each display, so a close request does not wait for the remaining
        ' windows.
        Do While mContinueThread And Not IsNothing(mVideoSource) 'added 12/29/2006
            Try
                If mThisFrame Is Nothing Then
                    currentFrame = mVideoSource.CurrentReadFrame 'always "current" read, never write (overlapping issue)
                Else
                    currentFrame = mThisFrame
                End If
                If Not currentFrame Is Nothing Then
                    ' A pass with no frame still reaches the wait below, so the thread sleeps
                    ' until the next signal instead of spinning.
                    mFramesInCycle += 1
                    'this will avoid any of the child pics being frozen while others updating, ie they all update with the same image
                    currentFrame.Lock.AcquireReaderLock(1000)
                    Try
                        For Each c In mSControlObject
                            Try
                                d = CType(c.value, Display)
                                ' Frozen displays and displays that run their own update thread
                                ' are skipped here. Update draws on the display's controls, so it
                                ' runs on the display's own thread while this one keeps the frame
                                ' locked; the wait ends when CloseCamera stops this thread.
                                If Not (d.Freeze Or d.IndependentThread) Then
                                    Dim r As IAsyncResult = d.BeginInvoke(New Action(Of VideoFrame)(AddressOf d.Update), currentFrame)
                                    Do Until Not mContinueThread OrElse r.AsyncWaitHandle.WaitOne(100, False) : Loop
                                    If r.IsCompleted Then d.EndInvoke(r)
                                End If
                            Catch E As Exception
                                If LogErrors And LogExceptions Then
                                    LogExceptionToErrorLog(E, Me, "Cycle 0")
                                End If
                            End Try
                            ' Checked between displays so that CloseCamera's Join does not have to
                            ' wait for a full pass.
                            If Not mContinueThread Then
                                currentFrame.Lock.ReleaseReaderLock()
                                Exit Do
                            End If
                            Threading.Thread.Sleep(0)   'use a sleep after each to better synchronize multiple display updates
                        Next
                        'send the frame to the object
                        Try
                            ' The automation object gets the frame only when IsLocked reports 0.
                            If mAutomationObject.IsLocked() = 0 Then
                                mAutomationObject.UpdateFrame(currentFrame)
                            End If
                        Catch E As Exception
                            If LogErrors And LogExceptions Then
                                LogExceptionToErrorLog(E, Me, "Cycle 1")
                            End If
                        End Try

                    Catch E As Exception
                        If LogErrors And LogExceptions Then
                            LogExceptionToErrorLog(E, Me, "Cycle 2")
                        End If
                    End Try

                    currentFrame.Lock.ReleaseReaderLock()
                End If
            Catch E As Exception
                If LogErrors And LogExceptions Then
                    LogExceptionToErrorLog(E, Me, "Cycle 3")
                End If
            End Try

            'this line causes the thread to wait until it is resumed by a new frame
            'unless the thread is to continue to process the same image
            If mThisFrame Is Nothing Or currentFrame Is mThisFrame Then mPaused.WaitOne()
        Loop

        If LogErrors And LogThreadInfo Then
            LogEventToErrorLog("ThreadIsExiting", Me, "Cycle")
        End If
    End Sub

#Region "Misc"
    ''' <summary>
    ''' Finds the lowest unused numbered title, starting at 1, shows a new 2D picture under it and
    ''' registers it. When a frame is supplied, the picture is drawn from it under a reader lock
    ''' before Cycle can reach it.
    ''' </summary>
    Protected Function Add2DDisplay(ByVal frame As CALVATRA.Video.VideoFrame) As TwoDPicture
        Dim stri As String = "2D Display"
        Dim i As Integer = 0
        Dim str As String
        ' The loop always runs at least once, so i is 1 or more. With "2D Display 1" taken, the
        ' result is "2D Display 2".
        Do
            i += 1
            str = stri & " " & i.ToString()
        Loop While mSControlObject.ContainsKey(str)

        Dim ccp As New TwoDPicture(Me)
        ccp.MdiParent = MdiParent
        If i = 0 Then
            ccp.Name = stri.Replace(" ", "_")
            ccp.Text = stri   'add 12/29/2006
        Else
            ' The form Name uses underscores, while the registry key and caption keep the spaces.
            ccp.Name = str.Replace(" ", "_")
            ccp.Text = str
        End If
        ccp.Show()
        If Not frame Is Nothing Then  'when opening a saved file
            frame.Lock.AcquireReaderLock(1000)
            ccp.Update(frame)
            frame.Lock.ReleaseReaderLock()
            ' The new picture is told the current default cursor position, so it shows the same
            ' cursor as the existing pictures.
            RaiseEvent DefaultCursorMoved(mDefaultCursor.X, mDefaultCursor.Y, Me)
        End If
        ' The picture is registered only after its first draw, so Cycle never updates it before
        ' that.
        mSControlObject.Add(str, ccp)
        ccp.ApplyMasterSettings(True)
        Return ccp
    End Function

    ''' <summary>
    ''' Same naming and registration scheme as Add2DDisplay, applied to a profile graph. No cursor
    ''' event is raised.
    ''' </summary>
    Protected Function AddCWAXGraph(Optional ByVal frame As CALVATRA.Video.VideoFrame = Nothing) As CWAXProfileGraph
        Dim stri As String = "Profile Graph"
        Dim i As Integer = 0
        Dim str As String
        Do
            i += 1
            str = stri & " " & i.ToString()
        Loop While mSControlObject.ContainsKey(str)

        Dim ccpg As New CWAXProfileGraph(Me)
        ccpg.MdiParent = MdiParent
        If i = 0 Then
            ccpg.Name = stri.Replace(" ", "_")
            ccpg.Text = stri   'add 12/29/2006
        Else
            ccpg.Name = str.Replace(" ", "_")
            ccpg.Text = str
        End If
        ccpg.Show()
        If Not frame Is Nothing Then  'added as when opening a file 12/29/2006
            frame.Lock.AcquireReaderLock(1000)
            ccpg.Update(frame)
            frame.Lock.ReleaseReaderLock()
        End If
        mSControlObject.Add(str, ccpg)
        ccpg.ApplyMasterSettings(True)
        Return ccpg
    End Function

    ''' <summary>
    ''' Same numbered-title scheme. Unlike most of the other windows, no master settings are applied
    ''' after registration.
    ''' </summary>
    Protected Function AddCWAX3DGraph(Optional ByVal frame As CALVATRA.Video.VideoFrame = Nothing) As CWAX3DGraph
        Dim stri As String = "3D Display"
        Dim i As Integer = 0
        Dim str As String
        Do
            i += 1
            str = stri & " " & i.ToString()
        Loop While mSControlObject.ContainsKey(str)

        Dim ccpg As New CWAX3DGraph(Me)
        ccpg.MdiParent = MdiParent
        If i = 0 Then
            ccpg.Name = stri.Replace(" ", "_")
            ccpg.Text = stri   'add 12/29/2006
        Else
            ccpg.Name = str.Replace(" ", "_")
            ccpg.Text = str
        End If
        ccpg.Show()
        If Not frame Is Nothing Then
            frame.Lock.AcquireReaderLock(1000)
            ccpg.Update(frame)
            frame.Lock.ReleaseReaderLock()
        End If
        mSControlObject.Add(str, ccpg)
        Return ccpg
    End Function

    ''' <summary>
    ''' Same scheme for a numerical results table. Master settings are applied with True, as for the
    ''' 2D and profile windows.
    ''' </summary>
    Protected Function AddResultsTable(Optional ByVal frame As CALVATRA.Video.VideoFrame = Nothing) As ResultsTable
        Dim stri As String = "Numerical Values"
        Dim i As Integer = 0
        Dim str As String
        Do
            i += 1
            str = stri & " " & i.ToString()
        Loop While mSControlObject.ContainsKey(str)

        Dim ccrt As New ResultsTable(Me)
        ccrt.MdiParent = MdiParent
        If i = 0 Then
            ccrt.Name = stri.Replace(" ", "_")
            ccrt.Text = stri   'add 12/29/2006
        Else
            ccrt.Name = str.Replace(" ", "_")
            ccrt.Text = str
        End If
        ccrt.Show()
        If Not frame Is Nothing Then  'added as when opening a file 12/29/2006
            frame.Lock.AcquireReaderLock(1000)
            ccrt.Update(frame)
            frame.Lock.ReleaseReaderLock()
        End If
        mSControlObject.Add(str, ccrt)
        ccrt.ApplyMasterSettings(True)
        Return ccrt
    End Function

    ''' <summary>
    ''' Same scheme for a Gaussian fit window. Here the master settings are applied with False.
    ''' </summary>
    Protected Function AddCWAXGaussianFit(Optional ByVal frame As CALVATRA.Video.VideoFrame = Nothing) As CWAXGaussianFit
        Dim stri As String = "1D Gaussian Fit"
        Dim i As Integer = 0
        Dim str As String
        Do
            i += 1
            str = stri & " " & i.ToString()
        Loop While mSControlObject.ContainsKey(str)

        Dim ccgf As New CWAXGaussianFit(Me)
        ccgf.MdiParent = MdiParent
        If i = 0 Then
            ccgf.Name = stri.Replace(" ", "_")
            ccgf.Text = stri   'add 12/29/2006
        Else
            ccgf.Name = str.Replace(" ", "_")
            ccgf.Text = str
        End If
        ccgf.Show()
        If Not frame Is Nothing Then  'when opening a saved file
            frame.Lock.AcquireReaderLock(1000)
            ccgf.Update(frame)
            frame.Lock.ReleaseReaderLock()
        End If
        mSControlObject.Add(str, ccgf)
        ccgf.ApplyMasterSettings(False)
        Return ccgf
    End Function

    ''' <summary>
    ''' Same scheme for a top-hat fit window, also applying the master settings with False.
    ''' </summary>
    Protected Function AddCWAXTopHatFit(Optional ByVal frame As CALVATRA.Video.VideoFrame = Nothing) As CWAXTopHatFit
        Dim stri As String = "1D Top Hat Fit"
        Dim i As Integer = 0
        Dim str As String
        Do
            i += 1
            str = stri & " " & i.ToString()
        Loop While mSControlObject.ContainsKey(str)

        Dim ccth As New CWAXTopHatFit(Me)
        ccth.MdiParent = MdiParent
        If i = 0 Then
            ccth.Name = stri.Replace(" ", "_")
            ccth.Text = stri   'add 12/29/2006
        Else
            ccth.Name = str.Replace(" ", "_")
            ccth.Text = str
        End If
        ccth.Show()
        If Not frame Is Nothing Then  'when opening a saved file
            frame.Lock.AcquireReaderLock(1000)
            ccth.Update(frame)
            frame.Lock.ReleaseReaderLock()
        End If
        mSControlObject.Add(str, ccth)
        ccth.ApplyMasterSettings(False)
        Return ccth
    End Function

    ''' <summary>
    ''' Only one window of this kind exists, under the fixed key "MSquare". If it is already
    ''' registered, nothing is created and the function returns Nothing.
    ''' </summary>
    Protected Function AddMSquare(ByVal frame As CALVATRA.Video.VideoFrame) As MSquare
        Dim str As String = "MSquare"
        If Not mSControlObject.ContainsKey(str) Then
            Dim msq As New MSquare(Me)
            msq.MdiParent = MdiParent
            msq.Name = str.Replace(" ", "_")
            msq.Text = str   'add 12/29/2006
            msq.Show()
            If Not frame Is Nothing Then  'added for when opening a saved image, when frame is legit
                frame.Lock.AcquireReaderLock(1000)
                msq.Update(frame)
                frame.Lock.ReleaseReaderLock()
            End If
            mSControlObject.Add(str, msq)
            Return msq
        End If

    End Function

    ''' <summary>
    ''' Single-instance like AddMSquare, under the key "Double Peak". It returns Nothing when one is
    ''' already open.
    ''' </summary>
    Protected Function AddDoublepeak(Optional ByVal frame As CALVATRA.Video.VideoFrame = Nothing) As DoublePeak
        Dim str As String = "Double Peak"
        If Not mSControlObject.ContainsKey(str) Then
            Dim dp As New DoublePeak(Me)
            dp.MdiParent = MdiParent
            dp.Name = str.Replace(" ", "_")
            dp.Text = str
            dp.Show()
            If Not frame Is Nothing Then  'added for when opening a saved image, when frame is legit
                frame.Lock.AcquireReaderLock(1000)
                dp.Update(frame)
                frame.Lock.ReleaseReaderLock()
            End If
            mSControlObject.Add(str, dp)
            Return dp
        End If
    End Function

    ''' <summary>
    ''' Does nothing in this class. A derived panel may override it to open the window.
    ''' </summary>
    Friend Overridable Sub LaunchDoublepeak()
    End Sub

    ''' <summary>
    ''' Same numbered-title scheme for a beam-wander window, with no master settings applied.
    ''' </summary>
    Protected Function AddBeamWander(Optional ByVal frame As CALVATRA.Video.VideoFrame = Nothing) As BeamWander
        Dim stri As String = "Beam Wander"
        Dim i As Integer = 0
        Dim str As String
        Do
            i += 1
            str = stri & " " & i.ToString()
        Loop While mSControlObject.ContainsKey(str)
        Dim bw As New BeamWander(Me)
        bw.MdiParent = MdiParent
        If i = 0 Then
            bw.Name = stri.Replace(" ", "_")
            bw.Text = stri   'add 12/29/2006
        Else
            bw.Name = str.Replace(" ", "_")
            bw.Text = str
        End If
        bw.Show()
        If Not frame Is Nothing Then  'when opened from a saved file
            frame.Lock.AcquireReaderLock(1000)
            bw.Update(frame)
            frame.Lock.ReleaseReaderLock()
        End If
        mSControlObject.Add(str, bw)
        Return bw
    End Function

    Friend Overridable Sub LaunchBeamWander()
    End Sub

#End Region

    Public Sub SetMsquareTabPages()
        ' Assumes MdiParent is a Form1, or the cast throws before any tab page is changed.
        CType(Me.MdiParent, Form1).MasterAlignment = AlignmentType.BeamAxis
        Dim tp As TabPage
        Dim rtp As ResultsTableTabPage
        Dim bmtp As BeamMapTabPage
        For Each tp In TabControl1.TabPages
            ' The exact type is compared, so a page of a derived type is left unchanged.
            If tp.GetType.Equals(GetType(ResultsTableTabPage)) Then
                rtp = CType(tp, ResultsTableTabPage)
                rtp.FourSigmaCheckBox.Checked = True
                rtp.RotationCheckBox.Checked = True
            ElseIf tp.GetType.Equals(GetType(BeamMapTabPage)) Then
                bmtp = CType(tp, BeamMapTabPage)
                bmtp.MajorMinorCheckBox.Checked = True
                bmtp.EllipseCheckBox.Checked = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' The shutdown order matters. Frame collections are dropped first; the Cycle thread is stopped
    ''' and joined; playback is aborted; each display is flagged and closed; and only then is
    ''' CameraClosing raised.
    ''' </summary>
    Protected Overridable Sub CloseCamera()
        Dim c As Object
        If Not IsNothing(mVideoSource) Then
            mVideoSource.DeleteVideoFrameCollections()
        End If
        'first stop all cameraframegrabbing thread
        mContinueThread = False
        TriggerTheUpdate()
        If Not IsNothing(mThread) AndAlso mThread.IsAlive Then
            ' Waits at most five seconds. After that the method goes on even if Cycle is still
            ' running.
            mThread.Join(5000) 'synce when it is done.
        End If
        Try
            If Not IsNothing(mPlaybackThread) AndAlso mPlaybackThread.IsAlive Then
                If LogErrors And LogThreadInfo Then
                    LogEventToErrorLog("Next line aborts thread ""mAveragingThread""", Me, "CloseCamera")
                End If
                ' Playback has no stop flag of its own, so it is aborted. Its DonePlaying and
                ' PlaybackActive cleanup does not run on this path.
                mPlaybackThread.Abort()
                If LogErrors And LogThreadInfo Then
                    LogEventToErrorLog("Previous line aborted thread ""mAveragingThread""", Me, "CloseCamera")
                End If
            End If
        Catch E As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(E, Me, "CloseCamera 0")
            End If
        End Try
        Dim d As Display
        For Each c In mSControlObject
            Try
                d = CType(c.Value, Display)
                ' The flag is set before Close, so each display can tell a camera shutdown apart
                ' from the user closing one window.
                d.CameraIsClosing = True
                d.Close()
            Catch E As InvalidCastException
                If LogErrors And LogExceptions Then
                    LogExceptionToErrorLog(E, Me, "CloseCamera 0")
                End If
            Catch E As Exception
                If LogErrors And LogExceptions Then
                    LogExceptionToErrorLog(E, Me, "CloseCamera 1")
                End If
                ' Unexpected close errors are shown in a message box only when ShowDialogOnError
                ' is set. Cast failures are only logged.
                If ShowDialogOnError Then
                    MessageBox.Show(E.Message)
                End If
            End Try
        Next
        'need to close the form after the cycle has stopped
        RaiseEvent CameraClosing(Me)
    End Sub

End Class
