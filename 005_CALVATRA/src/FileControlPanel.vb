Option Explicit On 
Imports System
Imports System.Windows.Forms

Imports CALVATRA.Video
Imports CALVATRA.Busproxy
Imports CALVATRA.Report

Partial Friend Class FileControlPanel

    ''' <summary>
    ''' Opens a raw video written by FileSaveVideo. Form1 has already checked the three header lines
    ''' and set OORFileVerNum, which the restoring constructor of the source reads; the serialized
    ''' source starts at byte 1024. The binder restores the recording camera's class as VideoFile,
    ''' so no camera driver is needed. The display-update thread is started here, as a camera
    ''' panel's Startup does, so frames selected or played back reach the displays.
    ''' </summary>
    Friend Sub New(ByVal str As IO.Stream, ByVal name As String)
        Me.New()
        NewInitialization()
        str.Position = 1024
        Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
        bf.Binder = New VideoDeserializationBinder
        mVideoSource = CType(bf.Deserialize(str), Video.VideoSource)
        Me.Text &= " File " & name

        mContinueThread = True
        mStart = New Threading.ThreadStart(AddressOf Cycle)
        mThread = New Threading.Thread(mStart)
        mThread.Name = "calvatraDisplayUpdate"
        mThread.IsBackground = True
        mThread.Priority = Threading.ThreadPriority.BelowNormal
        If LogErrors And LogThreadInfo Then LogEventToErrorLog("Next line starts thread ""calvatraDisplayUpdate""", Me, "FileControlPanel")
        mThread.Start()
        If LogErrors And LogThreadInfo Then LogEventToErrorLog("Previous line started thread ""calvatraDisplayUpdate""", Me, "FileControlPanel")
    End Sub

    ''' <summary>
    ''' The getter reports the button's real state, but the setter ignores every value, so nothing
    ''' that sets this property can enable the start button on this panel.
    ''' </summary>
    Protected Overrides Property StartButtonEnabled() As Boolean
        Get
            Return StartButton.Enabled
        End Get
        Set(ByVal Value As Boolean)
            ' Button is always disabled for playback
        End Set
    End Property

    ''' <summary>
    ''' The Add handlers below read mPlaybackActive to choose between the parameterless overloads
    ''' and the overloads that take the currently selected frame.
    ''' </summary>
    Protected Overrides Property PlaybackActive() As Boolean
        Get
            Return mPlaybackActive
        End Get
        Set(ByVal Value As Boolean)
            mPlaybackActive = Value
        End Set
    End Property

#Region " Control Panel Add Menu Event Handlers "
    ''' <summary>
    ''' The new beam map takes its cursor alignment from the first existing 2D picture found, so
    ''' every beam map in the window shares one alignment setting.
    ''' </summary>
    Private Sub AddDlg_AddBeamMap() Handles mAddDlg.AddBeamMap
        Dim TDPic As TwoDPicture
        Dim IsTDPic As Boolean
        Dim InheritedSetting As CursorAlignedEnum

        ' Get settings from any 2d Image currently being displayed.
        InheritedSetting = 0
        IsTDPic = False
        Try
            Dim SControlEnumerator As IDictionaryEnumerator
            Dim ctrl As Object
            Dim ConvertCtrl As Display
            SControlEnumerator = mSControlObject.GetEnumerator
            While SControlEnumerator.MoveNext
                ' ctrl is late-bound, so .value is the dictionary entry's value and is resolved at
                ' run time.
                ctrl = SControlEnumerator.Current
                Try
                    ' An entry that is not a Display throws here; the inner handler logs it and
                    ' the loop moves on to the next entry, so one bad entry cannot stop the
                    ' search.
                    ConvertCtrl = CType(ctrl.value, Display)
                    If TypeOf (ConvertCtrl) Is TwoDPicture Then
                        InheritedSetting = CType(ConvertCtrl, TwoDPicture).CursorAlignedTo
                        IsTDPic = True
                        ' The first match wins, and the enumeration order of mSControlObject
                        ' decides which picture that is.
                        Exit While
                    End If
                Catch ex As Exception
                    If Globals.LogErrors And Globals.LogExceptions Then Globals.LogExceptionToErrorLog(ex, Me, "AddDlg_AddBeamMap 0")
                End Try
            End While
        Catch ex As Exception
            If Globals.LogErrors And Globals.LogExceptions Then Globals.LogExceptionToErrorLog(ex, Me, "AddDlg_AddBeamMap 1")
        End Try

        ' Unlike the other Add handlers, the beam map is always built from the selected frame,
        ' even while playback is active.
        TDPic = Add2DDisplay(CType(mVideoSource.RawFrame(SelectedFrame), VideoFrame))
        If IsTDPic Then
            TDPic.SetCursorAlignedToBySupervisor(CInt(InheritedSetting))
        End If
    End Sub

    Private Sub AddDlg_AddProfileGraph() Handles mAddDlg.AddProfileGraph
        ' The Add handlers in this region share one pattern. During playback they call the
        ' parameterless overload. Otherwise they pass the frame stored under the key
        ' SelectedFrame, so the new display shows the frame the user is paused on.
        If mPlaybackActive = True Then
            AddCWAXGraph()
        Else
            AddCWAXGraph(CType(mVideoSource.RawFrame(SelectedFrame), VideoFrame))
        End If
    End Sub

    Private Sub AddDlg_AddCWAX3DGraph() Handles mAddDlg.AddCWAX3DGraph
        If mPlaybackActive = True Then
            AddCWAX3DGraph()
        Else
            AddCWAX3DGraph(CType(mVideoSource.RawFrame(SelectedFrame), VideoFrame))
        End If
    End Sub

    Private Sub AddDlg_AddResultsTable() Handles mAddDlg.AddResultsTable
        If mPlaybackActive = True Then
            AddResultsTable()
        Else
            AddResultsTable(CType(mVideoSource.RawFrame(SelectedFrame), VideoFrame))
        End If
    End Sub

    Private Sub AddDlg_AddGaussianFit() Handles mAddDlg.AddGaussianFit
        If mPlaybackActive = True Then
            AddCWAXGaussianFit()
        Else
            AddCWAXGaussianFit(CType(mVideoSource.RawFrame(SelectedFrame), VideoFrame))
        End If
    End Sub

    Private Sub AddDlg_AddTopHatFit() Handles mAddDlg.AddTopHatFit
        If mPlaybackActive = True Then
            AddCWAXTopHatFit()
        Else
            AddCWAXTopHatFit(CType(mVideoSource.RawFrame(SelectedFrame), VideoFrame))
        End If
    End Sub

    Private Sub AddDlg_AddBeamWander() Handles mAddDlg.AddBeamWander
        ' This delegates to LaunchBeamWander, which also serves callers outside the Add dialog and
        ' applies the same playback check.
        LaunchBeamWander()
    End Sub

    Private Sub AddDlg_AddDoublepeak() Handles mAddDlg.AddDoublepeak
        LaunchDoublepeak()
    End Sub
#End Region

    ''' <summary>
    ''' This uses the same playback-or-selected-frame choice as the Add handlers, which lets it be
    ''' called directly as well as from the dialog.
    ''' </summary>
    Friend Overrides Sub LaunchBeamWander()
        If mPlaybackActive = True Then
            AddBeamWander()
        Else
            AddBeamWander(CType(mVideoSource.RawFrame(SelectedFrame), VideoFrame))
        End If
    End Sub

    Friend Overrides Sub LaunchDoublepeak()
        If mPlaybackActive = True Then
            AddDoublepeak()
        Else
            AddDoublepeak(CType(mVideoSource.RawFrame(SelectedFrame), VideoFrame))
        End If
    End Sub

    ''' <summary>
    ''' This builds the default window arrangement. It computes the positions, fills the tab pages,
    ''' adds the 2D picture, two line profiles, the results table and the 3D graph, then moves the
    ''' panel and the results table to their final places.
    ''' </summary>
    Private Sub FileControlPanel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim TDPic As TwoDPicture

        Dim NumGraph As ResultsTable
        Dim CWAXGraph1 As CWAXProfileGraph
        Dim CWAXGraph2 As CWAXProfileGraph

        ' Set intial window layout
        Dim InitPos As New StartupLayout
        Dim MasterLayoutBottom As Integer
        ' Layout of the MDI parent is suspended while the child windows are created and
        ' positioned, and is resumed without forcing a layout pass.
        MdiParent.SuspendLayout()
        CalcStartupLayout(InitPos)
        MasterLayoutBottom = MdiParent.DisplayRectangle.Bottom
        Me.Top = InitPos.ControlPanel.Top
        Me.Left = InitPos.ControlPanel.Left

        InitializeCameraFormatTabPage()
        InitializeCameraExposureTabPage()
        InitializeNoiseTabPage()
        ' The tab pages must be filled before any display is added. InitializeVideoTabPage sets
        ' SelectedFrame to the first frame key, and every RawFrame(SelectedFrame) call below
        ' depends on it.
        InitializeVideoTabPage()
        InitializeRegionOfInterestTabPage()

        ' Set intial window layout
        TDPic = Add2DDisplay(CType(mVideoSource.RawFrame(SelectedFrame), VideoFrame))
        TDPic.Top = InitPos.TwoDisplay.Top
        TDPic.Left = InitPos.TwoDisplay.Left
        TDPic.ShowDefaultCursors = True

        If gl_bMasterControl And (gl_MasterAlignment = AxisAligned.MajorMinor) Then
            TDPic.MajorMinor = True
        End If

        ' CWAXGraph1 takes the X axis, or the major axis under master major/minor alignment, and
        ' sits in the lower half of the column. CWAXGraph2 takes Y or the minor axis and sits in
        ' the upper half.
        CWAXGraph1 = AddCWAXGraph(CType(mVideoSource.RawFrame(SelectedFrame), VideoFrame))
        CWAXGraph1.Top = InitPos.Profile1.Top
        CWAXGraph1.Left = InitPos.Profile1.Left
        CWAXGraph1.Width = InitPos.Profile1.Width
        CWAXGraph1.Height = InitPos.Profile1.Height
        CWAXGraph1.ProfileType = CWAX2DGraph.ProfileTypes.Line
        CWAXGraph1.AxisX = True
        If gl_bMasterControl And (gl_MasterAlignment = AxisAligned.MajorMinor) Then
            CWAXGraph1.AxisMajor = True
        End If

        CWAXGraph2 = AddCWAXGraph(CType(mVideoSource.RawFrame(SelectedFrame), VideoFrame))
        CWAXGraph2.Top = InitPos.Profile2.Top
        CWAXGraph2.Left = InitPos.Profile2.Left
        CWAXGraph2.Width = InitPos.Profile2.Width
        CWAXGraph2.Height = InitPos.Profile2.Height
        CWAXGraph2.ProfileType = CWAX2DGraph.ProfileTypes.Line
        CWAXGraph2.AxisX = False
        CWAXGraph2.AxisY = True
        If gl_bMasterControl And (gl_MasterAlignment = AxisAligned.MajorMinor) Then
            CWAXGraph2.AxisMinor = True
        End If

        NumGraph = AddResultsTable(CType(mVideoSource.RawFrame(SelectedFrame), VideoFrame))

        ' recalc the location for results
        InitPos.ControlPanel.Top = Me.Top
        ' CalcNumericResultLayout reads Me.Top and Me.Height directly, so it uses these values
        ' only by way of the panel's current position.
        InitPos.ControlPanel.Height = Me.Height
        CalcNumericResultLayout(InitPos)
        NumGraph.Top = InitPos.Results.Top
        NumGraph.Left = InitPos.Results.Left
        NumGraph.Width = InitPos.Results.Width
        NumGraph.Height = InitPos.Results.Height

        Dim ThreeDGraph As CWAX3DGraph
        ThreeDGraph = AddCWAX3DGraph(CType(mVideoSource.RawFrame(SelectedFrame), VideoFrame))
        ThreeDGraph.Left = InitPos.ThreeDisplay.Left
        ThreeDGraph.Top = InitPos.ThreeDisplay.Top
        ThreeDGraph.Width = InitPos.ThreeDisplay.Width
        ThreeDGraph.Height = InitPos.ThreeDisplay.Height

        ShowVideoControl()
        MdiParent.ResumeLayout(False)
        ' This moves the panel so its bottom edge sits at the parent's display bottom, offset by
        ' the parent's Top and minus the toolbar height. That changes Me.Top, which is why the
        ' results position is computed again just below.
        Top = (MasterLayoutBottom + MdiParent.Top) - Me.Height - CType(MdiParent, Form1).GetToolbarHeight

        ' recalc the location for results
        CalcNumericResultLayout(InitPos)
        ' Only Top is reapplied, because the results Left, Width and Height are constants in
        ' CalcNumericResultLayout and have not changed.
        NumGraph.Top = InitPos.Results.Top

        ApplyMasterSettingsToAllDisplays(True)

        If gl_bMasterControl And (gl_MasterAlignment = AxisAligned.DefaultXY) Then
            ' A separate optical scaling factor per axis is offered only under master control with
            ' X/Y alignment; every other case disables it.
            EnableDisableDistinctOpticalScalingFactor(True)
        Else
            EnableDisableDistinctOpticalScalingFactor(False)
        End If

        ' Update CALVATRA Automation (inexpensive if not enabled)
        mAutomationObject.UpdateFrame(CType(mVideoSource.RawFrame(SelectedFrame), VideoFrame))
    End Sub

    ''' <summary>
    ''' Everything is placed to the right of a fixed 345-pixel column. The remaining width is split
    ''' 62.5% to the profile graphs and the rest, less 4, to a square-ish 3D view. For example, a
    ''' client width of 1345 leaves 1000, which gives profiles 625 wide, a 3D view 371 wide and 397
    ''' tall, and profiles starting at x=716.
    ''' </summary>
    Private Sub CalcStartupLayout(ByRef InitialPos As StartupLayout)
        Const ContollPanelLeftEdge As Integer = 345
        Dim MaxSize As System.Drawing.Size
        Dim MaxLayoutY As Integer
        Dim ColumnHight As Integer
        Dim Profile1_Left As Integer
        Dim Profile1_Width As Integer
        Dim Display3DWidth As Integer
        Dim Display3DHeight As Integer

        MaxSize = MdiParent.ClientSize
        ' This is the usable bottom in the same coordinates as the panel Top, so half of it
        ' becomes the height of each profile graph.
        MaxLayoutY = MdiParent.DisplayRectangle.Bottom + MdiParent.Top - CType(MdiParent, Form1).GetToolbarHeight

        ' A fresh instance supplies the panel's designed Height before this panel has been laid
        ' out. The panel's Top is chosen so that its bottom lands on the parent's display bottom
        ' above the toolbar.
        Dim MinControlPanel As New FileControlPanel
        InitialPos.ControlPanel.Top = MdiParent.DisplayRectangle.Bottom + MdiParent.Top - MinControlPanel.Height
        InitialPos.ControlPanel.Top -= CType(MdiParent, Form1).GetToolbarHeight
        InitialPos.ControlPanel.Left = 0
        InitialPos.TwoDisplay.Top = 0
        InitialPos.TwoDisplay.Left = 0

        Profile1_Width = CInt((MaxSize.Width - ContollPanelLeftEdge) * 0.625)
        Display3DWidth = (MaxSize.Width - ContollPanelLeftEdge - Profile1_Width) - 4
        ' The 3D view is 26 pixels taller than it is wide.
        Display3DHeight = Display3DWidth + 26
        Profile1_Left = ContollPanelLeftEdge + Display3DWidth
        If Profile1_Left + Profile1_Width > MaxSize.Width Then
            Profile1_Width = MaxSize.Width - Profile1_Left
        End If
        ColumnHight = CInt(CDbl(MaxLayoutY) / 2)
        InitialPos.Profile1.Top = ColumnHight
        InitialPos.Profile1.Left = Profile1_Left
        InitialPos.Profile1.Width = Profile1_Width
        InitialPos.Profile1.Height = ColumnHight
        InitialPos.Profile2.Top = 0
        InitialPos.Profile2.Left = Profile1_Left
        InitialPos.Profile2.Width = Profile1_Width
        InitialPos.Profile2.Height = ColumnHight
        InitialPos.ThreeDisplay.Top = 0
        InitialPos.ThreeDisplay.Left = ContollPanelLeftEdge
        InitialPos.ThreeDisplay.Width = Display3DWidth
        InitialPos.ThreeDisplay.Height = Display3DHeight
    End Sub

    Private Sub CalcNumericResultLayout(ByRef InitialPos As StartupLayout)
        ' The results table is anchored so its bottom lines up with the panel's bottom edge. For
        ' example, with Top 500 and Height 400, the table spans 620 to 900.
        InitialPos.Results.Top = Me.Top + Me.Height - 280
        InitialPos.Results.Left = 302
        InitialPos.Results.Width = 290
        InitialPos.Results.Height = 280
    End Sub

    ''' <summary>
    ''' The controls are filled from the file's recorded settings, then locked and the tab is
    ''' removed. The controls still hold values, and the report builders read VideoFormatComboBox
    ''' and FrameRateComboBox from them.
    ''' </summary>
    Protected Overrides Sub InitializeCameraFormatTabPage()
        ' Set controls to initial default state because camera is not connected
        Dim ScalingMode As OpticalScalingMode
        Dim Limage As CALVATRA.Video.VideoSource
        Dim FrameRateString As String
        Dim Xs As Double
        Dim ys As Double

        Limage = mVideoSource
        ' VideoFormat, Image from File Setting
        If Not IsNothing(Limage.VideoFormatList) Then
            ' Getting image format string from video source.
            VideoFormatComboBox.Items.Add(Limage.VideoFormatList.GetByIndex(Limage.SelectedFormatIndex))
        Else
            VideoFormatComboBox.Items.Add(Limage.Width.ToString & "x" & Limage.Height.ToString)
        End If
        VideoFormatComboBox.SelectedIndex = 0


        ' Frame Rate, Image from File Setting
        ys = Limage.FrameRate
        ' The rate is shown with one decimal, so 29.97 becomes "30.0 fps".
        FrameRateString = ys.ToString("f1") & " fps"
        FrameRateComboBox.Items.Add(FrameRateString)
        FrameRateComboBox.SelectedIndex = 0

        ' Optical Scaling Factor, Image from File Setting
        If Limage.XMagnification <> Limage.YMagnification Then
            ' Xs holds the Y magnification. Unequal X and Y magnifications select Full mode, which
            ' uses combo indexes 2 and 3 for X and the separate Y combo for Y.
            Xs = Limage.YMagnification
            mOpticalScalingFactorMode = OpticalScalingMode.Full
            If Limage.XMagnification >= 1 Then
                ' X Zoom
                EnlargedReducedComboBox.SelectedIndex = 2
                ScalingFactorDoubleTextBox.Value = Limage.XMagnification
            Else
                ' X Demagnification
                EnlargedReducedComboBox.SelectedIndex = 3
                ' Factors are always shown as values of at least 1, with the combo index telling
                ' enlarge from reduce. A magnification of 0.5 is shown as index 3 with value 2.
                ScalingFactorDoubleTextBox.Value = 1 / Limage.XMagnification
            End If
            If Xs >= 1 Then
                ' Y Zoom
                EnlargedReducedYComboBox.SelectedIndex = 0
                ScalingFactorYDoubleTextBox.Value = Xs
            Else
                ' Y Demagnification
                EnlargedReducedYComboBox.SelectedIndex = 1
                ScalingFactorYDoubleTextBox.Value = 1 / Xs
            End If
            ScalingMode = OpticalScalingMode.Full
        Else
            mOpticalScalingFactorMode = OpticalScalingMode.Simple
            If (Limage.XMagnification >= 1) Then
                ' Zoom
                EnlargedReducedComboBox.SelectedIndex = 0
                ScalingFactorDoubleTextBox.Value = Limage.XMagnification
            Else
                ' Demagnification
                EnlargedReducedComboBox.SelectedIndex = 1
                ScalingFactorDoubleTextBox.Value = 1 / Limage.XMagnification
            End If
            ' Optical Scaling Factor Controls
            ScalingMode = OpticalScalingMode.Simple
        End If
        ' ScalingMode matches mOpticalScalingFactorMode and decides which set of scaling controls
        ' is shown.
        DisplayOpticalScalingFactorControls(ScalingMode)

        ' NumberOfBits, Image from File Setting
        If Limage.PaddedBits Then
            Bits16RadioButton.Checked = True
        Else
            Select Case Limage.NumberOfBits
                Case 10, 12
                    Bits10RadioButton.Checked = True
                Case Else
                    Bits8RadioButton.Checked = True
            End Select
        End If

        ' SingleShot, Image from File Setting
        SingleShotCheckBox.Checked = Limage.SingleShot

        ' PostGateEnable, Image from File Setting
        PhotodiodeAccessoryCheckBox.Checked = Limage.PhotodiodeBias

        ' TriggerSettings, Image from File Setting
        ExternalTriggerCheckBox.Checked = Limage.ExternalTrigger
        PreTriggerCheckBox.Checked = Limage.PreTrigger
        TriggerOutputCheckBox.Checked = Limage.TriggerOutput
        If Limage.RisingEdge Then
            EdgeLinkLabel.Text = "Rising"
        Else
            EdgeLinkLabel.Text = "Falling"
        End If
        ' For this camera model the trigger group is hidden entirely. For every other model it
        ' stays visible but disabled, so the recorded trigger values remain readable.
        If Limage.Model = CameraModel.PyrocamIIIHR Then
            TriggerGroupBox.Hide()
        Else
            TriggerGroupBox.Enabled = False
        End If

        ' Disable all setting for Image from File
        SingleShotCheckBox.Enabled = False
        FrameRateGroupBox.Enabled = False
        VideoFormatGroupBox.Enabled = False
        OpticalScalingFactorGroupBox.Enabled = False

        ' Remove the Tab for Camera Format
        If TabControl1.Controls.Contains(CameraFormatTabPage) Then TabControl1.Controls.Remove(CameraFormatTabPage)
    End Sub

    ''' <summary>
    ''' The base method fills the shutter and gain boxes, and ReportBuildControlPanelTextPart reads
    ''' them later. That is why this runs even though the tab is removed.
    ''' </summary>
    Protected Overrides Sub InitializeCameraExposureTabPage()
        ' Call base implementation to initialize most of the controls
        MyBase.InitializeCameraExposureTabPage()

        ' Disable those controls relevant to image from file
        ShutterGroupBox.Enabled = False
        GainGroupBox.Enabled = False
        DarkLevelGroupBox.Enabled = False

        ' Remove the Tab for Camera Exposure
        If TabControl1.Controls.Contains(CameraExposureTabPage) Then TabControl1.Controls.Remove(CameraExposureTabPage)
    End Sub

    ''' <summary>
    ''' The setting for the property is looked up on the current frame by the property's integer
    ''' value. When mThisFrame is Nothing, no control is refreshed.
    ''' </summary>
    Protected Overrides Sub RefreshControl(ByVal camProperty As CameraProperty)
        If Not IsNothing(mThisFrame) Then
            Dim Setting As SettingStruct = CType(mThisFrame.Setting(CInt(camProperty)), SettingStruct)
            RefreshControl(camProperty, Setting)
        End If
    End Sub

    Protected Overrides Sub InitializeNoiseTabPage()
        'sets current state and initializes controls on the noise tab
        MyBase.InitializeNoiseTabPage()
        ' Tab layout is suspended while the page is removed and its controls are updated, and it
        ' is resumed at the end of the method.
        TabControl1.SuspendLayout()
        ' Remove the Tab for Noise Reduction
        If TabControl1.Controls.Contains(NoiseTabPage) Then TabControl1.Controls.Remove(NoiseTabPage)

        UpdateWillTake()

        ' Acquire Reference Controls
        AcquireReferenceGroupBox.Enabled = False

        ' Subtract Reference Controls
        If mVideoSource.ValidBackgroundFrameAvailable = False Then
            SubtractReferenceGroupBox.Enabled = False
        End If
        SubtractReferenceCheckBox.Checked = mVideoSource.BackgroundSubtractionEnableState

        ' SNR Controls
        SNRGroupBox.Enabled = False

        ' Average Frame Controls
        If mVideoSource.NumberOfFramesToAverage <> 0 Then
            If mVideoSource.NumberOfFramesToAverage < AverageFramesNumericUpDown.Minimum Then
                mVideoSource.NumberOfFramesToAverage = CInt(AverageFramesNumericUpDown.Minimum)
            End If
            If mVideoSource.NumberOfFramesToAverage > AverageFramesNumericUpDown.Maximum Then
                mVideoSource.NumberOfFramesToAverage = CInt(AverageFramesNumericUpDown.Maximum)
            End If
            AverageFramesNumericUpDown.Value = CDec(mVideoSource.NumberOfFramesToAverage)
        End If
        ' AveragingMethod is used directly as the combo index, so the combo items must follow the
        ' order of its values.
        AverageFramesComboBox.SelectedIndex = mVideoSource.AveragingMethod
        TabControl1.ResumeLayout()
    End Sub

    Protected Overrides Sub InitializeVideoTabPage()
        'Called to init the video page
        MyBase.InitializeVideoTabPage()
        mAddDlg.VideoDataControlButton.Enabled = False
        SeekTrackBar.Value = SeekTrackBar.Minimum
        ' The frames are addressed by key. The last and first keys set the playback range and the
        ' starting frame, which requires the source to hold at least one frame.
        LastFrameIndex = CInt(mVideoSource.RawFrame.GetKey(mVideoSource.RawFrame.Count - 1))
        SelectedFrame = CInt(mVideoSource.RawFrame.GetKey(0))
        ' Only the first frame receives the check box state here. The check box was already set
        ' from BackgroundSubtractionEnableState because InitializeNoiseTabPage runs first.
        CType(mVideoSource.RawFrame.GetByIndex(0), VideoFrame).SubtractBackground = SubtractReferenceCheckBox.Checked
        FrameBufferGroupBox.Enabled = False
        DonePlaying() 'not very clear but this trick will setup the enable/diable state as appropriate
        ' These assignments come after DonePlaying, so these controls end up enabled whatever
        ' state DonePlaying leaves them in.
        ContinuousPlayCheckBox.Enabled = True
        PlaybackSpeedCaptionLabel.Enabled = True
        PlaybackSpeedLabel.Enabled = True
        PercentLabel.Enabled = True
        SaveButton.Enabled = True
    End Sub

    Protected Overrides Sub ReportStop(ByRef bNeedToRestart As Boolean, ByRef bReportTriggerOn As Boolean)
        ' File playback never asks the report to restart acquisition, and the trigger flag is left
        ' unchanged.
        bNeedToRestart = False
        If Not IsNothing(mPlaybackThread) Then
            If mPlaybackThread.IsAlive Then
                If Globals.LogErrors And Globals.LogThreadInfo Then Globals.LogEventToErrorLog("Next line aborts thread ""mPlaybackThread""", Me, "ReportStop")
                mPlaybackThread.Abort()
                If Globals.LogErrors And Globals.LogThreadInfo Then Globals.LogEventToErrorLog("Previous line aborted thread ""mPlaybackThread""", Me, "ReportStop")
                ' After the abort, DonePlaying restores the controls to their stopped state. If no
                ' playback thread is running, nothing is changed.
                DonePlaying()
            End If
        End If
    End Sub

    Protected Overrides Function ReportBuildControlPanelGraphicPart() As Boolean
        Dim VideoTabHasImage As Boolean
        Dim ImageTabHasImage As Boolean
        Dim TimingTabHasImage As Boolean

        Dim KeyIndex As Integer
        Dim ImgDesList As SortedList
        Dim VImageDescription As strcImageDescription
        Dim IImageDescription As strcImageDescription
        Dim CImageDescription As strcImageDescription

        VImageDescription = New strcImageDescription
        IImageDescription = New strcImageDescription
        CImageDescription = New strcImageDescription
        ImgDesList = New SortedList
        KeyIndex = 0

        'add images, bool is just to make sure something actually was done
        If ReportGetTabInfoGraphical(TabPageType.VideoTabPage, VideoTabHasImage, mReportHtml.GetTmpDirPath, VImageDescription) Then
            If VideoTabHasImage = False Then
                VImageDescription.bExists = False
            Else
                'bool is to make sure something actually happened
                ImgDesList.Add(KeyIndex, VImageDescription)
                KeyIndex += 1
            End If
        End If
        If ReportGetTabInfoGraphical(TabPageType.CameraFormatTabPage, ImageTabHasImage, mReportHtml.GetTmpDirPath, IImageDescription) Then
            If ImageTabHasImage = False Then
                IImageDescription.bExists = False
            Else
                ImgDesList.Add(KeyIndex, IImageDescription)
                KeyIndex += 1
            End If
        End If
        If ReportGetTabInfoGraphical(TabPageType.CameraExposureTabPage, TimingTabHasImage, mReportHtml.GetTmpDirPath, CImageDescription) Then
            If TimingTabHasImage = False Then
                CImageDescription.bExists = False
            Else
                ImgDesList.Add(KeyIndex, CImageDescription)
                KeyIndex += 1
            End If
        End If

        ' When none of the three tabs gives an image, nothing is written to the HTML report and
        ' False is returned.
        If VideoTabHasImage = False And ImageTabHasImage = False And TimingTabHasImage = False Then Return False

        mReportHtml.AddImageList(ImgDesList)

        ImgDesList.Clear()

        mReportHtml.AddBlankLines(3)

        Return True
    End Function

    ''' <summary>
    ''' Both branches build one string with each line ended by Chr(13), split it on that character,
    ''' and add only the pieces that are not blank after trimming. Each piece is added untrimmed, so
    ''' the padding is kept.
    ''' </summary>
    Protected Overrides Function ReportBuildControlPanelTextPart() As Boolean
        Const ColWidth As Integer = 21
        Const Qte As String = """"
        Const NbsXElement As String = "&nbsp;&nbsp;"
        Const LineBreak As Char = Chr(13)

        Dim ReportToStart As String
        Dim TextToAdd As String
        Dim FontToUse As String
        Dim TempText As String

        Dim Index As Integer
        Dim AllText As String()

        ' Because there is so much text to add, we will use a two column
        '  table to line the text up nicely!
        ' Styles are not supported for the table we have no FontToUse!
        If mReportSettings.ReportFormat = ReportFormatEnum.Text Then
            ' Each label is passed to Util.CompleteWithBlank with ColWidth 21, so the values start
            ' in the same text column.
            ReportToStart = Util.CompleteWithBlank("Video Format:", ColWidth, True)
            ReportToStart += VideoFormatComboBox.SelectedItem.ToString & Chr(13)
            ReportToStart += Util.CompleteWithBlank("Number of bits:", ColWidth, True)
            ReportToStart += mVideoSource.NumberOfBits.ToString & Chr(13)
            ReportToStart += Util.CompleteWithBlank("Frame Rate (fps)", ColWidth, True)
            ReportToStart += FrameRateComboBox.SelectedItem.ToString & Chr(13)
            ' Shutter and gain come from the text boxes that the base exposure initialisation
            ' filled, because the file source itself is not asked for them.
            TempText = ShutterSpeedDoubleTextBox.Text
            ReportToStart += Util.CompleteWithBlank("Shutter Time (sec)", ColWidth, True)
            ReportToStart += TempText & Chr(13)
            TempText = GainDoubleTextBox.Text
            ReportToStart += Util.CompleteWithBlank("Gain (dB)", ColWidth, True)
            ReportToStart += TempText & Chr(13)

            AllText = ReportToStart.Split(LineBreak)

            For Index = 0 To AllText.Length - 1
                TextToAdd = AllText(Index)
                TextToAdd = TextToAdd.Trim
                If TextToAdd <> "" Then
                    mReportText.AddTextLine(AllText(Index))
                End If
            Next
            mReportText.AddBlankLines(3)

        Else
            FontToUse = "<font face=" & Qte & "Arial" & Qte & " size=" & Qte & "2" & Qte & ">"
            ' Each setting becomes one row of a borderless two-cell table, with the same font tag
            ' opening every cell.
            ReportToStart = "<table border=" & Qte & "0" + Qte & ">" & Chr(13)
            ReportToStart += "  <tr>" & Chr(13)
            ReportToStart += "    <td>" + FontToUse + "Video Format:" + "</td>" + Chr(13)
            ReportToStart += "    <td>" + FontToUse + VideoFormatComboBox.SelectedItem + "</td>" + Chr(13)
            ReportToStart += "  </tr>" & Chr(13)
            ReportToStart += "  <tr>" & Chr(13)
            ReportToStart += "    <td>" + FontToUse + "Number of bits:" + "</td>" + Chr(13)
            ReportToStart += "    <td>" + FontToUse + mVideoSource.NumberOfBits.ToString + "</td>" + Chr(13)
            ReportToStart += "  </tr>" & Chr(13)
            ReportToStart += "  <tr>" & Chr(13)
            ReportToStart += "    <td>" + FontToUse + "Frame Rate (fps)" + "</td>" + Chr(13)
            ReportToStart += "    <td>" + FontToUse + FrameRateComboBox.SelectedItem + "</td>" + Chr(13)
            ReportToStart += "  </tr>" & Chr(13)
            TempText = ShutterSpeedDoubleTextBox.Text
            ReportToStart += "  <tr>" & Chr(13)
            ' The two non-breaking spaces widen the label column after the longest label.
            ReportToStart += "    <td>" + FontToUse + "Shutter Time (sec)" + NbsXElement + "</td>" + Chr(13)
            ReportToStart += "    <td>" + FontToUse + TempText + "</td>" + Chr(13)
            ReportToStart += "  </tr>" & Chr(13)
            TempText = GainDoubleTextBox.Text
            ReportToStart += "  <tr>" & Chr(13)
            ReportToStart += "    <td>" + FontToUse + "Gain (dB)" + "</td>" + Chr(13)
            ReportToStart += "    <td>" + FontToUse + TempText + "</td>" + Chr(13)
            ReportToStart += "  </tr>" & Chr(13)
            ' After the last Chr(13), the split leaves a piece holding only Chr(10). Trim turns it
            ' into an empty string, so it is skipped.
            ReportToStart += "</table>" & Chr(13) + Chr(10)

            AllText = ReportToStart.Split(LineBreak)

            For Index = 0 To AllText.Length - 1
                TextToAdd = AllText(Index)
                TextToAdd = TextToAdd.Trim
                If TextToAdd <> "" Then
                    mReportHtml.AddFormatedTextLine(AllText(Index))
                End If
            Next
            mReportHtml.AddBlankLines(3)
        End If

        Return True

    End Function

End Class
