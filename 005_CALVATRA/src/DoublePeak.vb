Option Strict On
Option Explicit On 

Imports CALVATRA.Aperture

''' <summary>
''' Locates two beams in each video frame and shows, logs and draws them. Update first finds the
''' strongest peak inside the supervisor's region of interest. It then searches the four bands
''' around that first window for the second beam and orders the pair left to right. Each beam goes
''' to its results panel while one log line is built, and the picture is redrawn under its writer
''' lock. The window size and percent-of-peak fields are read by Update and saved and restored
''' through InitPack and InitUnpack, and edits to them or to the region of interest request a
''' delayed redraw.
''' </summary>
Friend Class DoublePeak

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal supervisor As ControlPanel, ByVal tbl As Hashtable)
        Me.New(supervisor)
        mInitTable = tbl
    End Sub

    ''' <summary>
    ''' Keeps the supervisor's video source and, only when it is a camera, also a typed camera
    ''' reference. The text box ranges limit percent of peak to 0.1–99.9 and the window to 100–1000
    ''' microns.
    ''' </summary>
    Friend Sub New(ByVal supervisor As ControlPanel)
        Me.New()

        mSupervisor = supervisor
        mVideoSource = mSupervisor.VideoSource
        If TypeOf (mVideoSource) Is CALVATRA.Video.Camera Then mCamera = CType(mVideoSource, CALVATRA.Video.Camera)

        SettablePercentOfPeakTextBox.MinValue = 0.1
        SettablePercentOfPeakTextBox.MaxValue = 99.9
        SettablePercentOfPeakTextBox.FormatString = "f1"

        WindowSizeTextBox.MinValue = 100.0
        WindowSizeTextBox.MaxValue = 1000.0
        WindowSizeTextBox.FormatString = "f1"

        PictureBoxVideo.PeakMarkerOn = True
        PictureBoxVideo.CentroidMarkerOn = True
        PictureBoxVideo.PeakBorderOn = True
        PictureBoxVideo.CentroidBorderOn = True

        Beam1ResultsPanel.Text = "Beam 1 (x)"
        Beam2ResultsPanel.Text = "Beam 2 (+)"
    End Sub

