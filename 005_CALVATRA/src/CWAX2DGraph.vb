Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Drawing
Imports VB = Microsoft.VisualBasic
Imports CALVATRA.Util
Imports CALVATRA.Globals

''' <summary>
''' Profile graph window for one beam. GetPlotData turns the aperture of a frame into the 2-D array
''' mPlotData, PlotGraphLines draws that array on the ComponentWorks graph, and SaveDataToTextFile
''' exports the same array. The four axis flags and the profile type decide which profile is
''' computed. Every setter recomputes mCurrentAxis and rewrites the captions under the inherited
''' mRWLock writer lock, while the export reads mPlotData under the reader lock.
''' </summary>
Friend Class CWAX2DGraph

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Property page holding the alignment choice, the manual origin, the profile-type buttons and
    ''' the print, save and unzoom buttons. This class reads these controls in GetPlotData and
    ''' InitPack and also writes them from its setters and GetPlotData, so they always mirror the
    ''' current state.
    ''' </summary>
    Protected WithEvents mPpBase As CALVATRA.TwoDGraphTabPage

    ''' <summary>
    ''' Line plots power density along a line in W/cm^2 and Sum plots a summed profile in W/cm, as
    ''' the captions and export units show. Sum allows only one axis of each pair: X or Y, and Major
    ''' or Minor.
    ''' </summary>
    Friend Enum ProfileTypes
        Line
        Sum
    End Enum

#Region "Members"

    'Common Settings
    Protected mCloseMutex As New Mutex
    ''' <summary>
    ''' Filled by GetPlotData. The first index is the column: 0 is the position in mm, and 1 onward
    ''' are profile values, for example the X and Y profiles in BothXY. The second index is the
    ''' sample. It is Nothing when no axis is selected or the combination has no profile.
    ''' </summary>
    Protected mPlotData(,) As Double
    Protected mExpandedPlotData(,) As Double
    ''' <summary>
    ''' Read by GetPlotData, the captions and the export. Change it only through ProfileType, so
    ''' that the radio buttons, the Y-axis scaling and the axis exclusivity stay consistent.
    ''' </summary>
    Protected mProfileType As ProfileTypes
    ''' <summary>
    ''' Y-axis maximum last applied in Line mode, seeded from the graph when Line is selected.
    ''' GetPlotData rescales only when the new rounded maximum falls outside the band from 70% to
    ''' 100% of this value.
    ''' </summary>
    Private mOldMax As Double

    ''' <summary>
    ''' One flag per axis checkbox, and several may be true at once. UpdateCurrentAxis reduces them
    ''' to the single mode held in mCurrentAxis.
    ''' </summary>
    Protected mAxisX, mAxisY, mAxisMajor, mAxisMinor As Boolean
    ''' <summary>
    ''' Derived from the four flags by UpdateCurrentAxis. Every axis setter calls it before
    ''' redrawing the caption, so the caption and GetPlotData see the new mode.
    ''' </summary>
    Protected mCurrentAxis As Axis
    ''' <summary>
    ''' Cleared by any exception from the graph control in PlotGraphLines or ClearGraphLines, and
    ''' when the window closes. While it is false nothing is drawn or cleared. Startup and the
    ''' ContinuePlotting property set it again.
    ''' </summary>
    Protected mContinuePlotting As Boolean
    ''' <summary>
    ''' Culture whose list separator is used for CSV export. It is the current culture when
    ''' Common.gl_bCsvLocalCulture is set and en-US otherwise, and it is chosen again on each CSV
    ''' save.
    ''' </summary>
    Private mCsvCulture As System.Globalization.CultureInfo
    ''' <summary>
    ''' Field separator for the export in progress. It is empty for fixed-width text, so the same
    ''' write calls produce padded columns instead of delimited ones.
    ''' </summary>
    Private mCsvSep As String
#End Region

    ''' <summary>
    ''' Two hidden graph cursors that mark the ends of a right-drag zoom range on the X axis. The
    ''' first stays where the button went down and the second follows the mouse.
    ''' </summary>
    Private mZoomCursor1 As CWUIControlsLib.CWCursor
    Private mZoomCursor2 As CWUIControlsLib.CWCursor
    ''' <summary>
    ''' True between a right-button press in the plot and the matching release. The move and
    ''' mouse-up handlers ignore events unless it is set.
    ''' </summary>
    Private mbZoomCursorMoving As Boolean = False

