Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Threading
Imports System.Globalization

''' <summary>
''' Form class with no overview line of its own, since its file starts with unnumbered option lines.
''' Each accepted frame flows from Update through CheckNeedToUpdateData, GetBeamWanderData,
''' AddDataToLog, UpdateBWGraph and UpdateResultsLabels. Two background threads, LimitReached and
''' PeriodReached, end the log and write period summaries, and they share mLogSettings with the
''' frame path under its mutexes.
''' </summary>
Friend Class BeamWander
    Inherits Display

    'Closing mutex
    Private mCloseMutex As New Mutex
    ''' <summary>
    ''' Holds the latest centroid and its derived statistics in unconverted units. Conversion to
    ''' microradians happens only when a value is shown, plotted or logged, so switching units never
    ''' rewrites this data.
    ''' </summary>
    Private mBWData As New BWResults.BWData
    ''' <summary>
    ''' One flag per result row. The check handlers set these, and they decide which rows are shown,
    ''' which columns the log header contains and which values each log row and summary writes.
    ''' </summary>
    Private mLabelsToDisplay As New BWResults.BWLabelsToDisplay
    ''' <summary>
    ''' Chosen when a log starts, either the current culture or en-US. Every time stamp and number
    ''' written to the log uses it, so the numbers and the separator in mCsvSep come from the same
    ''' culture.
    ''' </summary>
    Private mCsvCulture As CultureInfo
    Private mCsvSep As String
    ''' <summary>
    ''' 0 means microns and 1 means microradians. Any other value leaves the unit labels untouched,
    ''' but the code still takes the non-zero branch and converts.
    ''' </summary>
    Private mUnits As Integer
    ''' <summary>
    ''' nUnits indexes marrUnits (0 Hours, 1 Minutes, 2 Seconds) and nValue is the count.
    ''' Util.ConvertTimeToMilliSec turns it into the sleep time of the limit thread.
    ''' </summary>
    Private mLimitDuration As New UtilFun.TimeDuration
    Private mPeriodDuration As New UtilFun.TimeDuration
    Private mPp As BeamWanderTabPage
    ''' <summary>
    ''' Seconds between accepted frames, where 0 means every frame. MakeTrackingControlsInRange
    ''' keeps it no larger than the period in seconds.
    ''' </summary>
    Private mRateValue As Integer
    Private mLogSettings As New BWResults.BWLogSettings
    ''' <summary>
    ''' Records whether the limit and period threads exist, their sleep times in milliseconds, and
    ''' the flag that asks TimerTracking_Tick to restart them after a duration change.
    ''' </summary>
    Private TrackingThreads As New BWResults.BWTrackingThreads
    ''' <summary>
    ''' Graph output is enabled only while this is True. Startup sets it, and any exception from the
    ''' graph control clears it for the rest of the form's life.
    ''' </summary>
    Private mContinuePlotting As Boolean
    ''' <summary>
    ''' Total distance = user input (mm) + internal distance for the camera model. Divided by 1000
    ''' it becomes the metre value that converts a micron offset to microradians.
    ''' </summary>
    Private LaserCamDist As New BWResults.BWRadiansDistance

    ''' <summary>
    ''' Indexed by the nUnits value of a TimeDuration, so the order must match the 0/1/2 codes used
    ''' in InitUnpack.
    ''' </summary>
    Private marrUnits() As String = {"Hours", "Minutes", "Seconds"}

    ''' <summary>
    ''' Running statistics per axis. AddValueToStats updates dAverage and dStdDev, and ResetStats
    ''' empties them when Clear runs or a period or limit ends.
    ''' </summary>
    Private mStatsDataX As New UtilFun.StatisticsData
    Private mStatsDataY As New UtilFun.StatisticsData
    ''' <summary>
    ''' Per-axis step distance, distance from mean and largest point-to-point spread. These need the
    ''' current average copied in before each new value is added.
    ''' </summary>
    Private mDistStatsDataX As New UtilFun.DistanceData
    Private mDistStatsDataY As New UtilFun.DistanceData
    Private mUtilFun As New UtilFun.UtilFun
    ''' <summary>
    ''' Wall-clock time at which the next frame will be accepted. CheckNeedToUpdateData compares it
    ''' with Now and moves it forward by mRateValue seconds after each accepted frame.
    ''' </summary>
    Private mNextUpdate As Date
    ''' <summary>
    ''' Full sensor extent, (Width + 1) × PixelWidth × 1000. Half of it becomes a symmetric fixed
    ''' axis range; for example Width 1279 and PixelWidth 0.0052 give 6656, so the axis runs from
    ''' −3328 to 3328.
    ''' </summary>
    Private mdDefaultWidth As Double
    Private mdDefaultHeight As Double
    ''' <summary>
    ''' True from construction or Clear until the next frame is accepted. It forces that frame
    ''' through, makes Update launch the timing threads, and stops the check handlers from showing
    ''' reset zeros.
    ''' </summary>
    Private mbFirstValue As Boolean = True
    ''' <summary>
    ''' Set when Clear runs automatically while the display is frozen. TreatUnfreeze then wipes the
    ''' labels and graph, so frozen values stay on screen until the user unfreezes.
    ''' </summary>
    Private mbNeedToClearOnUnfreeze As Boolean = False
    ''' <summary>
    ''' Becomes True once InitUnpack has read a saved log path. A later unpack without that key then
    ''' keeps the path instead of blanking it.
    ''' </summary>
    Private mbLogPathInitialized As Boolean = False
    ''' <summary>
    ''' Set when the limit thread freezes the display at the end of a log. While it is True, Clear
    ''' only marks the next value as first and keeps the final results visible.
    ''' </summary>
    Private mbFreezeAfterLog As Boolean = False

#Region " Init General "
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Restoring constructor: builds the form and tab page through the supervisor overload, then
    ''' keeps the settings table in mInitTable.
    ''' </summary>
    Public Sub New(ByVal supervisor As ControlPanel, ByVal tbl As Hashtable)
        Me.New(supervisor)
        mInitTable = tbl
    End Sub

    ''' <summary>
    ''' Adds a BeamWanderTabPage to the supervisor's tab control and selects it. It then fills the
    ''' page with defaults: every result shown, a 6-hour limit, a 1-hour period, one sample per
    ''' second, microns, auto scale and CSV logging. Finally it resets data, names the first log
    ''' file and starts the progress timer.
    ''' </summary>
    Friend Sub New(ByVal supervisor As ControlPanel)
        Me.New()

        mSupervisor = supervisor
        mPropertyPage = New BeamWanderTabPage(Me)

        'Add new property page to supervisor and init class
        mSupervisor.TabControl1.SuspendLayout()
        mSupervisor.TabControl1.Controls.Add(mPropertyPage)
        mSupervisor.TabControl1.ResumeLayout()
        mSupervisor.TabControl1.SelectedTab = mPropertyPage

        mVideoSource = mSupervisor.VideoSource
        ' mCamera is set only when the video source is a camera. mVideoSource itself is used
        ' without that check for sizes, serial number and model.
        If (TypeOf mVideoSource Is Video.Camera) Then
            mCamera = CType(mVideoSource, Video.Camera)
        End If

        Dim pp As BeamWanderTabPage = CType(mPropertyPage, BeamWanderTabPage)
        mPp = pp

        mPp.CentroidLocationCheckBox.CheckState = CheckState.Checked
        mPp.MeanCentroidCheckBox.CheckState = CheckState.Checked
        mPp.StdDevCheckBox.CheckState = CheckState.Checked
        mPp.DistanceFromLastCheckBox.CheckState = CheckState.Checked
        mPp.DistanceFromMeanCheckBox.CheckState = CheckState.Checked
        mPp.LargestPtoPCheckBox.CheckState = CheckState.Checked

        ' These defaults must agree with mLimitDuration and mPeriodDuration below: nUnits 0
        ' matches the "Hours" label, and nValue matches the text box value.
        mPp.LimitTimeLabel.Text = "Hours"
        mPp.LimitIntegerTextBox.MaxValue = 500
        mPp.LimitIntegerTextBox.MinValue = 1
        mPp.LimitIntegerTextBox.Value = 6
        mLimitDuration.nUnits = 0
        mLimitDuration.nValue = 6

        mPp.PeriodTimeLabel.Text = "Hours"
        mPp.PeriodIntegerTextBox.MaxValue = 500
        mPp.PeriodIntegerTextBox.MinValue = 1
        mPp.PeriodIntegerTextBox.Value = 1
        mPeriodDuration.nUnits = 0
        mPeriodDuration.nValue = 1

        ' The rate is in seconds. 0 means every frame, and InitUnpack later limits saved values to
        ' the range 0 to 60.
        mPp.RateHScrollBar.Minimum = 0
        mPp.RateHScrollBar.Maximum = 69
        mPp.RateHScrollBar.Value = 1
        mPp.RateDisplayLabel.Text = "Every 1 sec"
        mRateValue = 1

        mUnits = 0
        mPp.UnitsLabel.Text = "Microns"
        ' The distance-to-laser controls only matter for microradians, so they start disabled
        ' while the units are microns.
        mPp.LabelDistanceToLaser.Enabled = False
        Me.UnitsLabel.Text = "Units Microns"
        mPp.DistanceSetupButton.Enabled = False

        mPp.CenterButton.Enabled = False
        mPp.DecenterButton.Enabled = False

        mPp.AutoScaleCheckBox.Checked = True
        Me.AxCWGraph1.Axes("XAxis").AutoScale = True
        Me.AxCWGraph1.Axes("YAxis-1").AutoScale = True

        mLogSettings.nLogType = 0
        mPp.LogProgressBar.Minimum = 0
        mPp.LogProgressBar.Maximum = 100
        mPp.LogProgressBar.Value = 0

        ' Computed here as the first reference. TreatFrameSizeChanged recomputes it on every frame
        ' and compares it with this value to detect a change of frame size.
        mdDefaultWidth = (mVideoSource.Width + 1) * mVideoSource.PixelWidth * 1000.0
        mdDefaultHeight = (mVideoSource.Height + 1) * mVideoSource.PixelHeight * 1000.0

        ' Resets values and statistics before ClearResultsLabels and InitLogFileName. The log name
        ' needs the video source's serial number, so mVideoSource must already be assigned.
        ResetBWData()
        ResetStats()

        ClearResultsLabels()
        InitLogFileName()

        ' Internal distance for this camera model plus a default user distance of 10 mm.
        ' ConvertToMicroRadians falls back to the same 10 mm when the total is 0.
        LaserCamDist.dLaserCameraInternalDist = BWResults.LaserCameraInternalDistance(mVideoSource.Model)

        LaserCamDist.dLaserCameraUserInputDistmm = 10.0

        LaserCamDist.dLaserCameraTotalDistmm = LaserCamDist.dLaserCameraUserInputDistmm + LaserCamDist.dLaserCameraInternalDist
        mPp.LabelDistanceToLaser.Text = LaserCamDist.dLaserCameraTotalDistmm.ToString("f2") & "mm"

        SetGraphCaption()
        ' Sets the number of points the XY chart keeps.
        Me.AxCWGraph1.ChartLength = 100000

        ' TimerTracking acts as a one-shot delay, started by the property setters. TimerProgress
        ' ticks once a second for the whole life of the form to move the log progress bar.
        TimerTracking.Interval = 5
        mNextUpdate = Now

        TimerProgress.Interval = 1000       'in ms
        TimerProgress.Enabled = True

        AddHandler pp.PrintButton.Click, AddressOf Print
        AddHandler pp.SaveButton.Click, AddressOf FileSave

    End Sub

    ''' <summary>
    ''' Writes every user setting under a fixed key. InitUnpack reads the same keys back, so a key
    ''' renamed here must also be renamed there. Adding a key that already exists throws; the
    ''' exception is logged and the remaining keys are not written.
    ''' </summary>
    Friend Overrides Sub InitPack(ByVal tbl As Hashtable)
        Try
            MyBase.InitPack(tbl)

            tbl.Add("CentroidLocation", mPp.CentroidLocationCheckBox.Checked)
            tbl.Add("MeanCentroid", mPp.MeanCentroidCheckBox.Checked)
            tbl.Add("StdDev", mPp.StdDevCheckBox.Checked)
            tbl.Add("DistanceFromLast", mPp.DistanceFromLastCheckBox.Checked)
            tbl.Add("DistanceFromMean", mPp.DistanceFromMeanCheckBox.Checked)
            tbl.Add("LargestPtoP", mPp.LargestPtoPCheckBox.Checked)

            tbl.Add("FreezeWhenFinishedLogging", mPp.mbFreezeWhenFinishedLogging)

            tbl.Add("LimitsUnits", mLimitDuration.nUnits)
            tbl.Add("LimitsValue", mLimitDuration.nValue)

            tbl.Add("PeriodUnits", mPeriodDuration.nUnits)
            tbl.Add("PeriodValue", mPeriodDuration.nValue)

            tbl.Add("RateValue", mRateValue)

            tbl.Add("LogType", mLogSettings.nLogType)
            tbl.Add("LogFileFullPathName", mLogSettings.strLogFileFullPathName)

            tbl.Add("AutoScale", mPp.AutoScaleCheckBox.Checked)
            tbl.Add("Units", mUnits)
            tbl.Add("LaserCamDist", LaserCamDist.dLaserCameraUserInputDistmm)

        Catch ex As Exception
            If (LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "InitPack")
        End Try
    End Sub

    ''' <summary>
    ''' Restores each setting in its own Try block, so one missing or malformed entry never stops
    ''' the rest. Out-of-range unit codes fall back to Hours, and an out-of-range rate falls back to
    ''' 1 second. It ends with MakeTrackingControlsInRange so the restored period never exceeds the
    ''' limit and the rate never exceeds the period.
    ''' </summary>
    Protected Overrides Sub InitUnpack(ByVal tbl As Hashtable)

        Try
            MyBase.InitUnpack(tbl)
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "InitUnpack 0")
        End Try

        Try
            If (tbl.Contains("CentroidLocation")) Then
                mPp.CentroidLocationCheckBox.Checked = Globals.ExtractSettingFromHashtable(tbl, "CentroidLocation")
            End If

        Catch ex As Exception
            If (LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "InitUnpack 1")
        End Try

        Try
            If (tbl.Contains("MeanCentroid")) Then
                mPp.MeanCentroidCheckBox.Checked = Globals.ExtractSettingFromHashtable(tbl, "MeanCentroid")
            End If

        Catch ex As Exception
            If (LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "InitUnpack 2")
        End Try

        Try
            If (tbl.Contains("StdDev")) Then
                mPp.StdDevCheckBox.Checked = Globals.ExtractSettingFromHashtable(tbl, "StdDev")
            End If

        Catch ex As Exception
            If (LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "InitUnpack 3")
        End Try

        Try
            If (tbl.Contains("DistanceFromLast")) Then
                mPp.DistanceFromLastCheckBox.Checked = Globals.ExtractSettingFromHashtable(tbl, "DistanceFromLast")
            End If

        Catch ex As Exception
            If (LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "InitUnpack 4")
        End Try

        Try
            If (tbl.Contains("DistanceFromMean")) Then
                mPp.DistanceFromMeanCheckBox.Checked = Globals.ExtractSettingFromHashtable(tbl, "DistanceFromMean")
            End If

        Catch ex As Exception
            If (LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "InitUnpack 5")
        End Try

        Try
            If (tbl.Contains("LargestPtoP")) Then
                mPp.LargestPtoPCheckBox.Checked = Globals.ExtractSettingFromHashtable(tbl, "LargestPtoP")
            End If

        Catch ex As Exception
            If (LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "InitUnpack 6")
        End Try

        Try
            If (tbl.Contains("FreezeWhenFinishedLogging")) Then
                mPp.mbFreezeWhenFinishedLogging = Globals.ExtractSettingFromHashtable(tbl, "FreezeWhenFinishedLogging")
            End If

        Catch ex As Exception
            If (LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "InitUnpack 6a")
        End Try


        Try
            If tbl.Contains("LimitsUnits") Then
                mLimitDuration.nUnits = Globals.ExtractSettingFromHashtable(tbl, "LimitsUnits")
                ' Range of the limit box for each unit: 1 to 500 hours, 1 to 100 minutes, or 10 to
                ' 100 seconds. The limit can therefore never be shorter than 10 seconds.
                If mLimitDuration.nUnits = 0 Then
                    mPp.LimitTimeLabel.Text = "Hours"
                    mPp.LimitIntegerTextBox.MaxValue = 500
                    mPp.LimitIntegerTextBox.MinValue = 1
                ElseIf mLimitDuration.nUnits = 1 Then
                    mPp.LimitTimeLabel.Text = "Minutes"
                    mPp.LimitIntegerTextBox.MaxValue = 100
                    mPp.LimitIntegerTextBox.MinValue = 1
                ElseIf mLimitDuration.nUnits = 2 Then
                    mPp.LimitTimeLabel.Text = "Seconds"
                    mPp.LimitIntegerTextBox.MaxValue = 100
                    mPp.LimitIntegerTextBox.MinValue = 10
                Else
                    mPp.LimitTimeLabel.Text = "Hours"
                    mPp.LimitIntegerTextBox.MaxValue = 500
                    mPp.LimitIntegerTextBox.MinValue = 1
                    mLimitDuration.nUnits = 0
                End If

            End If

        Catch ex As Exception
            If (LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "InitUnpack 7")
        End Try

        Try
            If tbl.Contains("LimitsValue") Then
                mLimitDuration.nValue = Globals.ExtractSettingFromHashtable(tbl, "LimitsValue")
                ' Sets the value only after the units block has adjusted MinValue and MaxValue, so
                ' a value valid only for the saved units is not checked against the defaults.
                mPp.LimitIntegerTextBox.Value = mLimitDuration.nValue

            End If


        Catch ex As Exception
            If (LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "InitUnpack 8")
        End Try

        Try
            If (tbl.Contains("PeriodUnits")) Then
                mPeriodDuration.nUnits = Globals.ExtractSettingFromHashtable(tbl, "PeriodUnits")
                If (mPeriodDuration.nUnits = 0) Then
                    mPp.PeriodTimeLabel.Text = "Hours"
                    mPp.PeriodIntegerTextBox.MaxValue = 500
                    mPp.PeriodIntegerTextBox.MinValue = 1
                ElseIf (mPeriodDuration.nUnits = 1) Then
                    mPp.PeriodTimeLabel.Text = "Minutes"
                    mPp.PeriodIntegerTextBox.MaxValue = 100
                    mPp.PeriodIntegerTextBox.MinValue = 1
                ElseIf (mPeriodDuration.nUnits = 2) Then
                    mPp.PeriodTimeLabel.Text = "Seconds"
                    mPp.PeriodIntegerTextBox.MaxValue = 100
                    ' Unlike the limit, the period may go down to 1 second.
                    ' MakeTrackingControlsInRange later pulls it down to the limit if it is
                    ' longer.
                    mPp.PeriodIntegerTextBox.MinValue = 1
                Else
                    mPp.PeriodTimeLabel.Text = "Hours"
                    mPp.PeriodIntegerTextBox.MaxValue = 500
                    mPp.PeriodIntegerTextBox.MinValue = 1
                    mPeriodDuration.nUnits = 0
                End If

            End If

        Catch ex As Exception
            If (LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "InitUnpack 9")
        End Try

        Try
            If (tbl.Contains("PeriodValue")) Then
                mPeriodDuration.nValue = Globals.ExtractSettingFromHashtable(tbl, "PeriodValue")
                mPp.PeriodIntegerTextBox.Value = mPeriodDuration.nValue
            End If


        Catch ex As Exception
            If (LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "InitUnpack 10")
        End Try

        Try
            If (tbl.Contains("RateValue")) Then
                mRateValue = Globals.ExtractSettingFromHashtable(tbl, "RateValue")
                ' A saved rate outside 0 to 60 seconds becomes 1, and the scroll bar and its
                ' caption follow. For example 75 becomes "Every 1 sec".
                If (mRateValue < 0 Or mRateValue > 60) Then mRateValue = 1
                mPp.RateHScrollBar.Value = mRateValue
                If (mRateValue = 0) Then
                    mPp.RateDisplayLabel.Text = "Every update"
                ElseIf (mRateValue = 1) Then
                    mPp.RateDisplayLabel.Text = "Every " & mRateValue.ToString & " sec"
                Else
                    mPp.RateDisplayLabel.Text = "Every " & mRateValue.ToString & " secs"
                End If

            End If

        Catch ex As Exception
            If (LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "InitUnpack 11")
        End Try

        Try
            If (tbl.Contains("LogType")) Then
                mLogSettings.nLogType = Globals.ExtractSettingFromHashtable(tbl, "LogType")
                If (mLogSettings.nLogType = 0) Then
                    mPp.LogTypeLabel.Text = "csv"
                Else
                    mPp.LogTypeLabel.Text = "text"
                End If
            End If

        Catch ex As Exception
            If (LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "InitUnpack 12")
        End Try

        ' Rebuilds the log path from the saved name. Util.LogFileNameIncrement either returns True
        ' with a new path, whose name without suffix becomes the page label, or returns False, in
        ' which case numbering restarts at prefix + "0001" + suffix in LogPath.
        Try
            If (tbl.Contains("LogFileFullPathName")) Then
                mLogSettings.strLogFileFullPathName = Globals.ExtractSettingFromHashtable(tbl, "LogFileFullPathName")
                mbLogPathInitialized = True
            ElseIf (mbLogPathInitialized = False) Then
                mLogSettings.strLogFileFullPathName = ""
            End If
            ' The log folder is created before the name is worked out, because
            ' Util.LogFileNameIncrement and the later File.Create need it to exist.
            If (Directory.Exists(LogPath) = False) Then
                Directory.CreateDirectory(LogPath)
            End If
            Dim strSuffix As String

            If mLogSettings.nLogType = 0 Then
                strSuffix = gl_LogCsvFileSuffixStr
            Else
                strSuffix = gl_LogTxtFileSuffixStr
            End If

            Dim bLastLogFileReached As Boolean
            Dim strNewFilePath As String

            bLastLogFileReached = Util.LogFileNameIncrement(mLogSettings.strLogFileFullPathName, mLogSettings.LogBWFilePrefixStr, strSuffix, strNewFilePath)

            If bLastLogFileReached Then
                mLogSettings.strLogFileFullPathName = strNewFilePath
                Dim bTotalOK As Boolean
                Dim strPath, strFileName As String
                Dim strResult As String
                bTotalOK = Util.GetPathAndFileName(mLogSettings.strLogFileFullPathName, strPath, strFileName)
                If bTotalOK = False Then
                    ' Jumps past the label update to the AutoScale restore. The path is still
                    ' assigned, but the page keeps its previous display name.
                    GoTo InitUnpackErr1
                End If
                Dim bNameOK As Boolean
                bNameOK = Util.GetFileNameWithoutSuffix(strFileName, strResult)
                If bNameOK = True Then
                    mPp.LogDisplayNameLabel.Text = strResult
                End If
            Else
                mLogSettings.strLogFileFullPathName = LogPath & "\" & mLogSettings.LogBWFilePrefixStr & "0001" & strSuffix
                mPp.LogDisplayNameLabel.Text = mLogSettings.LogBWFilePrefixStr & "0001"
            End If

        Catch ex As Exception
            If (LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "InitUnpack 13")
        End Try