#Region "InitPack/Unpack implementation"
    ''' <summary>
    ''' Saves the log panel's settings as a nested table under "Object0", keyed by its Text, then
    ''' the two numeric settings. The two Try blocks are separate so a failure in the first still
    ''' lets the settings be saved; Hashtable.Add throws on a key already present, which lands in
    ''' these catches.
    ''' </summary>
    Friend Overrides Sub InitPack(ByVal tbl As Hashtable)
        Try
            MyBase.InitPack(tbl)
            Dim t As Hashtable = New Hashtable
            t.Add("Type", Me.LogUserControl.GetType.ToString)
            t.Add("Key", LogUserControl.Text)
            LogUserControl.InitPack(t)
            tbl.Add("Object0", t)
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "InitPack 1")
        End Try

        Try
            tbl.Add("SettablePercentOfPeakValue", mSettablePercentOfPeak)
            tbl.Add("WindowSizeValue", mWindowSize)
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "InitPack 2")
        End Try
    End Sub

    Protected Overrides Sub InitUnpack(ByVal tbl As Hashtable)
        Try
            MyBase.InitUnpack(tbl)
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "InitUnpack 0")
        End Try

        Dim cnt As Integer

        Try

            cnt = 0
            Dim key As String = "Object0"
            ' Walks Object0, Object1 and so on, stopping at the first missing index; only the
            ' entry whose Key matches the log panel's Text is applied, and the others are skipped.
            Do While tbl.Contains(key)

                Dim t As Hashtable = CType(ExtractSettingFromHashtable(tbl, key), Hashtable)

                Dim typeStr, keyStr As String
                typeStr = CStr(ExtractSettingFromHashtable(t, "Type"))
                keyStr = CStr(ExtractSettingFromHashtable(t, "Key"))
                If keyStr = LogUserControl.Text Then LogUserControl.InitUnpack(t)

                cnt = cnt + 1
                key = "Object" & cnt
            Loop
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "InitUnpack 1")
        End Try

        ' A missing key keeps the field's default (50.0 or 1000.0), and the value is pushed into
        ' the text box either way so the field and the box agree.
        Try
            If tbl.Contains("SettablePercentOfPeakValue") Then
                mSettablePercentOfPeak = CDbl(ExtractSettingFromHashtable(tbl, "SettablePercentOfPeakValue"))
            End If
            SettablePercentOfPeakTextBox.Value = mSettablePercentOfPeak
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "InitUnpack 2")
        End Try

        Try
            If tbl.Contains("WindowSizeValue") Then
                mWindowSize = CDbl(ExtractSettingFromHashtable(tbl, "WindowSizeValue"))
            End If
            WindowSizeTextBox.Value = mWindowSize
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "InitUnpack 3")
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' These are cached from the text boxes: Update reads the percent box every frame, while the
    ''' window size changes only through the ValueChanged handler.
    ''' </summary>
    Private mSettablePercentOfPeak As Double = 50.0
    Private mWindowSize As Double = 1000.0
    Private mCsvCulture As System.Globalization.CultureInfo
    Private mPictureData As Bitmap

    ''' <summary>
    ''' Order matters here: the first beam must be found before FindNextPeak can search around its
    ''' window.
    ''' </summary>
    Friend Overrides Sub Update(ByVal frame As CALVATRA.Video.VideoFrame)
        Dim CurrentBeams(1) As Aperture.ApertureBase

        MyBase.Update(frame)

        CurrentBeams(0) = FindPeak(mWindowSize, mSupervisor.RegionOfInterest.GetAperture(frame))
        CurrentBeams(1) = FindNextPeak(mWindowSize, frame, CurrentBeams(0))

        mSettablePercentOfPeak = SettablePercentOfPeakTextBox.Value
        Beam1ResultsPanel.SettablePercentOfPeak = mSettablePercentOfPeak
        Beam2ResultsPanel.SettablePercentOfPeak = mSettablePercentOfPeak

        Dim I As Integer = 0
        If ((CurrentBeams(1).Left < CurrentBeams(0).Left) Or _
            ((CurrentBeams(1).Left = CurrentBeams(0).Left) And (CurrentBeams(1).Top < CurrentBeams(0).Top))) Then I = 1

        ' set CSV culture
        If gl_bCsvLocalCulture Then
            mCsvCulture = System.Globalization.CultureInfo.CurrentCulture
        Else
            mCsvCulture = New System.Globalization.CultureInfo("en-US")
        End If

        ' The log line is built in order: the timestamp in seconds and hundredths with "B1;", Beam
        ' 1's LogData, "B2;", Beam 2's LogData, and then SendMessage. The culture chosen above
        ' sets the decimal separator.
        LogUserControl.Message = "TS=" + frame.TimeStamp.ToString("ss.ff", mCsvCulture) + ";B1;"
        Beam1ResultsPanel.Update(CurrentBeams(I))
        LogUserControl.Message = "B2;"
        Beam2ResultsPanel.Update(CurrentBeams((1 - I)))
        LogUserControl.SendMessage()

        Update2D(frame, CurrentBeams(I), CurrentBeams((1 - I)))
    End Sub

    Private Sub Update2D(ByVal frame As CALVATRA.Video.VideoFrame, ByVal region1 As Aperture.ApertureBase, ByVal region2 As Aperture.ApertureBase)

        Try

            If CBool(LogErrors And LogReaderWriterLockWaits) Then LogWriterLockRequestToErrorLog("PictureBoxVideo", Me, "Update")
            ' If acquiring the lock throws, the inner Try is never entered, so ReleaseWriterLock
            ' runs only after a successful acquire; that failure is handled by the outer catches.
            PictureBoxVideo.AcquireWriterLock(30)
            If CBool(LogErrors And LogReaderWriterLockWaits) Then LogGotWriterLockToErrorLog("PictureBoxVideo", True, Me, "Update")

            Try
                ' The scale factors map frame pixels to the box; for example, a 640×480 frame
                ' drawn into the 320×240 box gives 0.5 and 0.5.
                mPictureData = frame.GetBitmap(PictureBoxVideo.Width, PictureBoxVideo.Height, CDbl(PictureBoxVideo.Width) / CDbl(frame.Width), CDbl(PictureBoxVideo.Height) / CDbl(frame.Height))

                PictureBoxVideo.Image = mPictureData
                mLastUpdated = Now
                PictureBoxVideo.LastUpdated = mLastUpdated
                SetMarkersPosition(region1, region2)
                PictureBoxVideo.Invalidate()
            Catch ex As Exception
                If CBool(LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "Update 0")
            Finally
                PictureBoxVideo.ReleaseWriterLock()
                If CBool(LogErrors And LogReaderWriterLockWaits) Then LogReleaseWriterLockToErrorLog("PictureBoxVideo", Me, "Update")
            End Try
        Catch ex As InvalidOperationException
            If CBool(LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "Update 1")
        Catch ex As ApplicationException
            If CBool(LogErrors And LogReaderWriterLockWaits) Then LogGotReaderLockToErrorLog("PictureBoxVideo", False, Me, "Update")
            If CBool(LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "Update 2")
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "Update 3")
        End Try
    End Sub

    ''' <summary>
    ''' Places the window in two passes. It first centres a square window of windowsize/1000 on the
    ''' peak, then re-centres it on the centroid measured on that resized window, so the returned
    ''' region is centred on the centroid, not the peak. The maximum of 1000.0 gives a 1.0 by 1.0
    ''' window.
    ''' </summary>
    Private Function FindPeak(ByVal windowsize As Double, ByVal region As Aperture.ApertureBase) As Aperture.ApertureBase
        Dim x As Double = region.GetPeakLocation(Axis.X)
        Dim y As Double = region.GetPeakLocation(Axis.Y)
        Dim peak As Aperture.DPoint = New DPoint(x, y)
        region.Height = windowsize / 1000.0
        region.Width = windowsize / 1000.0
        region.Center = peak

        Dim x1 As Double = region.GetCentroidLocation(Axis.X, 0.007)
        Dim y1 As Double = region.GetCentroidLocation(Axis.Y, 0.007)
        Dim centroid As Aperture.DPoint = New DPoint(x1, y1)
        region.Center = centroid

        Return region
    End Function

    ''' <summary>
    ''' Builds four copies of the region of interest, anchored top-left and cut to the bands left
    ''' of, above, below and right of the first window. FindPeak then runs in the band with the
    ''' highest peak power density. Y grows upward here, so a window's bottom edge is Top - Height.
    ''' </summary>
    Private Function FindNextPeak(ByVal windowsize As Double, ByVal frame As CALVATRA.Video.VideoFrame, ByVal interior As Aperture.ApertureBase) As Aperture.ApertureBase
        Dim ipeak As Integer = 0
        Dim maxpower As Double = 0.0
        Dim tmp As Double
        Dim regions(3) As Aperture.ApertureBase
        For i As Integer = 0 To 3
            regions(i) = mSupervisor.RegionOfInterest.GetAperture(frame)
            regions(i).Anchor = AnchorType.TopLeft
        Next i
        ' Example for the horizontal bands: ROI Left 0 and Width 10 with window Left 3 and Width 1
        ' give a left band from 0 to 3 and a right band starting at 4 with width 10 - 1 - 3 = 6,
        ' ending at 10.
        regions(0).Width = interior.Left - regions(0).Left
        regions(1).Height = regions(1).Top - interior.Top
        regions(2).Top = interior.Top - interior.Height
        regions(2).Height = regions(2).Height - interior.Height - regions(1).Height
        regions(3).Left = interior.Left + interior.Width
        regions(3).Width = regions(3).Width - interior.Width - regions(0).Width

        ' Strictly greater keeps the earliest band on ties, and if no band exceeds 0 the left band
        ' (index 0) is used.
        For i As Integer = 0 To 3
            tmp = regions(i).GetPeakPowerDensity()
            If tmp > maxpower Then maxpower = tmp : ipeak = i
        Next i

        Return FindPeak(windowsize, regions(ipeak))
    End Function

#Region "Set markers Functions"

    ''' <summary>
    ''' Converts each region's centre to picture pixels: its offset from the view centre in pixel
    ''' units, rounded, plus the box's middle (Width - 1) / 2, with y inverted. For example, Width
    ''' 320 and x ten pixel widths right of XOffCenter give 10 + 159.5 = 169.5. Beam 1 drives the
    ''' centroid marker and border and Beam 2 the peak marker and border, both placed at FindPeak's
    ''' centroid-centred windows.
    ''' </summary>
    Private Sub SetMarkersPosition(ByVal region1 As Aperture.ApertureBase, ByVal region2 As Aperture.ApertureBase)
        ' calculation centroid marker
        Dim x As Double = region1.Center.X
        Dim x1 As Double
        Dim y As Double = region1.Center.Y
        Dim y1 As Double

        x1 = System.Math.Round((x - PictureBoxVideo.XOffCenter) / PictureBoxVideo.PixelWidth) + ((PictureBoxVideo.Width - 1.0) / 2.0)
        y1 = System.Math.Round((PictureBoxVideo.YOffCenter - y) / PictureBoxVideo.PixelHeight) + ((PictureBoxVideo.Height - 1.0) / 2.0)
        PictureBoxVideo.CentroidPosition = New Aperture.DPoint(x1, y1)
        PictureBoxVideo.CentroidBorderWidth = CInt(region1.Width / PictureBoxVideo.PixelWidth)
        PictureBoxVideo.CentroidBorderHeight = CInt(region1.Height / PictureBoxVideo.PixelHeight)

        ' calculation peak marker
        x = region2.Center.X
        y = region2.Center.Y
        x1 = System.Math.Round((x - PictureBoxVideo.XOffCenter) / PictureBoxVideo.PixelWidth) + ((PictureBoxVideo.Width - 1.0) / 2.0)
        y1 = System.Math.Round((PictureBoxVideo.YOffCenter - y) / PictureBoxVideo.PixelHeight) + ((PictureBoxVideo.Height - 1.0) / 2.0)
        PictureBoxVideo.PeakPosition = New Aperture.DPoint(x1, y1)
        PictureBoxVideo.PeakBorderWidth = CInt(region2.Width / PictureBoxVideo.PixelWidth)
        PictureBoxVideo.PeakBorderHeight = CInt(region2.Height / PictureBoxVideo.PixelHeight)
    End Sub

