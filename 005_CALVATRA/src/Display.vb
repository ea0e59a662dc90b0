Partial Friend Class Display

    ''' <summary>
    ''' Base window that restores its placement and caption from a settings table, shows camera
    ''' frames handed to it, and prints, saves or reports its own picture. Settings are applied in
    ''' stages: Load unpacks the table early, then the first two Paint events unpack it again and
    ''' run Startup before the control panel unpacks its display settings. When IndependentThread is
    ''' set, each ImageReady event briefly opens mPaused so a thread running Cycle can pass the
    ''' camera's current frame to Update under a reader lock. mFrame and mLastUpdated are shared by
    ''' that loop, DelayedUpdate on the thread pool and the UI thread.
    ''' </summary>
    Protected WithEvents mSupervisor As New ControlPanel
    Protected WithEvents mPropertyPage As System.Windows.Forms.TabPage
    Protected WithEvents mCamera As CALVATRA.Video.Camera
    Protected mVideoSource As CALVATRA.Video.VideoSource
    Protected mFrame As CALVATRA.Video.VideoFrame
    Protected mStart As Threading.ThreadStart
    Protected mThread As Threading.Thread
    Protected mActivateMe As Threading.Thread
    ''' <summary>
    ''' Starts unset, so Cycle blocks after its first pass until mCamera_ImageReady sets it.
    ''' </summary>
    Protected mPaused As New Threading.ManualResetEvent(False)
    Protected mLayoutTableMutex As New Threading.Mutex()
    Protected mRWLock As New Threading.ReaderWriterLock()
    ''' <summary>
    ''' Starts at DateTime.MinValue, so the first StartDelayedUpdate always passes its 0.1 s test.
    ''' </summary>
    Protected mLastUpdated As DateTime
    Protected mFreeze As Boolean = False
    Protected mIndependentThread As Boolean = False
    Protected mContinueThread As Boolean = False
    ''' <summary>
    ''' Counts pending DelayedUpdate work items; only the caller that raises it from 0 to 1 queues
    ''' one, so at most one is pending at a time.
    ''' </summary>
    Private mDelayedUpdateActive As Integer = 0 'Used by separate thread (and maybe more than one)
    Private mCameraIsClosing As Boolean = False

    '--------------------------------------------
    'Variables altered by virtual subs:
    Protected mInitTable As New Hashtable 'form rectangle and other settings from .ini file
    ''' <summary>
    ''' -1 before Load, 0 after Load, 1 once the first Paint has unpacked settings, 2 once Startup
    ''' has run; Display_Paint uses it to do each stage once.
    ''' </summary>
    Protected mStartupStep As Integer = -1
    '--------------------------------------------

    'The following variable is used to draw 'Duplicate Image' in screen
    Protected mMemoryBitmap As Bitmap

    ''' <summary>
    ''' Writes placement and caption under the keys InitUnpack reads back. Hashtable.Add throws on
    ''' an existing key, so if tbl already holds "Left" nothing is added and the error is only
    ''' logged.
    ''' </summary>
    Friend Overridable Sub InitPack(ByVal tbl As Hashtable)
        Try
            tbl.Add("Left", Me.Left)
            tbl.Add("Top", Me.Top)
            tbl.Add("Width", Me.Width)
            tbl.Add("Height", Me.Height)
            tbl.Add("Text", Me.Text)
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitPack")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Each key is applied in its own Try, so a missing or unconvertible value skips only that
    ''' setting; the log suffix 0 to 4 names the failing key, Left to Text. Keys absent from tbl
    ''' leave the current value.
    ''' </summary>
    Protected Overridable Sub InitUnpack(ByVal tbl As Hashtable)
        Try
            If tbl.Contains("Left") Then
                Me.Left = CInt(ExtractSettingFromHashtable(tbl, "Left"))
            End If
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 0")
            End If
        End Try
        Try
            If tbl.Contains("Top") Then
                Me.Top = CInt(ExtractSettingFromHashtable(tbl, "Top"))
            End If
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 1")
            End If
        End Try
        Try
            If tbl.Contains("Width") Then
                Me.Width = CInt(ExtractSettingFromHashtable(tbl, "Width"))
            End If
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 2")
            End If
        End Try
        Try
            If tbl.Contains("Height") Then
                Me.Height = CInt(ExtractSettingFromHashtable(tbl, "Height"))
            End If
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 3")
            End If
        End Try
        Try
            If tbl.Contains("Text") Then
                Me.Text = CStr(ExtractSettingFromHashtable(tbl, "Text"))
            End If
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 4")
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Runs from Load, before the first paint; the base version does the full unpack, which
    ''' Display_Paint repeats at step 0.
    ''' </summary>
    Protected Overridable Sub InitUnpackEarly(ByVal tbl As Hashtable)
        InitUnpack(tbl)
    End Sub

    'Properties
    Friend ReadOnly Property Boss() As ControlPanel
        Get
            Return mSupervisor
        End Get
    End Property

    ''' <summary>
    ''' While true, mCamera_ImageReady stops releasing the Cycle loop, so the last shown frame
    ''' stays.
    ''' </summary>
    Friend Property Freeze() As Boolean
        Get
            Return mFreeze
        End Get
        Set(ByVal Value As Boolean)
            mFreeze = Value
        End Set
    End Property

    ''' <summary>
    ''' Only when true does ImageReady release the Cycle loop and ActivateMe rename mThread.
    ''' </summary>
    Friend Property IndependentThread() As Boolean
        Get
            Return mIndependentThread
        End Get
        Set(ByVal Value As Boolean)
            mIndependentThread = Value
        End Set
    End Property

    ''' <summary>
    ''' When true, Display_Closing leaves the control panel's object list and tab page alone.
    ''' </summary>
    Friend Property CameraIsClosing() As Boolean
        Get
            Return mCameraIsClosing
        End Get
        Set(ByVal Value As Boolean)
            mCameraIsClosing = Value
        End Set
    End Property

    ' Functions
    Protected Sub Cycle()
        ' Loops until mContinueThread is cleared or mCamera is Nothing. Each pass reads the
        ' camera's current frame, holds its reader lock (1000 ms timeout) across Update (a failed
        ' pass is logged and the lock still released), then blocks on mPaused; since ImageReady
        ' sets it only briefly, the loop usually runs about one pass per image.
        Dim frame As CALVATRA.Video.VideoFrame
        If LogErrors And LogThreadInfo Then
            LogEventToErrorLog("ThreadIsStarting", Me, "Cycle")
        End If
        Do While (mContinueThread And Not (IsNothing(mCamera)))
            frame = mCamera.CurrentReadFrame
            If Not (IsNothing(frame)) Then
                Try
                    frame.Lock.AcquireReaderLock(1000)
                    Try
                        Me.Update(frame)
                    Finally
                        frame.Lock.ReleaseReaderLock()
                    End Try
                Catch ex As Exception
                    If LogErrors And LogExceptions Then LogExceptionToErrorLog(ex, Me, "Cycle")
                End Try
            End If
            mPaused.WaitOne()
        Loop
        If LogErrors And LogThreadInfo Then
            LogEventToErrorLog("ThreadIsExiting", Me, "Cycle")
        End If
    End Sub

    ''' <summary>
    ''' Runs once, from the second qualifying Paint event, before the control panel's
    ''' InitUnpackDisplay.
    ''' </summary>
    Protected Overridable Sub Startup()
        'override this to do once-per-thread startup
    End Sub

    ''' <summary>
    ''' A new frame gets its own reader lock (0 ms timeout), kept while it is mFrame; the previous
    ''' frame's lock is released only if this thread holds it. Passing the current frame again
    ''' changes nothing, so mLastUpdated moves only on a new frame.
    ''' </summary>
    Friend Overridable Sub Update(ByVal frame As CALVATRA.Video.VideoFrame)
        'override if you need this
        If Not (frame Is mFrame) Then
            frame.Lock.AcquireReaderLock(0)
            If Not (IsNothing(mFrame)) AndAlso (mFrame.Lock.IsReaderLockHeld) Then mFrame.Lock.ReleaseReaderLock()
            mFrame = frame
            mLastUpdated = Now()
        End If
    End Sub

    ''' <summary>
    ''' Waits 100 ms, then calls Update on mFrame only if nothing updated in the last 0.2 s; e.g. an
    ''' update at t=0 and a call queued at t=0.15 reaches the check near t=0.25 and redraws. A lock
    ''' timeout or no frame yet ends in the catch and is only logged.
    ''' </summary>
    Protected Sub DelayedUpdate(ByVal stateInfo As Object)
        If LogErrors And LogThreadInfo Then LogEventToErrorLog("ThreadIsStarting", Me, "DelayedUpdate")
        Threading.Thread.Sleep(100)
        Dim tspan As System.TimeSpan = Now.Subtract(mLastUpdated)
        If (tspan.TotalSeconds > 0.2) Then  '1/5 second delay
            Try
                Me.mFrame.Lock.AcquireReaderLock(100)
                Try
                    ' Update draws on this window's controls: it runs on the window's own thread.
                    Me.Invoke(New Action(Of CALVATRA.Video.VideoFrame)(AddressOf Me.Update), Me.mFrame)
                Finally
                    Me.mFrame.Lock.ReleaseReaderLock()
                End Try
            Catch ex As Exception
                If LogErrors And LogExceptions Then LogExceptionToErrorLog(ex, Me, "DelayedUpdate")
            End Try
        End If
        ' Always reached, so the counter returns to 0 and StartDelayedUpdate can queue again.
        Threading.Interlocked.Decrement(Me.mDelayedUpdateActive)
        If LogErrors And LogThreadInfo Then LogEventToErrorLog("ThreadIsExiting", Me, "DelayedUpdate")
    End Sub

    ''' <summary>
    ''' Acts only if more than 0.1 s has passed since the last update. The increment is the gate:
    ''' the caller that sees 1 queues the work item, every other caller undoes its increment, so
    ''' concurrent calls never queue a second item while one is pending.
    ''' </summary>
    Protected Sub StartDelayedUpdate()
        Dim tspan As TimeSpan = Now.Subtract(mLastUpdated)

        If (tspan.TotalSeconds > 0.1) Then

            If System.Threading.Interlocked.Increment(Me.mDelayedUpdateActive) = 1 Then
                If LogErrors And LogThreadInfo Then LogEventToErrorLog("Next line starts WorkItem thread DelayedUpdate", Me, "Display_StartDelayedUpdate")
                Threading.ThreadPool.QueueUserWorkItem(AddressOf Me.DelayedUpdate)
                If LogErrors And LogThreadInfo Then LogEventToErrorLog("Previous line started WorkItem thread DelayedUpdate", Me, "Display_StartDelayedUpdate")
            Else
                Threading.Interlocked.Decrement(Me.mDelayedUpdateActive)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Waits half a second, activates the window, copies the caption to the control-panel tab and,
    ''' for independent-thread windows, names mThread after the caption with spaces as underscores,
    ''' e.g. "Beam Profile" becomes "Beam_Profile". Started on its own thread, it waits there and
    ''' then runs again on the window's own thread, where the window and the tab are touched.
    ''' </summary>
    Protected Overridable Sub ActivateMe()

        If InvokeRequired Then
            If (LogErrors And LogThreadInfo) Then LogEventToErrorLog("ThreadIsStarting", Me, "ActivateMe")
            Threading.Thread.Sleep(500)
            Try
                BeginInvoke(New MethodInvoker(AddressOf ActivateMe))
            Catch ex As InvalidOperationException
                ' The window was closed during the wait.
            End Try
            Return
        End If
        Me.Activate()
        If Not (mPropertyPage Is Nothing) Then mPropertyPage.Text = Me.Text
        If mIndependentThread Then mThread.Name = Me.Text.Replace(" ", "_")
        If LogErrors And LogThreadInfo Then LogEventToErrorLog("ThreadIsExiting", Me, "ActivateMe")
    End Sub

    ''' <summary>
    ''' Captures the window into mMemoryBitmap before the dialog opens, so the printed picture is
    ''' the window as it was when Print was invoked; PrintDocument1_PrintPage draws that bitmap. Any
    ''' failure, including from the dialog, is shown in a message box.
    ''' </summary>
    Protected Sub Print(ByVal sender As Object, ByVal e As System.EventArgs)

        Try

            'Capture the window
            mMemoryBitmap = Util.CaptureWindowInside(Me)      'Puts picture of window into Bitmap structure
            ' Display a PrintDialog so the user can specify the printer and properties.
            Dim PrintDialog1 As New PrintDialog
            PrintDialog1.Document = PrintDocument1
            ' If the user clicks OK in the dialog, print the document.
            If PrintDialog1.ShowDialog() = DialogResult.OK Then
                PrintDocument1.Print()
            End If
        Catch exc As Exception
            MessageBox.Show(exc.Message, "Print Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Offers five formats with PNG preselected; the chosen folder becomes the new results path.
    ''' </summary>
    Protected Overridable Sub FileSave(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim newPath As String
        Dim newFileName As String
        Try
            'Display a SaveFileDialog so the user can save the Image
            Dim Dlg As New SaveFileDialog
            Dlg.InitialDirectory = Common.GetResultsPath(Me)
            Dlg.Filter = "Image Only Windows Bitmap (*.bmp)|*.bmp|Image Only Portable Network Graphics (*.png)|*.png|Image Only Graphics Interchange Format (*.gif)|*.gif|Image Only JPEG File Format (*.jpg)|*.jpg|Image Only Tag Image File Format (*.tif)|*.tif"
            Dlg.FilterIndex = 2
            If Dlg.ShowDialog = DialogResult.OK Then

                If Util.GetPathAndFileName(Dlg.FileName, newPath, newFileName) Then
                    Common.SetResultsPathSettingsToReg(newPath)
                End If

                ' The extension is appended from the chosen filter, not from the typed name:
                ' "beam" saved as JPEG becomes "beam.jpg", "beam.jpeg" is kept, and "beam.png"
                ' saved as BMP becomes "beam.png.bmp".
                Select Case Dlg.FilterIndex

                    Case 1  'bmp

                        'Here, test name, if it has '.bmp' then:
                        If Not (Dlg.FileName.ToLower().EndsWith(".bmp")) Then Dlg.FileName = Dlg.FileName & ".bmp"

                        SaveImageToFile(Dlg.FileName, "bmp")
                    Case 2  'png

                        'Here, test name, if it has '.png' then:
                        If Not (Dlg.FileName.ToLower().EndsWith(".png")) Then Dlg.FileName = Dlg.FileName & ".png"

                        SaveImageToFile(Dlg.FileName, "png")

                    Case 3  'gif

                        'Here, test name, if it has '.gif' then:
                        If Not (Dlg.FileName.ToLower().EndsWith(".gif")) Then Dlg.FileName = Dlg.FileName & ".gif"

                        SaveImageToFile(Dlg.FileName, "gif")
                    Case 4  'jpg

                        'Here, test name, if it has '.jpg' then:
                        If Not (Dlg.FileName.ToLower().EndsWith(".jpg")) And Not (Dlg.FileName.ToLower().EndsWith(".jpeg")) Then Dlg.FileName = Dlg.FileName & ".jpg"

                        SaveImageToFile(Dlg.FileName, "jpeg")

                    Case 5  'tif
                        'Here, test name, if it has '.tif' then:
                        If Not (Dlg.FileName.ToLower().EndsWith(".tif")) And Not (Dlg.FileName.ToLower().EndsWith(".tiff")) Then Dlg.FileName = Dlg.FileName & ".tif"

                        SaveImageToFile(Dlg.FileName, "tiff")

                End Select
            End If
            Dlg.Dispose()
        Catch ex As System.IO.IOException
            ' IO errors reach the user; any other error is only logged.
            If LogErrors And LogExceptions Then LogExceptionToErrorLog(ex, Me, "FileSave 0")
            MessageBox.Show(MdiParent, ex.Message, "File Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            If LogErrors And LogExceptions Then LogExceptionToErrorLog(ex, Me, "FileSave 1")
            'Continue other tasks below
        End Try
    End Sub

    ''' <summary>
    ''' Captures the window anew at save time and maps FileSave's format text to an ImageFormat;
    ''' unmatched text saves nothing. Save errors pass to the caller.
    ''' </summary>
    Protected Sub SaveImageToFile(ByVal filename As String, ByVal format As String)
        'Uses ImageFormat enumerations
        Dim DrawingBitmap As Bitmap = Util.CaptureWindowInside(Me)
        ' Save the image to the user-specified file, through a stream: libgdiplus does not read
        ' Windows paths itself.
        Using str As New IO.FileStream(filename, IO.FileMode.Create)
            Select Case format
                Case "bmp"
                    DrawingBitmap.Save(str, System.Drawing.Imaging.ImageFormat.Bmp)
                Case "png"
                    DrawingBitmap.Save(str, System.Drawing.Imaging.ImageFormat.Png)
                Case "gif"
                    DrawingBitmap.Save(str, System.Drawing.Imaging.ImageFormat.Gif)
                Case "jpeg"
                    DrawingBitmap.Save(str, System.Drawing.Imaging.ImageFormat.Jpeg)
                Case "tiff"
                    DrawingBitmap.Save(str, System.Drawing.Imaging.ImageFormat.Tiff)
            End Select
        End Using

    End Sub

    ''' <summary>
    ''' Unlike the text overload, this one logs save errors instead of passing them on.
    ''' </summary>
    Protected Sub SaveImageToFile(ByVal filename As String, ByVal format As Imaging.ImageFormat)
        Dim DrawingBitmap As Bitmap = Util.CaptureWindowInside(Me)
        ' Save the image to the user-specified file.
        Try
            Using str As New IO.FileStream(filename, IO.FileMode.Create)
                DrawingBitmap.Save(str, format)
            End Using
        Catch ex As Exception
            If LogErrors And LogExceptions Then LogExceptionToErrorLog(ex, Me, "SaveImageToFile")
        End Try
    End Sub 'SaveImageToFile


    Private Sub Display_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Step 0 of the staged startup: settings are unpacked early, before the first paint.
        mStartupStep = 0
        Try
            InitUnpackEarly(mInitTable)
        Catch ex As Exception
            If LogErrors And LogExceptions Then LogExceptionToErrorLog(ex, Me, "Display_Load")
        End Try
        ' Asks for the first paint: under Mono a window that its graph covers gets none otherwise.
        ' Refresh paints at once, from the message queue in turn; a bare Invalidate waits until the
        ' queue is empty, which the displays' frame updates can put off for many seconds.
        Me.BeginInvoke(New MethodInvoker(AddressOf Me.Refresh))
    End Sub

    Private Sub Display_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' TwoDPicture and CWAX3DGraph windows skip this staging. Otherwise the first paint after
        ' Load disables the window and applies settings, and the next paint runs Startup, lets the
        ' control panel unpack its display settings and re-enables the window; later paints see
        ' step 2 and do nothing.
        If (Not TypeOf Me Is TwoDPicture) And (Not TypeOf Me Is CWAX3DGraph) Then
            If mStartupStep = 0 Then
                mStartupStep = 1
                Me.Enabled = False
                Try
                    InitUnpack(mInitTable)
                Catch ex As Exception
                    If LogErrors And LogExceptions Then LogExceptionToErrorLog(ex, Me, "Display_Paint 0")
                End Try
                ' Asks for the next paint, which under Mono disabling the window does not bring.
                Me.BeginInvoke(New MethodInvoker(AddressOf Me.Refresh))
            ElseIf mStartupStep = 1 Then
                mStartupStep = 2
                Try
                    Startup()
                Catch ex As Exception
                    If LogErrors And LogExceptions Then LogExceptionToErrorLog(ex, Me, "Display_Paint 1")
                End Try
                ' Placed after the Try, so it runs even when Startup throws and its error is
                ' logged.
                mSupervisor.InitUnpackDisplay() 'DO NOT MOVE TO STARTUP!!
                Me.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unregisters the window from the control panel and removes its tab page with layout suspended
    ''' around the removal. The close itself is never cancelled here.
    ''' </summary>
    Friend Sub Display_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing 'Friend so 'ControlPanel' can access it.
        If (Me.CameraIsClosing = False) AndAlso (Not mSupervisor Is Nothing) Then
            Try
                'Remove this object from list in Supervisor
                mSupervisor.RemoveControlObject(Me)
                'Remove from TabControl1 of Supervisor
                If Not (mSupervisor.TabControl1 Is Nothing) Then
                    mSupervisor.TabControl1.SuspendLayout()
                    mSupervisor.TabControl1.Controls.Remove(mPropertyPage)
                    mSupervisor.TabControl1.ResumeLayout()
                End If

            Catch ex As Exception
                If LogErrors And LogExceptions Then LogExceptionToErrorLog(ex, Me, "Display_Closing")
            End Try
        End If
    End Sub

    Private Sub mCamera_ImageReady(ByVal sender As Object, ByVal e As System.EventArgs) Handles mCamera.ImageReady
        ' Sets mPaused, yields with Sleep(0) so the waiting Cycle thread can run, then resets it
        ' so the loop blocks again after its current pass. A frozen window, or one without its own
        ' thread, ignores the event.
        If Not (mFreeze) And mIndependentThread Then
            mPaused.Set()         'let the thread start running
            Threading.Thread.Sleep(0)
            mPaused.Reset()       'Attempt to stop thread running (may not succeed -- thread is probably using frame, not mFrame)
        End If
    End Sub

    Private Sub Display_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Me.Focus()  'separates keyboard focus from 'DoToolbar' with image of window open in ReportDocument
    End Sub

    ''' <summary>
    ''' mMemoryBitmap is filled by Print just before PrintDocument1.Print and is drawn at 5,5 on the
    ''' page.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        'draw the image of the form:
        e.Graphics.DrawImage(mMemoryBitmap, 5, 5)
    End Sub

    ''' <summary>
    ''' Clears ImagesList, saves a PNG of the window named after its caption and adds it under
    ''' DisplayImage; with a tab page, selects and captures it under ControlImage, then lets
    ''' subclasses add more. E.g. caption and tab text "Beam Profile" give Beam_Profile.png and
    ''' Control_Panel_Beam_Profile.png. Any exception returns False, leaving already added images in
    ''' the list.
    ''' </summary>
    Public Function ReportGetInfoGraphical(ByVal strTempDirPath As String, ByRef ImagesList As SortedList) As Boolean

        'Snap picture and put it on Hard Disk
        Dim DisplayImageSettings As New Report.strcImageDescription
        Dim control_imageSettings As New Report.strcImageDescription

        Try
            Dim DisplayBitmap As Bitmap
            Dim control_ImageFilter As System.Drawing.Imaging.ImageFormat = Imaging.ImageFormat.Png
            ' Cleared first, so the fixed keys added below never collide with entries from an
            ' earlier call.
            ImagesList.Clear()
            DisplayImageSettings.bExists = True
            control_imageSettings.bExists = True
            DisplayBitmap = Util.CaptureWindowInside(Me)
            Dim DisplayName = Me.Text
            DisplayName = DisplayName.Replace(" ", "_")
            DisplayImageSettings.strImageName = DisplayName & ".png"
            DisplayImageSettings.nWidth = DisplayBitmap.Width
            DisplayImageSettings.nHeight = DisplayBitmap.Height
            Using str As New IO.FileStream(strTempDirPath & "\" & DisplayName & ".png", IO.FileMode.Create)
                DisplayBitmap.Save(str, control_ImageFilter)
            End Using

            ImagesList.Add(Report.ImageNumEnum.DisplayImage, DisplayImageSettings) 'Add image of whole Display screen to list of images to print
            If Not IsNothing(mPropertyPage) Then 'Test before using 'mPropertyPage.Text
                'Switch to correct page in Control Panel and snap it
                mSupervisor.TabControl1.SelectedTab = mPropertyPage
                mPropertyPage.Refresh()
                mSupervisor.Focus()  ' separates keyboard focus from 'FindControl' with image of window open in ReportDocument
                mSupervisor.Activate() ' to the front, as Focus does under Windows (see Util.CaptureWindowInside)
                Util.DoEventsWithDisplaysFrozen(Me.MdiParent)
                mSupervisor.Refresh()

                'Now snap control panel page that is selected in "mSupervisor"
                DisplayBitmap = Util.CaptureWindow(CType(mSupervisor.TabControl1.SelectedTab, Control).Handle)
                Dim ControlName As String = "Control_Panel " & mPropertyPage.Text
                ControlName = ControlName.Replace(" ", "_")

                control_imageSettings.strImageName = ControlName & ".png"
                control_imageSettings.nWidth = DisplayBitmap.Width
                control_imageSettings.nHeight = DisplayBitmap.Height
                Using str As New IO.FileStream(strTempDirPath & "\" & ControlName & ".png", IO.FileMode.Create)
                    DisplayBitmap.Save(str, control_ImageFilter)
                End Using

                ImagesList.Add(Report.ImageNumEnum.ControlImage, control_imageSettings) 'Add image of control panel page to list of images to print
            End If

            'Device specific images are added in a separate routine
            ReportGetAdditionalInfoGraphical(strTempDirPath, ImagesList)

        Catch ex As System.IO.IOException
            If LogErrors And LogExceptions Then LogExceptionToErrorLog(ex, Me, "ReportGetInfoGraphical 0")
            DisplayImageSettings.bExists = False
            control_imageSettings.bExists = False
            Return False
        Catch ex As Exception
            If LogErrors And LogExceptions Then LogExceptionToErrorLog(ex, Me, "ReportGetInfoGraphical 1")
            DisplayImageSettings.bExists = False
            control_imageSettings.bExists = False
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' The base adds no images and returns False; ReportGetInfoGraphical ignores the result.
    ''' </summary>
    Public Overridable Function ReportGetAdditionalInfoGraphical(ByVal strTempDirPath As String, ByRef ImagesList As SortedList) As Boolean
        'Add device specific images to list here...
        Return False

    End Function

    ''' <summary>
    ''' Base result is empty text and title, no info and bWriteNoinfo True, returning False;
    ''' overrides fill DisplayInfo for the report.
    ''' </summary>
    Friend Overridable Function ReportGetInfoText(ByVal ReportSettings As Report.strcReportSettings, ByRef DisplayInfo As Report.strcReportGetInfoText) As Boolean
        DisplayInfo.strDisplayText = ""
        DisplayInfo.strTitle = ""
        DisplayInfo.bDisplayInfoExist = False
        DisplayInfo.bWriteNoinfo = True 'Set to false in any class where there is an option to not print in the ReportDocument, i.e AutoLensCentration Button in Topography (empty area)

        Return False
    End Function

    ''' <summary>
    ''' Returns Nothing in the base, as the body sets no result.
    ''' </summary>
    Public Overridable Function ApplyMasterSettings(Optional ByVal bStartup As Boolean = False) As Object

    End Function

    ''' <summary>
    ''' The base does nothing; this and the hooks below take effect only where a subclass overrides
    ''' them.
    ''' </summary>
    Public Overridable Sub MakeUnzoom()

    End Sub

    Public Overridable Sub CancelP2PDistances()

    End Sub

    Public Overridable Sub ReInitializeZoom()

    End Sub

    Friend Overridable Sub SetScalingFactorChanged(ByVal dValueX As Double, ByVal dValueY As Double)

    End Sub

End Class