InitUnpackErr1:

        Try
            If (tbl.Contains("AutoScale")) Then
                mPp.AutoScaleCheckBox.Checked = Globals.ExtractSettingFromHashtable(tbl, "AutoScale")
            End If

        Catch ex As Exception
            If (LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "InitUnpack 14")
        End Try
        Try
            If (tbl.Contains("Units")) Then
                ' Only 0 gives microns. Every other value takes the microradian branch and enables
                ' the distance controls, matching the non-zero test used by the conversion code.
                mUnits = Globals.ExtractSettingFromHashtable(tbl, "Units")
                If (mUnits = 0) Then
                    mPp.UnitsLabel.Text = "Microns"
                    mPp.LabelDistanceToLaser.Enabled = False
                    Me.UnitsLabel.Text = "Units Microns"
                    mPp.DistanceSetupButton.Enabled = False
                Else    'Units = 1
                    mPp.UnitsLabel.Text = "Microradians"
                    mPp.LabelDistanceToLaser.Enabled = True
                    Me.UnitsLabel.Text = "Units Microradians"
                    mPp.DistanceSetupButton.Enabled = True
                End If
                SetGraphCaption()
            End If

        Catch ex As Exception
            If (LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "InitUnpack 15")
        End Try

        Try
            If (tbl.Contains("LaserCamDist")) Then
                ' The saved value is only the user part. The internal distance for this camera
                ' model is added again, so a saved 25 mm with an internal distance of 5 mm
                ' displays as "30.00mm".
                LaserCamDist.dLaserCameraUserInputDistmm = Globals.ExtractSettingFromHashtable(tbl, "LaserCamDist")
                LaserCamDist.dLaserCameraTotalDistmm = LaserCamDist.dLaserCameraUserInputDistmm + LaserCamDist.dLaserCameraInternalDist
                mPp.LabelDistanceToLaser.Text = LaserCamDist.dLaserCameraTotalDistmm.ToString("f2") & "mm"
            End If

        Catch ex As Exception
            If (LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "InitUnpack 16")
        End Try

        Try
            MakeTrackingControlsInRange()

        Catch ex As Exception
            If (LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "InitUnpack 17")
        End Try

    End Sub

    Protected Overrides Sub InitUnpackEarly(ByVal tbl As Hashtable)

    End Sub

#End Region