#End Region

    ''' <summary>
    ''' The update thread runs only when mIndependentThread is set, but the activation thread always
    ''' starts. Both are background threads, so neither keeps the process alive on exit.
    ''' </summary>
    Protected Overrides Sub Startup()
        If mIndependentThread Then
            ' Create an instance of the Thread class to
            ' run a method in a separate thread.
            mContinueThread = True
            mStart = New System.Threading.ThreadStart(AddressOf Cycle)
            mThread = New System.Threading.Thread(mStart)
            mThread.Name = "calvatraDoublePeakUpdate"
            mThread.IsBackground = True
            mThread.Priority = Threading.ThreadPriority.Lowest
            If CBool(LogErrors And LogThreadInfo) Then LogEventToErrorLog("Next line starts thread ""calvatraDoublePeakUpdate""", Me, "DoublePeak_Load")
            mThread.Start()
            If CBool(LogErrors And LogThreadInfo) Then LogEventToErrorLog("Previous line started thread ""calvatraDoublePeakUpdate""", Me, "DoublePeak_Load")
        End If
        mActivateMe = New System.Threading.Thread(AddressOf ActivateMe)
        mActivateMe.Name = "calvatraDoublePeakActivate"
        mActivateMe.IsBackground = True
        If CBool(LogErrors And LogThreadInfo) Then LogEventToErrorLog("Next line starts thread ""calvatraDoublePeakActivate""", Me, "DoublePeak_Load")
        mActivateMe.Start()
        If CBool(LogErrors And LogThreadInfo) Then LogEventToErrorLog("Previous line started thread ""calvatraDoublePeakActivate""", Me, "DoublePeak_Load")
    End Sub

    ''' <summary>
    ''' Forwards each panel's log text into the message that Update is assembling between its own
    ''' parts.
    ''' </summary>
    Private Sub BeamResultsPanel_LogData(ByVal msg As String) Handles Beam2ResultsPanel.LogData, Beam1ResultsPanel.LogData
        LogUserControl.Message = msg
    End Sub

    ''' <summary>
    ''' Handles both text boxes, but only the window size is copied here; a percent change reaches
    ''' the panels on the next Update.
    ''' </summary>
    Private Sub WindowSizeTextBox_ValueChanged(ByVal value As Double) Handles WindowSizeTextBox.ValueChanged, SettablePercentOfPeakTextBox.ValueChanged
        mWindowSize = WindowSizeTextBox.Value
        StartDelayedUpdate()
    End Sub

    Private Sub mSupervisor_RegionOfInterestChangedEvent() Handles mSupervisor.RegionOfInterestChangedEvent
        StartDelayedUpdate()
    End Sub

    ''' <summary>
    ''' Clicks on the picture, the panels, the group box or the form itself all give the form focus.
    ''' </summary>
    Private Sub PictureBoxVideo_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBoxVideo.MouseDown
        Me.Focus()
    End Sub

    Private Sub UserControls_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Beam1ResultsPanel.MouseDown, Beam2ResultsPanel.MouseDown, LogUserControl.MouseDown
        Me.Focus()
    End Sub

    Private Sub GroupBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GroupBox1.MouseDown
        Me.Focus()
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        Me.Focus()
        MyBase.OnMouseDown(e)
    End Sub

End Class
