Option Explicit On 

Imports System.Windows.Forms
Imports System.Resources
Imports System.Threading
Imports calvatra.video
Imports calvatra.automation
Partial Friend Class ControlPanel
    Inherits System.Windows.Forms.Form
    'This module contains the routines to control the video.

    Protected Overridable Sub InitializeVideoTabPage()
        'This procedure is to setup the video tab page for my needs
        mCurrentFrameIntegerTextBox.Location = CurrentFrameLabel.Location
        ' The text box is laid over CurrentFrameLabel, nudged up 3 pixels to line up with the
        ' label text, and kept hidden. CurrentFrameLabel_Click swaps it in so a frame number can
        ' be typed, and its ValueChanged handler swaps the label back.
        mCurrentFrameIntegerTextBox.Top -= 3
        mCurrentFrameIntegerTextBox.Width = 60
        PlaybackGroupBox.Controls.Add(mCurrentFrameIntegerTextBox)
        mCurrentFrameIntegerTextBox.Hide()

        ' The speed label gets the same overlay. PlaybackSpeedLabel_Click shows this box, and
        ' mPlaybackSpeedIntegerTextBox_ValueChanged hides it again after an entry.
        mPlaybackSpeedIntegerTextBox.Location = PlaybackSpeedLabel.Location
        mPlaybackSpeedIntegerTextBox.Top -= 3
        mPlaybackSpeedIntegerTextBox.Width = 29
        mPlaybackSpeedIntegerTextBox.TextAlign = HorizontalAlignment.Center
        PlaybackGroupBox.Controls.Add(mPlaybackSpeedIntegerTextBox)
        mPlaybackSpeedIntegerTextBox.Hide()
        ' The speed box accepts 1 to 1000, and its starting value of 100 lies inside that range.
        mPlaybackSpeedIntegerTextBox.MaxValue = 1000
        mPlaybackSpeedIntegerTextBox.Value = 100
        mPlaybackSpeedIntegerTextBox.MinValue = 1


        ' Every playback control starts disabled. DonePlaying and the continuous-play handler are
        ' where this code turns the play and step buttons back on.
        SeekTrackBar.Enabled = False
        PlayButton.Enabled = False
        NextButton.Enabled = False
        PlaybackStopButton.Enabled = False
        PreviousButton.Enabled = False
        ReverseButton.Enabled = False
        ContinuousPlayCheckBox.Enabled = False
        PlaybackSpeedCaptionLabel.Enabled = False
        PlaybackSpeedLabel.Enabled = False
        PercentLabel.Enabled = False

        CacheResultsCheckBox.Checked = True
        CacheResultsCheckBox.Enabled = False
        DefaultButton.Enabled = False
        SaveButton.Enabled = False


        Dim vBufferSize As Integer = mVideoSource.VideoFrameBufferSize
        BufferSizeIntegerTextBox.Value = vBufferSize
        SeekTrackBar.SuspendLayout()
        ' The trackbar counts positions relative to the newest frame: 0 is the newest and negative
        ' values step back into the buffer. With a buffer of 50 frames the range is -49 to 0,
        ' which gives fifty positions, one per buffered frame.
        SeekTrackBar.Minimum = 0 - vBufferSize + 1
        SeekTrackBar.Maximum = 0
        ' Start on the newest frame, position 0.
        SeekTrackBar.Value = SeekTrackBar.Maximum
        SeekTrackBar.ResumeLayout()

        UpdateEachFrameOccupies()


        ' The memory monitor gets its own low-priority background thread, so it does not keep the
        ' process alive. Its loop ends when mContinueThread goes False or after ten failures in a
        ' row.
        Dim vThread As New Thread(AddressOf TotalMemoryUsage)
        vThread.Name = "calvatraTotalMemoryUsage"
        vThread.IsBackground = True
        vThread.Priority = ThreadPriority.BelowNormal
        If (LogErrors And LogThreadInfo) Then _
            LogEventToErrorLog("Next line starts thread ""calvatraTotalMemoryUsage""", Me, "InitializeVideoTabPage")
        vThread.Start()
        If (LogErrors And LogThreadInfo) Then _
            LogEventToErrorLog("Previous line started thread ""calvatraTotalMemoryUsage""", Me, "InitializeVideoTabPage")
        UpdatePlayTime()
    End Sub
    Protected Property SelectedFrame() As Integer
        Get
            ' The absolute frame number is the last frame index plus the trackbar offset, which is
            ' zero or negative. For example, last frame 1000 and trackbar -3 give frame 997.
            Return mLastFrameIndex + SeekTrackBar.Value
        End Get
        Set(ByVal Value As Integer)
            ' The setter turns an absolute frame into an offset and clamps it to the trackbar
            ' range, so an out-of-range frame lands on the nearest end. With last frame 1000 and
            ' Minimum -49, frame 900 gives -100, which is clamped to -49.
            Dim vLastFrameDelta As Integer = Value - mLastFrameIndex
            If vLastFrameDelta < SeekTrackBar.Minimum Then vLastFrameDelta = SeekTrackBar.Minimum
            If vLastFrameDelta > SeekTrackBar.Maximum Then vLastFrameDelta = SeekTrackBar.Maximum
            SeekTrackBar.Value = vLastFrameDelta
            CurrentFrameLabel.Text = Value.ToString
        End Set
    End Property
    Protected Property LastFrameIndex() As Integer
        Get
            Return mLastFrameIndex
        End Get
        Set(ByVal Value As Integer)
            mLastFrameIndex = Value
            LastFrameLabel.Text = Value.ToString
            ' The oldest buffered frame is taken from position 0 of RawFrame. Its serial number
            ' becomes the first-frame label and sets the lower trackbar bound.
            Dim vFirstFrame As Integer = CType(CType(mVideoSource.RawFrame.GetByIndex(0), Video.SingleVideoFrame).SerialNumber, Integer)
            FirstFrameLabel.Text = vFirstFrame.ToString()
            ' Minimum is first minus last, so the range matches the frames actually held. First
            ' 951 and last 1000 give -49, and Maximum stays 0.
            SeekTrackBar.Minimum = vFirstFrame - Value
            ' While the trackbar is disabled, as during playback or before the first DonePlaying,
            ' and sits on the newest position, the current-frame label follows each new last
            ' frame.
            If SeekTrackBar.Enabled = False And SeekTrackBar.Value = 0 Then
                CurrentFrameLabel.Text = LastFrameLabel.Text
            End If
        End Set
    End Property
    Private Property PlaybackSpeed() As Integer
        Get
            Return mPlaybackSpeed
        End Get
        Set(ByVal Value As Integer)
            ' The field, the hidden edit box and the visible label are updated together so all
            ' three show the same speed.
            mPlaybackSpeed = Value
            mPlaybackSpeedIntegerTextBox.Value = value
            PlaybackSpeedLabel.Text = Value.ToString
        End Set
    End Property
    Protected Overridable Sub DonePlaying()
        'The idea of this procedure is to set mutually dependent things that are used in various spots
        'So we can set only one variable and change all dependent things. By setting PlaybackActive = False
        'in the PlaybackActive property everything is set accordingly, except for the activation of the
        'start playback button, since that routine (see below), was not intended to have to realize this.
        If ContinuousPlayCheckBox.Checked Then
            PlayButton.Enabled = True
            ReverseButton.Enabled = True
            NextButton.Enabled = True
            PreviousButton.Enabled = True
        Else
            ' Without continuous play, a button pointing past an end is disabled: at position 0
            ' Play and Next go off, and at Minimum Reverse and Previous go off. When the buffer
            ' holds one frame, Minimum and Maximum are both 0, so only the first branch runs.
            If SeekTrackBar.Value = SeekTrackBar.Maximum Then
                PlayButton.Enabled = False
                NextButton.Enabled = False
            ElseIf SeekTrackBar.Value = SeekTrackBar.Minimum Then
                ReverseButton.Enabled = False
                PreviousButton.Enabled = False
            End If
            ' These two checks run independently of the branch above and re-enable a direction
            ' whenever there is room to move in it. For example, at -10 in a -49..0 range both
            ' directions come back on.
            If SeekTrackBar.Value < SeekTrackBar.Maximum Then
                PlayButton.Enabled = True
                NextButton.Enabled = True
            End If
            If SeekTrackBar.Value > SeekTrackBar.Minimum Then
                ReverseButton.Enabled = True
                PreviousButton.Enabled = True
            End If
        End If
        ' Playback is over, so Stop has nothing to stop and the trackbar is handed back to the
        ' user. Enabling it also lets SeekTrackBar_ValueChanged react again.
        PlaybackStopButton.Enabled = False
        SeekTrackBar.Enabled = True

        ' Blue marks the not-playing state. CurrentFrameLabel_Click checks for exactly this color
        ' before letting the user type a frame number.
        CurrentFrameLabel.ForeColor = System.Drawing.Color.Blue
        PlaybackActive = False

        ' The SNR controls are enabled only while playback runs; Play and Reverse switch them on.
        SNRGroupBox.Enabled = False
    End Sub
    Private Sub ContinuousPlayCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContinuousPlayCheckBox.CheckedChanged
        ' While playing, the buttons stay as the Play or Reverse click left them. DonePlaying
        ' recomputes them from the checkbox when playback ends.
        If Not PlaybackActive Then
            If ContinuousPlayCheckBox.Checked Then
                PlayButton.Enabled = True
                ReverseButton.Enabled = True
                NextButton.Enabled = True
                PreviousButton.Enabled = True
            Else
                'Leave it to the playback thread to decide how to proceed in the border conditions
                If SeekTrackBar.Value = SeekTrackBar.Maximum Then
                    ' Unchecking only disables a direction that points past an end. Buttons in the
                    ' middle keep the enabled state that continuous play gave them.
                    PlayButton.Enabled = False
                    NextButton.Enabled = False
                ElseIf SeekTrackBar.Value = SeekTrackBar.Minimum Then
                    ReverseButton.Enabled = False
                    PreviousButton.Enabled = False
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Polls the process working set once a second and writes it into TotalUsageLabel until
    ''' mContinueThread turns False.
    ''' </summary>
    Private Sub TotalMemoryUsage()
        If (LogErrors And LogThreadInfo) Then _
            LogEventToErrorLog("ThreadIsStarting", Me, "TotalMemoryUsage")
        Thread.CurrentThread.IsBackground = True
        If Thread.CurrentThread.Name Is Nothing Then Thread.CurrentThread.Name = "calvatraTotalMemoryUsage"
        Thread.CurrentThread.Priority = ThreadPriority.BelowNormal
        ' Counts consecutive failures; it is reset after every successful update.
        Dim vFailed As Integer = 0
        While mContinueThread
            Try
                ' WorkingSet is in bytes, so two divisions by 1024 give megabytes, and CType
                ' rounds to the nearest whole number. For example, 157,286,400 bytes gives 150.
                Dim vTotalMemoryUsage As Integer = CType(Process.GetCurrentProcess.WorkingSet / 1024 / 1024, Integer)
                ' The label is set on the panel's own thread.
                BeginInvoke(New Action(Of String)(Sub(t) TotalUsageLabel.Text = t), "Total Memory Usage " + vTotalMemoryUsage.ToString() + " MB")
                System.Threading.Thread.Sleep(1000)
                vFailed = 0
            Catch ex As System.Exception
                If (LogErrors And LogExceptions) Then _
                    LogExceptionToErrorLog(ex, Me, "TotalMemoryUsage")
                ' A failure skips the one-second sleep, so ten failures in a row can pass almost
                ' at once.
                vFailed += 1
            End Try
            ' After ten consecutive failures the label is cleared and the thread ends; nothing in
            ' this code restarts it.
            If vFailed >= 10 Then
                If (LogErrors And LogThreadInfo) Then _
                    LogEventToErrorLog("Thread is preparing to exit", Me, "TotalMemoryUsage")
                TotalUsageLabel.Text = "" : Exit While
            End If
        End While
        If (LogErrors And LogThreadInfo) Then _
            LogEventToErrorLog("ThreadIsExiting", Me, "TotalMemoryUsage")
    End Sub

    ''' <summary>
    ''' The stateInfo argument is required by the WaitCallback signature that QueueUserWorkItem
    ''' expects, and it is not used.
    ''' </summary>
    Private Sub GarbageCollect(ByVal stateInfo As Object)
        If (LogErrors And LogThreadInfo) Then _
            LogEventToErrorLog("ThreadIsStarting", Me, "GarbageCollect")
        Thread.CurrentThread.IsBackground = True
        If Thread.CurrentThread.Name Is Nothing Then Thread.CurrentThread.Name = "calvatraGarbageCollect"
        Thread.CurrentThread.Priority = ThreadPriority.BelowNormal
        ' The delay is the time of 2.5 frames in milliseconds. At 25 frames per second it is 2500
        ' / 25 = 100 ms.
        Dim vSleepTime As Integer = CType(2500 / mVideoSource.FrameRate, Integer)
        System.Threading.Thread.Sleep(vSleepTime)
        ' Forces a full collection after that delay. This runs on a thread-pool thread that is
        ' queued only when the buffer shrinks.
        GC.Collect()
        If (LogErrors And LogThreadInfo) Then _
            LogEventToErrorLog("ThreadIsExiting", Me, "GarbageCollect")
    End Sub


    Protected Overridable Sub UpdateEachFrameOccupies()
        Dim vVideoSource As Video.VideoSource = mVideoSource
        Dim vWidth As Integer = vVideoSource.Width
        Dim vHeight As Integer = vVideoSource.Height
        Dim vBytesPerPixel As Integer = vVideoSource.BytesPerPixel()
        ' The estimate is linear in the pixel count with a fixed 366 kB added. Two bytes per pixel
        ' uses the larger factor, and every other depth uses 0.00289.
        Dim vkiloBytesPerFrame As Double = 0.00289
        If vBytesPerPixel = 2 Then vkiloBytesPerFrame = 0.00355
        vkiloBytesPerFrame *= (vHeight * vWidth)
        vkiloBytesPerFrame += 366.0#
        ' The result is rounded up to whole kB. For 640 x 480 = 307,200 pixels at a depth other
        ' than 2, 887.808 + 366 = 1253.808 is shown as 1254 kB; at two bytes, 1090.56 + 366 gives
        ' 1457 kB.
        Dim vEachFrameOccupies As Integer = CType(Math.Ceiling(vkiloBytesPerFrame), Integer)
        EachFrameLabel.Text = "Each Frame Occupies " + vEachFrameOccupies.ToString + " kB"
    End Sub

    Protected Sub UpdatePlayTime()
        ' Does nothing while there is no video source.
        If Not IsNothing(mVideoSource) Then
            Dim vBufferSize As Integer = mVideoSource.VideoFrameBufferSize
            BufferSizeIntegerTextBox.Value = vBufferSize
            Dim vFrameRate As Double = mVideoSource.FrameRate
            ' Play time is buffer size over frame rate, formatted to three significant digits. For
            ' example, 500 frames at 30 fps gives 16.666..., shown as "16.7".
            Me.PlayTimeLabel.Text = (vBufferSize / vFrameRate).ToString("g3") + " sec Play Time"
        End If
    End Sub
    Private Sub BufferSizeIntegerTextBox_ValueChanged(ByVal value As Integer) Handles BufferSizeIntegerTextBox.ValueChanged
        ' The old size is read before the new one is assigned because the comparison below needs
        ' both values.
        Dim vOldBufferSize As Integer = mVideoSource.VideoFrameBufferSize
        mVideoSource.VideoFrameBufferSize = value
        UpdatePlayTime()
        ' Only a shrink queues the delayed collection: going from 100 to 50 frames does, from 50
        ' to 100 does not. The trackbar range is not touched here; it follows from the
        ' LastFrameIndex setter.
        If value < vOldBufferSize Then
            If (LogErrors And LogThreadInfo) Then _
                LogEventToErrorLog("Next line starts WorkItem thread GarbageCollect", Me, "BufferSizeIntegerTextBox_ValueChanged")
            ThreadPool.QueueUserWorkItem(AddressOf GarbageCollect) 'A bit of overhead here, but this is the idea
            If (LogErrors And LogThreadInfo) Then _
                LogEventToErrorLog("Previous line started thread GarbageCollect", Me, "BufferSizeIntegerTextBox_ValueChanged")
        End If
    End Sub
    Private Sub SeekTrackBar_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SeekTrackBar.ValueChanged
        ' The trackbar is disabled during playback, so position changes made then are ignored.
        ' Only user moves, or code run while stopped, reach ThisFrameToFrame.
        If SeekTrackBar.Enabled Then
            Dim vThisFrame As Integer = mLastFrameIndex + SeekTrackBar.Value
            DonePlaying()
            ' DonePlaying runs first, so the buttons match the new position even when the chosen
            ' frame has already left the buffer and nothing is shown.
            If Not mVideoSource.RawFrame.ContainsKey(vThisFrame) Then Exit Sub
            CurrentFrameLabel.Text = vThisFrame.ToString
            ThisFrameToFrame(vThisFrame)
        End If
    End Sub
    Private Sub CurrentFrameLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CurrentFrameLabel.Click
        ' ForeColor serves as the playback flag here. DonePlaying paints it blue, and Play and
        ' Reverse reset it to ControlText.
        If CurrentFrameLabel.ForeColor.Equals(System.Drawing.Color.Blue) Then
            'Don't get into illegal state, only enabled when not playing back
            CurrentFrameLabel.Hide()
            ' The editable range is the buffer window ending at the last frame. Last 1000 and
            ' buffer 50 allow 951 to 1000.
            mCurrentFrameIntegerTextBox.MaxValue = mLastFrameIndex
            mCurrentFrameIntegerTextBox.Value = mLastFrameIndex + SeekTrackBar.Value
            mCurrentFrameIntegerTextBox.MinValue = mCurrentFrameIntegerTextBox.MaxValue - BufferSizeIntegerTextBox.Value + 1
            mCurrentFrameIntegerTextBox.Show()
            mCurrentFrameIntegerTextBox.Enabled = True
            mCurrentFrameIntegerTextBox.Focus()
            mCurrentFrameIntegerTextBox.SelectAll()
        End If
    End Sub
    Private Sub mCurrentFrameIntegerTextBox_ValueChanged(ByVal value As Integer) Handles mCurrentFrameIntegerTextBox.ValueChanged
        mCurrentFrameIntegerTextBox.Hide()
        CurrentFrameLabel.Show()
        ' The box is swapped back for the label before the check. A frame that is no longer
        ' buffered still closes the editor and leaves the old label text.
        If Not mVideoSource.RawFrame.ContainsKey(value) Then Exit Sub
        CurrentFrameLabel.Text = value.ToString
        ' Setting the enabled trackbar also raises SeekTrackBar_ValueChanged when the offset
        ' changes. That handler runs DonePlaying and ThisFrameToFrame for the same frame before
        ' the calls below.
        SeekTrackBar.Value = value - mLastFrameIndex
        DonePlaying()
        ThisFrameToFrame(value)
    End Sub
    Private Sub NextButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextButton.Click
        'Next frame? This action sets discrete playback
        Dim vNextFrame As Integer
        ' Stepping past the newest frame wraps to the oldest, so with last 1000 and Minimum -49,
        ' frame 1000 goes to 951. Otherwise the offset grows by one.
        If SeekTrackBar.Value = SeekTrackBar.Maximum Then
            vNextFrame = mLastFrameIndex + SeekTrackBar.Minimum
        Else
            vNextFrame = mLastFrameIndex + SeekTrackBar.Value + 1
        End If
        If Not mVideoSource.RawFrame.ContainsKey(vNextFrame) Then Exit Sub
        CurrentFrameLabel.Text = vNextFrame.ToString
        ' As in the typed-frame handler, this assignment also reaches SeekTrackBar_ValueChanged,
        ' because the trackbar is enabled outside playback.
        SeekTrackBar.Value = vNextFrame - mLastFrameIndex
        DonePlaying()
        ThisFrameToFrame(vNextFrame)
    End Sub
    Private Sub PreviousButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreviousButton.Click
        'Previous frame! Discrete playback
        Dim vPreviousFrame As Integer
        ' Stepping before the oldest frame wraps to the newest, which is the last index plus
        ' Maximum 0. In the same example, 951 goes to 1000.
        If SeekTrackBar.Value = SeekTrackBar.Minimum Then
            vPreviousFrame = mLastFrameIndex + SeekTrackBar.Maximum
        Else
            vPreviousFrame = mLastFrameIndex + SeekTrackBar.Value - 1
        End If
        If Not mVideoSource.RawFrame.ContainsKey(vPreviousFrame) Then Exit Sub
        CurrentFrameLabel.Text = vPreviousFrame.ToString
        SeekTrackBar.Value = vPreviousFrame - mLastFrameIndex
        DonePlaying()
        ThisFrameToFrame(vPreviousFrame)
    End Sub
    Private Sub PlayButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlayButton.Click



        ' Each click creates a new thread and keeps it in mPlaybackThread, which
        ' PlaybackStopButton_Click later aborts. The buttons disabled below keep a second click
        ' from starting another thread while this one runs.
        mPlaybackThread = New Thread(AddressOf PlaybackForward)
        mPlaybackThread.IsBackground = True
        mPlaybackThread.Priority = ThreadPriority.Normal
        mPlaybackThread.Name = "calvatraPlayback"
        If (LogErrors And LogThreadInfo) Then _
            LogEventToErrorLog("Next line starts thread ""calvatraPlayback""", Me, "PlayButton_Click")
        mPlaybackThread.Start()
        If (LogErrors And LogThreadInfo) Then _
            LogEventToErrorLog("Previous line started thread ""calvatraPlayback""", Me, "PlayButton_Click")

        PlayButton.Enabled = False
        NextButton.Enabled = False
        PreviousButton.Enabled = False
        ReverseButton.Enabled = False
        PlaybackStopButton.Enabled = True
        ' Disabling the trackbar makes SeekTrackBar_ValueChanged ignore position changes until
        ' DonePlaying. The ControlText color below blocks CurrentFrameLabel_Click.
        SeekTrackBar.Enabled = False

        CurrentFrameLabel.ForeColor = System.Drawing.SystemColors.ControlText
        StartButtonEnabled = False

        SNRGroupBox.Enabled = True
    End Sub
    Private Sub ReverseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReverseButton.Click

        ' The setup matches PlayButton_Click, but the thread runs PlaybackReverse. Both share the
        ' mPlaybackThread field and the thread name.
        mPlaybackThread = New Thread(AddressOf PlaybackReverse)
        mPlaybackThread.IsBackground = True
        mPlaybackThread.Priority = ThreadPriority.Normal
        mPlaybackThread.Name = "calvatraPlayback"
        If (LogErrors And LogThreadInfo) Then _
            LogEventToErrorLog("Next line starts thread ""calvatraPlayback""", Me, "ReverseButton_Click")
        mPlaybackThread.Start()
        If (LogErrors And LogThreadInfo) Then _
            LogEventToErrorLog("Previous line started thread ""calvatraPlayback""", Me, "ReverseButton_Click")

        PlayButton.Enabled = False
        NextButton.Enabled = False
        PreviousButton.Enabled = False
        ReverseButton.Enabled = False
        PlaybackStopButton.Enabled = True
        SeekTrackBar.Enabled = False

        CurrentFrameLabel.ForeColor = System.Drawing.SystemColors.ControlText
        StartButtonEnabled = False

        SNRGroupBox.Enabled = True
    End Sub
    Private Sub PlaybackStopButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlaybackStopButton.Click
        'WHOOW shoot the playback thread and make it STOP
        If (LogErrors And LogThreadInfo) Then _
            LogEventToErrorLog("Next line aborts thread ""calvatraPlayback""", Me, "PlaybackStopButton_Click")
        ' Abort raises ThreadAbortException inside the playback thread. DonePlaying then restores
        ' the stopped-state controls on the UI thread.
        mPlaybackThread.Abort()
        If (LogErrors And LogThreadInfo) Then _
            LogEventToErrorLog("Previous line aborted thread ""calvatraPlayback""", Me, "PlaybackStopButton_Click")
        DonePlaying()
    End Sub
    Private Sub PlaybackSpeedLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlaybackSpeedLabel.Click
        ' Swaps the speed label for its edit box; the box's ValueChanged handler swaps them back.
        PlaybackSpeedLabel.Hide()
        mPlaybackSpeedIntegerTextBox.Show()
        mPlaybackSpeedIntegerTextBox.Enabled = True
        mPlaybackSpeedIntegerTextBox.Focus()
        mPlaybackSpeedIntegerTextBox.SelectAll()
    End Sub
    Private Sub mPlaybackSpeedIntegerTextBox_ValueChanged(ByVal value As Integer) Handles mPlaybackSpeedIntegerTextBox.ValueChanged
        mPlaybackSpeedIntegerTextBox.Hide()
        PlaybackSpeedLabel.Show()
        mPlaybackSpeed = value ' Neccessary, PlaybackSpeed property is not active if different from PlaybackSpeedLabel.Text
        PlaybackSpeedLabel.Text = value.ToString
    End Sub
    Private Sub SaveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveButton.Click
        FileSaveVideo()
    End Sub
    Protected Sub ShowVideoControl()
        TabControl1.SuspendLayout()
        ' The page is added only if absent, so repeated requests never add it twice. SuspendLayout
        ' and ResumeLayout batch the add and the selection into one layout pass.
        If Not TabControl1.Controls.Contains(VideoTabPage) Then TabControl1.Controls.Add(VideoTabPage)
        TabControl1.SelectedTab = VideoTabPage
        TabControl1.ResumeLayout()
        ' The add dialog's video button stays off while the page is shown.
        ' VideoTabHideButton_Click turns it back on after removing the page.
        mAddDlg.VideoDataControlButton.Enabled = False
    End Sub
    Private Sub AddDlg_AddVideoDataControl() Handles mAddDlg.AddVideoDataControl
        ShowVideoControl()
    End Sub
    Private Sub VideoTabHideButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VideoTabHideButton.Click
        'This procedures will hide the video tab page/frame
        ' (selecting the first page first, as NoiseTabHideButton_Click does)
        If TabControl1.SelectedTab Is VideoTabPage Then TabControl1.SelectedIndex = 0
        If TabControl1.Controls.Contains(VideoTabPage) Then
            TabControl1.Controls.Remove(VideoTabPage)
        End If
        mAddDlg.VideoDataControlButton.Enabled = True
    End Sub
    Protected Overridable Sub InitializeRegionOfInterestTabPage()
        ' The ROI page starts removed and the ROI starts disabled. ShowRegionOfInterest adds the
        ' page and enables the ROI.
        If TabControl1.Controls.Contains(RegionOfInterestTabPage) _
            Then TabControl1.Controls.Remove(RegionOfInterestTabPage)
        ROIEnableCheckBox.Checked = False
        ROICenterComboBox.SelectedIndex = 0
        ROICenterXDoubleTextBox.Value = 0.0#
        ROICenterYDoubleTextBox.Value = 0.0#
        ROISizeXDoubleTextBox.Value = 1
        ROISizeYDoubleTextBox.Value = 1
        ' Centers accept plus or minus one million, and sizes accept 0.05 to two million, all
        ' shown with up to three decimals. The starting sizes of 1 lie within the size range.
        ROICenterXDoubleTextBox.MinValue = -1000000
        ROICenterXDoubleTextBox.MaxValue = +1000000
        ROICenterYDoubleTextBox.MinValue = -1000000
        ROICenterYDoubleTextBox.MaxValue = 1000000
        ROISizeXDoubleTextBox.MinValue = 0.05
        ROISizeXDoubleTextBox.MaxValue = 2000000.0#
        ROISizeYDoubleTextBox.MinValue = 0.05
        ROISizeYDoubleTextBox.MaxValue = 2000000.0#
        ROICenterXDoubleTextBox.FormatString = "0.###"
        ROICenterYDoubleTextBox.FormatString = "0.###"
        ROISizeXDoubleTextBox.FormatString = "0.###"
        ROISizeYDoubleTextBox.FormatString = "0.###"
    End Sub
    Private Sub ROICenterXDoubleTextBox_ValueChanged(ByVal value As Double) Handles ROICenterXDoubleTextBox.ValueChanged
        ' Every ROI edit raises the same event with no arguments, so listeners read the current
        ' values from these controls.
        RaiseEvent RegionOfInterestChangedEvent()
    End Sub
    Private Sub ROICenterYDoubleTextBox_ValueChanged(ByVal value As Double) Handles ROICenterYDoubleTextBox.ValueChanged
        RaiseEvent RegionOfInterestChangedEvent()
    End Sub
    Private Sub ROISizeXDoubleTextBox_ValueChanged(ByVal value As Double) Handles ROISizeXDoubleTextBox.ValueChanged
        RaiseEvent RegionOfInterestChangedEvent()
    End Sub
    Private Sub ROISizeYDoubleTextBox_ValueChanged(ByVal value As Double) Handles ROISizeYDoubleTextBox.ValueChanged
        RaiseEvent RegionOfInterestChangedEvent()
    End Sub
    Private Sub ROIEnableCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ROIEnableCheckBox.CheckedChanged
        RaiseEvent RegionOfInterestChangedEvent()
    End Sub
    Private Sub ROICenterComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ROICenterComboBox.SelectedIndexChanged
    End Sub
    Friend Sub ShowRegionOfInterest()
        TabControl1.SuspendLayout()
        If Not TabControl1.Controls.Contains(RegionOfInterestTabPage) _
                Then TabControl1.Controls.Add(RegionOfInterestTabPage)
        TabControl1.SelectedTab = RegionOfInterestTabPage
        TabControl1.ResumeLayout()
        mAddDlg.RegionOfInterestButton.Enabled = False
        ' Checking the box raises RegionOfInterestChangedEvent when it was unchecked, so showing
        ' the page also switches the ROI on.
        ROIEnableCheckBox.Checked = True
    End Sub
    Private Sub AddDlg_AddRegionOfInterestControl() Handles mAddDlg.AddRegionOfInterest
        ShowRegionOfInterest()
    End Sub
    Private Sub ROITabHideButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ROITabHideButton.Click
        ' The ROI is switched off before its page is removed, so hiding the page also disables the
        ' region.
        ROIEnableCheckBox.Checked = False
        ' (selecting the first page first, as NoiseTabHideButton_Click does)
        If TabControl1.SelectedTab Is RegionOfInterestTabPage Then TabControl1.SelectedIndex = 0
        If TabControl1.Controls.Contains(RegionOfInterestTabPage) Then
            TabControl1.Controls.Remove(RegionOfInterestTabPage)
        End If
        mAddDlg.RegionOfInterestButton.Enabled = True
    End Sub
    Private Sub TabPage_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
        ' TabPageClientHeight minus the pages' current client height (the tab control's display
        ' rectangle, which every page fills) is how far the form must grow. For example, 400 and
        ' 350 give 50, and 0 means there is nothing to do. The sender's own size can be stale when
        ' its Resize arrives after the tab control has laid the pages out again.
        Dim vDelta As Integer = CType((TabPageClientHeight - TabControl1.DisplayRectangle.Height), Integer)
        If vDelta = 0 Then Exit Sub
        Try
            Dim vMinimalWindowTop As Integer = MainWindow.ClientSize.Height - 40 '885
            ' Growing might push the bottom past a limit 40 pixels above MainWindow's client
            ' bottom. If so, and the bottom is not already past that limit, the form is moved up
            ' so its new bottom lands exactly on the limit.
            If (Me.Bottom + vDelta >= vMinimalWindowTop And Me.Bottom <= vMinimalWindowTop) Then
                ' Example: with limit 860, height 500, bottom 850 and delta 50, Top becomes 310.
                ' After growing to 550 the bottom is 860.
                Me.Top = vMinimalWindowTop - Me.Height - vDelta
            End If
        Catch ex As System.Exception
            If (LogErrors And LogExceptions) Then _
                LogExceptionToErrorLog(ex, Me, "AddHeight")
        End Try
        ' The resize goes ahead even if the position step failed. The form, the buttons below the
        ' tabs and the tab control all move by the same delta.
        Me.Height += vDelta
        StartButton.Top += vDelta
        StopButton.Top += vDelta
        AddButton.Top += vDelta
        HideButton.Top += vDelta
        TabControl1.Height += vDelta
    End Sub

    Public Function AutomHideApp() As Integer
        ' Acts on the MDI parent that hosts this form, so the whole application window hides, not
        ' just this panel.
        Me.MdiParent.Hide()
    End Function
    Public Function AutomShowApp() As Integer
        Me.MdiParent.Show()
    End Function
    Public Function AutomCloseApp() As Integer
        Me.MdiParent.Close()
    End Function
    Public Function AutomGetTriggerSupport() As Integer
        '-1 TRUE - trigger allowed
        'else NO TRIGGER
        Dim IsTriggerAllowed As Boolean = False
        Try
            ' Or evaluates every comparison, and only these five camera models report trigger
            ' support.
            If mVideoSource.Model = CameraModel.Sentry35 _
            Or mVideoSource.Model = CameraModel.Sentry45 _
            Or mVideoSource.Model = CameraModel.Pantera16 _
            Or mVideoSource.Model = CameraModel.BeamStar2 _
            Or mVideoSource.Model = CameraModel.Dalsa4m60 Then
                IsTriggerAllowed = True
            Else
                IsTriggerAllowed = False
            End If
        Catch ex As System.Exception
            ' Any exception, for example one raised with no video source, counts as no trigger.
            IsTriggerAllowed = False
        End Try
        Return IsTriggerAllowed
    End Function
    Public Function AutomGetNumberOfBits() As Integer
        '1 - 14 bits
        '0 - 12 bits
        'negative - error
        Dim NumberOfBitsOUT As Integer = 0
        Try
            ' The video source's NumberOfBits is passed through unchanged.
            NumberOfBitsOUT = mVideoSource.NumberOfBits
        Catch ex As System.Exception
            ' Any exception, such as one raised with a missing video source, makes this return -1.
            Return -1
        End Try
        Return NumberOfBitsOUT
    End Function
    Public Function AutomGetIsItFile() As Boolean
        Dim IsItFileOUT As Boolean = False
        Try
            ' Anything that is not a Camera counts as a file. A Nothing source is not a Camera
            ' either, so it reports True.
            If TypeOf mVideoSource Is Video.Camera Then IsItFileOUT = False Else IsItFileOUT = True
        Catch ex As System.Exception
            Return False
        End Try
        Return IsItFileOUT
    End Function
    Public Function AutomGetFrameNumber() As Integer
        Dim FrameNumber As Integer = 0
        Try
            FrameNumber = mAutomationObject.GetFrameNumber()
        Catch ex As System.Exception
            ' Any exception, including one from a missing automation object, returns -900000 to
            ' the client instead of propagating.
            Return -900000
        End Try
        Return FrameNumber
    End Function
    Public Function AutomLockFrame() As Integer
        Dim FrameNumber As Integer = 0
        Try
            ' Same pattern as AutomGetFrameNumber: the automation object's result is passed
            ' through, and any exception becomes -900000.
            FrameNumber = Me.mAutomationObject.LockFrame()
        Catch ex As System.Exception
            Return -900000
        End Try
        Return FrameNumber
    End Function
    Public Function AutomUnlockFrame() As Integer
        Dim FrameNumber As Integer = 0
        Try
            FrameNumber = Me.mAutomationObject.UnlockFrame()
        Catch ex As System.Exception
            Return -900000
        End Try
        Return FrameNumber
    End Function
    Public Function AutomGaussGetAlignTo() As Integer
        Dim vActionAlignment As Integer = 0
        Try
            ' The alignment code comes straight from the automation object, with -900000 on any
            ' exception.
            vActionAlignment = Me.mAutomationObject.GaussGetAlignTo()
        Catch ex As System.Exception
            Return -900000
        End Try
        Return vActionAlignment
    End Function

End Class