#Region " Init Property Accessible "

    ''' <summary>
    ''' Switching units clears values and the graph. Plotted points are converted when they are
    ''' drawn, so points in the old unit would otherwise sit next to points in the new one.
    ''' </summary>
    Friend WriteOnly Property Units() As Integer
        Set(ByVal Value As Integer)
            mUnits = Value
            If (Value = 0) Then
                Me.UnitsLabel.Text = "Units Microns"
                SetGraphCaption()
                Clear()
            ElseIf (Value = 1) Then
                Me.UnitsLabel.Text = "Units Microradians"
                SetGraphCaption()
                Clear()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setter only stores the new duration and starts the one-shot TimerTracking. The tick then
    ''' clamps the controls and restarts any timing thread whose sleep time changed, so the work
    ''' runs on the UI timer rather than in the caller.
    ''' </summary>
    Friend Property LimitDuration() As UtilFun.TimeDuration
        Get
            LimitDuration = mLimitDuration
        End Get
        Set(ByVal NewDuration As UtilFun.TimeDuration)
            mLimitDuration = NewDuration
            TimerTracking.Enabled = True
            TrackingThreads.bCheckNeedToUpdateThreads = True
        End Set
    End Property

    Friend Property PeriodDuration() As UtilFun.TimeDuration
        Get
            PeriodDuration = mPeriodDuration
        End Get
        Set(ByVal NewDuration As UtilFun.TimeDuration)
            mPeriodDuration = NewDuration
            TimerTracking.Enabled = True
            TrackingThreads.bCheckNeedToUpdateThreads = True
        End Set
    End Property

    ''' <summary>
    ''' Only triggers the range check on the next TimerTracking tick. The new rate is used from the
    ''' following scheduled update, because mNextUpdate was already set with the old rate.
    ''' </summary>
    Friend WriteOnly Property RateValue() As Integer
        Set(ByVal Value As Integer)
            mRateValue = Value
            TimerTracking.Enabled = True
        End Set
    End Property

    ''' <summary>
    ''' Changing between CSV (0) and text (1) renames the pending log file, since the suffix depends
    ''' on the type.
    ''' </summary>
    Friend Property LogType() As Integer
        Get
            LogType = mLogSettings.nLogType
        End Get
        Set(ByVal Value As Integer)
            mLogSettings.nLogType = Value
            InitLogFileName()
        End Set
    End Property
    Friend ReadOnly Property LaserCameraInternalDist() As Double
        Get
            Return LaserCamDist.dLaserCameraInternalDist
        End Get
    End Property


    ''' <summary>
    ''' Updates the total used by every conversion. The page label showing the total is not
    ''' refreshed here, and values already plotted keep the old scale.
    ''' </summary>
    Friend Property LaserCameraUserInputDist() As Double
        Get
            Return LaserCamDist.dLaserCameraUserInputDistmm
        End Get

        Set(ByVal value As Double)
            LaserCamDist.dLaserCameraUserInputDistmm = value
            LaserCamDist.dLaserCameraTotalDistmm = LaserCamDist.dLaserCameraUserInputDistmm + LaserCamDist.dLaserCameraInternalDist
        End Set
    End Property


    ''' <summary>
    ''' Turning logging on creates the next numbered file and writes a three-line header whose
    ''' columns follow the rows shown at that moment. It then resets data, so the first logged frame
    ''' starts fresh statistics. Turning logging off writes a final summary and "Log Ended", then
    ''' closes the stream. Setting the current value again does nothing, so a repeated False after
    ''' the limit thread has finished cannot write a second ending.
    ''' </summary>
    Friend Property LogData() As Boolean
        Get
            LogData = mLogSettings.LogData
        End Get
        Set(ByVal Value As Boolean)
            If (mLogSettings.LogData <> Value) Then
                If Value Then
                    Try
                        If (Directory.Exists(LogPath) = False) Then
                            Directory.CreateDirectory(LogPath)
                        End If
                        Dim strSuffix As String

                        If mLogSettings.nLogType = 0 Then
                            strSuffix = gl_LogCsvFileSuffixStr
                        Else
                            strSuffix = gl_LogTxtFileSuffixStr
                        End If

                        Dim bLastLogFileReached As Boolean
                        Dim strNewFilePath As String

                        ' Picks the next free numbered file name each time logging starts, so a
                        ' new log never overwrites the previous one.
                        bLastLogFileReached = Util.LogFileNameIncrement(mLogSettings.strLogFileFullPathName, mLogSettings.LogBWFilePrefixStr, strSuffix, strNewFilePath)

                        If bLastLogFileReached Then
                            mLogSettings.strLogFileFullPathName = strNewFilePath
                            Dim bTotalOK As Boolean
                            Dim strPath, strFileName As String
                            Dim strResult As String
                            bTotalOK = Util.GetPathAndFileName(mLogSettings.strLogFileFullPathName, strPath, strFileName)
                            If bTotalOK Then
                                Dim bNameOK As Boolean
                                bNameOK = Util.GetFileNameWithoutSuffix(strFileName, strResult)
                                If (bNameOK = True) Then
                                    mPp.LogDisplayNameLabel.Text = strResult
                                End If
                            End If
                        Else
                            mLogSettings.strLogFileFullPathName = LogPath & "\" & mLogSettings.LogBWFilePrefixStr & "0001" & strSuffix
                            mPp.LogDisplayNameLabel.Text = mLogSettings.LogBWFilePrefixStr & "0001"
                        End If

                        Dim LogDataFileStream As Stream = File.Create(mLogSettings.strLogFileFullPathName)
                        mLogSettings.LogDataStream = New StreamWriter(LogDataFileStream)
                        Dim writer As StreamWriter = mLogSettings.LogDataStream
                        mLogSettings.LogDataStream.AutoFlush = True

                        Dim strUnits As String
                        If (mUnits = 0) Then
                            strUnits = "Microns"
                        Else
                            strUnits = "Microradians"
                        End If

                        ' The list separator comes from the same culture as the numbers. Under a
                        ' culture whose decimal mark is a comma, CSV fields then still split
                        ' correctly.
                        If gl_bCsvLocalCulture Then
                            mCsvCulture = CultureInfo.CurrentCulture
                        Else
                            mCsvCulture = New CultureInfo("en-US")
                        End If

                        Dim strFirstLine As String
                        Dim strSecondLine As String
                        Dim strThirdLine As String

                        If mLogSettings.nLogType = 0 Then
                            'Temp variable to hold the separator character
                            mCsvSep = mCsvCulture.TextInfo.ListSeparator

                            strFirstLine = "Time" & mCsvSep & mCsvSep & "Centroid" & mCsvSep
                            strSecondLine = mCsvSep & mCsvSep & "X" & mCsvSep & "Y"
                            strThirdLine = mCsvSep & mCsvSep & strUnits & mCsvSep & strUnits

                            If mLabelsToDisplay.bDistanceFromLast Then
                                strFirstLine = strFirstLine & mCsvSep & "Distance from last" & mCsvSep
                                strSecondLine = strSecondLine & mCsvSep & "X" & mCsvSep & "Y"
                                strThirdLine = strThirdLine & mCsvSep & strUnits & mCsvSep & strUnits
                            End If
                            If mLabelsToDisplay.bMeanCentroid Then
                                strFirstLine = strFirstLine & mCsvSep & "Mean" & mCsvSep
                                strSecondLine = strSecondLine & mCsvSep & "X" & mCsvSep & "Y"
                                strThirdLine = strThirdLine & mCsvSep & strUnits & mCsvSep & strUnits
                            End If
                            If mLabelsToDisplay.bStdDev Then
                                strFirstLine = strFirstLine & mCsvSep & "Std.Dev." & mCsvSep
                                strSecondLine = strSecondLine & mCsvSep & "X" & mCsvSep & "Y"
                                strThirdLine = strThirdLine & mCsvSep & strUnits & mCsvSep & strUnits
                            End If
                            If mLabelsToDisplay.bDistanceFromMean Then
                                strFirstLine = strFirstLine & mCsvSep & "Distance from mean" & mCsvSep
                                strSecondLine = strSecondLine & mCsvSep & "X" & mCsvSep & "Y"
                                strThirdLine = strThirdLine & mCsvSep & strUnits & mCsvSep & strUnits
                            End If
                            If mLabelsToDisplay.bLargestPtToPt Then
                                strFirstLine = strFirstLine & mCsvSep & "Largest Point to Point Distance"
                                strSecondLine = strSecondLine & mCsvSep & "X" & mCsvSep & "Y"
                                strThirdLine = strThirdLine & mCsvSep & strUnits & mCsvSep & strUnits
                            End If
                            writer.WriteLine(strFirstLine)
                            writer.WriteLine(strSecondLine)
                            writer.WriteLine(strThirdLine)

                        Else
                            ' Text layout uses a 16-character time column and 15 characters per X
                            ' or Y value, so each group heading gets 30. AddDataToLog pads the
                            ' time to 12 and adds 4 blanks so rows line up with these headers.
                            strFirstLine = Util.CompleteWithBlank("Time", 16, True) & Util.CompleteWithBlank("Centroid", 30, True)
                            strSecondLine = Util.CompleteWithBlank("", 16, True) & Util.CompleteWithBlank("X", 15, True) & Util.CompleteWithBlank("Y", 15, True)
                            strThirdLine = Util.CompleteWithBlank("", 16, True) & Util.CompleteWithBlank(strUnits, 15, True) & Util.CompleteWithBlank(strUnits, 15, True)

                            If mLabelsToDisplay.bDistanceFromLast Then
                                strFirstLine = strFirstLine & Util.CompleteWithBlank("Distance from last", 30, True)
                                strSecondLine = strSecondLine & Util.CompleteWithBlank("X", 15, True) & Util.CompleteWithBlank("Y", 15, True)
                                strThirdLine = strThirdLine & Util.CompleteWithBlank(strUnits, 15, True) & Util.CompleteWithBlank(strUnits, 15, True)
                            End If
                            If mLabelsToDisplay.bMeanCentroid Then
                                strFirstLine = strFirstLine & Util.CompleteWithBlank("Mean", 30, True)
                                strSecondLine = strSecondLine & Util.CompleteWithBlank("X", 15, True) & Util.CompleteWithBlank("Y", 15, True)
                                strThirdLine = strThirdLine & Util.CompleteWithBlank(strUnits, 15, True) & Util.CompleteWithBlank(strUnits, 15, True)
                            End If
                            If mLabelsToDisplay.bStdDev Then
                                strFirstLine = strFirstLine & Util.CompleteWithBlank("Std.Dev.", 30, True)
                                strSecondLine = strSecondLine & Util.CompleteWithBlank("X", 15, True) & Util.CompleteWithBlank("Y", 15, True)
                                strThirdLine = strThirdLine & Util.CompleteWithBlank(strUnits, 15, True) & Util.CompleteWithBlank(strUnits, 15, True)
                            End If
                            If mLabelsToDisplay.bDistanceFromMean Then
                                strFirstLine = strFirstLine & Util.CompleteWithBlank("Distance from mean", 30, True)
                                strSecondLine = strSecondLine & Util.CompleteWithBlank("X", 15, True) & Util.CompleteWithBlank("Y", 15, True)
                                strThirdLine = strThirdLine & Util.CompleteWithBlank(strUnits, 15, True) & Util.CompleteWithBlank(strUnits, 15, True)
                            End If
                            If mLabelsToDisplay.bLargestPtToPt Then
                                strFirstLine = strFirstLine & "Largest Point to Point Distance"
                                strSecondLine = strSecondLine & Util.CompleteWithBlank("X", 15, True) & Util.CompleteWithBlank("Y", 15, True)
                                strThirdLine = strThirdLine & Util.CompleteWithBlank(strUnits, 15, True) & Util.CompleteWithBlank(strUnits, 15, True)
                            End If
                            writer.WriteLine(strFirstLine)
                            writer.WriteLine(strSecondLine)
                            writer.WriteLine(strThirdLine)
                        End If
                        ' Order matters: mbFreezeAfterLog is cleared first, so the Clear inside
                        ' StartLog really resets data instead of returning early. LogData is set
                        ' before StartLog, so the next frame sees a first log value.
                        mbFreezeAfterLog = False
                        mLogSettings.LogData = True
                        StartLog()
                    Catch ex As Exception
                        If (LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "LogData 0")
                        ' Unchecking the box on failure keeps the page consistent with
                        ' mLogSettings.LogData, which stays False when the file cannot be created
                        ' or the header cannot be written.
                        mPp.LogDataCheckBox.Checked = False
                    End Try
                Else
                    If Not IsNothing(mLogSettings.LogDataStream) Then
                        ' Closes the current period without starting a new one (bAddNewPeriod
                        ' False), so the file ends with a Summary, three blank lines and "Log
                        ' Ended".
                        AddPeriodStatsToLog(False, False)
                        AddLogEndedToLog()
                        mLogSettings.nLogProgressPos = 0
                        mPp.LogProgressBar.Value = mLogSettings.nLogProgressPos
                        Try
                            ' Waits up to 1 s for LogDataMutex before clearing the flag. If the
                            ' wait times out the flag is still cleared, and the mutex is released
                            ' only when it was actually acquired.
                            Dim bHasMutex As Boolean = mLogSettings.LogDataMutex.WaitOne(1000, False)
                            mLogSettings.LogData = False
                            If bHasMutex Then mLogSettings.LogDataMutex.ReleaseMutex()
                            mLogSettings.LogDataStream.Close()

                        Catch ex As Exception
                            If (LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "LogData 1")
                        End Try
                    End If

                    mLogSettings.LogData = False
                End If
                ' Set in both the on and off directions.
                mLogSettings.NextLog = Now
            End If

        End Set
    End Property

    ''' <summary>
    ''' Prepares for a new log: bFirstLogValue makes the next accepted frame record the start time,
    ''' and StopTimeThreads aborts and relaunches both timing threads so their sleeps begin now.
    ''' Clear wipes the statistics, so log rows and summaries only cover data taken during the log.
    ''' </summary>
    Private Sub StartLog()
        mLogSettings.bFirstLogValue = True
        mLogSettings.bNewValueFromLastSummary = False
        StopTimeThreads()
        Clear()
        mLogSettings.nLogProgressPos = 0
        mPp.LogProgressBar.Value = mLogSettings.nLogProgressPos
    End Sub

    Friend Property LogFileFullPathName() As String
        Get
            LogFileFullPathName = mLogSettings.strLogFileFullPathName
        End Get
        Set(ByVal newFileName As String)
            mLogSettings.strLogFileFullPathName = newFileName
            Dim strFileName As String
            Dim strPath As String
            Dim bTotalOK As Boolean
            bTotalOK = Util.GetPathAndFileName(mLogSettings.strLogFileFullPathName, strPath, strFileName)
            If (Not bTotalOK) Then
                Return ' should never come to this
            End If
            Dim strDispFile As String
            Dim bOK As Boolean
            bOK = Util.GetFileNameWithoutSuffix(strFileName, strDispFile)
            If bOK = True Then
                Me.mPp.LogDisplayNameLabel.Text = strDispFile
            End If


        End Set
    End Property

    ''' <summary>
    ''' Builds the file prefix "WL" + camera serial number + "_", for example serial 12345 gives
    ''' "WL12345_". It starts from number 0001 in LogPath and asks Util.LogFileNameIncrement whether
    ''' a later free number exists, showing the chosen name without its suffix on the page.
    ''' </summary>
    Private Sub InitLogFileName()
        Dim bLastLogFileReached As Boolean
        Dim strNewFilePath As String = ""
        If Not IsNothing(mVideoSource) Then
            ' The serial number goes through CInt, so a serial that is not a whole number throws
            ' here, and the exception propagates out of the constructor or the LogType setter.
            Dim nSerialNum As Integer = CInt(mVideoSource.SerialNumber.ToString)
            mLogSettings.LogBWFilePrefixStr = "WL" & CStr(nSerialNum) & "_"

        End If

        Dim strSuffix As String
        If mLogSettings.nLogType = 0 Then
            strSuffix = gl_LogCsvFileSuffixStr
        Else
            strSuffix = gl_LogTxtFileSuffixStr
        End If
        mLogSettings.strLogFileFullPathName = LogPath & "\" & mLogSettings.LogBWFilePrefixStr & "0001" & strSuffix
        bLastLogFileReached = Util.LogFileNameIncrement(mLogSettings.strLogFileFullPathName, mLogSettings.LogBWFilePrefixStr, strSuffix, strNewFilePath)

        If (bLastLogFileReached) Then
            mLogSettings.strLogFileFullPathName = strNewFilePath
            Dim bTotalOK As Boolean
            Dim strPath, strFileName As String
            Dim strResult As String
            bTotalOK = Util.GetPathAndFileName(mLogSettings.strLogFileFullPathName, strPath, strFileName)
            If (Not bTotalOK) Then
                Return 'should never come to here
            End If
            Dim bOK As Boolean
            bOK = Util.GetFileNameWithoutSuffix(strFileName, strResult)
            If (bOK) Then
                Me.mPp.LogDisplayNameLabel.Text = strResult
            End If
        Else
            ' display that there have been no new logs
            mLogSettings.strLogFileFullPathName = LogPath & "\" & mLogSettings.LogBWFilePrefixStr & "0001" & strSuffix
            Me.mPp.LogDisplayNameLabel.Text = mLogSettings.LogBWFilePrefixStr & "0001"
        End If

    End Sub

    ''' <summary>
    ''' Per-frame entry point. A frame is processed only if mCloseMutex is free right now (0 ms
    ''' wait), so frames arriving while the form is closing are skipped instead of blocking. Within
    ''' a frame, values are computed before they are logged, plotted and labelled, so all three show
    ''' the same sample.
    ''' </summary>
    Friend Overrides Sub Update(ByVal frame As Video.VideoFrame)

        MyBase.Update(frame)
        Dim bHasCloseMutex As Boolean
        Dim bRealFirst As Boolean
        bHasCloseMutex = mCloseMutex.WaitOne(0, False)
        ' Read before CheckNeedToUpdateData, which clears mbFirstValue. The thread launch below
        ' must know whether this was the first value after a reset.
        bRealFirst = mbFirstValue
        If (bHasCloseMutex) Then
            TreatFrameSizeChanged()
            If (CheckNeedToUpdateData()) Then
                GetBeamWanderData(frame)
                Me.mLastUpdated = Now()
                ' Launches the limit and period threads only on the first value after a reset.
                ' Their flags stop duplicates, and the threads then restart their own timing in
                ' their loops.
                If (bRealFirst) Then LaunchLimitAndPeriodThreads()
                If (mLogSettings.LogData) Then
                    ' Logs with the frame's own time stamp, while summaries and markers use Now.
                    AddDataToLog(frame.TimeStamp)
                End If
                UpdateBWGraph()
                UpdateResultsLabels()
            End If
            mCloseMutex.ReleaseMutex()
        End If

    End Sub

    ''' <summary>
    ''' Converts both durations to milliseconds, then creates each thread only if its flag says none
    ''' exists. A thread that is still running keeps its old sleep time until UpdateTimeInThreads or
    ''' StopTimeThreads replaces it.
    ''' </summary>
    Private Sub LaunchLimitAndPeriodThreads()

        Util.ConvertTimeToMilliSec(mLimitDuration, TrackingThreads.nLimitSleepTime)
        Util.ConvertTimeToMilliSec(mPeriodDuration, TrackingThreads.nPeriodSleepTime)

        'limit
        If (TrackingThreads.bLimitThreadExists = False) Then
            TrackingThreads.bLimitThreadExists = True
            TrackingThreads.LimitThread = New Thread(AddressOf LimitReached)
            TrackingThreads.LimitThread.Name = "calvatraBeamWanderLimit"
            TrackingThreads.LimitThread.IsBackground = True
            TrackingThreads.LimitThread.Priority = ThreadPriority.Normal
            If (LogErrors And LogThreadInfo) Then LogEventToErrorLog("Next line starts thread ""calvatraBeamWanderLimit""", Me, "LaunchLimitAndPeriodThreads")
            TrackingThreads.LimitThread.Start()
            If (LogErrors And LogThreadInfo) Then LogEventToErrorLog("Previous line started thread ""calvatraBeamWanderLimit""", Me, "LaunchLimitAndPeriodThreads")
        End If

        ' period
        If (TrackingThreads.bPeriodThreadExists = False) Then
            TrackingThreads.bPeriodThreadExists = True
            TrackingThreads.PeriodThread = New Thread(AddressOf PeriodReached)
            TrackingThreads.PeriodThread.Name = "calvatraBeamWanderPeriod"
            TrackingThreads.PeriodThread.IsBackground = True
            If (LogErrors And LogThreadInfo) Then LogEventToErrorLog("Next line starts thread ""calvatraBeamWanderPeriod""", Me, "LaunchLimitAndPeriodThreads")
            TrackingThreads.PeriodThread.Start()
            If (LogErrors And LogThreadInfo) Then LogEventToErrorLog("Previous line started thread ""calvatraBeamWanderPeriod""", Me, "LaunchLimitAndPeriodThreads")
        End If
    End Sub

    ''' <summary>
    ''' Restarts only the threads whose duration changed. For example, changing the period from 1
    ''' hour to 30 minutes gives 3,600,000 versus 1,800,000 ms, so only the period thread is aborted
    ''' and relaunched, while the limit countdown keeps running.
    ''' </summary>
    Private Sub UpdateTimeInThreads()
        Dim nOldValue As Integer
        'limit
        If (TrackingThreads.bLimitThreadExists) Then 'yes is running
            nOldValue = TrackingThreads.nLimitSleepTime ' save the old value
            Util.ConvertTimeToMilliSec(mLimitDuration, TrackingThreads.nLimitSleepTime)
            If Not (nOldValue = TrackingThreads.nLimitSleepTime) Then
                If (Not IsNothing(TrackingThreads.LimitThread)) Then
                    If (TrackingThreads.LimitThread.IsAlive) Then
                        If (LogErrors And LogThreadInfo) Then LogEventToErrorLog("Next line aborts thread ""calvatraBeamWanderLimit""", Me, "UpdateTimeInThreads")
                        TrackingThreads.LimitThread.Abort()
                        If (LogErrors And LogThreadInfo) Then LogEventToErrorLog("Previous line aborted thread ""calvatraBeamWanderLimit""", Me, "UpdateTimeInThreads")
                    End If
                End If
                TrackingThreads.bLimitThreadExists = False
            End If
        End If

        'period
        If (TrackingThreads.bPeriodThreadExists = True) Then
            nOldValue = TrackingThreads.nPeriodSleepTime
            Util.ConvertTimeToMilliSec(mPeriodDuration, TrackingThreads.nPeriodSleepTime)
            If Not (nOldValue = TrackingThreads.nPeriodSleepTime) Then
                If Not IsNothing(TrackingThreads.PeriodThread) Then
                    If (TrackingThreads.PeriodThread.IsAlive) Then
                        If (LogErrors And LogThreadInfo) Then LogEventToErrorLog("Next line aborts thread ""calvatraBeamWanderPeriod""", Me, "UpdateTimeInThreads")
                        TrackingThreads.PeriodThread.Abort()
                        If (LogErrors And LogThreadInfo) Then LogEventToErrorLog("Previous line aborted thread ""calvatraBeamWanderPeriod""", Me, "UpdateTimeInThreads")
                    End If
                End If

                TrackingThreads.bPeriodThreadExists = False
            End If
        End If
        ' Recreates any thread whose flag was cleared above. Threads whose time did not change are
        ' left as they are by the flag checks.
        LaunchLimitAndPeriodThreads()

    End Sub

    ''' <summary>
    ''' In spite of its name, ends by relaunching both threads. The effect is to restart both
    ''' countdowns from now: StartLog uses this when logging is switched on, and
    ''' CheckNeedToUpdateData uses it again at the first logged frame.
    ''' </summary>
    Private Sub StopTimeThreads()
        'limit
        If (TrackingThreads.bLimitThreadExists) Then 'yes is running
            If Not IsNothing(TrackingThreads.LimitThread) Then
                If (TrackingThreads.LimitThread.IsAlive) Then
                    If (LogErrors And LogThreadInfo) Then LogEventToErrorLog("Next line aborts thread ""calvatraBeamWanderLimit""", Me, "UpdateTimeInThreads")
                    TrackingThreads.LimitThread.Abort()
                    If (LogErrors And LogThreadInfo) Then LogEventToErrorLog("Previous line aborted thread ""calvatraBeamWanderLimit""", Me, "UpdateTimeInThreads")
                End If
            End If
            TrackingThreads.bLimitThreadExists = False
        End If

        'period
        If (TrackingThreads.bPeriodThreadExists = True) Then
            If Not IsNothing(TrackingThreads.PeriodThread) Then
                If (TrackingThreads.PeriodThread.IsAlive) Then
                    If (LogErrors And LogThreadInfo) Then LogEventToErrorLog("Next line aborts thread ""calvatraBeamWanderPeriod""", Me, "UpdateTimeInThreads")
                    TrackingThreads.PeriodThread.Abort()
                    If (LogErrors And LogThreadInfo) Then LogEventToErrorLog("Previous line aborted thread ""calvatraBeamWanderPeriod""", Me, "UpdateTimeInThreads")
                End If
            End If

            TrackingThreads.bPeriodThreadExists = False
        End If

        LaunchLimitAndPeriodThreads()
    End Sub

    ''' <summary>
    ''' Limit thread: sleeps for the limit, then finishes a log that has recorded at least one
    ''' frame. It optionally freezes the display, writes the last summary and "Log Ended", closes
    ''' the file, unchecks the box and fills the progress bar. Clear runs after every sleep, logging
    ''' or not, so the statistics restart at each limit boundary. What touches the window's controls
    ''' runs on the window's own thread.
    ''' </summary>
    Private Sub LimitReached()
        'Log for Continuous Logging measure
        Do

            Thread.Sleep(TrackingThreads.nLimitSleepTime)

            ' bFirstLogValue is still True if no frame was accepted since logging started. In that
            ' case the log is left open and the thread simply sleeps again.
            If (mLogSettings.LogData And Not mLogSettings.bFirstLogValue) Then

                If (Not Me.Freeze And mPp.mbFreezeWhenFinishedLogging) Then
                    ' Set before the final Clear below, which then returns early, so the frozen
                    ' display keeps the results of the finished log.
                    mbFreezeAfterLog = True
                    Invoke(New MethodInvoker(AddressOf mPp.FreezeAfterLogFinished))
                End If

                If Not IsNothing(mLogSettings.LogDataStream) Then
                    AddPeriodStatsToLog(False, False)
                    AddLogEndedToLog()
                    Try

                        Dim bHasMutex As Boolean = mLogSettings.LogDataMutex.WaitOne(1000, False)
                        ' LogData is cleared before the stream closes, under the same 1 s mutex
                        ' wait the LogData setter uses. The setter called later then sees False
                        ' and does not write a second ending.
                        mLogSettings.LogData = False
                        If bHasMutex Then mLogSettings.LogDataMutex.ReleaseMutex()
                        mLogSettings.LogDataStream.Close()

                    Catch ex As Exception
                        If (LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "LimitReached")
                    End Try
                End If
                Invoke(New MethodInvoker(Sub() mPp.LogDataCheckBox.Checked = False))
                mLogSettings.nLogProgressPos = 100
                Invoke(New MethodInvoker(Sub() mPp.LogProgressBar.Value = mLogSettings.nLogProgressPos))
            End If

            Invoke(New MethodInvoker(Sub() Clear()))
        Loop

    End Sub

    ''' <summary>
    ''' Period thread: every period it writes a summary that begins with "Period Ended" and ends
    ''' with "New Period", then clears, on the window's own thread. Mean, standard deviation and
    ''' largest spread in the log therefore describe one period at a time.
    ''' </summary>
    Private Sub PeriodReached()
        'Log for Continuous Logging measure
        Do
            Thread.Sleep(TrackingThreads.nPeriodSleepTime)

            If (mLogSettings.LogData And Not mLogSettings.bFirstLogValue) Then
                If Not IsNothing(mLogSettings.LogDataStream) Then AddPeriodStatsToLog(False)
            End If

            Invoke(New MethodInvoker(Sub() Clear()))
        Loop

    End Sub

    ''' <summary>
    ''' Divides microns by metres, which gives microradians. For example 50 with a total of 10 mm
    ''' (0.01 m) gives 5000. A total of 0 is first reset to 10 mm plus the internal distance, so the
    ''' division never uses zero.
    ''' </summary>
    Private Function ConvertToMicroRadians(ByVal micronvalue As Double) As Double
        If (LaserCamDist.dLaserCameraTotalDistmm = 0) Then
            LaserCamDist.dLaserCameraTotalDistmm = 10 + LaserCamDist.dLaserCameraInternalDist
        End If
        Dim nLaserCamDistm As Double = LaserCamDist.dLaserCameraTotalDistmm / 1000
        Dim dValue As Double = micronvalue / nLaserCamDistm

        Return dValue

    End Function

    ''' <summary>
    ''' Same guard and metre value as ConvertToMicroRadians, returned so callers can divide many
    ''' values by it directly.
    ''' </summary>
    Private Function GetDistanceForRadiansConv() As Double
        If (LaserCamDist.dLaserCameraTotalDistmm = 0) Then
            LaserCamDist.dLaserCameraTotalDistmm = 10 + LaserCamDist.dLaserCameraInternalDist
        End If
        Dim nLaserCamDistm As Double = LaserCamDist.dLaserCameraTotalDistmm / 1000
        Return nLaserCamDistm
    End Function

    ''' <summary>
    ''' Called on every processed frame. If the sensor extent changed while auto scale is off, the
    ''' fixed axis range is reset to ±half the new extent in the current units; when auto scale is
    ''' on, only the stored extent is refreshed.
    ''' </summary>
    Private Sub TreatFrameSizeChanged()
        Dim bFrameSizeChanged As Boolean = False

        If ((mVideoSource.Width + 1) * mVideoSource.PixelWidth * 1000.0 <> mdDefaultWidth Or _
            (mVideoSource.Height + 1) * mVideoSource.PixelHeight * 1000.0 <> mdDefaultHeight) Then
            bFrameSizeChanged = True
        End If
        mdDefaultWidth = (mVideoSource.Width + 1) * mVideoSource.PixelWidth * 1000.0
        mdDefaultHeight = (mVideoSource.Height + 1) * mVideoSource.PixelHeight * 1000.0

        If (bFrameSizeChanged And Not mPp.AutoScaleCheckBox.Checked) Then
            Dim dbDefaultWidth As Double = mdDefaultWidth / 2.0
            Dim dbDefaultHeight As Double = mdDefaultHeight / 2.0

            If (mUnits = 1) Then
                dbDefaultWidth = ConvertToMicroRadians(dbDefaultWidth)
                dbDefaultHeight = ConvertToMicroRadians(dbDefaultHeight)

            End If

            Me.AxCWGraph1.Axes("XAxis").SetMinMax(-dbDefaultWidth, dbDefaultWidth)
            Me.AxCWGraph1.Axes("YAxis-1").SetMinMax(-dbDefaultHeight, dbDefaultHeight)

        End If
    End Sub

    ''' <summary>
    ''' Decides whether this frame is a sample. On the first logged frame it records the log start
    ''' time and restarts both timing threads, so the limit is measured from real data. It then
    ''' applies the rate: 0 accepts every frame, otherwise a frame is accepted once mNextUpdate has
    ''' passed, and the next one becomes due mRateValue seconds later.
    ''' </summary>
    Private Function CheckNeedToUpdateData() As Boolean
        Dim bNeedToUpdate As Boolean = False

        If (mLogSettings.LogData And mLogSettings.bFirstLogValue) Then

            ' LogStartTime is also read by TimerProgress_Tick. If the mutex cannot be taken within
            ' 10 ms, the previous start time stays in place.
            If (mLogSettings.LogStartTimeMutex.WaitOne(10, False)) Then
                mLogSettings.LogStartTime = Now()
                mLogSettings.LogStartTimeMutex.ReleaseMutex()
            End If
            mLogSettings.bFirstLogValue = False

            mNextUpdate = Now.AddSeconds(mRateValue)

            StopTimeThreads()
        End If

        'First value after reset 
        If mbFirstValue Then
            ' Schedules the next sample one rate interval from now. Together with the forced True
            ' below, the first frame after a reset is always taken and the regular spacing starts
            ' from it.
            mNextUpdate = Now.AddSeconds(mRateValue)
        End If

        If (mRateValue <> 0) Then
            Dim delta As TimeSpan = mNextUpdate.Subtract(Now)
            ' For example, with a rate of 2 s and a due time of 10:00:00, a frame at 10:00:01 is
            ' accepted and the next becomes due at 10:00:03. A frame at 10:00:02 is rejected.
            If (delta.TotalSeconds <= 0) Then
                bNeedToUpdate = True
                mNextUpdate = Now.AddSeconds(mRateValue)
                delta = mNextUpdate.Subtract(Now)
                If (delta.TotalSeconds <= 0) Then
                    'we lagged lets find how far behind we are and how far to the next shot
                    Dim delta2 As TimeSpan = Now.Subtract(mNextUpdate)
                    Dim skip As Integer = System.Math.Floor(delta2.TotalSeconds / mRateValue)
                    mNextUpdate = mNextUpdate.AddSeconds(CDbl(skip * mRateValue))
                End If
            Else
                bNeedToUpdate = False
            End If

        Else
            bNeedToUpdate = True
        End If

        'First value after reset 
        If mbFirstValue Then
            bNeedToUpdate = True
            mbFirstValue = False
        End If

        If bNeedToUpdate = True Then
            ' Tells AddPeriodStatsToLog that at least one sample arrived since the last summary.
            ' Without it the summary writes "Empty Data" instead of values.
            mLogSettings.bNewValueFromLastSummary = True
        End If

        Return bNeedToUpdate

    End Function

    ''' <summary>
    ''' Reads the centroid from the region-of-interest aperture and scales it by 1000. It then
    ''' updates the running statistics and copies every derived value into mBWData. If either axis
    ''' is NaN it returns early, and the previous contents of mBWData are what Update logs, plots
    ''' and shows for this frame.
    ''' </summary>
    Private Sub GetBeamWanderData(ByVal frame As Video.VideoFrame)
        Dim dbXCentroidLocationInRadians, dbYCentroidLocationInRadians As Double

        Dim ap As Aperture.ApertureBase = mSupervisor.RegionOfInterest.GetAperture(frame)

        dbXCentroidLocationInRadians = ap.GetCentroidLocation(Axis.X, 0.007)
        dbYCentroidLocationInRadians = ap.GetCentroidLocation(Axis.Y, 0.007)

        If (Double.IsNaN(dbXCentroidLocationInRadians) Or Double.IsNaN(dbYCentroidLocationInRadians)) Then
            Return
        End If

        mBWData.Centroid.X = dbXCentroidLocationInRadians * 1000
        mBWData.Centroid.Y = dbYCentroidLocationInRadians * 1000

        'Need: Update of the Stats variables before process

        mUtilFun.AddValueToStats(mStatsDataX, mBWData.Centroid.X)
        mUtilFun.AddValueToStats(mStatsDataY, mBWData.Centroid.Y)
        mBWData.Mean.X = mStatsDataX.dAverage
        mBWData.Mean.Y = mStatsDataY.dAverage
        mBWData.StdDev.X = mStatsDataX.dStdDev
        mBWData.StdDev.Y = mStatsDataY.dStdDev

        ' The freshly updated average is handed to the distance statistics before the new value is
        ' added. The distance from the mean is therefore measured against a mean that already
        ' includes this sample.
        mDistStatsDataX.dAverage = mStatsDataX.dAverage
        mDistStatsDataY.dAverage = mStatsDataY.dAverage
        mUtilFun.AddValueToDistStats(mDistStatsDataX, mBWData.Centroid.X)
        mUtilFun.AddValueToDistStats(mDistStatsDataY, mBWData.Centroid.Y)
        mBWData.Distance.X = mDistStatsDataX.dDistance
        mBWData.Distance.Y = mDistStatsDataY.dDistance
        mBWData.DistanceMean.X = mDistStatsDataX.dDistanceMean
        mBWData.DistanceMean.Y = mDistStatsDataY.dDistanceMean
        mBWData.LargestPtoP.X = mDistStatsDataX.dLargestPtoP
        mBWData.LargestPtoP.Y = mDistStatsDataY.dLargestPtoP

    End Sub

    ''' <summary>
    ''' Writes each enabled row with one decimal. In microradian mode it divides by the laser
    ''' distance in metres, the same conversion ConvertToMicroRadians does, so labels, plot and log
    ''' agree.
    ''' </summary>
    Private Sub UpdateResultsLabels()
        Dim nLaserCamDist As Double = GetDistanceForRadiansConv()
        Dim dXResult, dYResult As Double
        If (mLabelsToDisplay.bCentroid) Then
            dXResult = mBWData.Centroid.X
            dYResult = mBWData.Centroid.Y
            If (mUnits = 1) Then
                dXResult = dXResult / nLaserCamDist
                dYResult = dYResult / nLaserCamDist
            End If
            Me.CentroidXLabel.Text = dXResult.ToString("f1")
            Me.CentroidYLabel.Text = dYResult.ToString("f1")
        End If

        If (mLabelsToDisplay.bDistanceFromLast) Then
            dXResult = mBWData.Distance.X
            dYResult = mBWData.Distance.Y
            If (mUnits = 1) Then
                dXResult = dXResult / nLaserCamDist
                dYResult = dYResult / nLaserCamDist
            End If

            Me.DistanceXLabel.Text = dXResult.ToString("f1")
            Me.DistanceYLabel.Text = dYResult.ToString("f1")

        End If

        If (mLabelsToDisplay.bMeanCentroid) Then
            dXResult = mBWData.Mean.X
            dYResult = mBWData.Mean.Y
            If (mUnits = 1) Then
                dXResult = dXResult / nLaserCamDist
                dYResult = dYResult / nLaserCamDist
            End If

            Me.MeanXLabel.Text = dXResult.ToString("f1")
            Me.MeanYLabel.Text = dYResult.ToString("f1")

        End If

        If (mLabelsToDisplay.bStdDev) Then
            dXResult = mBWData.StdDev.X
            dYResult = mBWData.StdDev.Y
            If (mUnits = 1) Then
                dXResult = dXResult / nLaserCamDist
                dYResult = dYResult / nLaserCamDist
            End If
            Me.StdDevXLabel.Text = dXResult.ToString("f1")
            Me.StdDevYLabel.Text = dYResult.ToString("f1")
        End If

        If (mLabelsToDisplay.bDistanceFromMean) Then
            dXResult = mBWData.DistanceMean.X
            dYResult = mBWData.DistanceMean.Y
            If (mUnits = 1) Then
                dXResult = dXResult / nLaserCamDist
                dYResult = dYResult / nLaserCamDist
            End If
            Me.DistanceMeanXLabel.Text = dXResult.ToString("f1")
            Me.DistanceMeanYLabel.Text = dYResult.ToString("f1")
        End If

        If (mLabelsToDisplay.bLargestPtToPt) Then
            dXResult = mBWData.LargestPtoP.X
            dYResult = mBWData.LargestPtoP.Y
            If (mUnits = 1) Then
                dXResult = dXResult / nLaserCamDist
                dYResult = dYResult / nLaserCamDist
            End If
            Me.LargestPtoPXLabel.Text = dXResult.ToString("f1")
            Me.LargestPtoPYLabel.Text = dYResult.ToString("f1")
        End If

    End Sub

    Private Sub ClearResultsLabels()
        Me.CentroidXLabel.Text = ""
        Me.CentroidYLabel.Text = ""
        Me.MeanYLabel.Text = ""
        Me.MeanXLabel.Text = ""
        Me.StdDevXLabel.Text = ""
        Me.StdDevYLabel.Text = ""
        Me.DistanceXLabel.Text = ""
        Me.DistanceYLabel.Text = ""
        Me.DistanceMeanXLabel.Text = ""
        Me.DistanceMeanYLabel.Text = ""
        Me.LargestPtoPXLabel.Text = ""
        Me.LargestPtoPYLabel.Text = ""

    End Sub

    ''' <summary>
    ''' Plots the current centroid as one XY point, converted if needed. Any exception turns
    ''' plotting off for good, because only Startup sets mContinuePlotting back to True.
    ''' </summary>
    Private Sub UpdateBWGraph()
        Try
            If mContinuePlotting Then
                Dim dbChartXData As Double = mBWData.Centroid.X
                Dim dbChartYData As Double = mBWData.Centroid.Y
                If (mUnits = 1) Then
                    dbChartXData = ConvertToMicroRadians(dbChartXData)
                    dbChartYData = ConvertToMicroRadians(dbChartYData)
                End If
                Me.AxCWGraph1.ChartXvsY(dbChartXData, dbChartYData)
            End If

        Catch ex As ExecutionEngineException
            If (LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "UpdateBWGraph  0")
            mContinuePlotting = False

        Catch ex As Exception
            If (LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "UpdateBWGraph 1")
            mContinuePlotting = False
        End Try

    End Sub

    ''' <summary>
    ''' Shares the mContinuePlotting flag with UpdateBWGraph, so once plotting has failed the graph
    ''' is also no longer cleared.
    ''' </summary>
    Private Sub ClearBWGraph()
        Try
            If mContinuePlotting Then
                Me.AxCWGraph1.ClearData()
            End If

        Catch ex As ExecutionEngineException
            If (LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "ClearGraphLines 0")
            mContinuePlotting = False

        Catch ex As Exception
            If (LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "ClearGraphLines 1")
            mContinuePlotting = False

        End Try
    End Sub

    ''' <summary>
    ''' Axes.Item(1) and Item(2) are the X and Y axes whose captions follow mUnits. The constructor,
    ''' InitUnpack and the Units setter all call this after changing units.
    ''' </summary>
    Private Sub SetGraphCaption()
        If (mUnits = 0) Then
            Me.AxCWGraph1.Axes.Item(1).Caption = "X-Position (microns)"
            Me.AxCWGraph1.Axes.Item(2).Caption = "Y-Position (microns)"
        Else
            Me.AxCWGraph1.Axes.Item(1).Caption = "X-Position (microradians)"
            Me.AxCWGraph1.Axes.Item(2).Caption = "Y-Position (microradians)"

        End If


    End Sub

    ''' <summary>
    ''' Turns plotting on, routes label clicks to the form, and starts the base Cycle thread only
    ''' when mIndependentThread is set. It always starts the ActivateMe thread.
    ''' </summary>
    Protected Overrides Sub Startup()
        mContinuePlotting = True
        AddMouseDownEventHandlerToLabels()
        If (mIndependentThread) Then
            mContinueThread = True
            mStart = New ThreadStart(AddressOf Cycle)
            mThread = New Thread(mStart)
            mThread.Name = "calvatraBeamWanderActivate"
            mThread.IsBackground = True
            mThread.Priority = ThreadPriority.Lowest
            If (LogErrors And LogThreadInfo) Then LogEventToErrorLog("Next line starts thread ""calvatraBeamWanderActivate""", Me, "BeamWander_Startup")
            mThread.Start()
            If (LogErrors And LogThreadInfo) Then LogEventToErrorLog("Previous line started thread ""calvatraBeamWanderActivate""", Me, "BeamWander_Startup")
        End If

        mActivateMe = New Thread(AddressOf ActivateMe)
        mActivateMe.Name = "calvatraBeamWanderActivate"
        mActivateMe.IsBackground = True
        If (LogErrors And LogThreadInfo) Then LogEventToErrorLog("Next line starts thread ""calvatraBeamWanderActivate""", Me, "BeamWander_Startup")
        mActivateMe.Start()
        If (LogErrors And LogThreadInfo) Then LogEventToErrorLog("Previous line started thread ""calvatraBeamWanderActivate""", Me, "BeamWander_Startup")
    End Sub

#End Region

#Region "Checks"

    ''' <summary>
    ''' Unchecking blanks the row at once. Checking shows the stored value straight away, unless no
    ''' sample has arrived since the last reset, in which case the row stays blank until
    ''' UpdateResultsLabels fills it. The five handlers below follow the same pattern for their
    ''' rows.
    ''' </summary>
    Friend Sub CentroidLocationChecked(ByVal b As Boolean)
        If (b = False) Then
            Me.CentroidXLabel.Text = ""
            Me.CentroidYLabel.Text = ""
        ElseIf (Not mbFirstValue) Then
            Dim nLaserCamDist As Double = GetDistanceForRadiansConv()
            Dim dXResult As Double = mBWData.Centroid.X
            Dim dYResult As Double = mBWData.Centroid.Y
            If (mUnits = 1) Then
                dXResult = dXResult / nLaserCamDist
                dYResult = dYResult / nLaserCamDist
            End If
            Me.CentroidXLabel.Text = dXResult.ToString("f1")
            Me.CentroidYLabel.Text = dYResult.ToString("f1")
        End If
        mLabelsToDisplay.bCentroid = b
    End Sub
    Friend Sub MeanCentroidLocationChecked(ByVal b As Boolean)
        If (b = False) Then
            Me.MeanXLabel.Text = ""
            Me.MeanYLabel.Text = ""
        ElseIf (Not mbFirstValue) Then
            Dim nLaserCamDist As Double = GetDistanceForRadiansConv()
            Dim dXResult As Double = mBWData.Mean.X
            Dim dYResult As Double = mBWData.Mean.Y
            If (mUnits = 1) Then
                dXResult = dXResult / nLaserCamDist
                dYResult = dYResult / nLaserCamDist
            End If
            Me.MeanXLabel.Text = dXResult.ToString("f1")
            Me.MeanYLabel.Text = dYResult.ToString("f1")
        End If
        mLabelsToDisplay.bMeanCentroid = b
    End Sub

    Friend Sub StdDevChecked(ByVal b As Boolean)
        If (b = False) Then
            Me.StdDevXLabel.Text = ""
            Me.StdDevYLabel.Text = ""
        ElseIf (Not mbFirstValue) Then
            Dim nLaserCamDist As Double = GetDistanceForRadiansConv()
            Dim dXResult As Double = mBWData.StdDev.X
            Dim dYResult As Double = mBWData.StdDev.Y
            If (mUnits = 1) Then
                dXResult = dXResult / nLaserCamDist
                dYResult = dYResult / nLaserCamDist
            End If
            Me.StdDevXLabel.Text = dXResult.ToString("f1")
            Me.StdDevYLabel.Text = dYResult.ToString("f1")
        End If
        mLabelsToDisplay.bStdDev = b
    End Sub

    Friend Sub DistanceFromLastChecked(ByVal b As Boolean)
        If (b = False) Then
            Me.DistanceXLabel.Text = ""
            Me.DistanceYLabel.Text = ""
        ElseIf (Not mbFirstValue) Then
            Dim nLaserCamDist As Double = GetDistanceForRadiansConv()
            Dim dXResult As Double = mBWData.Distance.X
            Dim dYResult As Double = mBWData.Distance.Y
            If (mUnits = 1) Then
                dXResult = dXResult / nLaserCamDist
                dYResult = dYResult / nLaserCamDist
            End If
            Me.DistanceXLabel.Text = dXResult.ToString("f1")
            Me.DistanceYLabel.Text = dYResult.ToString("f1")
        End If
        mLabelsToDisplay.bDistanceFromLast = b
    End Sub

    Friend Sub DistanceFromMeanChecked(ByVal b As Boolean)
        If (b = False) Then
            Me.DistanceMeanXLabel.Text = ""
            Me.DistanceMeanYLabel.Text = ""
        ElseIf (Not mbFirstValue) Then
            Dim nLaserCamDist As Double = GetDistanceForRadiansConv()
            Dim dXResult As Double = mBWData.DistanceMean.X
            Dim dYResult As Double = mBWData.DistanceMean.Y
            If (mUnits = 1) Then
                dXResult = dXResult / nLaserCamDist
                dYResult = dYResult / nLaserCamDist
            End If
            Me.DistanceMeanXLabel.Text = dXResult.ToString("f1")
            Me.DistanceMeanYLabel.Text = dYResult.ToString("f1")
        End If
        mLabelsToDisplay.bDistanceFromMean = b
    End Sub

    Friend Sub LargestPtoPCheckBoxChecked(ByVal b As Boolean)
        If (b = False) Then
            Me.LargestPtoPXLabel.Text = ""
            Me.LargestPtoPYLabel.Text = ""
        ElseIf (Not mbFirstValue) Then
            Dim nLaserCamDist As Double = GetDistanceForRadiansConv()
            Dim dXResult As Double = mBWData.LargestPtoP.X
            Dim dYResult As Double = mBWData.LargestPtoP.Y
            If (mUnits = 1) Then
                dXResult = dXResult / nLaserCamDist
                dYResult = dYResult / nLaserCamDist
            End If
            Me.LargestPtoPXLabel.Text = dXResult.ToString("f1")
            Me.LargestPtoPYLabel.Text = dYResult.ToString("f1")
        End If
        mLabelsToDisplay.bLargestPtToPt = b
    End Sub
#End Region

#Region "Buttons"
    ''' <summary>
    ''' Resets values and statistics and marks the next frame as first. A press of the button also
    ''' ends the current log period: it writes "Cleared" and a summary with a fresh "New Period",
    ''' but no "Period Ended". Automatic clears while the display is frozen defer wiping the screen
    ''' until TreatUnfreeze.
    ''' </summary>
    Friend Sub Clear(Optional ByVal bByButton As Boolean = False)
        If bByButton = True Then
            'Freeze after last log is cancelled
            mbFreezeAfterLog = False
            If (mLogSettings.LogData) Then
                AddClearedToLog()
                AddPeriodStatsToLog(True, True)
            End If
        End If

        ' Set even when returning early below, so after a finished log the next frame still
        ' restarts scheduling and relaunches the timing threads.
        mbFirstValue = True 'Reset of FirstValue

        'Freeze after last log - No new clear
        If (mbFreezeAfterLog) Then Return

        ResetBWData()
        ResetStats()

        If (Freeze And Not bByButton) Then
            mbNeedToClearOnUnfreeze = True
        Else
            ClearOutputDisplay()
        End If

    End Sub
    Private Sub ClearOutputDisplay()

        ClearResultsLabels()
        ClearBWGraph()

    End Sub

    ''' <summary>
    ''' Unfreezing ends the freeze-after-log state, so the next automatic Clear resets normally. It
    ''' also performs any display wipe that was deferred while frozen.
    ''' </summary>
    Friend Sub TreatUnfreeze()
        'Freeze after last log is cancelled
        mbFreezeAfterLog = False

        If mbNeedToClearOnUnfreeze Then
            ClearOutputDisplay()
            mbNeedToClearOnUnfreeze = False
        End If
    End Sub

    ''' <summary>
    ''' Zooms both axes to mean ± 4 standard deviations. For example a mean X of 120 with a standard
    ''' deviation of 5 gives 100 to 140, converted to microradians when needed. It returns 0 without
    ''' changing the axes if no sample exists since the last reset, and −1 after zooming.
    ''' </summary>
    Friend Function Center() As Integer

        If mbFirstValue Then Return 0

        Dim dbXPlus, dbXMinus, dbYPlus, dbYMinus As Double
        Dim dbWindow As Double

        dbWindow = mBWData.StdDev.X * 4.0
        dbXPlus = mBWData.Mean.X + dbWindow
        dbXMinus = mBWData.Mean.X - dbWindow
        dbWindow = mBWData.StdDev.Y * 4.0
        dbYPlus = mBWData.Mean.Y + dbWindow
        dbYMinus = mBWData.Mean.Y - dbWindow

        If (mUnits = 1) Then
            dbXPlus = ConvertToMicroRadians(dbXPlus)
            dbXMinus = ConvertToMicroRadians(dbXMinus)
            dbYPlus = ConvertToMicroRadians(dbYPlus)
            dbYMinus = ConvertToMicroRadians(dbYMinus)
        End If

        Me.AxCWGraph1.Axes.Item("XAxis").SetMinMax(dbXMinus, dbXPlus)
        Me.AxCWGraph1.Axes.Item("YAxis-1").SetMinMax(dbYMinus, dbYPlus)

        Return -1

    End Function

    ''' <summary>
    ''' Restores the fixed symmetric range of ±half the sensor extent, the same range
    ''' AutoScaleChecked and TreatFrameSizeChanged set, and always returns −1.
    ''' </summary>
    Friend Function Decenter() As Integer
        Dim dbDefaultWidth As Double = mdDefaultWidth / 2.0
        Dim dbDefaultHeight As Double = mdDefaultHeight / 2.0

        If (mUnits = 1) Then
            dbDefaultWidth = ConvertToMicroRadians(dbDefaultWidth)
            dbDefaultHeight = ConvertToMicroRadians(dbDefaultHeight)
        End If

        Me.AxCWGraph1.Axes.Item("XAxis").SetMinMax(-dbDefaultWidth, dbDefaultWidth)
        Me.AxCWGraph1.Axes.Item("YAxis-1").SetMinMax(-dbDefaultHeight, dbDefaultHeight)

        Return -1
    End Function
#End Region

#Region "Closing"
    ''' <summary>
    ''' Turning auto scale off immediately applies the fixed range of ±half the sensor extent in the
    ''' current units. Without that, the axes would keep whatever range auto scaling last chose.
    ''' </summary>
    Friend Sub AutoScaleChecked(ByVal b As Boolean)
        If b = True Then
            Me.AxCWGraph1.Axes.Item("XAxis").AutoScale = True
            Me.AxCWGraph1.Axes.Item("YAxis-1").AutoScale = True
        Else
            Me.AxCWGraph1.Axes.Item("XAxis").AutoScale = False
            Me.AxCWGraph1.Axes.Item("YAxis-1").AutoScale = False

            Dim dbDefaultWidth As Double = mdDefaultWidth / 2.0
            Dim dbDefaultHeight As Double = mdDefaultHeight / 2.0

            If (mUnits = 1) Then
                dbDefaultWidth = ConvertToMicroRadians(dbDefaultWidth)
                dbDefaultHeight = ConvertToMicroRadians(dbDefaultHeight)
            End If

            Me.AxCWGraph1.Axes.Item("XAxis").SetMinMax(-dbDefaultWidth, dbDefaultWidth)
            Me.AxCWGraph1.Axes.Item("YAxis-1").SetMinMax(-dbDefaultHeight, dbDefaultHeight)
        End If

    End Sub

    ''' <summary>
    ''' Shutdown order: it stops the loop and plotting flags, waits up to 500 ms for a frame in
    ''' Update to finish, and joins the base thread for up to 2 s. It then aborts both timing
    ''' threads so they cannot write to the log while it is ended. An active log gets a final
    ''' summary and "Log Ended" before the stream closes.
    ''' </summary>
    Private Sub BeamWander_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        mContinueThread = False
        mContinuePlotting = False
        TimerProgress.Enabled = False

        Dim b As Boolean
        b = mCloseMutex.WaitOne(500, False)


        If (mIndependentThread) Then
            If (LogErrors And LogThreadInfo) Then LogEventToErrorLog("Next line joins thread ""calvatraCWAX2DGraphUpdate""", Me, "TwoDGraph_Closing")
            mThread.Join(2000)
            If (LogErrors And LogThreadInfo) Then LogEventToErrorLog("Previous line joined thread ""calvatraCWAX2DGraphUpdate""", Me, "TwoDGraph_Closing")
        End If

        If Not IsNothing(TrackingThreads.LimitThread) Then
            If (TrackingThreads.LimitThread.IsAlive) Then
                If (LogErrors And LogThreadInfo) Then LogEventToErrorLog("Next line aborts thread ""calvatraBeamWanderLimit""", Me, "OnClosing")
                TrackingThreads.LimitThread.Abort()
                If (LogErrors And LogThreadInfo) Then LogEventToErrorLog("Previous line aborted thread ""calvatraBeamWanderLimit""", Me, "OnClosing")
            End If
        End If

        If Not IsNothing(TrackingThreads.PeriodThread) Then
            If (TrackingThreads.PeriodThread.IsAlive) Then
                If (LogErrors And LogThreadInfo) Then LogEventToErrorLog("Next line aborts thread ""calvatraBeamWanderPeriod""", Me, "OnClosing")
                TrackingThreads.PeriodThread.Abort()
                If (LogErrors And LogThreadInfo) Then LogEventToErrorLog("Previous line aborted thread ""calvatraBeamWanderPeriod""", Me, "OnClosing")
            End If
        End If


        If Not IsNothing(mLogSettings.LogDataStream) Then

            ' The stream may still exist after the log ended on its own. The ending lines are
            ' written only if logging is still on, so a log finished by the limit thread is not
            ' ended twice.
            If mLogSettings.LogData Then
                AddPeriodStatsToLog(False, False)
                AddLogEndedToLog()
            End If

            Try

                Dim bHasMutex As Boolean = mLogSettings.LogDataMutex.WaitOne(1000, False)
                mLogSettings.LogData = False
                If bHasMutex Then mLogSettings.LogDataMutex.ReleaseMutex()

                mLogSettings.LogDataStream.Close()
            Catch ex As Exception
                If (LogErrors And LogExceptions) Then LogExceptionToErrorLog(ex, Me, "Closing LogData")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Keeps period ≤ limit and rate ≤ period, all compared in seconds. For example a 30-minute
    ''' limit (1800 s) with a 2-hour period (7200 s) makes the period equal to the limit. A
    ''' 10-second period then pulls a 60-second rate down to 10.
    ''' </summary>
    Private Sub MakeTrackingControlsInRange()

        Dim nPeriodUnits As Integer
        Dim nLimitDurationInSec As Integer
        Dim nRateTime As Integer

        Call Util.ConvertTimeToSec(mLimitDuration, nLimitDurationInSec)
        ' nPeriodUnits receives the period in seconds, not a units code.
        Call Util.ConvertTimeToSec(mPeriodDuration, nPeriodUnits)
        nRateTime = mRateValue

        If (nPeriodUnits > nLimitDurationInSec) Then
            ' Copies the limit's units and value into the period. In this branch the period box's
            ' label and value change, but its MinValue and MaxValue are not updated.
            mPp.PeriodTimeLabel.Text = marrUnits(mLimitDuration.nUnits)
            mPp.PeriodIntegerTextBox.Value = mLimitDuration.nValue
            mPeriodDuration = mLimitDuration
            nPeriodUnits = nLimitDurationInSec
        End If

        If (nRateTime > nPeriodUnits) Then
            mRateValue = nPeriodUnits
            mPp.RateHScrollBar.Value = nPeriodUnits
            If (mRateValue = 0) Then
                mPp.RateDisplayLabel.Text = "Every update"
            ElseIf (mRateValue = 1) Then
                mPp.RateDisplayLabel.Text = "Every " & mRateValue.ToString & " sec"
            Else
                mPp.RateDisplayLabel.Text = "Every " & mRateValue.ToString & " secs"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Disables itself first, so one setter call leads to one tick. The threads are restarted only
    ''' when a duration setter has raised bCheckNeedToUpdateThreads; a rate change only needs the
    ''' range check.
    ''' </summary>
    Private Sub TimerTracking_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerTracking.Tick
        TimerTracking.Enabled = False
        MakeTrackingControlsInRange()
        If (TrackingThreads.bCheckNeedToUpdateThreads) Then
            TrackingThreads.bCheckNeedToUpdateThreads = False
            UpdateTimeInThreads()
        End If

    End Sub

    Private Sub ResetBWData()
        mBWData.Centroid.X = 0
        mBWData.Centroid.Y = 0
        mBWData.Distance.X = 0
        mBWData.Distance.Y = 0
        mBWData.Mean.X = 0
        mBWData.Mean.Y = 0
        mBWData.StdDev.X = 0
        mBWData.StdDev.Y = 0
        mBWData.DistanceMean.X = 0
        mBWData.DistanceMean.Y = 0
        mBWData.LargestPtoP.X = 0
        mBWData.LargestPtoP.Y = 0

    End Sub

    ''' <summary>
    ''' Empties both the value statistics and the distance statistics. Resetting only one pair would
    ''' leave the distance-from-mean and largest-spread figures running over older data.
    ''' </summary>
    Private Sub ResetStats()
        mUtilFun.ResetStats(mStatsDataX)
        mUtilFun.ResetStats(mStatsDataY)

        mUtilFun.ResetStats(mDistStatsDataX)
        mUtilFun.ResetStats(mDistStatsDataY)
    End Sub

    ''' <summary>
    ''' Writes one row for the current sample: time, centroid X and Y, then an X/Y pair for each
    ''' enabled result, in the same order as the header. If the stream mutex cannot be taken within
    ''' 50 ms the row is dropped, so a summary or marker in progress is never interleaved with it.
    ''' </summary>
    Private Sub AddDataToLog(ByVal nowTime As Date)
        If IsNothing(mLogSettings.LogDataStream) Then Return
        Dim b As Boolean = mLogSettings.LogDataStreamMutex.WaitOne(50, False)
        If b Then
            Dim nValue, nValuey As Double

            Dim nLaserCamDist As Double = GetDistanceForRadiansConv()

            nValue = mBWData.Centroid.X
            nValuey = mBWData.Centroid.Y
            If (mUnits = 1) Then
                nValue = nValue / nLaserCamDist
                nValuey = nValuey / nLaserCamDist
            End If
            Dim strCentroidXLog, strCentroidYLog As String
            If mLogSettings.nLogType = 0 Then
                ' The time takes column 1 and the two separators leave column 2 empty, so X lands
                ' in column 3 under "Centroid" and Y in column 4.
                mLogSettings.LogDataStream.Write(nowTime.ToString("HH:mm:ss.ff", mCsvCulture))
                mLogSettings.LogDataStream.Write(mCsvSep & mCsvSep & nValue.ToString("f1", mCsvCulture))
                mLogSettings.LogDataStream.Write(mCsvSep & nValuey.ToString("f1", mCsvCulture))
            Else
                ' 12 characters of time plus 4 blanks make the 16-character time column of the
                ' text header.
                strCentroidXLog = nowTime.ToString("HH:mm:ss.ff", mCsvCulture)
                strCentroidXLog = Util.CompleteWithBlank(strCentroidXLog, 12, True)
                mLogSettings.LogDataStream.Write(strCentroidXLog)
                mLogSettings.LogDataStream.Write(Util.CompleteWithBlank("", 4, True))
                strCentroidXLog = mUtilFun.BWLogTextFormat(nValue)
                mLogSettings.LogDataStream.Write(Util.CompleteWithBlank(strCentroidXLog, 15, True))
                strCentroidYLog = mUtilFun.BWLogTextFormat(nValuey)
                mLogSettings.LogDataStream.Write(Util.CompleteWithBlank(strCentroidYLog, 15, True))
            End If

            If mLabelsToDisplay.bDistanceFromLast Then
                nValue = mBWData.Distance.X
                nValuey = mBWData.Distance.Y
                If (mUnits = 1) Then
                    nValue = nValue / nLaserCamDist
                    nValuey = nValuey / nLaserCamDist
                End If

                If mLogSettings.nLogType = 0 Then
                    mLogSettings.LogDataStream.Write(mCsvSep & nValue.ToString("f1", mCsvCulture))
                    mLogSettings.LogDataStream.Write(mCsvSep & nValuey.ToString("f1", mCsvCulture))
                Else
                    strCentroidXLog = mUtilFun.BWLogTextFormat(nValue)
                    mLogSettings.LogDataStream.Write(Util.CompleteWithBlank(strCentroidXLog, 15, True))
                    strCentroidYLog = mUtilFun.BWLogTextFormat(nValuey)
                    mLogSettings.LogDataStream.Write(Util.CompleteWithBlank(strCentroidYLog, 15, True))
                End If
            End If
            If mLabelsToDisplay.bMeanCentroid Then
                nValue = mBWData.Mean.X
                nValuey = mBWData.Mean.Y
                If (mUnits = 1) Then
                    nValue = nValue / nLaserCamDist
                    nValuey = nValuey / nLaserCamDist
                End If

                If mLogSettings.nLogType = 0 Then
                    mLogSettings.LogDataStream.Write(mCsvSep & nValue.ToString("f1", mCsvCulture))
                    mLogSettings.LogDataStream.Write(mCsvSep & nValuey.ToString("f1", mCsvCulture))
                Else
                    strCentroidXLog = mUtilFun.BWLogTextFormat(nValue)
                    mLogSettings.LogDataStream.Write(Util.CompleteWithBlank(strCentroidXLog, 15, True))
                    strCentroidYLog = mUtilFun.BWLogTextFormat(nValuey)
                    mLogSettings.LogDataStream.Write(Util.CompleteWithBlank(strCentroidYLog, 15, True))
                End If
            End If
            If mLabelsToDisplay.bStdDev Then
                nValue = mBWData.StdDev.X
                nValuey = mBWData.StdDev.Y
                If (mUnits = 1) Then
                    nValue = nValue / nLaserCamDist
                    nValuey = nValuey / nLaserCamDist
                End If
                If mLogSettings.nLogType = 0 Then
                    mLogSettings.LogDataStream.Write(mCsvSep & nValue.ToString("f1", mCsvCulture))
                    mLogSettings.LogDataStream.Write(mCsvSep & nValuey.ToString("f1", mCsvCulture))
                Else
                    strCentroidXLog = mUtilFun.BWLogTextFormat(nValue)
                    mLogSettings.LogDataStream.Write(Util.CompleteWithBlank(strCentroidXLog, 15, True))
                    strCentroidYLog = mUtilFun.BWLogTextFormat(nValuey)
                    mLogSettings.LogDataStream.Write(Util.CompleteWithBlank(strCentroidYLog, 15, True))
                End If
            End If
            If mLabelsToDisplay.bDistanceFromMean Then
                nValue = mBWData.DistanceMean.X
                nValuey = mBWData.DistanceMean.Y
                If (mUnits = 1) Then
                    nValue = nValue / nLaserCamDist
                    nValuey = nValuey / nLaserCamDist
                End If
                If mLogSettings.nLogType = 0 Then
                    mLogSettings.LogDataStream.Write(mCsvSep & nValue.ToString("f1", mCsvCulture))
                    mLogSettings.LogDataStream.Write(mCsvSep & nValuey.ToString("f1", mCsvCulture))
                Else
                    strCentroidXLog = mUtilFun.BWLogTextFormat(nValue)
                    mLogSettings.LogDataStream.Write(Util.CompleteWithBlank(strCentroidXLog, 15, True))
                    strCentroidYLog = mUtilFun.BWLogTextFormat(nValuey)
                    mLogSettings.LogDataStream.Write(Util.CompleteWithBlank(strCentroidYLog, 15, True))
                End If
            End If
            If mLabelsToDisplay.bLargestPtToPt Then
                nValue = mBWData.LargestPtoP.X
                nValuey = mBWData.LargestPtoP.Y
                If (mUnits = 1) Then
                    nValue = nValue / nLaserCamDist
                    nValuey = nValuey / nLaserCamDist
                End If

                If mLogSettings.nLogType = 0 Then
                    mLogSettings.LogDataStream.Write(mCsvSep & nValue.ToString("f1", mCsvCulture))
                    mLogSettings.LogDataStream.Write(mCsvSep & nValuey.ToString("f1", mCsvCulture))
                Else
                    strCentroidXLog = mUtilFun.BWLogTextFormat(nValue)
                    mLogSettings.LogDataStream.Write(Util.CompleteWithBlank(strCentroidXLog, 15, True))
                    strCentroidYLog = mUtilFun.BWLogTextFormat(nValuey)
                    mLogSettings.LogDataStream.Write(Util.CompleteWithBlank(strCentroidYLog, 15, True))
                End If
            End If
            mLogSettings.LogDataStream.WriteLine()
            mLogSettings.LogDataStreamMutex.ReleaseMutex()
        End If
    End Sub

    ''' <summary>
    ''' Writes a summary row: the mean, standard deviation and largest spread of the period, placed
    ''' under their own data columns. The centroid, distance-from-last and distance-from-mean
    ''' columns are left blank. If no sample arrived since the last summary it writes "Empty Data"
    ''' instead. Three blank lines follow, then optionally "New Period"; this is skipped entirely if
    ''' the stream mutex is not free within 50 ms.
    ''' </summary>
    Private Sub AddPeriodStatsToLog(ByVal bByClearButton As Boolean, Optional ByVal bAddNewPeriod As Boolean = True)
        If IsNothing(mLogSettings.LogDataStream) Then Return
        Dim b As Boolean = mLogSettings.LogDataStreamMutex.WaitOne(50, False)
        If Not b Then Return

        If Not bByClearButton Then
            If mLogSettings.nLogType = 0 Then
                mLogSettings.LogDataStream.WriteLine(Now.ToString("HH:mm:ss.ff", mCsvCulture) & mCsvSep & "Period Ended")
            Else
                mLogSettings.LogDataStream.WriteLine(Now.ToString("HH:mm:ss.ff", mCsvCulture) & " Period Ended")
            End If
        End If

        If mLogSettings.nLogType = 0 Then
            mLogSettings.LogDataStream.Write(Now.ToString("HH:mm:ss.ff", mCsvCulture) & mCsvSep & "Summary")
        Else
            mLogSettings.LogDataStream.Write(Now.ToString("HH:mm:ss.ff", mCsvCulture) & " Summary")
        End If
        ' The flag is cleared whenever values are written, so two summaries with no sample between
        ' them produce "Empty Data" the second time.
        If Not mLogSettings.bNewValueFromLastSummary Then
            If mLogSettings.nLogType = 0 Then
                mLogSettings.LogDataStream.Write(mCsvSep & "Empty Data")
            Else
                mLogSettings.LogDataStream.Write(Util.CompleteWithBlank("", 11, True) & "Empty Data")
            End If
        Else
            mLogSettings.bNewValueFromLastSummary = False
            Dim nValue, nValuey As Double
            Dim nLaserCamDist As Double = GetDistanceForRadiansConv()
            Dim strCentroidXLog, strCentroidYLog As String
            'Centroid
            If mLogSettings.nLogType = 0 Then
                ' Blanks the centroid pair. In CSV, "time,Summary" plus these two separators puts
                ' the next value in the same column as the data rows. In text, the 11-character
                ' time plus " Summary" (19) plus 27 blanks gives 46, matching the 16 + 30 of a
                ' data row.
                mLogSettings.LogDataStream.Write(mCsvSep & mCsvSep)
            Else
                mLogSettings.LogDataStream.Write(Util.CompleteWithBlank("", 27, True))
            End If
            'Distance
            If mLabelsToDisplay.bDistanceFromLast Then
                If mLogSettings.nLogType = 0 Then
                    mLogSettings.LogDataStream.Write(mCsvSep & mCsvSep)
                Else
                    mLogSettings.LogDataStream.Write(Util.CompleteWithBlank("", 30, True))
                End If
            End If
            If mLabelsToDisplay.bMeanCentroid Then
                nValue = mBWData.Mean.X
                nValuey = mBWData.Mean.Y
                If (mUnits = 1) Then
                    nValue = nValue / nLaserCamDist
                    nValuey = nValuey / nLaserCamDist
                End If
                If mLogSettings.nLogType = 0 Then
                    mLogSettings.LogDataStream.Write(mCsvSep & nValue.ToString("f1", mCsvCulture))
                    mLogSettings.LogDataStream.Write(mCsvSep & nValuey.ToString("f1", mCsvCulture))
                Else
                    strCentroidXLog = mUtilFun.BWLogTextFormat(nValue)
                    mLogSettings.LogDataStream.Write(Util.CompleteWithBlank(strCentroidXLog, 15, True))
                    strCentroidYLog = mUtilFun.BWLogTextFormat(nValuey)
                    mLogSettings.LogDataStream.Write(Util.CompleteWithBlank(strCentroidYLog, 15, True))
                End If
            End If
            If mLabelsToDisplay.bStdDev Then
                nValue = mBWData.StdDev.X
                nValuey = mBWData.StdDev.Y
                If (mUnits = 1) Then
                    nValue = nValue / nLaserCamDist
                    nValuey = nValuey / nLaserCamDist
                End If
                If mLogSettings.nLogType = 0 Then
                    mLogSettings.LogDataStream.Write(mCsvSep & nValue.ToString("f1", mCsvCulture))
                    mLogSettings.LogDataStream.Write(mCsvSep & nValuey.ToString("f1", mCsvCulture))
                Else
                    strCentroidXLog = mUtilFun.BWLogTextFormat(nValue)
                    mLogSettings.LogDataStream.Write(Util.CompleteWithBlank(strCentroidXLog, 15, True))
                    strCentroidYLog = mUtilFun.BWLogTextFormat(nValuey)
                    mLogSettings.LogDataStream.Write(Util.CompleteWithBlank(strCentroidYLog, 15, True))
                End If
            End If
            If mLabelsToDisplay.bDistanceFromMean Then
                If mLogSettings.nLogType = 0 Then
                    mLogSettings.LogDataStream.Write(mCsvSep & mCsvSep)
                Else
                    mLogSettings.LogDataStream.Write(Util.CompleteWithBlank("", 30, True))
                End If
            End If

            If mLabelsToDisplay.bLargestPtToPt Then
                nValue = mBWData.LargestPtoP.X
                nValuey = mBWData.LargestPtoP.Y
                If (mUnits = 1) Then
                    nValue = nValue / nLaserCamDist
                    nValuey = nValuey / nLaserCamDist
                End If
                If mLogSettings.nLogType = 0 Then
                    mLogSettings.LogDataStream.Write(mCsvSep & nValue.ToString("f1", mCsvCulture))
                    mLogSettings.LogDataStream.Write(mCsvSep & nValuey.ToString("f1", mCsvCulture))
                Else
                    strCentroidXLog = mUtilFun.BWLogTextFormat(nValue)
                    mLogSettings.LogDataStream.Write(Util.CompleteWithBlank(strCentroidXLog, 15, True))
                    strCentroidYLog = mUtilFun.BWLogTextFormat(nValuey)
                    mLogSettings.LogDataStream.Write(Util.CompleteWithBlank(strCentroidYLog, 15, True))
                End If
            End If
        End If
        mLogSettings.LogDataStream.WriteLine("")
        mLogSettings.LogDataStream.WriteLine("")
        mLogSettings.LogDataStream.WriteLine("")
        If bAddNewPeriod Then
            If mLogSettings.nLogType = 0 Then
                mLogSettings.LogDataStream.WriteLine(Now.ToString("HH:mm:ss.ff", mCsvCulture) & mCsvSep & "New Period")
            Else
                mLogSettings.LogDataStream.WriteLine(Now.ToString("HH:mm:ss.ff", mCsvCulture) & " New Period")
            End If
        End If
        mLogSettings.LogDataStreamMutex.ReleaseMutex()
    End Sub

    ''' <summary>
    ''' Writes a blank line and a time-stamped "Log Ended" marker under the stream mutex. Callers
    ''' write the final summary first and close the stream afterwards.
    ''' </summary>
    Private Sub AddLogEndedToLog()
        If IsNothing(mLogSettings.LogDataStream) Then Return
        Dim b As Boolean = mLogSettings.LogDataStreamMutex.WaitOne(50, False)
        If Not b Then Return

        mLogSettings.LogDataStream.WriteLine("")
        If mLogSettings.nLogType = 0 Then
            mLogSettings.LogDataStream.WriteLine(Now.ToString("HH:mm:ss.ff", mCsvCulture) & mCsvSep & "Log Ended")
        Else
            mLogSettings.LogDataStream.WriteLine(Now.ToString("HH:mm:ss.ff", mCsvCulture) & " Log Ended")
        End If

        mLogSettings.LogDataStreamMutex.ReleaseMutex()

    End Sub

    ''' <summary>
    ''' Marks a button-driven Clear in the log. If the stream mutex is busy for 50 ms the marker is
    ''' skipped.
    ''' </summary>
    Private Sub AddClearedToLog()
        If IsNothing(mLogSettings.LogDataStream) Then Return
        Dim b As Boolean = mLogSettings.LogDataStreamMutex.WaitOne(50, False)

        If b Then
            If mLogSettings.nLogType = 0 Then
                mLogSettings.LogDataStream.WriteLine(Now.ToString("HH:mm:ss.ff", mCsvCulture) & mCsvSep & "Cleared")
            Else
                mLogSettings.LogDataStream.WriteLine(Now.ToString("HH:mm:ss.ff", mCsvCulture) & " Cleared")
            End If
            mLogSettings.LogDataStreamMutex.ReleaseMutex()
        End If

    End Sub

    ''' <summary>
    ''' Runs once a second on the UI thread. After the first logged frame, progress = 100 × elapsed
    ''' ms since LogStartTime ÷ limit in ms. For example 15 minutes into a 1-hour limit gives
    ''' 900,000 ÷ 3,600,000 = 25. If the start time is locked, the previous position is shown again.
    ''' </summary>
    Private Sub TimerProgress_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerProgress.Tick
        Dim nLimitDuration As Integer
        If (mLogSettings.LogData) Then
            If Not mLogSettings.bFirstLogValue Then
                Util.ConvertTimeToMilliSec(mLimitDuration, nLimitDuration)
                If (nLimitDuration <> 0) Then
                    Dim bHasMutex As Boolean
                    bHasMutex = mLogSettings.LogStartTimeMutex.WaitOne(10, False)
                    If (bHasMutex) Then
                        mLogSettings.nLogProgressPos = 100 * _
                        (Now.Subtract(mLogSettings.LogStartTime).TotalMilliseconds()) / _
                        nLimitDuration
                        mLogSettings.LogStartTimeMutex.ReleaseMutex()
                    End If
                Else
                    mLogSettings.nLogProgressPos = 0
                End If
                mPp.LogProgressBar.Value = mLogSettings.nLogProgressPos
            End If
        End If
    End Sub

#End Region

#Region "Mouse Down"
    ''' <summary>
    ''' Clicks on the form, the graph and, after Startup, every label all just give the form focus.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        Me.Focus()

    End Sub

    Private Sub AxCWGraph1_MouseDownEvent(ByVal sender As Object, ByVal e As AxCWUIControlsLib._DCWGraphEvents_MouseDownEvent) Handles AxCWGraph1.MouseDownEvent
        Me.Focus()
    End Sub

    Private Sub BeamWander_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        Me.Focus()

    End Sub

    Private Sub AddMouseDownEventHandlerToLabels()
        AddHandler UnitsLabel.MouseDown, AddressOf BeamWander_MouseDown
        AddHandler XLabel.MouseDown, AddressOf BeamWander_MouseDown
        AddHandler YLabel.MouseDown, AddressOf BeamWander_MouseDown
        AddHandler CentroidLabel.MouseDown, AddressOf BeamWander_MouseDown
        AddHandler CentroidXLabel.MouseDown, AddressOf BeamWander_MouseDown
        AddHandler CentroidYLabel.MouseDown, AddressOf BeamWander_MouseDown
        AddHandler DistanceLastLabel.MouseDown, AddressOf BeamWander_MouseDown
        AddHandler DistanceXLabel.MouseDown, AddressOf BeamWander_MouseDown
        AddHandler DistanceYLabel.MouseDown, AddressOf BeamWander_MouseDown
        AddHandler MeanLabel.MouseDown, AddressOf BeamWander_MouseDown
        AddHandler MeanXLabel.MouseDown, AddressOf BeamWander_MouseDown
        AddHandler MeanYLabel.MouseDown, AddressOf BeamWander_MouseDown
        AddHandler StdDevLabel.MouseDown, AddressOf BeamWander_MouseDown
        AddHandler StdDevXLabel.MouseDown, AddressOf BeamWander_MouseDown
        AddHandler StdDevYLabel.MouseDown, AddressOf BeamWander_MouseDown
        AddHandler DistanceMeanLabel.MouseDown, AddressOf BeamWander_MouseDown
        AddHandler DistanceMeanXLabel.MouseDown, AddressOf BeamWander_MouseDown
        AddHandler DistanceMeanYLabel.MouseDown, AddressOf BeamWander_MouseDown
        AddHandler LargestPtoPLabel.MouseDown, AddressOf BeamWander_MouseDown
        AddHandler LargestPtoPXLabel.MouseDown, AddressOf BeamWander_MouseDown
        AddHandler LargestPtoPYLabel.MouseDown, AddressOf BeamWander_MouseDown

    End Sub
#End Region

#Region "Report"

    ''' <summary>
    ''' Only full reports get content. Every other report type returns False with empty text and no
    ''' "no info" line.
    ''' </summary>
    Friend Overrides Function ReportGetInfoText(ByVal ReportSettings As Report.strcReportSettings, ByRef DisplayInfo As Report.strcReportGetInfoText) As Boolean

        If (ReportSettings.ReportType = Report.ReportTypeEnum.Full) Then
            Dim bOK As Boolean
            bOK = ReportGetInfoTextFull(ReportSettings, DisplayInfo)
            Return bOK
        Else
            DisplayInfo.strDisplayText = ""
            DisplayInfo.strTitle = ""
            DisplayInfo.bDisplayInfoExist = False
            DisplayInfo.bWriteNoinfo = False
            Return False
        End If

    End Function

    ''' <summary>
    ''' Builds a 7-row, 3-column table from the label texts (header, then one row per result). Rows
    ''' for unchecked results carry empty values. The formatted output pads each column to the
    ''' widths from Util.ReportFillArrayOfColumnLength, and the other output is an HTML table. Both
    ''' produce text only if at least one result is enabled.
    ''' </summary>
    Private Function ReportGetInfoTextFull(ByVal ReportSettings As Report.strcReportSettings, ByRef DisplayInfo As Report.strcReportGetInfoText) As Boolean
        Dim arrbytCharLength() As Integer
        Dim bAtLeastOneLine As Boolean
        Dim arrstrDisplayCurrentValues(,) As String
        ' Holds a single double-quote character, used to quote the HTML attribute values below.
        Dim strTab As String = """"
        Dim strTdBegin As String
        Dim x, y As Integer

        strTdBegin = "&nbsp;&nbsp;"
        ReDim arrstrDisplayCurrentValues(6, 2)
        ReDim arrbytCharLength(arrstrDisplayCurrentValues.GetUpperBound(1))

        DisplayInfo.strDisplayText = ""
        DisplayInfo.bDisplayInfoExist = False
        DisplayInfo.bWriteNoinfo = True

        StoreLabelsInMatrix(arrstrDisplayCurrentValues)

        DisplayInfo.strTitle = MyBase.Text

        bAtLeastOneLine = mLabelsToDisplay.bCentroid Or mLabelsToDisplay.bDistanceFromLast Or _
        mLabelsToDisplay.bMeanCentroid Or mLabelsToDisplay.bStdDev Or _
        mLabelsToDisplay.bDistanceFromMean Or mLabelsToDisplay.bLargestPtToPt

        If (ReportSettings.ReportFormat = Report.ReportFormatEnum.Text) Then
            Call Util.ReportFillArrayOfColumnLength(arrstrDisplayCurrentValues, 2, arrbytCharLength)
            If (bAtLeastOneLine) Then
                For y = 0 To arrstrDisplayCurrentValues.GetUpperBound(0)
                    DisplayInfo.strDisplayText = DisplayInfo.strDisplayText & _
                        Util.CompleteWithBlank(arrstrDisplayCurrentValues(y, 0), arrbytCharLength(0), True)
                    DisplayInfo.strDisplayText = DisplayInfo.strDisplayText & _
                    Util.CompleteWithBlank(arrstrDisplayCurrentValues(y, 1), arrbytCharLength(1), True)
                    DisplayInfo.strDisplayText = DisplayInfo.strDisplayText & _
                    Util.CompleteWithBlank(arrstrDisplayCurrentValues(y, 2), arrbytCharLength(2), True) & ControlChars.Cr
                Next
            End If

        Else
            Dim strStartFont As String = "<font face=" & strTab & "Arial" & strTab & " size=" & strTab & "2" & strTab & ">"
            If (bAtLeastOneLine) Then
                DisplayInfo.strDisplayText = "<table border=" & strTab & "0" & strTab & ">" & ControlChars.Cr
                For x = 0 To 6
                    DisplayInfo.strDisplayText = DisplayInfo.strDisplayText & "  <tr>" & ControlChars.Cr
                    DisplayInfo.strDisplayText = DisplayInfo.strDisplayText & "    <td>" & strStartFont & _
                        arrstrDisplayCurrentValues(x, 0) & strTdBegin & "</td>" & ControlChars.Cr
                    DisplayInfo.strDisplayText = DisplayInfo.strDisplayText & "    <td>" & strStartFont & _
                    arrstrDisplayCurrentValues(x, 1) & strTdBegin & "</td>" & ControlChars.Cr
                    DisplayInfo.strDisplayText = DisplayInfo.strDisplayText & "    <td>" & strStartFont & _
                    arrstrDisplayCurrentValues(x, 2) & "</td>" & ControlChars.Cr
                    DisplayInfo.strDisplayText = DisplayInfo.strDisplayText & "  </tr>" & ControlChars.Cr
                Next
                DisplayInfo.strDisplayText = DisplayInfo.strDisplayText & "</table>" & ControlChars.Cr & ControlChars.Lf
            End If
        End If

        DisplayInfo.bDisplayInfoExist = bAtLeastOneLine

        Return True

    End Function

    ''' <summary>
    ''' Row and column order here fixes the report layout: column 0 holds captions and columns 1 and
    ''' 2 hold X and Y. ReportGetInfoTextFull relies on exactly seven rows.
    ''' </summary>
    Private Sub StoreLabelsInMatrix(ByRef matrix(,) As String)

        matrix(0, 0) = UnitsLabel.Text
        matrix(0, 1) = XLabel.Text
        matrix(0, 2) = YLabel.Text
        matrix(1, 0) = CentroidLabel.Text
        matrix(1, 1) = CentroidXLabel.Text
        matrix(1, 2) = CentroidYLabel.Text
        matrix(2, 0) = DistanceLastLabel.Text
        matrix(2, 1) = DistanceXLabel.Text
        matrix(2, 2) = DistanceYLabel.Text
        matrix(3, 0) = MeanLabel.Text
        matrix(3, 1) = MeanXLabel.Text
        matrix(3, 2) = MeanYLabel.Text
        matrix(4, 0) = StdDevLabel.Text
        matrix(4, 1) = StdDevXLabel.Text
        matrix(4, 2) = StdDevYLabel.Text
        matrix(5, 0) = DistanceMeanLabel.Text
        matrix(5, 1) = DistanceMeanXLabel.Text
        matrix(5, 2) = DistanceMeanYLabel.Text
        matrix(6, 0) = LargestPtoPLabel.Text
        matrix(6, 1) = LargestPtoPXLabel.Text
        matrix(6, 2) = LargestPtoPYLabel.Text

    End Sub
#End Region
End Class