#Region "Exteral Interface"

    ''' <summary>
    ''' Adds this window's settings to the table after the base class adds its own. Hashtable.Add
    ''' throws if a key is already present. Because one Try covers every key, a single failure skips
    ''' all the keys after it.
    ''' </summary>
    Friend Overrides Sub InitPack(ByVal tbl As Hashtable)
        Try
            MyBase.InitPack(tbl)
            tbl.Add("ProfileType", ProfileType)
            tbl.Add("AxisX", AxisX)
            tbl.Add("AxisY", AxisY)
            tbl.Add("AxisMajor", AxisMajor)
            tbl.Add("AxisMinor", AxisMinor)
            tbl.Add("AlignToCursors", mPpBase.AlignToCursorsRadioButton.Checked)
            tbl.Add("AlignToCentroid", mPpBase.AlignToCentroidRadioButton.Checked)
            tbl.Add("AlignToPeak", mPpBase.AlignToPeakRadioButton.Checked)
            tbl.Add("ManualControl", mPpBase.ManualControlRadioButton.Checked)
            tbl.Add("ManualControlX", mPpBase.XDoubleTextBox.Value)
            tbl.Add("ManualControlY", mPpBase.YDoubleTextBox.Value)
            tbl.Add("gl_MasterAlignment", Common.gl_MasterAlignment)
        Catch ex As Exception
            If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then
                LogExceptionToErrorLog(ex, Me, "InitPack")
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Restores the settings written by InitPack. Each key has its own Try, so a missing or
    ''' malformed value is logged and the rest still load. ProfileType must come before the axis
    ''' flags, because the axis setters read mProfileType to enforce Sum exclusivity. The alignment
    ''' buttons must come after the axis flags, because setting AxisMajor or AxisMinor forces Align
    ''' to Centroid and the saved choice has to override that.
    ''' </summary>
    Protected Overrides Sub InitUnpack(ByVal tbl As Hashtable)
        Try
            MyBase.InitUnpack(tbl)
        Catch ex As Exception
            If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 0")
            End If
        End Try

        Try
            ' Enum.Parse accepts either the member name or its numeric text. An unrecognised value
            ' throws here, and ProfileType keeps its current value.
            If tbl.Contains("ProfileType") Then _
                ProfileType = CType([Enum].Parse(GetType(ProfileTypes), _
                 CType(Globals.ExtractSettingFromHashtable(tbl, "ProfileType"), String)), ProfileTypes)
        Catch ex As Exception
            If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 1")
            End If
        End Try
        Try
            ' Goes through the setter rather than the field, so mCurrentAxis and the caption
            ' follow. In Sum mode a true value also clears AxisY.
            If tbl.Contains("AxisX") Then AxisX = CType(Globals.ExtractSettingFromHashtable(tbl, "AxisX"), Boolean)
        Catch ex As Exception
            If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 2")
            End If
        End Try
        Try
            If tbl.Contains("AxisY") Then AxisY = CType(Globals.ExtractSettingFromHashtable(tbl, "AxisY"), Boolean)
        Catch ex As Exception
            If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 3")
            End If
        End Try
        Try
            If tbl.Contains("AxisMajor") Then AxisMajor = CType(Globals.ExtractSettingFromHashtable(tbl, "AxisMajor"), Boolean)
        Catch ex As Exception
            If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 3a")
            End If
        End Try
        Try
            If tbl.Contains("AxisMinor") Then AxisMinor = CType(Globals.ExtractSettingFromHashtable(tbl, "AxisMinor"), Boolean)
        Catch ex As Exception
            If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 3b")
            End If
        End Try
        Try
            ' Restored after the axis flags, so the Align to Centroid forced by AxisMajor or
            ' AxisMinor does not overwrite the saved alignment.
            If tbl.Contains("AlignToCursors") Then _
                mPpBase.AlignToCursorsRadioButton.Checked = _
                CType(Globals.ExtractSettingFromHashtable(tbl, "AlignToCursors"), Boolean)
        Catch ex As Exception
            If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 4")
            End If
        End Try
        Try
            If tbl.Contains("AlignToCentroid") Then _
                mPpBase.AlignToCentroidRadioButton.Checked = _
                CType(Globals.ExtractSettingFromHashtable(tbl, "AlignToCentroid"), Boolean)
        Catch ex As Exception
            If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 5")
            End If
        End Try
        Try
            If tbl.Contains("AlignToPeak") Then _
                mPpBase.AlignToPeakRadioButton.Checked = _
                CType(Globals.ExtractSettingFromHashtable(tbl, "AlignToPeak"), Boolean)
        Catch ex As Exception
            If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 6")
            End If
        End Try
        Try
            If tbl.Contains("ManualControl") Then _
                mPpBase.ManualControlRadioButton.Checked = _
                CType(Globals.ExtractSettingFromHashtable(tbl, "ManualControl"), Boolean)
        Catch ex As Exception
            If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 7")
            End If
        End Try
        Try
            ' GetPlotData overwrites these boxes with the computed origin unless Manual Control is
            ' checked. The stored values therefore only matter in manual mode.
            If tbl.Contains("ManualControlX") Then _
                mPpBase.XDoubleTextBox.Value = _
                CType(Globals.ExtractSettingFromHashtable(tbl, "ManualControlX"), Double)
        Catch ex As Exception
            If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 8")
            End If
        End Try
        Try
            If tbl.Contains("ManualControlY") Then _
                mPpBase.YDoubleTextBox.Value = _
                CType(Globals.ExtractSettingFromHashtable(tbl, "ManualControlY"), Double)
        Catch ex As Exception
            If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 9")
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Empty override, so nothing is applied before the main unpack.
    ''' </summary>
    Protected Overrides Sub InitUnpackEarly(ByVal tbl As Hashtable)
    End Sub

    ''' <summary>
    ''' Switching the type reconfigures the page and the Y axis. The field is assigned first because
    ''' the axis setters called from the Sum branch read it.
    ''' </summary>
    Friend Overridable Property ProfileType() As ProfileTypes
        Get
            Return mProfileType
        End Get
        Set(ByVal Value As ProfileTypes)
            mProfileType = Value
            ' Line mode uses a fixed Y range that starts at zero and whose maximum and ticks are
            ' managed by GetPlotData. The current maximum is captured in mOldMax as the first
            ' reference for that rescaling. Alignment applies only to the X and Y modes, because
            ' major and minor profiles are always aligned to the centroid (see AxisMajor).
            If Value = ProfileTypes.Line Then
                mPpBase.LineProfileRadioButton.Checked = True
                Select Case mCurrentAxis
                    Case Axis.None, Axis.X, Axis.Y, Axis.BothXY
                        mPpBase.AlignToGroupBox.Enabled = True
                    Case Axis.EllipseMajor, Axis.EllipseMinor, Axis.BothMajorMinor

                        mPpBase.AlignToGroupBox.Enabled = False
                End Select
                'mOldMax = Max of graph
                mOldMax = CType(AxCWGraph1.Axes.Item(2).Maximum, Double)
                'AutoScale is ignored if you set Axes(2).Maximum so turn of AutoScale
                AxCWGraph1.Axes.Item(2).AutoScale = False
                ' GetPlotData sets the divisions together with each new maximum, so automatic
                ' divisions must stay off while Line is active.
                AxCWGraph1.Axes.Item(2).Ticks.AutoDivisions = False
                AxCWGraph1.Axes.Item(2).Minimum = 0
            ElseIf Value = ProfileTypes.Sum Then
                mPpBase.SumProfileRadioButton.Checked = True
                ' Sum allows one axis per pair, with X kept over Y and Major kept over Minor.
                ' Going through the setters keeps mCurrentAxis and the caption current.
                If (mAxisX And mAxisY) Then
                    AxisY = False
                End If
                If (mAxisMajor And mAxisMinor) Then
                    AxisMinor = False
                End If
                mPpBase.AlignToGroupBox.Enabled = False
                ' Sum profiles have no managed scale, so the control picks both range and ticks.
                ' GetPlotData restores these settings if it finds autoscale off in Sum mode.
                AxCWGraph1.Axes.Item(2).AutoScale = True
                AxCWGraph1.Axes.Item(2).Ticks.AutoDivisions = True
            End If

            Try
                If (Globals.LogErrors And Globals.LogReaderWriterLockWaits) <> 0 _
                     Then LogWriterLockRequestToErrorLog("mRWLock", Me, "ProfileType")
                ' ReaderWriterLock throws ApplicationException when the lock is not granted within
                ' 1000 ms. That case is caught below and the captions stay as they were, although
                ' the field and the page have already changed.
                mRWLock.AcquireWriterLock(1000)
                If (Globals.LogErrors And Globals.LogReaderWriterLockWaits) <> 0 _
                     Then LogGotWriterLockToErrorLog("mRWLock", True, Me, "ProfileType")
                Try
                    SetGraphCaption()
                    SetGraphYAxisCaption()
                Catch ex As Exception
                    If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then
                        LogExceptionToErrorLog(ex, Me, "ProfileType 0")
                    End If
                Finally
                    mRWLock.ReleaseWriterLock()
                    If (Globals.LogErrors And Globals.LogReaderWriterLockWaits) <> 0 _
                         Then LogReleaseWriterLockToErrorLog("mRWLock", Me, "ProfileType")
                End Try
            Catch ex As InvalidOperationException
                If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then LogExceptionToErrorLog(ex, Me, "ProfileType 1")
            Catch ex As ApplicationException
                If (Globals.LogErrors And Globals.LogReaderWriterLockWaits) <> 0 _
                     Then LogGotReaderLockToErrorLog("mRWLock", False, Me, "ProfileType")
                If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then LogExceptionToErrorLog(ex, Me, "ProfileType 2")
            Catch ex As Exception
                If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then LogExceptionToErrorLog(ex, Me, "ProfileType 3")
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Maps the four flags to one mode. The X and Y flags are tested first, so any X or Y selection
    ''' hides Major and Minor. For example, X plus Major gives X, X plus Y gives BothXY, Major plus
    ''' Minor gives BothMajorMinor, and no flags give None.
    ''' </summary>
    Private Sub UpdateCurrentAxis()
        If (Not mAxisX And Not mAxisY And Not mAxisMajor And Not mAxisMinor) Then
            mCurrentAxis = Axis.None
        Else
            If mAxisX And mAxisY Then
                mCurrentAxis = Axis.BothXY
            ElseIf mAxisX Then
                mCurrentAxis = Axis.X
            ElseIf mAxisY Then
                mCurrentAxis = Axis.Y
            ElseIf mAxisMajor And mAxisMinor Then
                mCurrentAxis = Axis.BothMajorMinor
            ElseIf mAxisMajor Then
                mCurrentAxis = Axis.EllipseMajor
            ElseIf mAxisMinor Then
                mCurrentAxis = Axis.EllipseMinor
            Else
                mCurrentAxis = Axis.None
            End If
        End If
    End Sub
    ''' <summary>
    ''' In Sum mode a true value clears Y through its setter. That inner call passes False, so the
    ''' two setters do not call each other back and forth. The caption is rewritten under the writer
    ''' lock, and if that lock times out the caption is left as it was.
    ''' </summary>
    Friend Overridable Property AxisX() As Boolean
        Get
            Return mAxisX
        End Get
        Set(ByVal Value As Boolean)
            mAxisX = Value
            If Value And mProfileType = ProfileTypes.Sum Then AxisY = False
            UpdateCurrentAxis()
            Try
                If (Globals.LogErrors And Globals.LogReaderWriterLockWaits) <> 0 _
                     Then LogWriterLockRequestToErrorLog("mRWLock", Me, "AxisX")
                mRWLock.AcquireWriterLock(1000)
                If (Globals.LogErrors And Globals.LogReaderWriterLockWaits) <> 0 _
                     Then LogGotWriterLockToErrorLog("mRWLock", True, Me, "AxisX")
                Try
                    SetGraphCaption()
                Catch ex As Exception
                    If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then
                        LogExceptionToErrorLog(ex, Me, "AxisX 0")
                    End If
                Finally
                    mRWLock.ReleaseWriterLock()
                    If (Globals.LogErrors And Globals.LogReaderWriterLockWaits) <> 0 _
                         Then LogReleaseWriterLockToErrorLog("mRWLock", Me, "AxisX")
                End Try
            Catch ex As InvalidOperationException
                If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then LogExceptionToErrorLog(ex, Me, "AxisX 1")
            Catch ex As ApplicationException
                If (Globals.LogErrors And Globals.LogReaderWriterLockWaits) <> 0 _
                     Then LogGotReaderLockToErrorLog("mRWLock", False, Me, "AxisX")
                If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then LogExceptionToErrorLog(ex, Me, "AxisX 2")
            Catch ex As Exception
                If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then LogExceptionToErrorLog(ex, Me, "AxisX 3")
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Mirror of AxisX: in Sum mode a true value clears X.
    ''' </summary>
    Friend Overridable Property AxisY() As Boolean
        Get
            Return mAxisY
        End Get
        Set(ByVal Value As Boolean)
            mAxisY = Value
            If Value And mProfileType = ProfileTypes.Sum Then AxisX = False
            UpdateCurrentAxis()
            Try
                If (Globals.LogErrors And Globals.LogReaderWriterLockWaits) <> 0 _
                     Then LogWriterLockRequestToErrorLog("mRWLock", Me, "AxisY")
                mRWLock.AcquireWriterLock(1000)
                If (Globals.LogErrors And Globals.LogReaderWriterLockWaits) <> 0 _
                     Then LogGotWriterLockToErrorLog("mRWLock", True, Me, "AxisY")
                Try
                    SetGraphCaption()
                Catch ex As Exception
                    If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then
                        LogExceptionToErrorLog(ex, Me, "AxisY 0")
                    End If
                Finally
                    mRWLock.ReleaseWriterLock()
                    If (Globals.LogErrors And Globals.LogReaderWriterLockWaits) <> 0 _
                         Then LogReleaseWriterLockToErrorLog("mRWLock", Me, "AxisY")
                End Try
            Catch ex As InvalidOperationException
                If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then LogExceptionToErrorLog(ex, Me, "AxisY 1")
            Catch ex As ApplicationException
                If (Globals.LogErrors And Globals.LogReaderWriterLockWaits) <> 0 _
                     Then LogGotReaderLockToErrorLog("mRWLock", False, Me, "AxisY")
                If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then LogExceptionToErrorLog(ex, Me, "AxisY 2")
            Catch ex As Exception
                If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then LogExceptionToErrorLog(ex, Me, "AxisY 3")
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Major and minor profiles are always aligned to the centroid, so selecting one forces Align
    ''' to Centroid and locks the group. Clearing the flag re-enables the group only when Minor is
    ''' also off and the type is Line, since Sum never uses alignment. In Sum mode a true value
    ''' clears Minor.
    ''' </summary>
    Friend Overridable Property AxisMajor() As Boolean
        Get
            Return mAxisMajor
        End Get
        Set(ByVal Value As Boolean)
            mAxisMajor = Value
            If Value Then
                If mProfileType = ProfileTypes.Sum Then AxisMinor = False
                mPpBase.AlignToCentroidRadioButton.Checked = True
                mPpBase.AlignToGroupBox.Enabled = False
            Else
                If Not AxisMinor And mProfileType = ProfileTypes.Line Then mPpBase.AlignToGroupBox.Enabled = True
            End If

            UpdateCurrentAxis()
            Try
                If (Globals.LogErrors And Globals.LogReaderWriterLockWaits) <> 0 _
                     Then LogWriterLockRequestToErrorLog("mRWLock", Me, "AxisMajor")
                mRWLock.AcquireWriterLock(1000)
                If (Globals.LogErrors And Globals.LogReaderWriterLockWaits) <> 0 _
                     Then LogGotWriterLockToErrorLog("mRWLock", True, Me, "AxisMajor")
                Try
                    SetGraphCaption()
                Catch ex As Exception
                    If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then
                        LogExceptionToErrorLog(ex, Me, "AxisMajor 0")
                    End If
                Finally
                    mRWLock.ReleaseWriterLock()
                    If (Globals.LogErrors And Globals.LogReaderWriterLockWaits) <> 0 _
                         Then LogReleaseWriterLockToErrorLog("mRWLock", Me, "AxisMajor")
                End Try
            Catch ex As InvalidOperationException
                If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then LogExceptionToErrorLog(ex, Me, "AxisMajor 1")
            Catch ex As ApplicationException
                If (Globals.LogErrors And Globals.LogReaderWriterLockWaits) <> 0 _
                     Then LogGotReaderLockToErrorLog("mRWLock", False, Me, "AxisMajor")
                If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then LogExceptionToErrorLog(ex, Me, "AxisMajor 2")
            Catch ex As Exception
                If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then LogExceptionToErrorLog(ex, Me, "AxisMajor 3")
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Mirror of AxisMajor with the roles of Major and Minor swapped.
    ''' </summary>
    Friend Overridable Property AxisMinor() As Boolean
        Get
            Return mAxisMinor
        End Get
        Set(ByVal Value As Boolean)
            mAxisMinor = Value
            If Value Then
                If mProfileType = ProfileTypes.Sum Then AxisMajor = False
                mPpBase.AlignToCentroidRadioButton.Checked = True
                mPpBase.AlignToGroupBox.Enabled = False
            Else
                If Not AxisMajor And mProfileType = ProfileTypes.Line Then mPpBase.AlignToGroupBox.Enabled = True
            End If

            UpdateCurrentAxis()
            Try
                If (Globals.LogErrors And Globals.LogReaderWriterLockWaits) <> 0 _
                     Then LogWriterLockRequestToErrorLog("mRWLock", Me, "Axisminor")
                mRWLock.AcquireWriterLock(1000)
                If (Globals.LogErrors And Globals.LogReaderWriterLockWaits) <> 0 _
                     Then LogGotWriterLockToErrorLog("mRWLock", True, Me, "Axisminor")
                Try
                    SetGraphCaption()
                Catch ex As Exception
                    If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then
                        LogExceptionToErrorLog(ex, Me, "Axisminor 0")
                    End If
                Finally
                    mRWLock.ReleaseWriterLock()
                    If (Globals.LogErrors And Globals.LogReaderWriterLockWaits) <> 0 _
                         Then LogReleaseWriterLockToErrorLog("mRWLock", Me, "Axisminor")
                End Try
            Catch ex As InvalidOperationException
                If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then LogExceptionToErrorLog(ex, Me, "Axisminor 1")
            Catch ex As ApplicationException
                If (Globals.LogErrors And Globals.LogReaderWriterLockWaits) <> 0 _
                     Then LogGotReaderLockToErrorLog("mRWLock", False, Me, "Axisminor")
                If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then LogExceptionToErrorLog(ex, Me, "Axisminor 2")
            Catch ex As Exception
                If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then LogExceptionToErrorLog(ex, Me, "Axisminor 3")
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Setting this back to true resumes drawing after PlotGraphLines or ClearGraphLines stopped on
    ''' an error.
    ''' </summary>
    Friend Property ContinuePlotting() As Boolean
        Get
            Return mContinuePlotting
        End Get
        Set(ByVal Value As Boolean)
            mContinuePlotting = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Sets the plotting flag before any thread starts, so the first draws are not skipped. The
    ''' optional update thread runs Cycle at below-normal priority, and a second thread runs
    ''' ActivateMe. Both are background threads, so they do not keep the process alive.
    ''' StartDelayedUpdate then requests the first redraw.
    ''' </summary>
    Protected Overrides Sub Startup()
        mContinuePlotting = True

        If mIndependentThread Then
            mContinueThread = True
            mStart = New ThreadStart(AddressOf Cycle)
            mThread = New Thread(mStart)
            mThread.Name = "calvatraCWAX2DGraphUpdate"
            mThread.IsBackground = True
            mThread.Priority = ThreadPriority.BelowNormal
            'Diagnostic logging
            If (Globals.LogErrors And Globals.LogThreadInfo) <> 0 _
            Then LogEventToErrorLog("Next line starts thread ""calvatraCWAX2DGraphUpdate""", Me, "TwoDGraph_Load")
            mThread.Start()
            'Diagnostic logging
            If (Globals.LogErrors And Globals.LogThreadInfo) <> 0 _
            Then LogEventToErrorLog("Previous line started thread ""calvatraCWAX2DGraphUpdate""", Me, "TwoDGraph_Load")
        End If

        mActivateMe = New Thread(AddressOf ActivateMe)
        mActivateMe.Name = "calvatraCWAX2DGraphActivate"
        mActivateMe.IsBackground = True
        'Diagnostic logging
        If (Globals.LogErrors And Globals.LogThreadInfo) <> 0 _
        Then LogEventToErrorLog("Next line starts thread ""calvatraCWAX2DGraphActivate""", Me, "TwoDGraph_Load")
        mActivateMe.Start()
        'Diagnostic logging
        If (Globals.LogErrors And Globals.LogThreadInfo) <> 0 _
        Then LogEventToErrorLog("Previous line started thread ""calvatraCWAX2DGraphActivate""", Me, "TwoDGraph_Load")

        StartDelayedUpdate()

        ' Plot-area tracking makes the control raise the PlotArea mouse events that drive
        ' right-drag zoom.
        AxCWGraph1.TrackMode = CWUIControlsLib.CWGraphTrackModes.cwGTrackPlotAreaEvents

        ' Both zoom cursors are added once and reused for every zoom. They are drawn as X
        ' crosshair lines without a point marker and stay hidden until a right-button press.
        mZoomCursor1 = AxCWGraph1.Cursors.Add
        mZoomCursor1.CrosshairStyle = CWUIControlsLib.CWCrosshairStyles.cwCrosshairMajorX
        mZoomCursor1.Color = Globals.ToUint(Color.Black)
        mZoomCursor1.PointStyle = CWUIControlsLib.CWPointStyles.cwPointNone
        mZoomCursor1.Visible = False
        mZoomCursor2 = AxCWGraph1.Cursors.Add
        mZoomCursor2.CrosshairStyle = CWUIControlsLib.CWCrosshairStyles.cwCrosshairMajorX
        mZoomCursor2.Color = Globals.ToUint(Color.Black)
        mZoomCursor2.PointStyle = CWUIControlsLib.CWPointStyles.cwPointNone
        mZoomCursor2.Visible = False

        ' Routes the property page's unzoom, print and save actions to this window.
        AddHandler mPpBase.UnzoomEvent, AddressOf Me.CancelZoom
        AddHandler mPpBase.PrintButton.Click, AddressOf Me.Print
        AddHandler mPpBase.SaveButton.Click, AddressOf FileSave
    End Sub
    ''' <summary>
    ''' Fills mPlotData from the aperture of the given frame. In Line mode it also rescales the Y
    ''' axis and resolves the origin the profile passes through. In Sum mode it zeroes the origin
    ''' boxes and keeps the axis on autoscale.
    ''' </summary>
    Protected Sub GetPlotData(ByVal frame As Object)
        Dim ap As Aperture.ApertureBase
        Dim plotDataMax, newSignificantDigit, roundedMax As Double
        Dim plotYMax As Double
        Dim tempPowerDensity As Double
        Dim xZero, yZero As Double
        Dim tempPoint As Video.IPoint
        Dim maxPowerBin As Integer
        ap = mSupervisor.RegionOfInterest.GetAperture(CType(frame, Video.VideoFrame))
        If mProfileType = ProfileTypes.Line Then
            ' Scaled peak: 100 times the aperture's peak power density, multiplied by 32768 and
            ' divided by the raw pixel value at the peak position. This is the value the Y axis
            ' must cover.
            plotYMax = 100 * ap.GetPeakPowerDensity()
            tempPoint = ap.PeakPosition
            maxPowerBin = CType(frame.Pixel(tempPoint.J, tempPoint.I), Integer)
            tempPowerDensity = plotYMax * 32768 / maxPowerBin
            plotDataMax = tempPowerDensity
            ' Rounds the peak up to a tidy axis maximum. newSignificantDigit is the power of ten
            ' at or below the value, and roundedMax is the next whole multiple of it, with results
            ' of 2 and 3 refined to fifths and halves. The tiny subtraction keeps exact multiples
            ' in place, so 3000 stays 3000. Example: 2345 gives a digit of 1000 and a roundedMax
            ' of 3, refined to (Int(4.69)+1)/2 = 2.5, for a maximum of 2500. 1234 gives 2, refined
            ' to (Int(6.17)+1)/5 = 1.4, for a maximum of 1400.
            newSignificantDigit = 10 ^ VB.Int(Math.Log10(tempPowerDensity))
            roundedMax = CDbl(VB.Int(tempPowerDensity / newSignificantDigit - 0.0000001) + 1)
            If roundedMax = 3 Then
                roundedMax = CDbl(VB.Int(2 * tempPowerDensity / newSignificantDigit - 0.0000001) + 1) / 2
            ElseIf roundedMax = 2 Then
                roundedMax = CDbl(VB.Int(5 * tempPowerDensity / newSignificantDigit - 0.0000001) + 1) / 5
            End If
            tempPowerDensity = roundedMax * newSignificantDigit
            ' Hysteresis: the axis changes only when the peak outgrows it or falls below 70% of
            ' it, so a steady beam does not make the scale jump. With 2500 on the axis, a new
            ' value of 2000 keeps 2500, while 1400 is below 1750 and rescales the axis to 1400.
            If ((tempPowerDensity > mOldMax) Or (tempPowerDensity < (0.7 * mOldMax))) Then
                mOldMax = tempPowerDensity
                AxCWGraph1.Axes.Item(2).Maximum = tempPowerDensity
                ' Chooses ticks at round steps. For 8000, roundedMax is 8, giving 8 majors of 1000
                ' with 5 minors each. For 2500, roundedMax is 2.5, giving 5 majors of 500. For
                ' 1400, roundedMax is 1.4, giving 7 majors of 200 with 2 minors each.
                If roundedMax > 4.5 Then
                    AxCWGraph1.Axes.Item(2).Ticks.MajorDivisions = CInt(roundedMax)
                    AxCWGraph1.Axes.Item(2).Ticks.MinorDivisions = 5
                ElseIf roundedMax > 1.9 Then
                    AxCWGraph1.Axes.Item(2).Ticks.MajorDivisions = CInt(2 * roundedMax)
                    AxCWGraph1.Axes.Item(2).Ticks.MinorDivisions = 5
                Else
                    AxCWGraph1.Axes.Item(2).Ticks.MajorDivisions = CInt(5 * roundedMax)
                    AxCWGraph1.Axes.Item(2).Ticks.MinorDivisions = 2
                End If
            End If


            ' Origin that the single-axis and BothXY line profiles pass through; BothMajorMinor ignores
            ' it. It stays at 0,0 when no alignment button is checked.
            xZero = 0
            yZero = 0
            If mPpBase.AlignToCursorsRadioButton.Checked Then
                xZero = Boss.DefaultCursor.X
                yZero = Boss.DefaultCursor.Y
            ElseIf mPpBase.AlignToCentroidRadioButton.Checked Then
                xZero = ap.GetCentroidLocation(Axis.X, 0.007)
                yZero = ap.GetCentroidLocation(Axis.Y, 0.007)
            ElseIf mPpBase.AlignToPeakRadioButton.Checked Then
                xZero = ap.GetPeakLocation(Axis.X)
                yZero = ap.GetPeakLocation(Axis.Y)
            ElseIf mPpBase.ManualControlRadioButton.Checked Then
                xZero = mPpBase.XDoubleTextBox.Value
                yZero = mPpBase.YDoubleTextBox.Value
            End If
            ' Every mode has a line profile. BothXY and BothMajorMinor return two value columns that
            ' share one position column, and None leaves mPlotData as Nothing.
            Select Case mCurrentAxis
                Case Axis.X, Axis.Y, Axis.EllipseMajor, Axis.EllipseMinor
                    mPlotData = ap.GetLineProfile(mCurrentAxis, xZero, yZero)
                Case Axis.BothXY
                    mPlotData = ap.GetXYLineProfile(xZero, yZero)
                Case Axis.BothMajorMinor
                    mPlotData = ap.GetMajorMinorLineProfile()
                Case Else
                    mPlotData = Nothing
            End Select
            ' Shows the origin actually used, so the boxes track the automatic choice. Switching
            ' to Manual Control then starts from the last computed origin.
            If Not mPpBase.ManualControlRadioButton.Checked Then
                mPpBase.XDoubleTextBox.Value = xZero
                mPpBase.YDoubleTextBox.Value = yZero
            End If
        ElseIf mProfileType = ProfileTypes.Sum Then
            ' Autoscale being off means the axis is still set up for Line mode. This block repeats
            ' the Sum part of the ProfileType setter, so the Y axis and the page match Sum before
            ' plotting.
            If Not AxCWGraph1.Axes.Item(2).AutoScale() Then
                mPpBase.SumProfileRadioButton.Checked = True
                If (mAxisX And mAxisY) Then
                    AxisY = False
                End If
                mPpBase.AlignToGroupBox.Enabled = False
                AxCWGraph1.Axes.Item(2).AutoScale = True
                AxCWGraph1.Axes.Item(2).Ticks.AutoDivisions = True
            End If
            ' Sum profiles exist only for single axes. Any pair mode, or None, yields Nothing.
            Select Case mCurrentAxis
                Case Axis.X, Axis.Y, Axis.EllipseMajor, Axis.EllipseMinor
                    mPlotData = ap.GetSumProfile(mCurrentAxis)
                Case Else
                    mPlotData = Nothing
            End Select
            ' Sum profiles have no origin, so the boxes show zero.
            mPpBase.XDoubleTextBox.Value = 0
            mPpBase.YDoubleTextBox.Value = 0
        Else
            mPlotData = Nothing
            mPpBase.XDoubleTextBox.Value = 0
            mPpBase.YDoubleTextBox.Value = 0
        End If

    End Sub
    ''' <summary>
    ''' Draws mPlotData on the control. Any exception from the ActiveX layer, including
    ''' ExecutionEngineException, turns plotting off so the control is not called again on later
    ''' updates. Both catch blocks behave the same and differ only in their log tag.
    ''' </summary>
    Protected Sub PlotGraphLines()
        Try
            If mContinuePlotting Then
                AxCWGraph1.PlotXY(mPlotData)
            End If
        Catch ex As ExecutionEngineException
            If (Globals.LogErrors And Globals.LogExceptions) <> 0 _
            Then LogExceptionToErrorLog(ex, Me, "PlotGraphLines 0")
            mContinuePlotting = False
        Catch ex As Exception
            If (Globals.LogErrors And Globals.LogExceptions) <> 0 _
            Then LogExceptionToErrorLog(ex, Me, "PlotGraphLines 1")
            mContinuePlotting = False
        End Try
    End Sub
    ''' <summary>
    ''' Follows the same error rule as PlotGraphLines and shares its flag, so a failure in either
    ''' method stops both.
    ''' </summary>
    Protected Sub ClearGraphLines()
        Try
            If mContinuePlotting Then
                AxCWGraph1.ClearData()
            End If
        Catch ex As ExecutionEngineException
            If (Globals.LogErrors And Globals.LogExceptions) <> 0 _
            Then LogExceptionToErrorLog(ex, Me, "ClearGraphLines 0")
            mContinuePlotting = False
        Catch ex As Exception
            If (Globals.LogErrors And Globals.LogExceptions) <> 0 _
            Then LogExceptionToErrorLog(ex, Me, "ClearGraphLines 1")
            mContinuePlotting = False
        End Try
    End Sub
    ''' <summary>
    ''' Hook for subclasses to put readout lines at the top of exported files. csvSep carries the
    ''' CSV separator, or an empty string for fixed-width text. The base returns an empty string, so
    ''' no header block is written.
    ''' </summary>
    Protected Overridable Function GetReadoutsString(Optional ByRef csvSep As String = "") As String
        Return ""
    End Function
    ''' <summary>
    ''' Hook called with the cursor's X position whenever a graph cursor moves. It does nothing in
    ''' this class.
    ''' </summary>
    Protected Overridable Function CursorMoved(ByVal pos As Double)
    End Function
    ''' <summary>
    ''' Asks for a file name and dispatches on the chosen filter. FilterIndex is 1-based and starts
    ''' at 2, so PNG is preselected. The chosen folder is stored as the results path before anything
    ''' is written. A missing extension is appended, and .jpeg and .tiff are accepted as they are.
    ''' The first five types save the graph image and the last two export mPlotData. IO errors are
    ''' shown to the user; other errors are only logged.
    ''' </summary>
    Protected Overrides Sub FileSave(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim mSaveFileDialog As New SaveFileDialog
            Dim strDirName, strFileName As String
            mSaveFileDialog.InitialDirectory = Common.GetResultsPath(Me)
            mSaveFileDialog.Filter = "Image Only Windows Bitmap (*.bmp)|*.bmp|" & _
                                     "Image Only Portable Network Graphics (*.png)|*.png|" & _
                                     "Image Only Graphics Interchange Format (*.gif)|*.gif|" & _
                                     "Image Only JPEG File Format (*.jpg)|*.jpg|" & _
                                     "Image Only Tag Image File Format (*.tif)|*.tif|" & _
                                     "Text (Fixed Column Width) (*.txt)|*.txt|" & _
                                     "CSV(Comma delimited) (*.csv)|*.csv"

            mSaveFileDialog.FilterIndex = 2
            If mSaveFileDialog.ShowDialog() = DialogResult.OK Then

                ' The folder is remembered even if the save below fails.
                If GetPathAndFileName(mSaveFileDialog.FileName, strDirName, strFileName) Then
                    Common.SetResultsPathSettingsToReg(strDirName)
                End If
                Select Case mSaveFileDialog.FilterIndex
                    Case 1
                        If Not mSaveFileDialog.FileName.ToLower.EndsWith(".bmp") Then mSaveFileDialog.FileName &= ".bmp"
                        SaveImageToFile(mSaveFileDialog.FileName, "bmp")
                    Case 2
                        If Not mSaveFileDialog.FileName.ToLower.EndsWith(".png") Then mSaveFileDialog.FileName &= ".png"
                        SaveImageToFile(mSaveFileDialog.FileName, "png")
                    Case 3
                        If Not mSaveFileDialog.FileName.ToLower.EndsWith(".gif") Then mSaveFileDialog.FileName &= ".gif"
                        SaveImageToFile(mSaveFileDialog.FileName, "gif")
                    Case 4
                        If (Not mSaveFileDialog.FileName.ToLower.EndsWith(".jpg")) And _
                           (Not mSaveFileDialog.FileName.ToLower.EndsWith(".jpeg")) Then mSaveFileDialog.FileName &= ".jpg"
                        SaveImageToFile(mSaveFileDialog.FileName, "jpeg")
                    Case 5
                        If (Not mSaveFileDialog.FileName.ToLower.EndsWith(".tif")) And _
                           (Not mSaveFileDialog.FileName.ToLower.EndsWith(".tiff")) Then mSaveFileDialog.FileName &= ".tif"
                        SaveImageToFile(mSaveFileDialog.FileName, "tiff")
                    Case 6
                        If Not mSaveFileDialog.FileName.ToLower.EndsWith(".txt") Then mSaveFileDialog.FileName &= ".txt"
                        SaveDataToTextFile(mSaveFileDialog.FileName, False)
                    Case 7
                        If Not mSaveFileDialog.FileName.ToLower.EndsWith(".csv") Then mSaveFileDialog.FileName &= ".csv"
                        SaveDataToTextFile(mSaveFileDialog.FileName, True)
                End Select
            End If
        Catch ex1 As IO.IOException
            If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then
                LogExceptionToErrorLog(ex1, Me, "FileSave 0")
            End If
            MessageBox.Show(MdiParent, ex1.Message, "File Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex2 As Exception
            If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then
                LogExceptionToErrorLog(ex2, Me, "FileSave 1")
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Writes mPlotData under the reader lock: an optional readout block, a column-name row, a
    ''' units row, then one row per sample. The fit windows CWAXGaussianFit and CWAXTopHatFit get
    ''' fixed headers for their extra columns; otherwise the headers follow the number of columns.
    ''' Fixed-width text pads each cell to its column width. CSV ends every cell, including the last
    ''' one, with the list separator.
    ''' </summary>
    Private Sub SaveDataToTextFile(ByVal filename As String, ByVal bSaveToCSV As Boolean)
        Dim returnString As String
        Dim myStream As System.IO.Stream
        Dim gauss As Boolean
        Dim topHat As Boolean
        Dim allAxes(,) As Double
        Dim colWidth() As Integer
        Dim axisType As String
        Dim units As String
        Dim ii, jj As Integer
        Dim sw As IO.StreamWriter = Nothing
        ' Fixed-width column widths, one per column, for up to four columns. The top-hat export
        ' widens the third column to 17 characters to fit its header.
        colWidth = New Integer() {15, 15, 15, 15}
        gauss = TypeOf Me Is CWAXGaussianFit
        topHat = TypeOf Me Is CWAXTopHatFit
        Try
            If (Globals.LogErrors And Globals.LogReaderWriterLockWaits) <> 0 _
            Then LogReaderLockRequestToErrorLog("mRWLock", Me, "SaveDataToTextFile")
            ' ReaderWriterLock throws ApplicationException if the lock is not granted within 500
            ' ms. That case is reported below with the hint to stop the camera, and nothing is
            ' written.
            mRWLock.AcquireReaderLock(500)
            If (Globals.LogErrors And Globals.LogReaderWriterLockWaits) <> 0 _
            Then LogGotReaderLockToErrorLog("mRWLock", True, Me, "SaveDataToTextFile")
            Try
                myStream = Nothing
                allAxes = mPlotData
                ' Opened with append set to False, so an existing file is replaced; text is
                ' written as ASCII.
                sw = New IO.StreamWriter(filename, False, System.Text.Encoding.ASCII)
                mCsvSep = ""
                If bSaveToCSV Then
                    ' Local culture gives the system list separator, for example a semicolon in
                    ' many European cultures; otherwise en-US gives a comma.
                    If Common.gl_bCsvLocalCulture Then
                        mCsvCulture = System.Globalization.CultureInfo.CurrentCulture
                    Else
                        mCsvCulture = New System.Globalization.CultureInfo("en-US")
                    End If
                    mCsvSep = mCsvCulture.TextInfo.ListSeparator
                End If

                ' Passes the separator so subclass readouts use the same delimiter as the data
                ' rows.
                returnString = GetReadoutsString(mCsvSep)
                If returnString <> "" Then
                    sw.Write(returnString)
                    sw.WriteLine()
                End If

                ' Fit windows write a fixed header: the position axis name, the measured power
                ' density, then their fit columns.
                If gauss Then
                    'line for axis, power density and count fitted to gaussian
                    Select Case mCurrentAxis
                        Case Axis.X
                            returnString = "X"
                        Case Axis.Y
                            returnString = "Y"
                        Case Axis.EllipseMajor
                            returnString = "Major"
                        Case Axis.EllipseMinor
                            returnString = "Minor"
                    End Select
                    If bSaveToCSV Then
                        sw.Write(returnString & mCsvSep)
                        sw.Write("Power Density" & mCsvSep)
                        sw.Write("Fitted to Gaussian" & mCsvSep)
                    Else
                        axisType = CompleteWithBlank(returnString, colWidth(0), True)
                        axisType &= CompleteWithBlank("Power Density", colWidth(1), True)
                        axisType &= CompleteWithBlank("Fitted to Gaussian", colWidth(2), True)
                        sw.Write(axisType)
                    End If
                    sw.WriteLine()
                    'line for units
                    returnString = "W/cm"
                    ' Units follow the profile type, W/cm^2 for Line and W/cm for Sum, while the
                    ' position column is always in mm.
                    If mProfileType = ProfileTypes.Line Then returnString = "W/cm^2"
                    If bSaveToCSV Then
                        sw.Write("mm" & mCsvSep)
                        sw.Write(returnString & mCsvSep & returnString & mCsvSep)
                    Else
                        units = CompleteWithBlank("mm", colWidth(0), True)
                        units &= CompleteWithBlank(returnString, colWidth(1), True)
                        units &= CompleteWithBlank(returnString, colWidth(2), True)
                        sw.Write(units)
                    End If
                ElseIf topHat Then
                    'line for axis, power density and the two flat top fits
                    colWidth(2) = 17
                    Select Case mCurrentAxis
                        Case Axis.X
                            returnString = "X"
                        Case Axis.Y
                            returnString = "Y"
                        Case Axis.EllipseMajor
                            returnString = "Major"
                        Case Axis.EllipseMinor
                            returnString = "Minor"
                    End Select
                    If bSaveToCSV Then
                        sw.Write(returnString & mCsvSep)
                        sw.Write("Power Density" & mCsvSep)
                        sw.Write("Fit to Flat Top" & mCsvSep)
                        sw.Write("Fit with Inclination" & mCsvSep)
                    Else
                        axisType = CompleteWithBlank(returnString, colWidth(0), True)
                        axisType &= CompleteWithBlank("Power Density", colWidth(1), True)
                        axisType &= CompleteWithBlank("Fit to Flat Top", colWidth(2), True)
                        axisType &= CompleteWithBlank("Fit with Inclination", colWidth(3), True)
                        sw.Write(axisType)
                    End If
                    sw.WriteLine()
                    'line for units
                    returnString = "W/cm"
                    If mProfileType = ProfileTypes.Line Then returnString = "W/cm^2"
                    If bSaveToCSV Then
                        sw.Write("mm" & mCsvSep)
                        sw.Write(returnString & mCsvSep & returnString & mCsvSep & returnString & mCsvSep)
                    Else
                        units = CompleteWithBlank("mm", colWidth(0), True)
                        units &= CompleteWithBlank(returnString, colWidth(1), True)
                        units &= CompleteWithBlank(returnString, colWidth(2), True)
                        units &= CompleteWithBlank(returnString, colWidth(3), True)
                        sw.Write(units)
                    End If
                Else
                    'line for axis -- "power density" is special for X and Y axes and for line profile
                    For ii = allAxes.GetLowerBound(0) To allAxes.GetUpperBound(0)
                        ' Header cells are named by column index: 0 is the position, 1 the first
                        ' profile, and 2 the second profile in the pair modes.
                        Select Case mCurrentAxis
                            Case Axis.BothXY
                                If ii = 0 Then
                                    returnString = "Position"
                                ElseIf ii = 1 Then
                                    returnString = "X Profile"
                                Else
                                    returnString = "Y Profile"
                                End If
                            Case Axis.BothMajorMinor
                                If ii = 0 Then
                                    returnString = "Position"
                                ElseIf ii = 1 Then
                                    returnString = "Major Profile"
                                Else
                                    returnString = "Minor Profile"
                                End If
                            Case Axis.X
                                If ii = 0 Then
                                    returnString = "X"
                                Else
                                    returnString = "Power Density"
                                End If
                            Case Axis.Y
                                If ii = 0 Then
                                    returnString = "Y"
                                Else
                                    returnString = "Power Density"
                                End If
                            Case Axis.EllipseMajor
                                If ii = 0 Then
                                    returnString = "Major"
                                Else
                                    returnString = "Power Density"
                                End If
                            Case Axis.EllipseMinor
                                If ii = 0 Then
                                    returnString = "Minor"
                                Else
                                    returnString = "Power Density"
                                End If
                        End Select
                        If bSaveToCSV Then
                            sw.Write(returnString & mCsvSep)
                        Else
                            sw.Write(CompleteWithBlank(returnString, 15, True))
                        End If
                    Next
                    sw.WriteLine()

                    'line for units
                    For ii = allAxes.GetLowerBound(0) To allAxes.GetUpperBound(0)
                        If ii = 0 Then
                            returnString = "mm"
                        Else
                            'if this is PD or SUM graph...
                            If mProfileType = ProfileTypes.Line Then
                                returnString = "W/cm^2"
                            ElseIf mProfileType = ProfileTypes.Sum Then
                                returnString = "W/cm"
                            End If
                        End If

                        If bSaveToCSV Then
                            sw.Write(returnString & mCsvSep)
                        Else
                            sw.Write(CompleteWithBlank(returnString, 15, True))
                        End If
                    Next
                End If

                'end the line
                sw.WriteLine()

                ' Rows are written in increasing position order. If the first position is larger
                ' than the last, the samples are written from the end backwards; for example,
                ' positions 2.0, 1.0, 0.0 come out as 0.0, 1.0, 2.0.
                If allAxes(0, allAxes.GetLowerBound(1)) < allAxes(0, allAxes.GetUpperBound(1)) Then

                    For jj = allAxes.GetLowerBound(1) To allAxes.GetUpperBound(1)
                        For ii = allAxes.GetLowerBound(0) To allAxes.GetUpperBound(0)
                            'value of x or y or major or minor
                            If bSaveToCSV Then
                                ' "g5" keeps five significant digits, so 0.0123456 is written as
                                ' 0.012346.
                                sw.Write(allAxes(ii, jj).ToString("g5", mCsvCulture) & mCsvSep)
                            Else
                                ' The column widths are indexed by column, so fixed-width text
                                ' relies on at most four columns.
                                sw.Write(CompleteWithBlank(allAxes(ii, jj).ToString("g5"), colWidth(ii), True))
                            End If
                        Next
                        'end the data line
                        sw.WriteLine()
                    Next
                Else
                    For jj = allAxes.GetUpperBound(1) To allAxes.GetLowerBound(1) Step -1
                        For ii = allAxes.GetLowerBound(0) To allAxes.GetUpperBound(0)
                            'value of x or y or major or minor
                            If bSaveToCSV Then
                                sw.Write(allAxes(ii, jj).ToString("g5", mCsvCulture) & mCsvSep)
                            Else
                                sw.Write(CompleteWithBlank(allAxes(ii, jj).ToString("g5"), colWidth(ii), True))
                            End If
                        Next
                        'end the data line
                        sw.WriteLine()
                    Next
                End If


                ' The writer is closed inside the lock, before Finally releases the reader lock.
                sw.Flush()
                sw.Close()
                If Not myStream Is Nothing Then myStream.Close()
            Catch ex As System.IO.IOException
                If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then
                    LogExceptionToErrorLog(ex, Me, "SaveDataToTextFile 0")
                End If
                MessageBox.Show(MdiParent, ex.Message, "File Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Catch ex As Exception
                If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then
                    LogExceptionToErrorLog(ex, Me, "SaveDataToTextFile 1")
                End If
            Finally
                If Not sw Is Nothing Then sw.Close()
                mRWLock.ReleaseReaderLock()
                If (Globals.LogErrors And Globals.LogReaderWriterLockWaits) <> 0 _
                Then LogReleaseReaderLockToErrorLog("mRWLock", Me, "SaveDataToTextFile")
            End Try
        Catch ex As ApplicationException
            If (Globals.LogErrors And Globals.LogReaderWriterLockWaits) <> 0 _
            Then LogGotReaderLockToErrorLog("mRWLock", False, Me, "SaveDataToTextFile")
            If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then
                LogExceptionToErrorLog(ex, Me, "SaveDataToTextFile 4")
            End If
            MessageBox.Show(MdiParent, ex.Message, "Operation Failed" & vbCrLf & "Stop the camera and try again.", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then
                LogExceptionToErrorLog(ex, Me, "SaveDataToTextFile 5")
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Sets the graph title and the X-axis caption from the profile type and axis mode.
    ''' Axes.Item(1) is the X axis and Item(2) the Y axis in this control's collection. The setters
    ''' call it under the writer lock. In Sum mode the pair modes fall through to the blank Else
    ''' case.
    ''' </summary>
    Protected Sub SetGraphCaption()
        If mProfileType = ProfileTypes.Line Then
            Select Case mCurrentAxis
                Case Axis.None
                    AxCWGraph1.Caption = ""
                    AxCWGraph1.Axes.Item(1).Caption = ""
                Case Axis.X
                    AxCWGraph1.Caption = "Horizontal Line Profile"
                    AxCWGraph1.Axes.Item(1).Caption = "X-Position (mm)"
                Case Axis.Y
                    AxCWGraph1.Caption = "Vertical Line Profile"
                    AxCWGraph1.Axes.Item(1).Caption = "Y-Position (mm)"
                Case Axis.BothXY
                    AxCWGraph1.Caption = "XY Line Profile"
                    AxCWGraph1.Axes.Item(1).Caption = "Position (mm)"
                Case Axis.EllipseMajor
                    AxCWGraph1.Caption = "Major Line Profile"
                    AxCWGraph1.Axes.Item(1).Caption = "Major-Position (mm)"
                Case Axis.EllipseMinor
                    AxCWGraph1.Caption = "Minor Line Profile"
                    AxCWGraph1.Axes.Item(1).Caption = "Minor-Position (mm)"
                Case Axis.BothMajorMinor
                    AxCWGraph1.Caption = "Major-Minor Line Profile"
                    AxCWGraph1.Axes.Item(1).Caption = "Position (mm)"
                Case Else
                    AxCWGraph1.Caption = ""
                    AxCWGraph1.Axes.Item(1).Caption = ""
            End Select
        ElseIf mProfileType = ProfileTypes.Sum Then
            Select Case mCurrentAxis
                Case Axis.None
                    AxCWGraph1.Caption = ""
                    AxCWGraph1.Axes.Item(1).Caption = ""
                Case Axis.X
                    AxCWGraph1.Caption = "Horizontal Sum Profile"

                    AxCWGraph1.Axes.Item(1).Caption = "X-Position (mm)"
                Case Axis.Y
                    AxCWGraph1.Caption = "Vertical Sum Profile"
                    AxCWGraph1.Axes.Item(1).Caption = "Y-Position (mm)"
                Case Axis.EllipseMajor
                    AxCWGraph1.Caption = "Major Sum Profile"
                    AxCWGraph1.Axes.Item(1).Caption = "Major-Position (mm)"
                Case Axis.EllipseMinor
                    AxCWGraph1.Caption = "Minor Sum Profile"
                    AxCWGraph1.Axes.Item(1).Caption = "Minor-Position (mm)"
                Case Else
                    AxCWGraph1.Caption = ""
                    AxCWGraph1.Axes.Item(1).Caption = ""
            End Select
        End If
    End Sub
    ''' <summary>
    ''' The Y caption depends only on the profile type. The ProfileType setter calls this; the axis
    ''' setters do not.
    ''' </summary>
    Protected Sub SetGraphYAxisCaption()
        If mProfileType = ProfileTypes.Line Then
            AxCWGraph1.Axes.Item(2).Caption = "Power Density (W/cm^2)"
        ElseIf mProfileType = ProfileTypes.Sum Then
            AxCWGraph1.Axes.Item(2).Caption = "Power Density (W/cm)"

        End If
    End Sub

    ''' <summary>
    ''' Keeps the graph filling the window. The writer-lock wait here is only 120 ms; if it times
    ''' out, the graph keeps its old size until the next resize.
    ''' </summary>
    Private Sub TwoDGraph_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize
        Try
            If (Globals.LogErrors And Globals.LogReaderWriterLockWaits) <> 0 _
            Then LogWriterLockRequestToErrorLog("mRWLock", Me, "TwoDGraph_Resize")
            mRWLock.AcquireWriterLock(120)
            If (Globals.LogErrors And Globals.LogReaderWriterLockWaits) <> 0 _
            Then LogGotWriterLockToErrorLog("mRWLock", True, Me, "TwoDGraph_Resize")
            Try
                AxCWGraph1.Size = ClientSize
            Catch ex As Exception
                If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then
                    LogExceptionToErrorLog(ex, Me, "TwoDGraph_Resize 0")
                End If
            Finally
                mRWLock.ReleaseWriterLock()
                If (Globals.LogErrors And Globals.LogReaderWriterLockWaits) <> 0 _
                Then LogReleaseWriterLockToErrorLog("mRWLock", Me, "TwoDGraph_Resize")
            End Try
        Catch ex As InvalidOperationException
            If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then
                LogExceptionToErrorLog(ex, Me, "TwoDGraph_Resize 1")
            End If
        Catch ex As ApplicationException
            If (Globals.LogErrors And Globals.LogReaderWriterLockWaits) <> 0 _
            Then LogGotReaderLockToErrorLog("mRWLock", False, Me, "TwoDGraph_Resize")
            If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then
                LogExceptionToErrorLog(ex, Me, "TwoDGraph_Resize 2")
            End If
        Catch ex As Exception
            If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then
                LogExceptionToErrorLog(ex, Me, "TwoDGraph_Resize 3")
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Clears both loop flags first, then waits up to 500 ms for mCloseMutex, then joins the update
    ''' thread for at most 2 s. Closing goes ahead even if either wait times out, and both threads
    ''' were started as background threads.
    ''' </summary>
    Private Sub TwoDGraph_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        mContinueThread = False
        mContinuePlotting = False
        mCloseMutex.WaitOne(500, False)
        If mIndependentThread Then
            If (Globals.LogErrors And Globals.LogThreadInfo) <> 0 _
            Then LogEventToErrorLog("Next line joins thread ""calvatraCWAX2DGraphUpdate""", Me, "TwoDGraph_Closing")
            mThread.Join(2000)
            'Diagnostic logging
            If (Globals.LogErrors And Globals.LogThreadInfo) <> 0 _
            Then LogEventToErrorLog("Previous line joined thread ""calvatraCWAX2DGraphUpdate""", Me, "TwoDGraph_Closing")
        End If

    End Sub
    ''' <summary>
    ''' Redraws directly when the main cursor moves, but only if more than 0.1 s has passed since
    ''' mLastUpdated; a move 0.05 s after the last update is skipped. The frame's reader lock is
    ''' held only around Update. A 100 ms lock timeout or any other error is logged and that move is
    ''' skipped.
    ''' </summary>
    Private Sub mSupervisor_DefaultCursorMoved(ByVal x As Double, ByVal y As Double, ByVal source As Object) Handles mSupervisor.DefaultCursorMoved
        Dim timeOfUpdate As System.TimeSpan = VB.Now.Subtract(mLastUpdated)
        If timeOfUpdate.TotalSeconds > 0.1 Then
            Try
                mFrame.Lock.AcquireReaderLock(100)
                Try
                    Update(mFrame)
                Finally
                    mFrame.Lock.ReleaseReaderLock()
                End Try
            Catch ex As Exception
                If (Globals.LogErrors And Globals.LogExceptions) <> 0 Then _
                    LogExceptionToErrorLog(ex, Me, "mSupervisor_DefaultCursorMoved")
            End Try
        End If
    End Sub
    ''' <summary>
    ''' A region change schedules a delayed update rather than redrawing at once.
    ''' </summary>
    Private Sub mSupervisor_RegionOfInterestChangedEvent() Handles mSupervisor.RegionOfInterestChangedEvent
        StartDelayedUpdate()
    End Sub
    ''' <summary>
    ''' Any property-page change, such as a new alignment or origin, schedules a delayed update.
    ''' </summary>
    Private Sub mPpBase_SettingsChanged() Handles mPpBase.SettingsChanged
        StartDelayedUpdate()
    End Sub

    ''' <summary>
    ''' Subclasses see the new cursor X position first, then a redraw is scheduled.
    ''' </summary>
    Private Sub AxCWGraph1_CursorChange(ByVal sender As Object, ByVal e As AxCWUIControlsLib._DCWGraphEvents_CursorChangeEvent) Handles AxCWGraph1.CursorChange
        CursorMoved(CDbl(e.xPos))
        StartDelayedUpdate()
    End Sub

    ''' <summary>
    ''' Clicking the form only takes focus. MyBase.OnMouseDown is not called, so the form's own
    ''' MouseDown event is not raised from here.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        Me.Focus()
    End Sub

    Private Sub AxCWGraph1_MouseDownEvent(ByVal sender As Object, ByVal e As AxCWUIControlsLib._DCWGraphEvents_MouseDownEvent) Handles AxCWGraph1.MouseDownEvent
        Me.Focus()
    End Sub

    ''' <summary>
    ''' The right button (button 2) starts a zoom. Both cursors go to the press point, so a click
    ''' without a drag gives zero width, which the mouse-up handler ignores.
    ''' </summary>
    Private Sub AxCWGraph1_PlotAreaMouseDown(ByVal sender As System.Object, ByVal e As AxCWUIControlsLib._DCWGraphEvents_PlotAreaMouseDownEvent) Handles AxCWGraph1.PlotAreaMouseDown
        Me.Focus()
        If e.button = 2 Then
            mbZoomCursorMoving = True
            mZoomCursor1.XPosition = e.xPos
            mZoomCursor1.Visible = True
            mZoomCursor2.XPosition = e.xPos
            mZoomCursor2.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' While the right button is held, only the second cursor follows the mouse; the first keeps
    ''' the anchor.
    ''' </summary>
    Private Sub AxCWGraph1_PlotAreaMouseMove(ByVal sender As System.Object, ByVal e As AxCWUIControlsLib._DCWGraphEvents_PlotAreaMouseMoveEvent) Handles AxCWGraph1.PlotAreaMouseMove
        If e.button = 2 Then
            If (mbZoomCursorMoving) Then
                mZoomCursor2.XPosition = e.xPos
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as PlotAreaMouseDown, but for press events that report the position in e.xData.
    ''' </summary>
    Private Sub AxCWGraph1_PlotMouseDown(ByVal sender As System.Object, ByVal e As AxCWUIControlsLib._DCWGraphEvents_PlotMouseDownEvent) Handles AxCWGraph1.PlotMouseDown
        Me.Focus()
        If e.button = 2 Then
            mbZoomCursorMoving = True
            mZoomCursor1.XPosition = e.xData
            mZoomCursor1.Visible = True
            mZoomCursor2.XPosition = e.xData
            mZoomCursor2.Visible = True
        End If
    End Sub

    Private Sub AxCWGraph1_PlotMouseMove(ByVal sender As System.Object, ByVal e As AxCWUIControlsLib._DCWGraphEvents_PlotMouseMoveEvent) Handles AxCWGraph1.PlotMouseMove
        If e.button = 2 Then
            If (mbZoomCursorMoving) Then
                mZoomCursor2.XPosition = e.xData
            End If
        End If
    End Sub

    ''' <summary>
    ''' Releasing the right button turns the two cursor positions into the X-axis range, whatever
    ''' the drag direction; for example, 3.2 then 1.5 gives 1.5 to 3.2. Autoscale is turned off
    ''' first so the set range holds. Equal positions leave the range unchanged, and both cursors
    ''' are hidden either way.
    ''' </summary>
    Private Sub AxCWGraph1_MouseUpEvent(ByVal sender As System.Object, ByVal e As AxCWUIControlsLib._DCWGraphEvents_MouseUpEvent) Handles AxCWGraph1.MouseUpEvent

        If e.button = 2 Then
            If (mbZoomCursorMoving) Then
                mbZoomCursorMoving = False

                Dim z1 As Double = CType(mZoomCursor1.XPosition, Double)
                Dim z2 As Double = CType(mZoomCursor2.XPosition, Double)
                Dim fMax As Double
                Dim fMin As Double
                If (z1 >= z2) Then
                    fMin = z2
                    fMax = z1
                Else
                    fMin = z1
                    fMax = z2
                End If
                If (fMin <> fMax) Then
                    AxCWGraph1.Axes.Item(1).AutoScale = False
                    AxCWGraph1.Axes.Item(1).Minimum() = fMin
                    AxCWGraph1.Axes.Item(1).Maximum() = fMax
                End If
                mZoomCursor1.Visible = False
                mZoomCursor2.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Answers the property page's unzoom event.
    ''' </summary>
    Private Sub CancelZoom()
        UnzoomGraph()
    End Sub
    ''' <summary>
    ''' Entry point for unzooming this graph from outside the window.
    ''' </summary>
    Public Overrides Sub MakeUnzoom()
        UnzoomGraph()
    End Sub
    ''' <summary>
    ''' Gives the X range back to autoscale and rescales immediately instead of waiting for the next
    ''' plot.
    ''' </summary>
    Private Sub UnzoomGraph()
        AxCWGraph1.Axes.Item(1).AutoScale = True
        AxCWGraph1.Axes.Item(1).AutoScaleNow()
    End Sub

End Class
