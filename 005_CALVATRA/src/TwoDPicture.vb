Imports CALVATRA.Report
Imports CALVATRA.Video.Camera

''' <summary>
''' Displays each incoming frame in PictureBoxVideo with a colour bar beside it, and overlays
''' markers, a region of interest and point-to-point distance lines. There are two zoom modes. Up to
''' 200% (100% for the OOI model) the picture box itself is resized and the form scrolls. Above that
''' the window is locked to a fixed size and Update crops a rectangle of frame pixels that the box
''' stretches. Every coordinate conversion below therefore branches on mStretchZoomModeOn, and most
''' state changes end in StartDelayedUpdate so the next refresh redraws.
''' </summary>
Friend Class TwoDPicture
    Inherits Display

    ''' <summary>
    ''' Its check boxes, radio buttons and combo boxes mirror the fields here. InitUnpack writes
    ''' saved values into them, and the handlers further down write user changes back.
    ''' </summary>
    Private mPp As BeamMapTabPage 'The custom property page associated with this object

    ''' <summary>
    ''' Last pixel size seen on PictureBoxVideo. Update compares against it after each frame; when
    ''' either dimension changes, it re-places a manually aligned default cursor from its millimetre
    ''' position.
    ''' </summary>
    Private mPixelWidth As Double = 1
    Private mPixelHeight As Double = 1
    ''' <summary>
    ''' Form size captured at the end of InitUnpack. InitUnpackAfterUpdate reapplies it once the
    ''' first frame has arrived and zoom can be restored.
    ''' </summary>
    Private mWidth As Integer
    Private mHeight As Integer
    Private mDelayedUpdateActive As Boolean
    Private mDelayedUpdateThread As Threading.Thread
    ''' <summary>
    ''' Flags read by SetMarkersPosition on every frame to decide which markers get positions. The
    ''' check-box handlers and the region-of-interest event set them.
    ''' </summary>
    Private mMarkerToDisplay As MarkerToDisplay = New MarkerToDisplay
    ''' <summary>
    ''' Holds a CursorAlignedEnum value, and InitUnpack clamps loaded values to 0 to 2. Manual
    ''' leaves the default cursor where the supervisor puts it. The other values make Update move
    ''' the cursor onto the centroid or the peak every frame.
    ''' </summary>
    Private mCursorAlignedTo As CursorAlignedEnum = New CursorAlignedEnum

    ''' <summary>
    ''' Resampling method passed to GetBitmap. InitStretchZoomMode forces it to 0 while checking the
    ''' decimation button and disabling the interpolation button.
    ''' </summary>
    Private mScalingMethod As ScalingMethod
    ''' <summary>
    ''' When True, Zoom reads StretchFactor and Update crops mStretchOriginRect. The pixel
    ''' conversions then work in frame pixels, which ConvertPixelPosToStretched maps onto the box.
    ''' </summary>
    Private mStretchZoomModeOn As Boolean = False 'Enable stretched zoom and virtual pan 
    ''' <summary>
    ''' Rectangle of frame pixels shown in stretch mode. X and Y follow the scroll bars. Width and
    ''' Height are the fixed view size divided by StretchFactor, e.g. 320 by 240 at a factor of 4
    ''' gives 80 by 60 frame pixels.
    ''' </summary>
    Private mStretchOriginRect As Drawing.RectangleF = New Drawing.RectangleF 'Origin coordinates to apply stretch function
    ''' <summary>
    ''' Set by InitUnpackAfterUpdate when a saved zoom needs stretch mode before any frame exists.
    ''' The timer tick then calls InitStretchFromOOI with the zoom parked in mdInitZoomValue.
    ''' </summary>
    Private mbInitStretchFromOOI As Boolean = False
    Private mdInitZoomValue As Double = 400
    ''' <summary>
    ''' mbReinitZoom and mStoreWitdh serve ReInitializeZoom. The timer tick keeps checking until
    ''' mFrame.PixelWidth equals the stored width, then reapplies the current zoom.
    ''' </summary>
    Private mbReinitZoom As Boolean = False
    Private mStoreWitdh As Double = 0

    Private mbAutoResizeWindow As Boolean = True 'Autosize the window to have the best fit to the picture

    ''' <summary>
    ''' ROI drag state. TreatLeftClick sets one of the two booleans and fills the matching move
    ''' record, MouseMove applies the drag, and MouseUp clears the flag again.
    ''' </summary>
    Private mbROIBorderMoving As Boolean = False
    Private mbROIBoxMoving As Boolean = False
    Private mROIBorderMove As RoiBoxMoves.BorderMove
    Private mROIBoxMove As RoiBoxMoves.BoxMove
    ''' <summary>
    ''' SetMarkersPosition refreshes this on each live frame. It reuses it while frozen, or while a
    ''' scaling change waits for a matching frame, so the markers stay where they were.
    ''' </summary>
    Private mROIStoreRegion As Aperture.ApertureBase 'NOTE:  Use this object ONLY as a temporary, do not assume anything about contents
    'that is contained in this object. It was exhibiting bizarre behavior when accessing it from "outside" of the thread
    'in which it exists.

    Private mP2PDistances As New P2PDistance.P2PDistances
    ''' <summary>
    ''' Created on the first completed measurement by AddP2PDataToDistanceDlg.
    ''' mP2PDistances.mbTwoDDistanceDlgOn tracks whether it is open.
    ''' </summary>
    Private mTwoDDistanceDlg As TwoDDistanceDialog
    ''' <summary>
    ''' Endpoint data built up by right clicks. The first click fills position 1; the second fills
    ''' position 2 and the scaling factor, and a copy is then stored in mP2PDistances.
    ''' </summary>
    Private mCoupleInfo As New P2PDistance.FullCoupleInfo
    ''' <summary>
    ''' Keeps the first click in raw picture-box coordinates, which is where the preview line in
    ''' MouseMove starts. RefillP2PDrawingDistances recomputes it when the view changes.
    ''' </summary>
    Private mDrawingCoupleInfo As New P2PDistance.DrawingCoupleInfo
    ''' <summary>
    ''' Set by zoom changes and consumed once by the next Update. That Update rebuilds distance
    ''' pixels only when the dialog is open or a preview line is active.
    ''' </summary>
    Private mbUpdateP2PDistancesZoomChanged As Boolean = False
    ''' <summary>
    ''' Set by SetScalingFactorChanged. Update clears it only once a frame arrives whose
    ''' magnification equals mScalingFactor.
    ''' </summary>
    Private mbUpdateP2PDistancesScalingChanged As Boolean = False
    ''' <summary>
    ''' Latest scaling factor from the control panel. Each stored couple records the factor that was
    ''' current when it was measured. The ratio of the two rescales its millimetre endpoints
    ''' whenever lines are redrawn.
    ''' </summary>
    Private mScalingFactor As New Aperture.DPoint


#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Designer constructor; the settings table is attached by the overload below.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub


#End Region

    ''' <summary>
    ''' Raised with a millimetre position whenever this display moves the default cursor. That
    ''' happens on a drag on the picture, or when the region of interest pushes a manual cursor back
    ''' inside.
    ''' </summary>
    Friend Event DefaultCursorMoved(ByVal x As Double, ByVal y As Double, ByVal source As TwoDPicture)

    ''' <summary>
    ''' Keeps the saved settings table in mInitTable, because zoom and scroll can only be restored
    ''' after the first frame, in InitUnpackAfterUpdate.
    ''' </summary>
    Sub New(ByVal supervisor As ControlPanel, ByVal tbl As Hashtable)
        Me.New(supervisor)
        mInitTable = tbl
    End Sub

    ''' <summary>
    ''' Adds the property page to the supervisor's tab control and selects it, then joins the
    ''' page's controls to the handlers below and this display's cursor moves to the supervisor,
    ''' which passes them on to the other displays.
    ''' </summary>
    Friend Sub New(ByVal supervisor As ControlPanel)
        Me.New()

        mSupervisor = supervisor
        mPropertyPage = New BeamMapTabPage
        With mSupervisor.TabControl1
            .SuspendLayout()
            .Controls.Add(mPropertyPage)
            .ResumeLayout()
            .SelectedTab = mPropertyPage
        End With

        mVideoSource = mSupervisor.VideoSource
        mPp = CType(mPropertyPage, BeamMapTabPage)
        mPp.CursorAlignmentComboBox.SelectedIndex = mCursorAlignedTo
        ' The stored scaling factor is the reference that distance endpoints are rescaled against.
        mSupervisor.getScalingFactor(mScalingFactor.X, mScalingFactor.Y)

        AddHandler mPp.FreezeButton.Click, AddressOf FreezeButton_Click
        AddHandler mPp.SaveButton.Click, AddressOf FileSave
        AddHandler mPp.PrintButton.Click, AddressOf Print
        AddHandler mPp.ZoomComboBox.SelectionChangeCommitted, AddressOf ZoomComboBox_SelectionChangeCommitted
        AddHandler mPp.ResizeWindowButton.Click, AddressOf ResizeWindowButton_Click
        AddHandler mPp.AutoResizeWindowCheckBox.CheckedChanged, AddressOf AutoResizeWindowCheckBox_CheckedChanged
        AddHandler mPp.InterpolationRadioButton.Click, AddressOf InterpolationRadioButton_Click
        AddHandler mPp.DecimationRadioButton.Click, AddressOf DecimationRadioButton_Click
        AddHandler mPp.CursorAlignmentComboBox.SelectedIndexChanged, AddressOf CursorAlignmentComboBox_SelectedIndexChanged
        AddHandler mPp.CursorsCheckBox.CheckedChanged, AddressOf CursorsCheckBox_CheckedChanged
        AddHandler mPp.PeakCheckBox.CheckedChanged, AddressOf PeakCheckBox_CheckedChanged
        AddHandler mPp.CentroidCheckBox.CheckedChanged, AddressOf CentroidCheckBox_CheckedChanged
        AddHandler mPp.EllipseCheckBox.CheckedChanged, AddressOf EllipseCheckBox_CheckedChanged
        AddHandler mPp.MajorMinorCheckBox.CheckedChanged, AddressOf MajorMinorCheckBox_CheckedChanged
        AddHandler DefaultCursorMoved, AddressOf mSupervisor.OnDefaultCursorMoved
    End Sub

    ''' <summary>
    ''' Writes this display's settings after the base class's. Scroll offsets are stored negated
    ''' because AutoScrollPosition reports them as negative numbers, and the line colour is stored
    ''' as an ARGB integer. Hashtable.Add throws on a duplicate key. Because all the adds share one
    ''' Try, such a failure skips every later key.
    ''' </summary>
    Friend Overrides Sub InitPack(ByVal tbl As Hashtable)
        'Routine to put settings data into a hashtable so that they may be saved to the registry
        Try
            MyBase.InitPack(tbl)
            tbl.Add("CursorAlignedTo", CInt(mCursorAlignedTo))
            tbl.Add("ShowDefaultCursors", ShowDefaultCursors)
            tbl.Add("MarkerCentroid", mMarkerToDisplay.bCentroidMarker)
            tbl.Add("MarkerPeak", mMarkerToDisplay.bPeakMarker)
            tbl.Add("MarkerMajorMinor", mMarkerToDisplay.bMajorMinorMarker)
            tbl.Add("MarkerEllipse", mMarkerToDisplay.bEllipseMarker)
            tbl.Add("Zoom", Zoom)
            tbl.Add("AutoScrollX", -AutoScrollPosition.X)
            tbl.Add("AutoScrollY", -AutoScrollPosition.Y)
            tbl.Add("ScalingMethod", mScalingMethod)
            tbl.Add("gl_MasterAlignment", gl_MasterAlignment)
            tbl.Add("DistancesLineColor", mP2PDistances.mDistanceLinesColor.ToArgb)
            tbl.Add("AutoResizeWindow", mbAutoResizeWindow)

        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitPack")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Reads back what InitPack stored. Each key has its own Try, so a missing or malformed entry
    ''' is logged and the rest still load. Every loaded value is also pushed into the matching
    ''' property-page control. Zoom and scroll are left to InitUnpackAfterUpdate.
    ''' </summary>
    Protected Overrides Sub InitUnpack(ByVal tbl As Hashtable)
        'set entry state for boolean gl_MasterAlignment
        Dim myMasterAlignment As AxisAligned = gl_MasterAlignment

        ' The alignment in force before loading is kept, so it can be compared with the saved one
        ' at the end.
        Try
            MyBase.InitUnpack(tbl)
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 0")
            End If
        End Try

        Try
            If tbl.Contains("CursorAlignedTo") Then
                Dim nValue As Integer = CInt(ExtractSettingFromHashtable(tbl, "CursorAlignedTo"))
                ' Anything outside the three cursor-alignment choices falls back to 0, which also
                ' keeps the combo box SelectedIndex valid.
                If (nValue < 0) Or (nValue > 2) Then
                    nValue = 0
                End If
                mCursorAlignedTo = nValue
                Me.PictureBoxVideo.CursorAlignedTo = mCursorAlignedTo
                mPp.CursorAlignmentComboBox.SelectedIndex = mCursorAlignedTo
            End If
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 1")
            End If
        End Try
        Try
            If tbl.Contains("ShowDefaultCursors") Then
                Me.ShowDefaultCursors = CBool(ExtractSettingFromHashtable(tbl, "ShowDefaultCursors"))
            End If
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 2")
            End If
        End Try
        Try
            If tbl.Contains("MarkerCentroid") Then
                mMarkerToDisplay.bCentroidMarker = CBool(ExtractSettingFromHashtable(tbl, "MarkerCentroid"))
                mPp.CentroidCheckBox.Checked = mMarkerToDisplay.bCentroidMarker
            End If
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 3")
            End If
        End Try
        Try
            If tbl.Contains("MarkerPeak") Then
                mMarkerToDisplay.bPeakMarker = CBool(ExtractSettingFromHashtable(tbl, "MarkerPeak"))
                mPp.PeakCheckBox.Checked = mMarkerToDisplay.bPeakMarker
            End If
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 4")
            End If
        End Try
        Try
            If tbl.Contains("MarkerMajorMinor") Then
                mMarkerToDisplay.bMajorMinorMarker = CBool(ExtractSettingFromHashtable(tbl, "MarkerMajorMinor"))
                mPp.MajorMinorCheckBox.Checked = mMarkerToDisplay.bMajorMinorMarker
            End If
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 5")
            End If
        End Try
        Try
            If tbl.Contains("MarkerEllipse") Then
                mMarkerToDisplay.bEllipseMarker = CBool(ExtractSettingFromHashtable(tbl, "MarkerEllipse"))
                mPp.EllipseCheckBox.Checked = mMarkerToDisplay.bEllipseMarker
            End If
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 6")
            End If
        End Try
        Try
            If tbl.Contains("ScalingMethod") Then
                ' Enum.Parse accepts either a member name or its numeric text. A value that
                ' matches neither throws and leaves the previous method in place.
                mScalingMethod = System.Enum.Parse(GetType(ScalingMethod), CStr(ExtractSettingFromHashtable(tbl, "ScalingMethod")))
            End If
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 5")
            End If
        End Try
        ' Runs outside the Try, so the radio button reflects the method even when no value was
        ' stored.
        mPp.InterpolationRadioButton.Checked = mScalingMethod = ScalingMethod.Averaging
        Try
            If tbl.Contains("DistancesLineColor") Then
                Dim argb As Integer = CInt(ExtractSettingFromHashtable(tbl, "DistancesLineColor"))
                mP2PDistances.mDistanceLinesColor = Drawing.Color.FromArgb(argb)
            End If
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 6")
            End If
        End Try

        ' The size captured here is restored by InitUnpackAfterUpdate, after the zoom has been
        ' applied.
        mWidth = Me.Width
        mHeight = Me.Height

        Try
            ' The loaded alignment replaces the remembered one only to decide the startup flag
            ' below; gl_MasterAlignment itself is not assigned in this method.
            If tbl.Contains("gl_MasterAlignment") Then
                myMasterAlignment = System.Enum.Parse(GetType(AxisAligned), CStr(ExtractSettingFromHashtable(tbl, "gl_MasterAlignment")))
            End If
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 7")
            End If
        End Try

        Try
            If tbl.Contains("AutoResizeWindow") Then
                mbAutoResizeWindow = CBool(ExtractSettingFromHashtable(tbl, "AutoResizeWindow"))
                mPp.AutoResizeWindowCheckBox.Checked = mbAutoResizeWindow
            End If
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 8")
            End If
        End Try

        'setup master slave
        If myMasterAlignment = gl_MasterAlignment Then
            ' When the saved alignment equals the current global one, the startup path is taken,
            ' which leaves the cursor and major/minor check boxes as loaded. Otherwise
            ' ApplyMasterSettings reconciles them to the alignment now in force.
            ApplyMasterSettings(True)
        Else
            ApplyMasterSettings(False)
        End If
    End Sub

    ''' <summary>
    ''' Called once from Update at startup step 2, when a frame exists and the video-source
    ''' dimensions are meaningful. Restores size, zoom and scroll from mInitTable, then refills the
    ''' zoom list.
    ''' </summary>
    Private Sub InitUnpackAfterUpdate()
        Me.Width = mWidth
        Me.Height = mHeight

        Try
            If mInitTable.Contains("Zoom") Then
                Dim zoomValue As Double = CDbl(ExtractSettingFromHashtable(mInitTable, "Zoom"))
                ' A saved zoom that needs stretch mode (above 200%, or above 100% for the OOI
                ' model) cannot be applied yet, because stretch scrolling needs mFrame. The
                ' display opens at 100%, and the saved value waits in mdInitZoomValue for the
                ' timer's tick.
                If (zoomValue > 200) Or ((zoomValue > 100) And (Me.mVideoSource.Model = CameraModel.OOI)) Then
                    mbInitStretchFromOOI = True
                    Me.Zoom = 100
                    mdInitZoomValue = zoomValue
                    TwoDTimer.Enabled = True
                Else
                    Me.Zoom = zoomValue
                End If
                'Following line added to fix zoom when zoom value changes with camera changes 
                If Me.mVideoSource.Width <> 0 Then
                    ' Recomputes the zoom the box actually shows, e.g. a 640-pixel-wide box over a
                    ' 320-pixel source gives 200.
                    PictureBoxVideo.ZoomValue = 100.0# * Me.PictureBoxVideo.Width / Me.mVideoSource.Width
                End If
            End If
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpackAfterUpdate 0")
            End If
        End Try

        ' Saved offsets are positive. The AutoScrollPosition setter takes positive values, even
        ' though its getter returns negatives.
        Dim scrollPoint As New Point
        Try
            If mInitTable.Contains("AutoScrollX") Then
                scrollPoint.X = CInt(ExtractSettingFromHashtable(mInitTable, "AutoScrollX"))
            End If
            If mInitTable.Contains("AutoScrollY") Then
                scrollPoint.Y = CInt(ExtractSettingFromHashtable(mInitTable, "AutoScrollY"))
            End If
            Me.AutoScrollPosition = scrollPoint
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpackAfterUpdate 1")
            End If
        End Try

        ' Rebuilt last, so its selection matches the zoom just applied.
        FillZoomComboBox()
    End Sub

    ''' <summary>
    ''' Changing the method only triggers a redraw; the next Update passes the new method to
    ''' GetBitmap. Setting the same value does nothing.
    ''' </summary>
    Friend Property ScaleMethod() As ScalingMethod
        Get
            Return mScalingMethod
        End Get
        Set(ByVal Value As ScalingMethod)
            If Value <> mScalingMethod Then
                mScalingMethod = Value
                StartDelayedUpdate()
            End If
        End Set
    End Property

    Friend ReadOnly Property Map() As OverlaidPicture
        Get
            Return Me.PictureBoxVideo
        End Get
    End Property

    ''' <summary>
    ''' In normal mode the zoom is the box width over the source width, e.g. 480/320 gives 150. In
    ''' stretch mode it is the stretch factor, e.g. 4 gives 400. The setter picks the mode again
    ''' from each requested value.
    ''' </summary>
    Friend Property Zoom() As Double
        Get
            If mStretchZoomModeOn = False Then
                Return 100.0# * PictureBoxVideo.Width / mVideoSource.Width
            Else
                Return 100.0# * PictureBoxVideo.StretchFactor
            End If

        End Get
        Set(ByVal Value As Double)
            ' The viewed centre in millimetres is captured before anything changes, so
            ' InitStretchZoomMode can scroll the crop to the same spot.
            If (Value > 200) Or ((Value > 100) And (Me.mVideoSource.Model = CameraModel.OOI)) Then
                Dim CenterPosition As New Aperture.DPoint
                GetViewedCenterPosMM(CenterPosition)
                Call InitStretchZoomMode(Value, CenterPosition)
            Else
                ' Leaving, or staying out of, stretch mode: hide the private scroll bars, lift the
                ' size lock that InitStretchZoomMode set, and hand scrolling back to the form.
                Me.HScrollBarPicture.Visible = False
                Me.VScrollBarPicture.Visible = False

                Me.MaximumSize = New Size(0, 0)
                Me.MinimumSize = New Size(0, 0)

                Me.AutoScroll = True
                mPp.InterpolationRadioButton.Enabled = True

                Me.PictureBoxVideo.SizeMode = PictureBoxSizeMode.Normal

                mStretchZoomModeOn = False
                Me.PictureBoxVideo.StrechZoomMode = False

                ' Ratio of requested to current zoom. Changes within 1% skip the resize, e.g. 100
                ' to 100.5 gives 1.005, and then only the zoom value and the scroll reset below
                ' run.
                Dim Ratio As Double = Value / Zoom

                If (Ratio < 0.99) Or (Ratio > 1.01) Then
                    'Get the last viewed center of Width and Height
                    Dim ViewedCenterX As Integer, ViewedCenterY As Integer

                    '''''''''''''''''''''''''''''''''''''''
                    'get the last viewed center info
                    '''''''''''''''''''''''''''''''''''''''
                    ViewedCenterX = PictureBoxVideo.Left + PictureBoxVideo.XDefaultCursor
                    ' Default cursor in form coordinates. After resizing, the scroll is chosen so
                    ' that the cursor, scaled by Ratio, sits at this same form position.
                    ViewedCenterY = PictureBoxVideo.Top + PictureBoxVideo.YDefaultCursor

                    '''''''''''''''''''''''''''''''''''''''
                    'get new size
                    '''''''''''''''''''''''''''''''''''''''
                    Dim pictureWidth As Double, pictureHeight As Double
                    ' The new box size follows the frame, e.g. 150% of a 640 by 480 frame gives
                    ' 960 by 720. Without a frame the video-source size is used and the gap is
                    ' logged.
                    If Not IsNothing(mFrame) Then
                        pictureWidth = CDbl(Value * mFrame.Width / 100)
                        pictureHeight = CDbl(Value * mFrame.Height / 100)
                    Else
                        If LogErrors Then
                            LogEventToErrorLog("mFrame IsNothing", Me, "Zoom")
                        End If
                        With mVideoSource
                            pictureWidth = CDbl(Value * .Width / 100)
                            pictureHeight = CDbl(Value * .Height / 100)
                        End With
                    End If
                    Dim myPictureHeight As Integer = CInt(pictureHeight)

                    '/////////////////////////////////
                    'begin acquire block
                    '/////////////////////////////////
                    Try
                        If LogErrors And LogReaderWriterLockWaits Then
                            LogWriterLockRequestToErrorLog("PictureBoxVideo", Me, "Zoom")
                        End If
                        ' Update takes the same writer lock, so resizing cannot overlap drawing;
                        ' the wait here is up to 1000 ms. An ApplicationException from it lands in
                        ' the outer Catch, which logs the lock as not obtained and skips the whole
                        ' resize.
                        PictureBoxVideo.AcquireWriterLock(1000)
                        'within "try" region to insure writer lock is freed

                        If LogErrors And LogReaderWriterLockWaits Then
                            LogGotWriterLockToErrorLog("PictureBoxVideo", True, Me, "Zoom")
                        End If

                        Try
                            ' The old image is dropped before resizing; Update renders a bitmap of
                            ' the new size next.
                            PictureBoxVideo.Image = Nothing
                            PictureBoxVideo.Width = CInt(pictureWidth)
                            PictureBoxVideo.Height = myPictureHeight

                            ' The colour bar is rebuilt only when the height changes. Its width
                            ' grows with the square root of the height, e.g. 480 pixels high gives
                            ' CInt(1.1 × 21.9) = 24. The box is then moved to the right of the
                            ' bar, offset by the current scroll.
                            If myPictureHeight <> PictureBoxColorScale.Height Then
                                PictureBoxColorScale.Image = Nothing
                                Dim ColorScaleWidth As Integer
                                ColorScaleWidth = CInt(1.1 * Math.Sqrt(pictureHeight))
                                PictureBoxColorScale.Width = ColorScaleWidth
                                PictureBoxColorScale.Height = myPictureHeight
                                'Now zoom does not change ColorScaleWidth
                                PictureBoxColorScale.Image = mVideoSource.GetColorBar(PictureBoxColorScale.Width, PictureBoxColorScale.Height)
                                PictureBoxVideo.Left = ColorScaleWidth + AutoScrollPosition.X
                            End If
                        Catch ex As Exception
                            If LogErrors And LogExceptions Then
                                LogExceptionToErrorLog(ex, Me, "Zoom 0")
                            End If
                        Finally
                            PictureBoxVideo.ReleaseWriterLock()
                            If LogErrors And LogReaderWriterLockWaits Then
                                LogReleaseWriterLockToErrorLog("PictureBoxVideo", Me, "Zoom")
                            End If
                        End Try

                        ' The new scroll puts the default cursor back at its old form position. It
                        ' is the old scroll, minus the cursor's old form position, plus the new
                        ' box edge, plus the cursor scaled by Ratio. Results are clamped so they
                        ' are not negative.
                        Dim myScrollPosition As Point = AutoScrollPosition
                        myScrollPosition.X = CInt(-myScrollPosition.X - ViewedCenterX + PictureBoxVideo.Left + Ratio * PictureBoxVideo.XDefaultCursor)
                        If myScrollPosition.X > PictureBoxColorScale.Width + PictureBoxVideo.Width - Me.Width Then
                            myScrollPosition.X = PictureBoxColorScale.Width * PictureBoxVideo.Width - Me.Width
                        End If
                        If myScrollPosition.X < 0 Then myScrollPosition.X = 0

                        myScrollPosition.Y = CInt(-myScrollPosition.Y - ViewedCenterY + PictureBoxVideo.Top + Ratio * PictureBoxVideo.YDefaultCursor)
                        ' Vertical scroll is capped at the box height minus the form height.
                        If myScrollPosition.Y > PictureBoxVideo.Height - Me.Height Then
                            myScrollPosition.Y = PictureBoxVideo.Height - Me.Height
                        End If
                        If myScrollPosition.Y < 0 Then myScrollPosition.Y = 0
                        AutoScrollPosition = myScrollPosition

                        ' Distance lines are rebuilt from millimetres on the next Update, since
                        ' their pixel positions change with zoom.
                        mbUpdateP2PDistancesZoomChanged = True
                        StartDelayedUpdate()
                    Catch appex As ApplicationException
                        If LogErrors And LogReaderWriterLockWaits Then
                            LogGotReaderLockToErrorLog("PictureBoxVideo", False, Me, "Zoom")
                        End If
                        If LogErrors And LogExceptions Then
                            LogExceptionToErrorLog(appex, Me, "Zoom 1")
                        End If
                    Catch ex As Exception
                        If LogErrors And LogExceptions Then
                            LogExceptionToErrorLog(ex, Me, "Zoom 2")
                        End If
                    End Try

                    '////////////////////////////////
                    'end acquire block
                    '////////////////////////////////
                End If
                ' Refreshes the zoom the box reports. It then returns the scroll to the top-left
                ' and, if auto-resize is on, fits the window around the picture.
                If mVideoSource.Width <> 0 Then
                    PictureBoxVideo.ZoomValue = 100.0# * Me.PictureBoxVideo.Width / mVideoSource.Width
                End If
                AutoScrollPosition = New Point
                If mbAutoResizeWindow = True Then ResizeWindow()
            End If

            ' Set even when Ratio was within 1%, so distance lines are refreshed on the next
            ' Update either way.
            mbUpdateP2PDistancesZoomChanged = True
            'following line needed to avoid scaling the DELTA senseX and senseY 
            '(if ratio  triggers case (Ratio < 0.99) Or (Ratio > 1.01)   
            'WHICH IS NOT ALWAYS THE CASE BECAUSE OF PIXELS attributeS
            If mCursorAlignedTo = CursorAlignedEnum.Manual Then
                'forces positions to the center
                MoveDefaultCursorTo(mSupervisor.DefaultCursor.X, mSupervisor.DefaultCursor.Y)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Pixel position of the default cursor on the box. In stretch mode these are stretched
    ''' coordinates, as produced by ConvertPixelPosToStretched.
    ''' </summary>
    Friend Property XDefaultCursor() As Double
        Get
            Return Me.PictureBoxVideo.XDefaultCursor
        End Get
        Set(ByVal Value As Double)
            Me.PictureBoxVideo.XDefaultCursor = Value
        End Set
    End Property

    Friend Property YDefaultCursor() As Double
        Get
            Return Me.PictureBoxVideo.YDefaultCursor
        End Get
        Set(ByVal Value As Double)
            Me.PictureBoxVideo.YDefaultCursor = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting it also schedules a redraw, so the cursors appear or vanish without waiting for a
    ''' frame.
    ''' </summary>
    Public Property ShowDefaultCursors() As Boolean
        Get
            Return Me.PictureBoxVideo.ShowDefaultCursors
        End Get
        Set(ByVal Value As Boolean)
            Me.PictureBoxVideo.ShowDefaultCursors = Value
            StartDelayedUpdate()
        End Set
    End Property

    ''' <summary>
    ''' Stored only in the property-page check box. Its CheckedChanged handler carries the value
    ''' into the marker flags and the overlay.
    ''' </summary>
    Friend Property MajorMinor() As Boolean
        Get
            Return mPp.MajorMinorCheckBox.Checked
        End Get
        Set(ByVal Value As Boolean)
            mPp.MajorMinorCheckBox.Checked = Value
            StartDelayedUpdate()
        End Set
    End Property

    ''' <summary>
    ''' Renders each frame under the box's writer lock, waiting only 30 ms, so a busy box costs one
    ''' frame rather than stalling the caller. After drawing it places markers, applies pending zoom
    ''' or scaling updates to distance lines, and tracks the aligned cursor. It then advances the
    ''' startup steps.
    ''' </summary>
    Friend Overrides Sub Update(ByVal frame As Video.VideoFrame)
        '/////////////////////////////////
        'begin acquire block
        '/////////////////////////////////
        Try
            If LogErrors And LogReaderWriterLockWaits Then
                LogWriterLockRequestToErrorLog("PictureBoxVideo", Me, "Update")
            End If
            PictureBoxVideo.AcquireWriterLock(30)
            'within "try" region to insure writer lock is freed

            If LogErrors And LogReaderWriterLockWaits Then
                LogGotWriterLockToErrorLog("PictureBoxVideo", True, Me, "Update")
            End If

            Try
                ' The base update runs first. The stretch branch below sizes its bitmap from
                ' mFrame, not from frame.
                MyBase.Update(frame)
                Dim newBMP As Drawing.Bitmap
                ' The picture shown so far is disposed once the new one has replaced it.
                Dim oldImage As Drawing.Image = PictureBoxVideo.Image
                If mStretchZoomModeOn = False Then
                    ' Normal mode: one bitmap at box size, scaled in each axis by box size over
                    ' frame size.
                    newBMP = frame.GetBitmap _
                            (PictureBoxVideo.Width, PictureBoxVideo.Height, _
                            PictureBoxVideo.Width / frame.Width, PictureBoxVideo.Height / frame.Height, _
                            0.0#, 0.0#, mScalingMethod, _
                            ColorTableStyle.Normal)
                    PictureBoxVideo.Image = newBMP
                Else
                    ' Stretch mode: render the whole frame at 1:1 and cut out mStretchOriginRect.
                    ' The box's StretchImage mode enlarges the crop, e.g. 80 by 60 pixels into 320
                    ' by 240.
                    newBMP = frame.GetBitmap _
                            (mFrame.Width, mFrame.Height, 1, 1, 0.0#, 0.0#, mScalingMethod, _
                            ColorTableStyle.Normal)

                    'New bitmap will crop "rowstretch" off end, but it will rescale the remaining area to fill ImageBox
                    Dim CroppedBitmap As Drawing.Bitmap

                    Dim pxFormat As Imaging.PixelFormat = newBMP.PixelFormat
                    ' Bitmap.Clone throws when the rectangle reaches outside the bitmap. The Catch
                    ' below logs it, and the previous image stays.
                    CroppedBitmap = newBMP.Clone(mStretchOriginRect, pxFormat)
                    newBMP.Dispose()

                    PictureBoxVideo.Image = CroppedBitmap

                End If
                If Not IsNothing(oldImage) Then oldImage.Dispose()

                ' The box receives the same timestamp.
                mLastUpdated = Now
                PictureBoxVideo.LastUpdated = mLastUpdated

                ' Markers are placed while the lock is still held, so they match the bitmap just
                ' assigned.
                SetMarkersPosition(frame)
                ' The flag is cleared before the rebuild, so a zoom change made during the rebuild
                ' is picked up on the next frame.
                If mbUpdateP2PDistancesZoomChanged = True Then
                    mbUpdateP2PDistancesZoomChanged = False
                    If Me.mP2PDistances.mbTwoDDistanceDlgOn = True _
                                Or Me.mP2PDistances.mbDistancePreviewLine = True Then
                        TreatP2PZoomChanged()
                    End If
                End If

                'NO NEED to have a flag and a second mapping 
                'mbUpdateP2PDistancesScalingChanged already set correctly  
                '(mScalingFactor changes have not the same synchronization 
                '   and a P2POpticalScalingFactorChanged cannot be done )
                If mbUpdateP2PDistancesScalingChanged = True _
                                AndAlso (frame.XMagnification = mScalingFactor.X _
                                And frame.YMagnification = mScalingFactor.Y) Then
                    ' Reached only once a frame carries the new magnification. Clearing the flag
                    ' first lets SetMarkersPosition fetch a fresh region instead of the cached one
                    ' it used while the change was pending. The distance endpoints are then
                    ' recomputed.
                    mbUpdateP2PDistancesScalingChanged = False
                    SetMarkersPosition(frame)
                    If Me.mP2PDistances.mbTwoDDistanceDlgOn = True Then
                        TreatP2POpticalScalingFactorChanged()
                    End If
                End If


                ' Centroid or peak alignment moves the default cursor every frame; manual
                ' alignment leaves it alone.
                If mCursorAlignedTo <> CursorAlignedEnum.Manual Then SetCursorAlignToPosition(frame)
            Catch ex As Exception
                If LogErrors And LogExceptions Then
                    LogExceptionToErrorLog(ex, Me, "Update 0")
                End If
            Finally
                PictureBoxVideo.ReleaseWriterLock()
                If LogErrors And LogReaderWriterLockWaits Then
                    LogReleaseWriterLockToErrorLog("PictureBoxVideo", Me, "Update")
                End If
            End Try

            'Following check is required in the case of mixing Oscar and GPM+ data
            If Me.PictureBoxVideo.PixelWidth <> mPixelWidth Or Me.PictureBoxVideo.PixelHeight <> mPixelHeight Then
                ' A changed pixel size moves the same millimetre point to a different pixel, so a
                ' manual cursor is re-placed from the supervisor's position.
                mPixelWidth = Me.PictureBoxVideo.PixelWidth
                mPixelHeight = Me.PictureBoxVideo.PixelHeight
                If mCursorAlignedTo = CursorAlignedEnum.Manual Then
                    'forces positions to the center
                    MoveDefaultCursorTo(mSupervisor.DefaultCursor.X, mSupervisor.DefaultCursor.Y)
                End If
            End If

            'Following check may not work, if we add a thread in video source
            If mStartupStep = 2 Then
                ' Startup steps: Load sets 2. The first Update restores zoom and scroll, then
                ' passes through 3 to 4 in the same call. TwoDTimer waits for 4 before applying a
                ' deferred stretch zoom.
                mStartupStep = 3
                Me.InitUnpackAfterUpdate()
            End If
            If mStartupStep = 3 Then
                mStartupStep = 4
            End If
        Catch invopex As InvalidOperationException
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(invopex, Me, "Update 1")
            End If
        Catch appex As ApplicationException
            If LogErrors And LogReaderWriterLockWaits Then
                LogGotReaderLockToErrorLog("PictureBoxVideo", False, Me, "Update")
            End If
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(appex, Me, "Update 2")
            End If
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "Update 3")
            End If
        End Try


    End Sub

    ''' <summary>
    ''' Switches to stretch mode. The box is a fixed 320 by 240 (256 by 192 for the IXON model),
    ''' with a 16-pixel colour bar and two 16-pixel scroll bars, and the window is locked to that
    ''' size. Zoom beyond the box comes from StretchFactor = Value/100 and a cropped frame region,
    ''' e.g. 400 gives a factor of 4.
    ''' </summary>
    Private Sub InitStretchZoomMode(ByVal Value As Double, ByVal PCenter As Aperture.DPoint)
        'Stretch zoom mode is ie Zoom>100 or Fullscreen display with pan option 
        Dim SizeVideoX As Integer = 320
        Dim SizeVideoY As Integer = 240


        'default value of axis to color scale (white box filled between lower y axis of

        Dim WidthOfColorScale As Integer = 16


        ' Interpolation is switched off because Update renders stretch crops at 1:1, leaving
        ' decimation as the only method in this mode.
        mPp.DecimationRadioButton.Checked = True
        mPp.InterpolationRadioButton.Enabled = False
        mScalingMethod = 0

        Me.PictureBoxVideo.SizeMode = PictureBoxSizeMode.StretchImage

        mStretchZoomModeOn = True
        PictureBoxVideo.StrechZoomMode = True

        PictureBoxVideo.StretchFactor = Value / 100

        If Me.mVideoSource.Model = CameraModel.IXON Then
            SizeVideoX = 256
            SizeVideoY = 192
        End If

        ' The form must not scroll; panning is done by the private scroll bars moving the crop.
        Me.AutoScroll = False

        Me.PictureBoxColorScale.Image = Nothing
        Me.PictureBoxColorScale.Width = WidthOfColorScale
        ' The bar is 16 pixels taller than the box, so it also spans the row of the horizontal
        ' scroll bar.
        Me.PictureBoxColorScale.Height = SizeVideoY + 16
        Me.PictureBoxColorScale.Image = Me.mVideoSource.GetColorBar(Me.PictureBoxColorScale.Width, Me.PictureBoxColorScale.Height)

        Dim TotalHeight As Integer
        Dim TotalWidth As Integer

        '/////////////////////////////////
        'begin acquire block
        '/////////////////////////////////
        Try
            If LogErrors And LogReaderWriterLockWaits Then
                LogWriterLockRequestToErrorLog("PictureBoxVideo", Me, "InitStretchZoomMode")
            End If
            ' Writer lock as in Zoom. If it cannot be taken within 1000 ms, the layout below is
            ' skipped and only logged.
            Me.PictureBoxVideo.AcquireWriterLock(1000)
            'within "try" region to insure writer lock is freed

            If LogErrors And LogReaderWriterLockWaits Then
                LogGotWriterLockToErrorLog("PictureBoxVideo", True, Me, "InitStretchZoomMode")
            End If

            Try
                PictureBoxVideo.Image = Nothing
                PictureBoxVideo.Width = SizeVideoX
                PictureBoxVideo.Height = SizeVideoY
                PictureBoxVideo.Left = WidthOfColorScale
                PictureBoxVideo.Top = 0

                HScrollBarPicture.Location = New Point(Me.PictureBoxColorScale.Width, SizeVideoY)
                HScrollBarPicture.Width = SizeVideoX
                HScrollBarPicture.Height = WidthOfColorScale
                HScrollBarPicture.Visible = True

                VScrollBarPicture.Location = New Point(Me.PictureBoxColorScale.Width + Me.PictureBoxVideo.Width, 0)
                VScrollBarPicture.Width = WidthOfColorScale
                VScrollBarPicture.Height = SizeVideoY
                VScrollBarPicture.Visible = True

                ' Each total gets one extra pixel, e.g. 16 + 320 + 16 + 1 = 353 wide and 240 + 16
                ' + 1 = 257 high.
                TotalWidth = Me.PictureBoxColorScale.Width + Me.PictureBoxVideo.Width + VScrollBarPicture.Width + 1
                TotalHeight = Me.PictureBoxVideo.Height + HScrollBarPicture.Height + 1

                Me.ClientSize = New Size(TotalWidth, TotalHeight)

                ' Equal minimum and maximum sizes stop the user resizing the locked view. The Zoom
                ' setter clears both when leaving stretch mode.
                Me.MaximumSize = Me.Size
                Me.MinimumSize = Me.Size

                Me.Focus()

                ' Scroll ranges and the crop origin are set while the lock is held, before Update
                ' can crop with stale values.
                Call InitStretchScrolling(PCenter)

            Catch ex As Exception
                If LogErrors And LogExceptions Then
                    LogExceptionToErrorLog(ex, Me, "InitStretchZoomMode 0")
                End If
            Finally
                PictureBoxVideo.ReleaseWriterLock()
                If LogErrors And LogReaderWriterLockWaits Then
                    LogReleaseWriterLockToErrorLog("PictureBoxVideo", Me, "InitStretchZoomMode")
                End If
            End Try
        Catch appex As ApplicationException
            If LogErrors And LogReaderWriterLockWaits Then
                LogGotReaderLockToErrorLog("PictureBoxVideo", False, Me, "InitStretchZoomMode")
            End If
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(appex, Me, "InitStretchZoomMode 1")
            End If
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitStretchZoomMode 2")
            End If
        End Try

        '////////////////////////////////
        'end acquire block
        '////////////////////////////////

        'following line fixes zoom when zoom value changes with camera changes in stretch zoom mode
        If mVideoSource.Width <> 0 Then
            ' ZoomValue here is the box width over the source width, e.g. 320 over 1280 gives 25,
            ' not the stretch percentage.
            PictureBoxVideo.ZoomValue = 100.0# * Me.PictureBoxVideo.Width / mVideoSource.Width
        End If

        'following line needed in order to refresh the distance drawn in the displayed picture (if not updated)
        mbUpdateP2PDistancesZoomChanged = True
        StartDelayedUpdate()

    End Sub

    ''' <summary>
    ''' Sizes the crop to the view divided by StretchFactor. It sets the scroll-bar ranges so they
    ''' cover every crop position, then scrolls so that PCenter (in millimetres) is centred. Any
    ''' failure, for instance with no frame yet, leaves the crop at the top-left corner.
    ''' </summary>
    Private Sub InitStretchScrolling(ByVal PCenter As Aperture.DPoint)
        Dim SizeVideoX As Integer = 320
        Dim SizeVideoY As Integer = 240
        Dim TestCenterClipped As Aperture.DPoint = New Aperture.DPoint

        Try
            If Me.mVideoSource.Model = CameraModel.IXON Then
                SizeVideoX = 256
                SizeVideoY = 192
            End If

            ' These sizes are fractional; assigning them to the integer LargeChange properties
            ' below rounds them.
            mStretchOriginRect.Width = SizeVideoX / Me.PictureBoxVideo.StretchFactor
            mStretchOriginRect.Height = SizeVideoY / Me.PictureBoxVideo.StretchFactor

            HScrollBarPicture.Minimum = 0
            HScrollBarPicture.LargeChange = mStretchOriginRect.Width
            HScrollBarPicture.SmallChange = 1
            ' A scroll bar's largest reachable Value is Maximum − LargeChange + 1, so this makes
            ' it frame width minus crop width. For a 640-wide frame and an 80-wide crop, Maximum
            ' is 639 and Value stops at 560.
            HScrollBarPicture.Maximum = mFrame.Width - mStretchOriginRect.Width + HScrollBarPicture.LargeChange - 1

            VScrollBarPicture.Minimum = 0
            VScrollBarPicture.LargeChange = mStretchOriginRect.Height
            VScrollBarPicture.SmallChange = 1
            VScrollBarPicture.Maximum = mFrame.Height - mStretchOriginRect.Height + VScrollBarPicture.LargeChange - 1


            'following lines to center the picture at a given PCenter position
            TestCenterClipped.X = ((PCenter.X - PictureBoxVideo.XOffCenter) _
                            / mFrame.PixelWidth) + (mFrame.Width - 1) / 2.0#

            ' Millimetres to frame pixels, with the row direction flipped because millimetre Y
            ' increases upward. A centre exactly on the offsets lands mid-frame, e.g. (480 − 1)/2
            ' = 239.5.
            TestCenterClipped.Y = ((PictureBoxVideo.YOffCenter - PCenter.Y) _
                            / mFrame.PixelHeight) + (mFrame.Height - 1) / 2.0#
            Dim NewPosition As Double

            ' The left edge of the crop is the centre minus half its width, clamped to the frame.
            ' A centre of 319.5 with width 80 gives 279.5, which CInt rounds to 280.
            NewPosition = TestCenterClipped.X - (mStretchOriginRect.Width / 2)
            If NewPosition < HScrollBarPicture.Minimum Then NewPosition = HScrollBarPicture.Minimum
            If NewPosition > mFrame.Width - mStretchOriginRect.Width Then _
                                        NewPosition = mFrame.Width - mStretchOriginRect.Width

            HScrollBarPicture.Value = CInt(NewPosition)

            NewPosition = TestCenterClipped.Y - (mStretchOriginRect.Height / 2)
            If NewPosition < VScrollBarPicture.Minimum Then NewPosition = VScrollBarPicture.Minimum
            If NewPosition > mFrame.Height - mStretchOriginRect.Height Then _
                                        NewPosition = mFrame.Height - mStretchOriginRect.Height

            VScrollBarPicture.Value = CInt(NewPosition)

            ' The origin is read back from the scroll bars, so it equals integer values they can
            ' hold.
            mStretchOriginRect.X = HScrollBarPicture.Value
            mStretchOriginRect.Y = VScrollBarPicture.Value

            PictureBoxVideo.StretchRectOrigin = New Aperture.DPoint( _
            mStretchOriginRect.X, mStretchOriginRect.Y)
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitStretchScrolling")
            End If

            ' Fallback: show the top-left corner rather than keep an inconsistent origin.
            HScrollBarPicture.Value = 0
            VScrollBarPicture.Value = 0
            mStretchOriginRect.X = 0
            mStretchOriginRect.Y = 0
            PictureBoxVideo.StretchRectOrigin = New Aperture.DPoint( _
            mStretchOriginRect.X, mStretchOriginRect.Y)
        End Try

    End Sub

    ''' <summary>
    ''' Acts only in stretch mode. Records the current pixel width and starts TwoDTimer, whose tick
    ''' reapplies the zoom once mFrame reports that width.
    ''' </summary>
    Public Overrides Sub ReInitializeZoom()
        'Needed to reset zoom to full field of view and acknowledge (notice) changes in graphic size 
        'when binning only with certain shutter or binning parameters (ie factor of 2)
        If mStretchZoomModeOn = True Then
            mStoreWitdh = mFrame.PixelWidth
            mbReinitZoom = True
            TwoDTimer.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Applies the zoom deferred by InitUnpackAfterUpdate. It runs from the timer tick once a frame
    ''' exists, so InitStretchScrolling can size its ranges.
    ''' </summary>
    Private Sub InitStretchFromOOI()
        Try
            Me.Zoom = mdInitZoomValue
            FillZoomComboBox()
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitStretchFromOOI")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Panning in stretch mode. The crop origin follows both scroll bars. A manual cursor is moved
    ''' so it stays on the same millimetre point, converting millimetres to frame pixels and then to
    ''' stretched box pixels. Distance lines are then rebuilt for the new crop.
    ''' </summary>
    Private Sub HandleScroll(ByVal sender As Object, ByVal se As ScrollEventArgs) Handles HScrollBarPicture.Scroll, VScrollBarPicture.Scroll
        'Redrawing for scrolling 
        Dim previousX As Double
        Dim PreviousY As Double
        Dim CNewPos As New Aperture.DPoint

        mStretchOriginRect.X = HScrollBarPicture.Value
        mStretchOriginRect.Y = VScrollBarPicture.Value
        PictureBoxVideo.StretchRectOrigin = New Aperture.DPoint(mStretchOriginRect.X, mStretchOriginRect.Y)
        If mCursorAlignedTo = CursorAlignedEnum.Manual Then
            'Next lines needed to maintain the cursor in the picture coordinate when scrolling or overlength picture
            'Used to obtain pixel coordinates to obtain the cursor original coordinates

            previousX = mSupervisor.DefaultCursor.X
            PreviousY = mSupervisor.DefaultCursor.Y

            'map to pixel positions
            CNewPos = ConvertMMToPixel(previousX, PreviousY)
            ConvertPixelPosToStretched(CNewPos, CNewPos)

            PictureBoxVideo.XDefaultCursor = CNewPos.X
            PictureBoxVideo.YDefaultCursor = CNewPos.Y

        End If

        'in order to maintain the picture coherent with the unit map 
        'even in the case of overlength stretched picture
        'when scrolling and notwithstanding zoom reduction on update
        RefillP2PDrawingDistances()

        'next line is done to generate an update and check automode distances
        'specially in the case, freeze is held 
        StartDelayedUpdate()


        'next line :necessary to catch mouse wheel events in CodeWrkshp
        Me.Focus()

    End Sub

    ''' <summary>
    ''' Millimetres to pixels: the offset from the display centre divided by pixel size, plus the
    ''' index of the middle pixel. With XOffCenter 0, PixelWidth 0.01 and a 320-wide box, 0.5 mm
    ''' gives 50 + 159.5 = 209.5. Normal mode centres on the box. Stretch mode centres on the frame,
    ''' giving frame pixels that still need ConvertPixelPosToStretched. On an exception it returns
    ''' (0, 0).
    ''' </summary>
    Private Function ConvertMMToPixel(ByVal dXValue As Double, ByVal dYValue As Double) As Aperture.DPoint
        'Convert the position in mm to pixel position in the window 
        Dim ResultX As Double
        Dim ResultY As Double
        Dim ConvertPos As New Aperture.DPoint

        ResultX = 0
        ResultY = 0

        Try
            If mStretchZoomModeOn = False Then

                ResultX = ((dXValue - PictureBoxVideo.XOffCenter) / PictureBoxVideo.PixelWidth) _
                                        + (Me.PictureBoxVideo.Width - 1) / 2.0#
                ResultY = ((PictureBoxVideo.YOffCenter - dYValue) / PictureBoxVideo.PixelHeight) _
                                        + (Me.PictureBoxVideo.Height - 1) / 2.0#
            Else
                'Brings the indicated position coordinate back to the origin coordinate
                ResultX = ((dXValue - PictureBoxVideo.XOffCenter) / PictureBoxVideo.PixelWidth) _
                                        + (mFrame.Width - 1) / 2.0#
                ResultY = ((PictureBoxVideo.YOffCenter - dYValue) / PictureBoxVideo.PixelHeight) _
                                        + (mFrame.Height - 1) / 2.0#


            End If
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "ConvertMMToPixel")
            End If
        End Try

        ConvertPos.X = ResultX
        ConvertPos.Y = ResultY

        Return ConvertPos

    End Function

    ''' <summary>
    ''' Same formula as the normal-mode branch of ConvertMMToPixel, but applied whatever the mode.
    ''' It has no exception handling, so errors reach the caller.
    ''' </summary>
    Private Function ConvertMMToAbsolutePixel(ByVal dXValue As Double, ByVal dYValue As Double) As Aperture.DPoint
        'Convert the position in mm to pixel position for the whole picture (even if not displayed in the window)
        Dim ResultX As Double
        Dim ResultY As Double
        Dim ConvertPos As New Aperture.DPoint


        ResultX = ((dXValue - PictureBoxVideo.XOffCenter) / PictureBoxVideo.PixelWidth) _
                                + (Me.PictureBoxVideo.Width - 1) / 2.0#
        ResultY = ((PictureBoxVideo.YOffCenter - dYValue) / PictureBoxVideo.PixelHeight) _
                                + (Me.PictureBoxVideo.Height - 1) / 2.0#

        ConvertPos.X = ResultX
        ConvertPos.Y = ResultY

        Return ConvertPos

    End Function

    ''' <summary>
    ''' Inverse of the normal-mode conversion: 209.5 on a 320-wide box with PixelWidth 0.01 gives
    ''' 0.01 × (209.5 − 159.5) = 0.5 mm. Pixel rows grow downward, so Y is subtracted from the
    ''' centre.
    ''' </summary>
    Private Function ConvertPixelToMM(ByVal dXpix As Double, ByVal dYpix As Double) As Aperture.DPoint
        Dim ConvertPix As New Aperture.DPoint

        ConvertPix.X = PictureBoxVideo.XOffCenter + PictureBoxVideo.PixelWidth _
                                    * (dXpix - (Me.PictureBoxVideo.Width - 1) / 2.0#)
        ConvertPix.Y = PictureBoxVideo.YOffCenter + PictureBoxVideo.PixelHeight _
                                    * ((Me.PictureBoxVideo.Height - 1) / 2.0# - dYpix)

        Return ConvertPix

    End Function

    ''' <summary>
    ''' Frame-centred inverse used in stretch mode. If mFrame is missing, the Catch logs it and the
    ''' point keeps the coordinates New DPoint gave it.
    ''' </summary>
    Private Function ConvertPixelToMMStretchedVersion(ByVal dXpix As Double, ByVal dYpix As Double) As Aperture.DPoint
        Dim ConvertPix As New Aperture.DPoint

        Try
            ConvertPix.X = PictureBoxVideo.XOffCenter + PictureBoxVideo.PixelWidth _
                                        * (dXpix - (mFrame.Width - 1) / 2.0#)
            ConvertPix.Y = PictureBoxVideo.YOffCenter + PictureBoxVideo.PixelHeight _
                                       * ((mFrame.Height - 1) / 2.0# - dYpix)
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "ConvertPixelToMMStretchedVersion")
            End If
        End Try

        Return ConvertPix

    End Function

    ''' <summary>
    ''' Stretched box pixels to millimetres in two steps: back to frame pixels, then the
    ''' frame-centred inverse.
    ''' </summary>
    Private Function ConvertStretchedPixelToMM(ByVal P1 As Aperture.DPoint) As Aperture.DPoint

        Dim dXpix As Double
        Dim dYpix As Double
        Dim ConvertMMstrCoord As New Aperture.DPoint

        ConvertStretchedPosToPixel(P1, P1)
        dXpix = P1.X
        dYpix = P1.Y

        ConvertMMstrCoord = ConvertPixelToMMStretchedVersion(dXpix, dYpix)

        Return ConvertMMstrCoord

    End Function

    ''' <summary>
    ''' Frame pixel to stretched box pixel, landing in the middle of the enlarged pixel. With origin
    ''' 280 and factor 4, frame column 300 gives 20 × 4 + 2 = 82.
    ''' </summary>
    Private Sub ConvertPixelPosToStretched(ByVal P1 As Aperture.DPoint, ByRef P2 As Aperture.DPoint)
        'Brings the indicated position coordinate back to the stretched image obtained after stretching and shifting the origin
        P2.X = (P1.X - mStretchOriginRect.X) * PictureBoxVideo.StretchFactor _
                         + PictureBoxVideo.StretchFactor / 2
        P2.Y = (P1.Y - mStretchOriginRect.Y) * PictureBoxVideo.StretchFactor _
                         + PictureBoxVideo.StretchFactor / 2

    End Sub

    ''' <summary>
    ''' Inverse mapping: 82 gives (82 − 2)/4 + 280 = 300.
    ''' </summary>
    Private Sub ConvertStretchedPosToPixel(ByVal P1 As Aperture.DPoint, ByRef P2 As Aperture.DPoint)
        'ConvertStretchedPosToPixel takes in input the stretched picture coordinates and returns
        'the frame pixel positions in P2.x and P2.y
        P2.X = ((P1.X - PictureBoxVideo.StretchFactor / 2) / PictureBoxVideo.StretchFactor) + mStretchOriginRect.X
        P2.Y = ((P1.Y - PictureBoxVideo.StretchFactor / 2) / PictureBoxVideo.StretchFactor) + mStretchOriginRect.Y

    End Sub


    ''' <summary>
    ''' Finds the millimetre position at the middle of what is currently visible, so a zoom change
    ''' can keep it centred. Without scrolling, the box centre is used. With a form scroll bar, it
    ''' is the client centre plus the scroll distance, less the colour-bar width. In stretch mode
    ''' the box centre is mapped back through the crop.
    ''' </summary>
    Private Sub GetViewedCenterPosMM(ByRef PCenter As Aperture.DPoint)
        'To zoom on the center of the picture (and not the pixel 0 top left corner of the picture (or the ROI))
        Dim ConvertPos As New Aperture.DPoint


        If mStretchZoomModeOn = False Then

            ConvertPos.X = Me.PictureBoxVideo.Width / 2
            ConvertPos.Y = Me.PictureBoxVideo.Height / 2

            Dim DeltaX As Double
            Dim DeltaY As Double

            ' HScroll is True while the form shows a horizontal scroll bar. E.g. a 400-wide client
            ' scrolled by 200 with a 24-pixel bar gives 200 + 200 − 24 = 376.
            If Me.HScroll = True Then
                DeltaX = -Me.AutoScrollPosition.X
                'Next line is modified since 
                'Me.PictureBoxVideo.Left <> 0 because the color scale display since Zoom usage else Me.PictureBoxVideo.Left =0
                ConvertPos.X = Me.ClientSize.Width / 2.0# + DeltaX - Me.PictureBoxColorScale.Width
            End If

            If Me.VScroll = True Then
                DeltaY = -Me.AutoScrollPosition.Y
                ConvertPos.Y = Me.ClientSize.Height / 2.0# + DeltaY

            End If

            PCenter = ConvertPixelToMM(ConvertPos.X, ConvertPos.Y)
        Else
            ConvertPos.X = Me.PictureBoxVideo.Width / 2
            ConvertPos.Y = Me.PictureBoxVideo.Height / 2
            PCenter = ConvertStretchedPixelToMM(ConvertPos)
        End If

    End Sub

    ''' <summary>
    ''' Computes marker positions for frame, hands them to the box, and invalidates it if any marker
    ''' is on. Millimetre positions go through ConvertMMToPixel, and sizes are divided by pixel
    ''' size. A NaN centroid falls back to the region centre, a NaN angle to 0, and a NaN width to a
    ''' zero-sized ellipse.
    ''' </summary>
    Private Sub SetMarkersPosition(ByVal frame As Video.VideoFrame)
        Dim ChangeMode As Boolean = False

        ' The first call seeds the cache, so a display frozen before any live frame still has a
        ' region to measure.
        If mROIStoreRegion Is Nothing Then
            mROIStoreRegion = mSupervisor.RegionOfInterest.GetAperture(frame)
        End If

        Dim XPosMM As Double, YPosMM As Double
        Dim theRegion As Aperture.ApertureBase

        ' While frozen, or while a scaling change is pending, the cached region is reused;
        ' otherwise a fresh region replaces it.
        If Me.Freeze = True Or mbUpdateP2PDistancesScalingChanged = True Then
            theRegion = mROIStoreRegion
        Else
            theRegion = mSupervisor.RegionOfInterest.GetAperture(frame)
            mROIStoreRegion = theRegion
        End If

        If mMarkerToDisplay.bCentroidMarker Then
            XPosMM = theRegion.GetCentroidLocation(Axis.x, 0.007)
            YPosMM = theRegion.GetCentroidLocation(Axis.y, 0.007)
            If Double.IsNaN(XPosMM) Or Double.IsNaN(YPosMM) Then
                XPosMM = theRegion.Center.X
                YPosMM = theRegion.Center.Y
            End If
            Dim PositionCenteroid As New Aperture.DPoint
            PositionCenteroid = ConvertMMToPixel(XPosMM, YPosMM)
            PictureBoxVideo.CentroidPosition = PositionCenteroid

            ChangeMode = True
        End If
        If mMarkerToDisplay.bPeakMarker Then
            XPosMM = theRegion.GetPeakLocation(Axis.x)
            YPosMM = theRegion.GetPeakLocation(Axis.y)
            Dim DCPP As New Aperture.DPoint
            DCPP = ConvertMMToPixel(XPosMM, YPosMM)
            PictureBoxVideo.PeakPosition = DCPP
            ChangeMode = True
        End If
        If mMarkerToDisplay.bRegionOfInterest Then
            XPosMM = theRegion.Center.X
            YPosMM = theRegion.Center.Y
            Dim CenterROI As New Aperture.DPoint
            CenterROI = ConvertMMToPixel(XPosMM, YPosMM)
            PictureBoxVideo.RegionOfInterestPosition = CenterROI
            If mStretchZoomModeOn = False Then
                ' ROI border size in box pixels: width over PixelWidth, e.g. 1 mm at 0.01 mm per
                ' pixel gives 100. Stretch mode divides by the frame's pixel size instead, giving
                ' frame pixels.
                PictureBoxVideo.RegionOfInterestBorderWidth = CInt(theRegion.Width / PictureBoxVideo.PixelWidth)
                PictureBoxVideo.RegionOfInterestBorderHeight = CInt(theRegion.Height / PictureBoxVideo.PixelHeight)
            Else
                PictureBoxVideo.RegionOfInterestBorderWidth = CInt(theRegion.Width / mFrame.PixelWidth)
                PictureBoxVideo.RegionOfInterestBorderHeight = CInt(theRegion.Height / mFrame.PixelHeight)
            End If
            ChangeMode = True
        End If

        If mMarkerToDisplay.bMajorMinorMarker Then
            ' Major/minor markers share CentroidPosition with the centroid marker, so enabling
            ' both sets the same point twice.
            If Double.IsNaN(theRegion.GetAzimuthAngle(0.007)) Then
                PictureBoxVideo.MajorMinorMarkerAngle = 0
            Else
                PictureBoxVideo.MajorMinorMarkerAngle = theRegion.GetAzimuthAngle(0.007)
            End If

            XPosMM = theRegion.GetCentroidLocation(Axis.x, 0.007)
            YPosMM = theRegion.GetCentroidLocation(Axis.y, 0.007)
            If Double.IsNaN(XPosMM) Or Double.IsNaN(YPosMM) Then
                XPosMM = theRegion.Center.X
                YPosMM = theRegion.Center.Y
            End If
            Dim PositionCenteroid As New Aperture.DPoint
            PositionCenteroid = ConvertMMToPixel(XPosMM, YPosMM)
            PictureBoxVideo.CentroidPosition = PositionCenteroid

            ChangeMode = True
        End If

        If mMarkerToDisplay.bEllipseMarker Then
            ' A rotated ellipse from the minor and major beam widths is used when major/minor
            ' markers are on, or when master alignment is One under master control. Otherwise the
            ' ellipse is axis-aligned, from the x and y four-sigma widths, with angle 0.
            If mMarkerToDisplay.bMajorMinorMarker _
            Or (gl_MasterAlignment = AxisAligned.MajorMinor And gl_bMasterControl = True) Then
                'Compute Ellipse marker to display with respect to gl_MasterAlignment setting (single axis alignement or free beam or PhotonicDifference)
                'First treat PhotonicDifference
                If Double.IsNaN(theRegion.GetAzimuthAngle(0.007)) Then
                    PictureBoxVideo.MajorMinorMarkerAngle = 0
                Else
                    PictureBoxVideo.MajorMinorMarkerAngle = theRegion.GetAzimuthAngle(0.007)
                End If

                If Not (Double.IsNaN(theRegion.GetBeamWidth(Axis.EllipseMinor, 0.007)) _
                Or Double.IsNaN(theRegion.GetBeamWidth(Axis.EllipseMajor, 0.007))) Then
                    'Next line: pixelisation correct only if zoom<=100%
                    If mStretchZoomModeOn = False Then
                        ' Width in frame pixels scaled to the box: 0.5 mm at 0.01 mm per pixel is
                        ' 50, and times 640/320 gives 100. Stretch mode stops at frame pixels.
                        PictureBoxVideo.EllipseWidth = CInt(theRegion.GetBeamWidth(Axis.EllipseMinor, 0.007) _
                        / mFrame.PixelWidth * PictureBoxVideo.Width / mVideoSource.Width)
                        PictureBoxVideo.EllipseHeight = CInt(theRegion.GetBeamWidth(Axis.EllipseMajor, 0.007) _
                        / mFrame.PixelHeight * PictureBoxVideo.Height / mVideoSource.Height)
                    Else
                        PictureBoxVideo.EllipseWidth = CInt(theRegion.GetBeamWidth(Axis.EllipseMinor, 0.007) _
                        / mFrame.PixelWidth)
                        PictureBoxVideo.EllipseHeight = CInt(theRegion.GetBeamWidth(Axis.EllipseMajor, 0.007) _
                        / mFrame.PixelHeight)
                    End If
                Else
                    PictureBoxVideo.EllipseWidth = 0
                    PictureBoxVideo.EllipseHeight = 0
                End If
            Else
                PictureBoxVideo.MajorMinorMarkerAngle = 0
                If Not (Double.IsNaN(theRegion.GetFourSigma(Axis.x, 0.007)) _
                Or Double.IsNaN(theRegion.GetFourSigma(Axis.y, 0.007))) Then
                    'Next line: pixelisation correct only if zoom<=100%
                    If mStretchZoomModeOn = False Then
                        PictureBoxVideo.EllipseWidth = CInt(theRegion.GetFourSigma(Axis.x, 0.007) _
                        / mFrame.PixelWidth * PictureBoxVideo.Width / mVideoSource.Width)
                        PictureBoxVideo.EllipseHeight = CInt(theRegion.GetFourSigma(Axis.y, 0.007) _
                        / mFrame.PixelHeight * PictureBoxVideo.Height / mVideoSource.Height)
                    Else
                        PictureBoxVideo.EllipseWidth = CInt(theRegion.GetFourSigma(Axis.x, 0.007) _
                        / mFrame.PixelWidth)
                        PictureBoxVideo.EllipseHeight = CInt(theRegion.GetFourSigma(Axis.y, 0.007) _
                        / mFrame.PixelHeight)
                    End If
                Else
                    PictureBoxVideo.EllipseWidth = 0
                    PictureBoxVideo.EllipseHeight = 0
                End If
            End If

            XPosMM = theRegion.GetCentroidLocation(Axis.x, 0.007)
            YPosMM = theRegion.GetCentroidLocation(Axis.y, 0.007)
            If Double.IsNaN(XPosMM) Or Double.IsNaN(YPosMM) Then
                XPosMM = theRegion.Center.X
                YPosMM = theRegion.Center.Y
            End If
            Dim PositionCenteroid As New Aperture.DPoint
            PositionCenteroid = ConvertMMToPixel(XPosMM, YPosMM)
            PictureBoxVideo.CentroidPosition = PositionCenteroid
            ChangeMode = True
        End If
        ' Repaint only when something was positioned.
        If ChangeMode Then PictureBoxVideo.Invalidate()
    End Sub

    ''' <summary>
    ''' Centroid or peak alignment uses a fresh region on every call, not the freeze cache, and
    ''' converts to stretched pixels in stretch mode. Manual alignment leaves the cursor untouched.
    ''' </summary>
    Friend Sub SetCursorAlignToPosition(ByVal frame As Video.VideoFrame)
        'This subroutine is for passing the coordinates of the 
        'desired marker to the property definition "DefaultCursor"
        Dim x As Double, y As Double
        Dim cCursPos As New Aperture.DPoint

        Dim theRegion As Aperture.ApertureBase = mSupervisor.RegionOfInterest.GetAperture(frame)

        If mCursorAlignedTo = CursorAlignedEnum.Centroid Then
            x = theRegion.GetCentroidLocation(Axis.x, 0.007)
            y = theRegion.GetCentroidLocation(Axis.y, 0.007)
            If Double.IsNaN(x) Or Double.IsNaN(y) Then
                x = theRegion.Center.X
                y = theRegion.Center.Y
            End If
            cCursPos = ConvertMMToPixel(x, y)
            If mStretchZoomModeOn Then
                ConvertPixelPosToStretched(cCursPos, cCursPos)
            End If
            PictureBoxVideo.XDefaultCursor = cCursPos.X
            PictureBoxVideo.YDefaultCursor = cCursPos.Y
        ElseIf mCursorAlignedTo = CursorAlignedEnum.Peak Then
            x = theRegion.GetPeakLocation(Axis.x)
            y = theRegion.GetPeakLocation(Axis.y)
            cCursPos = ConvertMMToPixel(x, y)
            If mStretchZoomModeOn Then
                ConvertPixelPosToStretched(cCursPos, cCursPos)
            End If
            PictureBoxVideo.XDefaultCursor = cCursPos.X
            PictureBoxVideo.YDefaultCursor = cCursPos.Y
        End If

    End Sub

    ''' <summary>
    ''' Draws the colour bar and starts the update thread running Cycle when mIndependentThread is
    ''' set. It also runs ActivateMe on its own thread. Both are background threads, so they do not
    ''' keep the process alive. The default cursor is then placed from the supervisor's position.
    ''' </summary>
    Protected Overrides Sub Startup()
        'Startup
        PictureBoxColorScale.Image = mVideoSource.GetColorBar(PictureBoxColorScale.Width, PictureBoxColorScale.Height)
        If mIndependentThread = True Then
            mContinueThread = True
            mStart = New Threading.ThreadStart(AddressOf Cycle)
            mThread = New Threading.Thread(mStart)
            mThread.Name = "calvatraTwoDPictureUpdate"
            mThread.IsBackground = True
            mThread.Priority = Threading.ThreadPriority.Normal
            If LogErrors And LogThreadInfo Then
                LogEventToErrorLog("Next line starts thread ""calvatraTwoDPictureUpdate""", Me)
            End If
            mThread.Start()
            If LogErrors And LogThreadInfo Then
                LogEventToErrorLog("Previous line started thread ""calvatraTwoDPictureUpdate""", Me)
            End If
        End If
        mActivateMe = New Threading.Thread(New Threading.ThreadStart(AddressOf ActivateMe))
        mActivateMe.Name = "calvatraTwoDPictureActivate"
        mActivateMe.IsBackground = True
        If LogErrors And LogThreadInfo Then
            LogEventToErrorLog("Next line starts thread ""calvatraTwoDPictureActivate""", Me)
        End If
        mActivateMe.Start()
        If LogErrors And LogThreadInfo Then
            LogEventToErrorLog("Previous line started thread ""calvatraTwoDPictureActivate""", Me)
        End If
        MoveDefaultCursorTo(mSupervisor.DefaultCursor.X, mSupervisor.DefaultCursor.Y)
        StartDelayedUpdate()
    End Sub

    ''' <summary>
    ''' Starts on the thread started in Startup, where the base hands it on to the window's own
    ''' thread. After the base activation it re-places the default cursor and syncs the cursors
    ''' check box.
    ''' </summary>
    Protected Overrides Sub ActivateMe()
        'Activate Me
        If LogErrors And LogThreadInfo Then
            LogEventToErrorLog("ThreadIsStarting", Me, "ActivateMe")
        End If
        MyBase.ActivateMe()
        If InvokeRequired Then Return

        MoveDefaultCursorTo(mSupervisor.DefaultCursor.X, mSupervisor.DefaultCursor.Y)
        mPp.CursorsCheckBox.Checked = Me.ShowDefaultCursors

        If LogErrors And LogThreadInfo Then
            LogEventToErrorLog("ThreadIsExiting", Me, "ActivateMe")
        End If
    End Sub

    ''' <summary>
    ''' Save dialog with eight filters: five image formats and three CSV pixel exports. FilterIndex
    ''' is one-based and defaults to 2 (PNG). A missing extension is appended, and filters 6 to 8
    ''' map to areas 0 to 2 for SavePixelDataToTextFile. IO errors are shown to the user; other
    ''' errors are only logged.
    ''' </summary>
    Protected Overrides Sub FileSave(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim savFileDialog As New SaveFileDialog()
            savFileDialog.InitialDirectory = GetResultsPath(Me)

            savFileDialog.Filter = "Image Only Windows Bitmap (*.bmp)|*.bmp|" & _
                        "Image Only Portable Network Graphics (*.png)|*.png|" & _
                        "Image Only Graphics Interchange Format (*.gif)|*.gif|" & _
                        "Image Only JPEG File Format (*.jpg)|*.jpg|" & _
                        "Image Only Tag Image File Format (*.tif)|*.tif|" & _
                        "Pixel Data Text File, Viewed Area (*.csv)|*.csv|" & _
                        "Pixel Data Text File, Full Frame (*.csv)|*.csv|" & _
                        "Pixel Data Text File, Region of Interest (*.csv)|*.csv"

            savFileDialog.FilterIndex = 2
            If savFileDialog.ShowDialog() = DialogResult.OK Then
                Dim dirPath As String
                Dim filename As String
                ' The chosen folder becomes the default next time.
                If GetPathAndFileName(savFileDialog.FileName, dirPath, filename) Then
                    SetResultsPathSettingsToReg(dirPath)
                End If

                Select Case savFileDialog.FilterIndex
                    Case 1
                        If Not savFileDialog.FileName.ToLower.EndsWith(".bmp") Then
                            savFileDialog.FileName &= ".bmp"
                        End If
                        Call Me.SaveImageToFile(savFileDialog.FileName, "bmp")
                    Case 2
                        If Not savFileDialog.FileName.ToLower.EndsWith(".png") Then
                            savFileDialog.FileName &= ".png"
                        End If
                        Call Me.SaveImageToFile(savFileDialog.FileName, "png")
                    Case 3
                        If Not savFileDialog.FileName.ToLower.EndsWith(".gif") Then
                            savFileDialog.FileName &= ".gif"
                        End If
                        Call Me.SaveImageToFile(savFileDialog.FileName, "gif")
                    Case 4
                        ' Names already ending in .jpeg, or .tiff further down, keep their
                        ' extension.
                        If Not savFileDialog.FileName.ToLower.EndsWith(".jpg") And _
                           Not savFileDialog.FileName.ToLower.EndsWith(".jpeg") Then
                            savFileDialog.FileName &= ".jpg"
                        End If
                        Call Me.SaveImageToFile(savFileDialog.FileName, "jpeg")
                    Case 5
                        If Not savFileDialog.FileName.ToLower.EndsWith(".tif") And _
                         Not savFileDialog.FileName.ToLower.EndsWith(".tiff") Then
                            savFileDialog.FileName &= ".tif"
                        End If
                        Call Me.SaveImageToFile(savFileDialog.FileName, "tiff")
                    Case 6, 7, 8
                        If Not savFileDialog.FileName.ToLower.EndsWith(".csv") Then
                            savFileDialog.FileName &= ".csv"
                        End If
                        Call Me.SavePixelDataToTextFile(savFileDialog.FileName, savFileDialog.FilterIndex - 6)
                End Select
            End If
            savFileDialog.Dispose()
        Catch ex As IO.IOException
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "FileSave 0")
            End If
            MessageBox.Show(Me.MdiParent, ex.Message, "File Error", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "FileSave 1")
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Writes frame pixel values as text, with header rows for pixel size, the power-density
    ''' multiplier and the dark level. area 0 exports what the window shows, sampled at the
    ''' display's step; 1 the whole frame; 2 the region of interest. Both the box and the frame
    ''' reader locks are held, each waited on for up to 500 ms.
    ''' </summary>
    Private Sub SavePixelDataToTextFile(ByVal filename As String, ByVal area As Integer)
        'Save file using current zoom factor   

        Dim FullFrame As Boolean = area <> 0
        Dim ROI As Boolean = area = 2

        '/////////////////////////////////
        'begin acquire block
        '/////////////////////////////////
        Try
            If LogErrors And LogReaderWriterLockWaits Then
                LogReaderLockRequestToErrorLog("PictureBoxVideo", Me, "SavePixelDataToTextFile")
            End If
            PictureBoxVideo.AcquireReaderLock(500)
            'within "try" region to insure reader lock is freed

            If LogErrors And LogReaderWriterLockWaits Then
                LogGotReaderLockToErrorLog("PictureBoxVideo", True, Me, "SavePixelDataToTextFile")
            End If

            Try
                Dim frame As Video.VideoFrame
                ' Frame source order: this display's frame, then the supervisor's displayed frame,
                ' then the source's last read frame.
                If Not IsNothing(mFrame) Then
                    frame = mFrame 'always use mFrame if mFrame <> nothing
                ElseIf Not IsNothing(mSupervisor.CurrentDisplayFrame) Then
                    frame = mSupervisor.CurrentDisplayFrame
                Else 'for backwards compatibility
                    frame = mVideoSource.CurrentReadFrame
                End If

                '/////////////////////////////////
                'begin acquire block
                '/////////////////////////////////
                If LogErrors And LogReaderWriterLockWaits Then
                    LogReaderLockRequestToErrorLog("ThisFrame.Lock", Me, "SavePixelDataToTextFile")
                End If
                If Not (frame Is Nothing) Then frame.Lock.AcquireReaderLock(500)
                If LogErrors And LogReaderWriterLockWaits Then
                    LogGotReaderLockToErrorLog("ThisFrame.Lock", True, Me, "SavePixelDataToTextFile")
                End If

                Dim ls As System.Globalization.CultureInfo
                ' The separator follows the chosen culture, a comma for en-US. Numbers below are
                ' formatted with the same culture, so decimal marks and separators agree.
                If gl_bCsvLocalCulture Then
                    ls = Globalization.CultureInfo.CurrentCulture
                Else
                    ls = New System.Globalization.CultureInfo("en-US")
                End If

                Dim LS1 As String = ls.TextInfo.ListSeparator
                Dim file As System.IO.StreamWriter

                Try
                    Dim areaUp As Integer
                    Dim boxInc As Integer
                    Dim colStart As Integer, rowStart As Integer
                    Dim colEnd As Integer, rowEnd As Integer
                    Dim row As Integer, col As Integer
                    Dim rowLo As Integer, colLo As Integer
                    Dim sum As Integer

                    ' Full frame and ROI exports take every pixel at step 1.
                    If FullFrame Then
                        boxInc = 1
                        areaUp = 1
                        If ROI Then
                            Dim CroppingRegion As Aperture.ApertureBase
                            Dim fLo As Double, fHi As Double, fTop As Double, fBottom As Double
                            CroppingRegion = mSupervisor.RegionOfInterest.GetAperture(frame)

                            ' Region edges in frame pixels, counted from the frame's first pixel.
                            ' A 640-wide frame at 0.01 mm with zero offset and left at −0.5 mm
                            ' gives (−0.5 + 3.195)/0.01 = 269.5, and a 1 mm width ends at 369.5.
                            ' Rows are measured down from the top edge.
                            fLo = (CroppingRegion.Left - frame.XOffCenter _
                                + frame.PixelWidth * (frame.Width - 1) / 2) _
                                / frame.PixelWidth
                            fHi = fLo + CroppingRegion.Width / frame.PixelWidth
                            fTop = (-CroppingRegion.Top + frame.YOffCenter _
                                + frame.PixelHeight * (frame.Height - 1) / 2.0#) _
                                / frame.PixelHeight
                            fBottom = fTop + CroppingRegion.Height / frame.PixelHeight

                            ' Rounded and clipped to the frame, so a region partly outside it
                            ' still exports only real pixels.
                            colStart = Math.Max(CInt(fLo), 0)
                            rowStart = Math.Max(CInt(fTop), 0)
                            colEnd = Math.Min(CInt(fHi), frame.Width - 1)
                            rowEnd = Math.Min(CInt(fBottom), frame.Height - 1)
                        Else
                            colStart = 0
                            rowStart = 0
                            colEnd = frame.Width - 1
                            rowEnd = frame.Height - 1
                        End If
                    Else
                        'pixel magnification for resample (normal zoom factor)
                        Dim BoxHorizontal As Integer = CInt(Me.PictureBoxVideo.Width / frame.Width)
                        ' BoxHorizontal and BoxVertical are the enlargement (box pixels per frame
                        ' pixel); boxInc and areaUp are the reduction (frame pixels per box
                        ' pixel). Each is at least 1. A 1280 frame in a 640 box gives boxInc 2 and
                        ' BoxHorizontal CInt(0.5) = 0, raised to 1.
                        If BoxHorizontal < 1 Then BoxHorizontal = 1
                        Dim BoxVertical As Integer = CInt(Me.PictureBoxVideo.Height / frame.Height)
                        If BoxVertical < 1 Then BoxVertical = 1
                        Dim BoxOffsetX As Integer
                        Dim BoxOffsetY As Integer

                        'pixel minification for resample 
                        '(condition of this "if" = you have to integrate (decimation mode))
                        boxInc = CInt(frame.Width / PictureBoxVideo.Width)
                        If boxInc < 1 Then boxInc = 1

                        areaUp = CInt(frame.Height / PictureBoxVideo.Height)
                        If areaUp < 1 Then areaUp = 1

                        ' Half-step offset, so samples land inside each reduced block:
                        ' CInt(1279/1280) = 1.
                        BoxOffsetX = CInt((frame.Width - 1) / (2 * PictureBoxVideo.Width))
                        BoxOffsetY = CInt((frame.Height - 1) / (2 * PictureBoxVideo.Height))

                        'By default, colstart start at 0, otherwise it is the negative of the defaultposition
                        colStart = -AutoScrollPosition.X - PictureBoxColorScale.Width
                        rowStart = -AutoScrollPosition.Y

                        ' Visible window mapped to frame columns. Scrolled by 100 with a 24-pixel
                        ' bar and a 400-wide client, box columns 76 to 475 become 76 × 2 + 1 = 153
                        ' to 951 with boxInc 2.
                        colEnd = colStart + Me.ClientSize.Width - 1
                        rowEnd = rowStart + Me.ClientSize.Height - 1

                        If colStart < 0 Then colStart = 0
                        If rowStart < 0 Then rowStart = 0

                        colStart = CInt(colStart * boxInc / BoxHorizontal + BoxOffsetX)
                        rowStart = CInt(rowStart * areaUp / BoxVertical + BoxOffsetY)

                        colEnd = CInt(colEnd * boxInc / BoxHorizontal + BoxOffsetX)
                        rowEnd = CInt(rowEnd * areaUp / BoxVertical + BoxOffsetY)

                        If colEnd > (frame.Width - 1) Then colEnd = frame.Width - 1
                        If rowEnd > (frame.Height - 1) Then rowEnd = frame.Height - 1

                        ' Stretch mode replaces all of that with the crop rectangle at step 1.
                        If mStretchZoomModeOn Then
                            boxInc = 1
                            colStart = mStretchOriginRect.X
                            colEnd = mStretchOriginRect.X + mStretchOriginRect.Width - 1

                            areaUp = 1
                            rowStart = mStretchOriginRect.Y
                            rowEnd = mStretchOriginRect.Y + mStretchOriginRect.Height - 1
                        End If
                    End If

                    ' StreamWriter overwrites an existing file of that name.
                    file = New System.IO.StreamWriter(filename)
                    file.Write("Pixel Width")
                    file.Write(LS1)

                    ' When columns are skipped, the step is written beside the pixel width, e.g.
                    ' "2 *".
                    If boxInc > 1 Then
                        file.Write("{0} *", boxInc)
                    End If
                    file.Write(LS1)

                    file.Write(CStr((frame.PixelWidth).ToString("g6", ls)))
                    file.Write(LS1)

                    file.Write("mm")
                    file.WriteLine()

                    file.Write("Pixel Height")
                    file.Write(LS1)

                    If areaUp > 1 Then
                        file.Write("{0} *", areaUp)
                    End If

                    file.Write(LS1)

                    'No vertical correction needed if user acknowledge the adapted pixel width (with window zoom)
                    file.Write(CStr(frame.PixelHeight.ToString("g6", ls)))
                    file.Write(LS1)

                    file.Write("mm")
                    file.WriteLine()

                    'Power Density
                    Dim multiplier As Double
                    ' Converts counts to W/cm²: 100 × EnergyDensityMultiplier, divided by the
                    ' shutter time and by the linear gain 10^(dB/20). A gain of 20 dB divides by
                    ' 10.
                    multiplier = 100.0# * frame.EnergyDensityMultiplier / frame.ShutterTime / 10 ^ (frame.Gain_dB / 20.0#)

                    file.Write("Power Density")
                    file.Write(LS1)

                    file.Write("Multiply by")
                    file.Write(LS1)

                    file.Write(CStr(multiplier.ToString("e5", ls)))
                    file.Write(LS1)

                    file.Write("W/cm^2")
                    file.WriteLine()

                    file.Write("Dark Level")
                    file.Write(LS1)

                    file.Write("Subtract")
                    file.Write(LS1)

                    file.Write(CStr((frame.ZeroLevel.ToString("g6", ls))))
                    file.WriteLine()

                    'Actual Power Density equation:

                    'power density    ==    (n - frame.ZeroLevel) *  100.0# * multiplier / frame.ShutterTime  / 10^(frame.Gain_dB/20.0#)
                    '                 ==    (n - frame.ZeroLevel) *  (100.0# * multiplier)  / frame.ShutterTime / 10^(frame.Gain_dB/20.0#)
                    '                 ==    (n - frame.ZeroLevel) *  c              / frame.ShutterTime / 10^(frame.Gain_dB/20.0#)
                    'where: c =  (100.0# * frame.EnergyDensityMultiplier )

                    file.Write("Power Density")
                    file.Write(LS1)

                    file.Write("=")
                    file.Write(LS1)

                    'power density = (n - frame.ZeroLevel) * c) 
                    file.Write("(n - {1}) * {0} W/cm^2", (multiplier.ToString("e3", ls)), CStr(frame.ZeroLevel.ToString("g4", ls)))
                    file.WriteLine()

                    'column labels
                    For col = colStart To colEnd Step boxInc
                        ' Column labels are frame column indices, one per exported column.
                        file.Write(LS1)
                        file.Write(col)
                    Next
                    file.WriteLine()

                    ' Raw pixel values when decimating, when exporting the whole frame or the ROI,
                    ' or when the box is at least as wide as the frame. Block averages otherwise.
                    If mScalingMethod = ScalingMethod.Decimation _
                    Or FullFrame _
                    Or PictureBoxVideo.Width >= frame.Width Then

                        'rows
                        For row = rowStart To rowEnd Step areaUp

                            file.Write(row)
                            'columns
                            For col = colStart To colEnd Step boxInc
                                file.Write(LS1)
                                file.Write(CType(frame.Pixel(row, col), Integer))
                            Next
                            file.WriteLine()
                        Next
                    ElseIf mScalingMethod = ScalingMethod.Averaging Then
                        'rows
                        For row = rowStart To rowEnd Step areaUp

                            file.Write(row)
                            'columns
                            For col = colStart To colEnd Step boxInc
                                file.Write(LS1)

                                sum = 0
                                ' Averaging window around each sample. For step 2 it covers
                                ' offsets −1 and 0; for step 3 it runs from CInt(−1.5) = −2 to
                                ' CInt(0.5) = 0, because CInt rounds halves to even.
                                For rowLo = CInt(-(areaUp / 2)) To CInt(areaUp / 2 - 1)
                                    For colLo = CInt(-(boxInc / 2)) To CInt(boxInc / 2 - 1)
                                        sum += frame.Pixel(row + rowLo, col + colLo)
                                    Next
                                Next

                                ' Written as a Double mean, unlike the integer values of the raw
                                ' branch.
                                file.Write((sum / areaUp / boxInc).ToString(ls))
                            Next
                            file.WriteLine()
                        Next
                    End If

                    file.WriteLine()
                    file.Flush()
                    file.Close()

                Catch ex As System.IO.IOException
                    If LogErrors And LogExceptions Then
                        LogExceptionToErrorLog(ex, Me, "SavePixelDataToTextFile 0")
                    End If
                    MessageBox.Show(Me.MdiParent, ex.Message, "File Error", _
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                Catch ex As Exception
                    If LogErrors And LogExceptions Then
                        LogExceptionToErrorLog(ex, Me, "SavePixelDataToTextFile 1")
                    End If
                Finally
                    frame.Lock.ReleaseReaderLock()
                    If LogErrors And LogReaderWriterLockWaits Then
                        LogReleaseReaderLockToErrorLog("ThisFrame.Lock", Me, "SavePixelDataToTextFile")
                    End If
                End Try
                '////////////////////////////////
                'end acquire block
                '////////////////////////////////
            Catch appex As ApplicationException
                If LogErrors And LogReaderWriterLockWaits Then
                    LogGotReaderLockToErrorLog("ThisFrame.Lock", False, Me, "SavePixelDataToTextFile")
                End If
                If LogErrors And LogExceptions Then
                    LogExceptionToErrorLog(appex, Me, "SavePixelDataToTextFile 2")
                End If
                MessageBox.Show(Me.MdiParent, appex.Message, "Operation Failed" & vbCrLf & "Stop the camera and try again.", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            Catch ex As Exception
                If LogErrors And LogExceptions Then
                    LogExceptionToErrorLog(ex, Me, "SavePixelDataToTextFile 3")
                End If
            Finally
                PictureBoxVideo.ReleaseReaderLock()
                If LogErrors And LogReaderWriterLockWaits Then
                    LogReleaseReaderLockToErrorLog("PictureBoxVideo", Me, "SavePixelDataToTextFile")
                End If
            End Try
        Catch appex As ApplicationException
            If LogErrors And LogReaderWriterLockWaits Then
                LogGotReaderLockToErrorLog("PictureBoxVideo", False, Me, "SavePixelDataToTextFile")
            End If
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(appex, Me, "SavePixelDataToTextFile 4")
            End If
            MessageBox.Show(Me.MdiParent, appex.Message, "Operation Failed" & vbCrLf & "Stop the camera and try again.", _
                        MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "SavePixelDataToTextFile 5")
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Returns a Short array of frame pixels for automation, always the whole frame, since
    ''' FullFrame is True and ROI is False here. Locks are taken as in SavePixelDataToTextFile. On
    ''' any error the function ends without a value and returns Nothing.
    ''' </summary>
    Public Function AutomGetFrameData()
        'method to send data to the automation variant in method called by automation
        'the method cannot handle FullFrame (not a Frame object)

        Dim FullFrame As Boolean = True 'Full Frame  (no choice for Automation) by default 
        Dim ROI As Boolean = False


        '/////////////////////////////////
        'begin acquire block
        '/////////////////////////////////
        Try
            If LogErrors And LogReaderWriterLockWaits Then
                LogReaderLockRequestToErrorLog("PictureBoxVideo", Me, "AutomGetFrameData")
            End If
            PictureBoxVideo.AcquireReaderLock(500)
            'within "try" region to insure reader lock is freed

            If LogErrors And LogReaderWriterLockWaits Then
                LogGotReaderLockToErrorLog("PictureBoxVideo", True, Me, "AutomGetFrameData")
            End If

            Try
                Dim frame As Video.VideoFrame
                If Not IsNothing(mFrame) Then
                    frame = mFrame 'always use mFrame if mFrame <> nothing
                ElseIf Not IsNothing(mSupervisor.CurrentDisplayFrame) Then
                    frame = mSupervisor.CurrentDisplayFrame
                Else 'for backwards compatibility
                    frame = mVideoSource.CurrentReadFrame
                End If

                '/////////////////////////////////
                'begin acquire block
                '/////////////////////////////////
                If LogErrors And LogReaderWriterLockWaits Then
                    LogReaderLockRequestToErrorLog("ThisFrame.Lock", Me, "AutomGetFrameData")
                End If
                If Not (frame Is Nothing) Then frame.Lock.AcquireReaderLock(500)
                If LogErrors And LogReaderWriterLockWaits Then
                    LogGotReaderLockToErrorLog("ThisFrame.Lock", True, Me, "AutomGetFrameData")
                End If

                Try
                    Dim areaUp As Integer
                    Dim boxInc As Integer
                    Dim colStart As Integer, rowStart As Integer
                    Dim colEnd As Integer, rowEnd As Integer
                    Dim row As Integer, col As Integer

                    If FullFrame Then
                        boxInc = 1
                        areaUp = 1
                        If ROI Then
                            Dim CroppingRegion As Aperture.ApertureBase
                            Dim fLo As Double, fHi As Double, fTop As Double, fBottom As Double
                            CroppingRegion = mSupervisor.RegionOfInterest.GetAperture(frame)

                            fLo = (CroppingRegion.Left - frame.XOffCenter _
                                + frame.PixelWidth * (frame.Width - 1) / 2) _
                                / frame.PixelWidth
                            fHi = fLo + CroppingRegion.Width / frame.PixelWidth
                            fTop = (-CroppingRegion.Top + frame.YOffCenter _
                                + frame.PixelHeight * (frame.Height - 1) / 2.0#) _
                                / frame.PixelHeight
                            fBottom = fTop + CroppingRegion.Height / frame.PixelHeight

                            colStart = Math.Max(CInt(fLo), 0)
                            rowStart = Math.Max(CInt(fTop), 0)
                            colEnd = Math.Min(CInt(fHi), frame.Width - 1)
                            rowEnd = Math.Min(CInt(fBottom), frame.Height - 1)
                        Else
                            colStart = 0
                            rowStart = 0
                            colEnd = frame.Width - 1
                            rowEnd = frame.Height - 1
                        End If
                    Else
                        'pixel magnification for resample (normal zoom factor)
                        Dim BoxHorizontal As Integer = CInt(Me.PictureBoxVideo.Width / frame.Width)
                        If BoxHorizontal < 1 Then BoxHorizontal = 1
                        Dim BoxVertical As Integer = CInt(Me.PictureBoxVideo.Height / frame.Height)
                        If BoxVertical < 1 Then BoxVertical = 1
                        Dim BoxOffsetX As Integer
                        Dim BoxOffsetY As Integer

                        'pixel minification for resample 
                        '(condition of this "if" = you have to integrate (decimation mode))
                        boxInc = CInt(frame.Width / PictureBoxVideo.Width)
                        If boxInc < 1 Then boxInc = 1

                        areaUp = CInt(frame.Height / PictureBoxVideo.Height)
                        If areaUp < 1 Then areaUp = 1

                        BoxOffsetX = CInt((frame.Width - 1) / (2 * PictureBoxVideo.Width))
                        BoxOffsetY = CInt((frame.Height - 1) / (2 * PictureBoxVideo.Height))

                        'By default, colstart start at 0, otherwise it is the negative of the defaultposition
                        colStart = -AutoScrollPosition.X - PictureBoxColorScale.Width
                        rowStart = -AutoScrollPosition.Y

                        colEnd = colStart + Me.ClientSize.Width - 1
                        rowEnd = rowStart + Me.ClientSize.Height - 1

                        If colStart < 0 Then colStart = 0
                        If rowStart < 0 Then rowStart = 0

                        colStart = CInt(colStart * boxInc / BoxHorizontal + BoxOffsetX)
                        rowStart = CInt(rowStart * areaUp / BoxVertical + BoxOffsetY)

                        colEnd = CInt(colEnd * boxInc / BoxHorizontal + BoxOffsetX)
                        rowEnd = CInt(rowEnd * areaUp / BoxVertical + BoxOffsetY)

                        If colEnd > (frame.Width - 1) Then colEnd = frame.Width - 1
                        If rowEnd > (frame.Height - 1) Then rowEnd = frame.Height - 1

                        If mStretchZoomModeOn Then
                            boxInc = 1
                            colStart = mStretchOriginRect.X
                            colEnd = mStretchOriginRect.X + mStretchOriginRect.Width - 1

                            areaUp = 1
                            rowStart = mStretchOriginRect.Y
                            rowEnd = mStretchOriginRect.Y + mStretchOriginRect.Height - 1
                        End If
                    End If

                    'Use standard ShortType array (2 bytes pixel size)
                    Dim PixelMatrix(,) As Short

                    ' ReDim takes upper bounds, so the array is (rowEnd + 1) by (colEnd + 1) and
                    ' is indexed directly by frame row and column.
                    ReDim PixelMatrix(rowEnd, colEnd)
                    'retrieve rows (available pixel ones) 
                    For row = rowStart To rowEnd Step areaUp
                        'columns up to maximum of pixels available 
                        For col = colStart To colEnd Step boxInc
                            ' Each value is converted to Short. A value outside Short's range
                            ' throws; the Catch logs it and the caller gets Nothing.
                            PixelMatrix(row, col) = frame.Pixel(row, col)
                        Next
                    Next
                    ' Returning inside the Try still runs both Finally blocks, releasing the frame
                    ' and box locks.
                    Return PixelMatrix
                Catch ex As System.IO.IOException
                    If LogErrors And LogExceptions Then
                        LogExceptionToErrorLog(ex, Me, "AutomGetFrameData 0")
                    End If
                    MessageBox.Show(Me.MdiParent, ex.Message, "File Error", _
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                Catch ex As Exception
                    If LogErrors And LogExceptions Then
                        LogExceptionToErrorLog(ex, Me, "AutomGetFrameData 1")
                    End If
                Finally
                    frame.Lock.ReleaseReaderLock()
                    If LogErrors And LogReaderWriterLockWaits Then
                        LogReleaseReaderLockToErrorLog("ThisFrame.Lock", Me, "AutomGetFrameData")
                    End If
                End Try
                '////////////////////////////////
                'end acquire block
                '////////////////////////////////
            Catch appex As ApplicationException
                If LogErrors And LogReaderWriterLockWaits Then
                    LogGotReaderLockToErrorLog("ThisFrame.Lock", False, Me, "AutomGetFrameData")
                End If
                If LogErrors And LogExceptions Then
                    LogExceptionToErrorLog(appex, Me, "AutomGetFrameData 2")
                End If
                MessageBox.Show(Me.MdiParent, appex.Message, "Operation Failed" & vbCrLf & "Stop the camera and try again.", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            Catch ex As Exception
                If LogErrors And LogExceptions Then
                    LogExceptionToErrorLog(ex, Me, "AutomGetFrameData 3")
                End If
            Finally
                PictureBoxVideo.ReleaseReaderLock()
                If LogErrors And LogReaderWriterLockWaits Then
                    LogReleaseReaderLockToErrorLog("PictureBoxVideo", Me, "AutomGetFrameData")
                End If
            End Try
        Catch appex As ApplicationException
            If LogErrors And LogReaderWriterLockWaits Then
                LogGotReaderLockToErrorLog("PictureBoxVideo", False, Me, "AutomGetFrameData")
            End If
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(appex, Me, "AutomGetFrameData 4")
            End If
            MessageBox.Show(Me.MdiParent, appex.Message, "Operation Failed" & vbCrLf & "Stop the camera and try again.", _
                        MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "AutomGetFrameData 5")
            End If
        End Try

    End Function

    ''' <summary>
    ''' Maps FormatType 0 to 4 onto BMP, PNG, GIF, JPEG and TIFF, and anything else to PNG. The
    ''' application is brought to the front and this window focused before SaveImageToFile runs. The
    ''' function returns no value.
    ''' </summary>
    Public Function AutomSaveFrameToPictureFile(ByVal filename As String, ByVal FormatType As Integer)
        'Save the Frame to the image file format BMP, PNG, GIF, JPEG or TIFF.
        Dim SelectedImagetFormat As Drawing.Imaging.ImageFormat

        Try
            mSupervisor.BringApplicationToFront()
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "AutomSaveFrameToPictureFile 0")
            End If
        End Try

        'Expected to be an integer selecting the format to save the picture to
        'depending on this integer, only one format save is enabled, the other is ignored.

        If FormatType = 0 Then
            SelectedImagetFormat = Drawing.Imaging.ImageFormat.Bmp

        ElseIf FormatType = 1 Then
            SelectedImagetFormat = Drawing.Imaging.ImageFormat.Png

        ElseIf FormatType = 2 Then
            SelectedImagetFormat = Drawing.Imaging.ImageFormat.Gif

        ElseIf FormatType = 3 Then
            SelectedImagetFormat = Drawing.Imaging.ImageFormat.Jpeg
        ElseIf FormatType = 4 Then
            SelectedImagetFormat = Drawing.Imaging.ImageFormat.Tiff
        Else
            'Default value if FormatType not selected
            SelectedImagetFormat = Drawing.Imaging.ImageFormat.Png

        End If

        Me.Focus()

        SaveImageToFile(filename, SelectedImagetFormat)

    End Function

#Region "ROI interaction"

    ''' <summary>
    ''' Converts millimetres to box pixels for the default cursor, adding the crop mapping in
    ''' stretch mode. Called whenever zoom, scroll, pixel size or the supervisor's cursor changes.
    ''' </summary>
    Private Sub MoveDefaultCursorTo(ByVal x As Double, ByVal y As Double)
        'routine that updates the default cursor watching the zoom factor (modified to take into account Stretched mode zoom)
        Dim cCursPos As New Aperture.DPoint

        Try
            cCursPos = ConvertMMToPixel(x, y)

            If mStretchZoomModeOn Then
                ConvertPixelPosToStretched(cCursPos, cCursPos)
            End If
            PictureBoxVideo.XDefaultCursor = cCursPos.X
            PictureBoxVideo.YDefaultCursor = cCursPos.Y
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "MoveDefaultCursorTo")
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Passes the source size and the current zoom to the property page, which builds the zoom
    ''' list.
    ''' </summary>
    Friend Sub FillZoomComboBox()
        mPp.FillZoomComboBox(mVideoSource.Width, mVideoSource.Height, Me.Zoom)
    End Sub

    ''' <summary>
    ''' The button text holds the freeze state. Unfreezing re-applies the stored scaling factor, so
    ''' markers and distances resync with the next matching live frame.
    ''' </summary>
    Private Sub FreezeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If mPp.FreezeButton.Text = "Freeze" Then
            mPp.FreezeButton.Text = "Unfreeze"
            Freeze = True
        Else
            mPp.FreezeButton.Text = "Freeze"
            Freeze = False
            TreatUnfreeze()
        End If
    End Sub

    ''' <summary>
    ''' Entries look like "150 %". The text before "%" is parsed, e.g. 150, and assigned through
    ''' Zoom.
    ''' </summary>
    Private Sub ZoomComboBox_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sZoom As String = CStr(mPp.ZoomComboBox.SelectedItem).Trim
        Dim sZoomArray() As String = sZoom.Split("%".ToCharArray)
        Zoom = CDbl(sZoomArray(0))
    End Sub

    Private Sub ResizeWindowButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ResizeWindow()
    End Sub

    ''' <summary>
    ''' Grows or shrinks the form by the gap between the picture's right and bottom edges and the
    ''' client area. A picture ending at 664 in a 400-wide client adds 264. The second width pass
    ''' uses the client width measured after the height change.
    ''' </summary>
    Private Sub ResizeWindow()
        AutoScrollPosition = New Point
        Me.Width += PictureBoxVideo.Left + PictureBoxVideo.Width - ClientSize.Width
        Me.Height += PictureBoxVideo.Top + PictureBoxVideo.Height - ClientSize.Height
        Me.Width += PictureBoxVideo.Left + PictureBoxVideo.Width - ClientSize.Width
    End Sub

    Private Sub AutoResizeWindowCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        mbAutoResizeWindow = mPp.AutoResizeWindowCheckBox.Checked
    End Sub

    ''' <summary>
    ''' Syncs ROI visibility with the supervisor. For a manual cursor, each axis outside the ROI in
    ''' millimetres is moved to the ROI centre. Y runs from Top − Height up to Top, because
    ''' millimetre Y grows upward. The new position is announced first. The pixel cursor is then
    ''' moved from mSupervisor.DefaultCursor, using whatever the event's handlers stored there.
    ''' </summary>
    Private Sub mSupervisor_RegionOfInterestChangedEvent() Handles mSupervisor.RegionOfInterestChangedEvent
        Dim ROIOn As Boolean = mSupervisor.RegionOfInterest.Enabled
        mMarkerToDisplay.bRegionOfInterest = ROIOn
        PictureBoxVideo.RegionOfInterestBorderOn = ROIOn
        If mCursorAlignedTo = CursorAlignedEnum.Manual Then
            'modulo the zoom factor
            Dim BoundaryInMM As Aperture.ApertureBase
            BoundaryInMM = mSupervisor.RegionOfInterest.GetAperture(Nothing)
            Dim cursx As Double = mSupervisor.DefaultCursor.X
            Dim cursy As Double = mSupervisor.DefaultCursor.Y

            Dim ROIChanged As Boolean = False
            If cursx < BoundaryInMM.Left Or cursx > BoundaryInMM.Left + BoundaryInMM.Width Then
                ROIChanged = True
                cursx = BoundaryInMM.Center.X
            End If
            If cursy < BoundaryInMM.Top - BoundaryInMM.Height Or cursy > BoundaryInMM.Top Then
                ROIChanged = True
                cursy = BoundaryInMM.Center.Y
            End If
            If ROIChanged Then
                'In case of change recenter position of the default Cursor in mm
                'raise the event
                RaiseEvent DefaultCursorMoved(cursx, cursy, Me)
                'then move the default cursor pixel position in accordance with the new mm pos.
                MoveDefaultCursorTo(mSupervisor.DefaultCursor.X, mSupervisor.DefaultCursor.Y)
            End If
        End If

        StartDelayedUpdate()
    End Sub

#End Region

    'Following subroutines are Event Handlers for the 
    'user interface property page (mPp)
    Private Sub CursorsCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Goes through the property, so the change also triggers a redraw.
        Me.ShowDefaultCursors = mPp.CursorsCheckBox.Checked
    End Sub

    ''' <summary>
    ''' The flag field drives SetMarkersPosition; the overlay flag drives drawing.
    ''' </summary>
    Private Sub PeakCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim PeakCheck As Boolean = mPp.PeakCheckBox.Checked
        mMarkerToDisplay.bPeakMarker = PeakCheck
        PictureBoxVideo.PeakMarkerOn = PeakCheck
        StartDelayedUpdate()
    End Sub

    Private Sub CentroidCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim CentroidCheck As Boolean = mPp.CentroidCheckBox.Checked
        mMarkerToDisplay.bCentroidMarker = CentroidCheck
        PictureBoxVideo.CentroidMarkerOn = CentroidCheck
        StartDelayedUpdate()
    End Sub

    Private Sub InterpolationRadioButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.ScaleMethod = ScalingMethod.Averaging
    End Sub

    Private Sub DecimationRadioButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Me.ScaleMethod = ScalingMethod.Decimation

    End Sub

    ''' <summary>
    ''' The property setter propagates the alignment to every picture through the supervisor; zoom
    ''' is then cancelled, also through the supervisor.
    ''' </summary>
    Private Sub CursorAlignmentComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        CursorAlignedTo = mPp.CursorAlignmentComboBox.SelectedIndex
        Me.CancelZoom()
    End Sub

    Private Sub EllipseCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim EllipseCheck As Boolean = mPp.EllipseCheckBox.Checked
        mMarkerToDisplay.bEllipseMarker = EllipseCheck
        PictureBoxVideo.EllipseMarkerOn = EllipseCheck
        StartDelayedUpdate()
    End Sub

    Private Sub MajorMinorCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim MajorMinorCheck As Boolean = mPp.MajorMinorCheckBox.Checked
        mMarkerToDisplay.bMajorMinorMarker = MajorMinorCheck
        PictureBoxVideo.MajorMinorMarkerOn = MajorMinorCheck
        StartDelayedUpdate()
    End Sub

    ''' <summary>
    ''' Step 2 tells the first Update to run InitUnpackAfterUpdate. The supervisor's
    ''' InitUnpackDisplay runs even when Startup fails.
    ''' </summary>
    Private Sub TwoDPicture_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mStartupStep = 2
        Try
            Startup()
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "TwoDPicture_Load")
            End If
        End Try
        mSupervisor.InitUnpackDisplay()
    End Sub

    ''' <summary>
    ''' Converts box pixels to millimetres for a cursor dragged on the picture. The normal-mode
    ''' formula matches ConvertPixelToMM; stretch mode goes through the crop. The result is raised
    ''' with this display as the source.
    ''' </summary>
    Private Sub PictureBoxVideo_DefaultCursorMoved(ByVal x As Double, ByVal y As Double, ByVal source As OverlaidPicture) Handles PictureBoxVideo.DefaultCursorMoved

        Dim MMXpos As Double
        Dim MMYpos As Double
        Dim ConvertCursorMMstrCo As Aperture.DPoint
        Dim PointPixstr As Aperture.DPoint

        If mStretchZoomModeOn = False Then
            MMXpos = source.XOffCenter + source.PixelWidth _
                                        * (x - (source.Width - 1) / 2)
            MMYpos = source.YOffCenter + source.PixelHeight _
                                       * ((source.Height - 1) / 2 - y)
        Else
            PointPixstr = New Aperture.DPoint(x, y)
            ConvertCursorMMstrCo = New Aperture.DPoint

            ConvertCursorMMstrCo = ConvertStretchedPixelToMM(PointPixstr)
            MMXpos = ConvertCursorMMstrCo.X
            MMYpos = ConvertCursorMMstrCo.Y
        End If

        RaiseEvent DefaultCursorMoved(MMXpos, MMYpos, Me)

    End Sub

    ''' <summary>
    ''' Ignoring its own events avoids moving a cursor that the box has already placed.
    ''' </summary>
    Private Sub mSupervisor_DefaultCursorMoved(ByVal x As Double, ByVal y As Double, ByVal source As Object) Handles mSupervisor.DefaultCursorMoved
        If source IsNot Me Then
            Me.MoveDefaultCursorTo(x, y)
        End If
    End Sub

    Private Sub TwoDPicture_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        'never executed because the mouse event is taken by the picturevideo when on it (it bubbles up to its MDIchild)
        'so following line is important to catch mouse wheel events in CodeWrkshp
        Me.Focus()

    End Sub

    ''' <summary>
    ''' Right clicks build distance measurements; left clicks start ROI moves or resizes.
    ''' </summary>
    Private Sub PictureBoxVideo_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBoxVideo.MouseDown
        'so following line is important to catch mouse wheel events in CodeWrkshp
        Me.Focus()
        If e.Button = Windows.Forms.MouseButtons.Right Then
            TreatRightClick(e.X, e.Y)
        ElseIf e.Button = Windows.Forms.MouseButtons.Left Then
            TreatLeftClick(e.X, e.Y)
        End If
    End Sub

    ''' <summary>
    ''' Alternate right clicks give the two ends of a measurement. The first stores its end and
    ''' starts the preview line. The second completes the couple and stores it under the next index
    ''' with the current scaling factor, then adds its line to the box and its row to the dialog.
    ''' Ends are kept in millimetres and in pixels; in stretch mode the pixel copy is re-expressed
    ''' from millimetres through ConvertMMToAbsolutePixel.
    ''' </summary>
    Private Sub TreatRightClick(ByVal PixelPosX As Integer, ByVal PixelPosY As Integer)
        Dim CoupleEndpointMM As New Aperture.DPoint
        Dim CoupleEndpointPix As New Aperture.DPoint
        Dim CoupleEndpointPixabs As New Aperture.DPoint
        Dim Position2ndClick As New Aperture.DPoint
        Dim posX As Double
        Dim posY As Double
        Dim mFullCoupleInfo As P2PDistance.FullCoupleInfo
        Dim CoupleEndpointPixabs2 As New Aperture.DPoint
        Dim Position1stClick As New Aperture.DPoint
        mFullCoupleInfo = New P2PDistance.FullCoupleInfo


        posX = Convert.ToDouble(PixelPosX)
        posY = Convert.ToDouble(PixelPosY)

        'Position in pixel of window/client area coordinate 
        'always use relative coordinate (takes into account scroll value) 
        'except for DrawCoupleInfos and drawlines 

        CoupleEndpointPix.X = posX
        CoupleEndpointPix.Y = posY

        CoupleEndpointPixabs.X = posX
        CoupleEndpointPixabs.Y = posY


        'Position in mm relative to beam coordinates is obtained 
        'through conversion in mm coordinate
        If mStretchZoomModeOn = False Then
            CoupleEndpointMM = ConvertPixelToMM(posX, posY)

        Else
            CoupleEndpointPixabs2.X = CoupleEndpointPix.X
            CoupleEndpointPixabs2.Y = CoupleEndpointPix.Y
            CoupleEndpointMM = ConvertStretchedPixelToMM(CoupleEndpointPixabs2)
            CoupleEndpointPixabs2 = ConvertMMToAbsolutePixel(CoupleEndpointMM.X, CoupleEndpointMM.Y)
            CoupleEndpointPix.X = CoupleEndpointPixabs2.X
            CoupleEndpointPix.Y = CoupleEndpointPixabs2.Y
        End If

        If mP2PDistances.mbDistanceFirstClick Then
            'Using first Mouse click
            mCoupleInfo.mPosition1mm = CoupleEndpointMM.CopyTo
            mCoupleInfo.mPosition1pix = CoupleEndpointPix.CopyTo
            mDrawingCoupleInfo.mPosition1mm = CoupleEndpointMM.CopyTo
            mDrawingCoupleInfo.mPosition1pix = CoupleEndpointPixabs.CopyTo
            Me.mP2PDistances.mbDistancePreviewLine = True
        Else

            'Using Second mouse click
            mCoupleInfo.mPosition2mm = CoupleEndpointMM.CopyTo
            mCoupleInfo.mPosition2pix = CoupleEndpointPix.CopyTo
            Position2ndClick = CoupleEndpointPixabs.CopyTo
            mCoupleInfo.mScalingFactor = Me.mScalingFactor.CopyTo
            Dim Index As Integer
            PictureBoxVideo.CancelP2PPreviewLine()
            mP2PDistances.mbDistancePreviewLine = False


            'Next line gets an increasing index even after the first element removed
            'Otherwise it allows to produce a reload datapoints in case of index duplicate addition 
            Index = mP2PDistances.GetNextIndex
            ' The stored couple is a copy, so the next measurement can reuse mCoupleInfo.
            mFullCoupleInfo = mCoupleInfo.CopyTo

            Me.mP2PDistances.AddCouple(Index, mFullCoupleInfo)


            'Now adding line 
            Position1stClick.X = mDrawingCoupleInfo.mPosition1pix.X
            Position1stClick.Y = mDrawingCoupleInfo.mPosition1pix.Y
            ' The line uses the raw click positions for both ends; Drawing.Point rounds the
            ' doubles to integers.
            PictureBoxVideo.AddDistanceCouple(Index, _
            New Drawing.Point(Position1stClick.X, Position1stClick.Y), _
            New Drawing.Point(Position2ndClick.X, Position2ndClick.Y), _
            Me.mP2PDistances.mDistanceLinesColor)


            AddP2PDataToDistanceDlg(Index, mFullCoupleInfo)
            Me.StartDelayedUpdate()

        End If
        ' Toggled after either click, so clicks alternate between the first and second endpoint.
        Me.mP2PDistances.mbDistanceFirstClick = Not Me.mP2PDistances.mbDistanceFirstClick

    End Sub
    ''' <summary>
    ''' Decides whether a left click grabs an ROI edge or the whole box. Nothing happens with the
    ''' ROI off, while frozen, or during a keyboard cursor move. Clicks more than 2 pixels outside
    ''' the box are ignored. Within 4 pixels of an edge line the edge is grabbed, e.g. a box from
    ''' 100 to 200 clicked at 103 grabs the left edge. A click elsewhere inside moves the whole box.
    ''' </summary>
    Private Sub TreatLeftClick(ByVal PixelPosX As Integer, ByVal PixelPosY As Integer)
        Dim ROIBorderSelection As Integer = 2 'Number of pixels around the image to determine a border selection

        If mSupervisor.RegionOfInterest.Enabled = False Then Exit Sub
        If Me.Freeze = True Then Exit Sub

        'Forbid movement when cursor is moving by keyboard
        If PictureBoxVideo.CursorIsMoving = True Then Exit Sub

        Dim IminBD As Integer
        Dim ImaxBD As Integer
        Dim JminBG As Integer
        Dim JmaxBG As Integer

        GetRoiOriginalPositions(IminBD, ImaxBD, JminBG, JmaxBG)

        mROIBorderMove.bXMove = False
        mROIBorderMove.bYMove = False

        If PixelPosX < (IminBD - ROIBorderSelection) Or PixelPosX > (ImaxBD + ROIBorderSelection) _
        Or PixelPosY < (JminBG - ROIBorderSelection) Or PixelPosY > (JmaxBG + ROIBorderSelection) Then

        Else
            Dim ListenRoiMaxX As Boolean

            Dim ListenRoiMaxY As Boolean

            Dim ListenRoiMinX As Boolean

            Dim ListenRoiMinY As Boolean

            Dim xMinSize As Double
            Dim yMinSize As Double

            'Set the border movement boolean to true

            If (Math.Abs(PixelPosX - IminBD)) <= (2 * ROIBorderSelection) _
            Or (Math.Abs(PixelPosX - ImaxBD)) <= (2 * ROIBorderSelection) _
            Or (Math.Abs(PixelPosY - JminBG)) <= (2 * ROIBorderSelection) _
            Or (Math.Abs(PixelPosY - JmaxBG)) <= (2 * ROIBorderSelection) Then
                mbROIBorderMoving = True
                ListenRoiMinX = False
                ListenRoiMaxX = False
                ListenRoiMinY = False
                ListenRoiMaxY = False
                If Math.Abs(PixelPosX - IminBD) < (2 * ROIBorderSelection) Then
                    mROIBorderMove.XBorder = RoiBoxMoves.BorderMoveEnum.Min
                    mROIBorderMove.bXMove = True 'next operation in mousemove method
                    ListenRoiMinX = True
                ElseIf Math.Abs(PixelPosX - ImaxBD) < (2 * ROIBorderSelection) Then
                    mROIBorderMove.XBorder = RoiBoxMoves.BorderMoveEnum.Max
                    mROIBorderMove.bXMove = True 'next operation in mousemove method
                    ListenRoiMaxX = True
                End If

                If Math.Abs(PixelPosY - JminBG) < (2 * ROIBorderSelection) Then
                    mROIBorderMove.YBorder = RoiBoxMoves.BorderMoveEnum.Min
                    mROIBorderMove.bYMove = True
                    ListenRoiMinY = True
                ElseIf Math.Abs(PixelPosY - JmaxBG) < (2 * ROIBorderSelection) Then
                    mROIBorderMove.YBorder = RoiBoxMoves.BorderMoveEnum.Max
                    mROIBorderMove.bYMove = True
                    ListenRoiMaxY = True
                End If

                'Change the default cursor during ROI move
                If ListenRoiMinX = True And ListenRoiMinY = True Then
                    ' Corner grabs get diagonal cursors: top-left and bottom-right pair as NWSE,
                    ' the other two corners as NESW.
                    Me.Cursor = Cursors.SizeNWSE
                ElseIf ListenRoiMinX = True And ListenRoiMaxY = True Then
                    Me.Cursor = Cursors.SizeNESW
                ElseIf ListenRoiMaxX = True And ListenRoiMinY = True Then
                    Me.Cursor = Cursors.SizeNESW
                ElseIf ListenRoiMaxX = True And ListenRoiMaxY = True Then
                    Me.Cursor = Cursors.SizeNWSE
                ElseIf ListenRoiMinX = True Or ListenRoiMaxX = True Then
                    Me.Cursor = Cursors.SizeWE
                ElseIf ListenRoiMinY = True Or ListenRoiMaxY = True Then
                    Me.Cursor = Cursors.SizeNS
                End If

                'Stock the original positions
                mROIBorderMove.nOriginXmin = IminBD
                ' Edges at grab time. MouseMove uses them to enforce the minimum size and to build
                ' the virtual rectangle.
                mROIBorderMove.nOriginXmax = ImaxBD
                mROIBorderMove.nOriginYmin = JminBG
                mROIBorderMove.nOriginYmax = JmaxBG

                mSupervisor.RegionOfInterest.GetMinimumSize(xMinSize, yMinSize)
                If mStretchZoomModeOn = False Then
                    ' Minimum ROI size in screen pixels: 0.1 mm at 0.01 mm per pixel gives 10. In
                    ' stretch mode it is multiplied by the factor, e.g. 40 at a factor of 4.
                    mROIBorderMove.nXMinSize = CInt(Math.Floor(xMinSize / PictureBoxVideo.PixelWidth))
                    mROIBorderMove.nYMinSize = CInt(Math.Floor(yMinSize / PictureBoxVideo.PixelHeight))
                Else
                    mROIBorderMove.nXMinSize = CInt(Math.Floor(PictureBoxVideo.StretchFactor * xMinSize / mFrame.PixelWidth))
                    mROIBorderMove.nYMinSize = CInt(Math.Floor(PictureBoxVideo.StretchFactor * yMinSize / mFrame.PixelHeight))
                End If


                'In ROIvirtual mode to avoid blind zone
                If mStretchZoomModeOn = True Then
                    ' In stretch mode the box draws a virtual rectangle during the drag, starting
                    ' from these screen edges.
                    PictureBoxVideo.ROIVirtualRect = New Drawing.Rectangle( _
                    mROIBorderMove.nOriginXmin, mROIBorderMove.nOriginYmin, _
                        mROIBorderMove.nOriginXmax - mROIBorderMove.nOriginXmin, _
                        mROIBorderMove.nOriginYmax - mROIBorderMove.nOriginYmin)
                    PictureBoxVideo.ROIVirtualMode = True
                End If
            Else
                mbROIBoxMoving = True

                'Set the ROI box position
                mROIBoxMove.PreviousPos.X = PixelPosX
                ' Drag start point. MouseMove converts each later position difference into a
                ' millimetre offset.
                mROIBoxMove.PreviousPos.Y = PixelPosY

                Me.Cursor = Cursors.Hand
            End If
        End If
    End Sub

    ''' <summary>
    ''' Screen-pixel bounds of the ROI from its centre and size; a centre of 150 and width 100 give
    ''' 100 to 200. In stretch mode the centre and size are scaled into stretched coordinates first.
    ''' </summary>
    Private Sub GetRoiOriginalPositions(ByRef nXMin As Integer, ByRef nXMax As Integer, ByRef nYMin As Integer, ByRef nYMax As Integer)
        Dim pos As New Aperture.DPoint
        pos = PictureBoxVideo.RegionOfInterestPosition.CopyTo
        Dim roiWidth As Integer = PictureBoxVideo.RegionOfInterestBorderWidth
        Dim roiHeight As Integer = PictureBoxVideo.RegionOfInterestBorderHeight
        If mStretchZoomModeOn = True Then
            Me.ConvertPixelPosToStretched(pos, pos)
            roiWidth = CInt(roiWidth * PictureBoxVideo.StretchFactor)
            roiHeight = CInt(roiHeight * PictureBoxVideo.StretchFactor)
        End If

        nXMin = CInt(pos.X - roiWidth / 2)
        nYMin = CInt(pos.Y - roiHeight / 2)
        nXMax = nXMin + roiWidth
        nYMax = nYMin + roiHeight
    End Sub

    ''' <summary>
    ''' Moves the distance preview with the mouse and, with the left button down, applies an ROI
    ''' drag. Edges stop at the minimum size and inside the box's 1-pixel margin, and positions are
    ''' written to the supervisor's ROI in millimetres. A box drag adds the millimetre difference
    ''' from the last position, with Y negated because rows grow downward. 5 pixels right at 0.01 mm
    ''' is +0.05 mm; 5 pixels down is −0.05 mm.
    ''' </summary>
    Private Sub PictureBoxVideo_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBoxVideo.MouseMove
        Dim posPixel1 As Point = New Point
        Dim posPixel2 As Point = New Point
        Dim PosPix As New Aperture.DPoint
        Dim PrevKeepPos2 As New Aperture.DPoint

        If mP2PDistances.mbDistancePreviewLine Then
            posPixel1.X = mDrawingCoupleInfo.mPosition1pix.X
            posPixel1.Y = mDrawingCoupleInfo.mPosition1pix.Y
            posPixel2.X = e.X
            posPixel2.Y = e.Y
            Me.PictureBoxVideo.SetP2PPreviewLine(posPixel1, posPixel2, mP2PDistances.mDistanceLinesColor)
        End If

        If e.Button = Windows.Forms.MouseButtons.Left Then
            If mSupervisor.RegionOfInterest.Enabled = False Then Return
            If Me.Freeze = True Then Exit Sub

            Dim DenyMoveX As Boolean = False
            Dim DenyMoveY As Boolean = False

            ' Starts from the edges at grab time, so each move resizes relative to the original
            ' box rather than the last move.
            Dim roiVirtualRect As New Drawing.Rectangle( _
                    mROIBorderMove.nOriginXmin, mROIBorderMove.nOriginYmin, _
                        mROIBorderMove.nOriginXmax - mROIBorderMove.nOriginXmin, _
                        mROIBorderMove.nOriginYmax - mROIBorderMove.nOriginYmin)

            If mbROIBorderMoving Then

                'Limit the size on X axis
                Dim PrevKeepPos2mm As New Aperture.DPoint

                If mROIBorderMove.bXMove Then
                    If mROIBorderMove.XBorder = RoiBoxMoves.BorderMoveEnum.Min Then

                        'Limit the size minimum on the X min criteria
                        If e.X > (mROIBorderMove.nOriginXmax - mROIBorderMove.nXMinSize) Then
                            DenyMoveX = True
                        End If
                    Else

                        'Limit the size minimum on the X max criteria
                        If e.X < (mROIBorderMove.nOriginXmin + mROIBorderMove.nXMinSize) Then
                            DenyMoveX = True
                        End If
                    End If
                End If

                If mROIBorderMove.bYMove Then
                    If mROIBorderMove.YBorder = RoiBoxMoves.BorderMoveEnum.Min Then

                        'Limit the size minimum on the Y min criteria
                        If e.Y > (mROIBorderMove.nOriginYmax - mROIBorderMove.nYMinSize) Then
                            DenyMoveY = True
                        End If
                    Else

                        'Limit the size minimum on the Y max criteria
                        If e.Y < (mROIBorderMove.nOriginYmin + mROIBorderMove.nYMinSize) Then
                            DenyMoveY = True
                        End If
                    End If
                End If

                'Border criteria: in neither case it should enter 
                'in the Else case because displacement not done
                If e.X < 1 Or e.X > (PictureBoxVideo.Width - 1) Then DenyMoveX = True
                If e.Y < 1 Or e.Y > (PictureBoxVideo.Height - 1) Then DenyMoveY = True


                If mROIBorderMove.bXMove And Not DenyMoveX Then

                    If mStretchZoomModeOn = False Then
                        PrevKeepPos2mm = ConvertPixelToMM(e.X, 0)
                    Else
                        PosPix.X = e.X
                        PosPix.Y = 0
                        PrevKeepPos2mm = ConvertStretchedPixelToMM(PosPix)
                    End If

                    If mROIBorderMove.XBorder = RoiBoxMoves.BorderMoveEnum.Min Then
                        mSupervisor.RegionOfInterest.Left = PrevKeepPos2mm.X
                        roiVirtualRect.X = e.X
                        ' Left edge moved: the width shrinks by how far X has moved right of the
                        ' original edge.
                        roiVirtualRect.Width -= (roiVirtualRect.X - mROIBorderMove.nOriginXmin)
                    Else
                        mSupervisor.RegionOfInterest.Right = PrevKeepPos2mm.X
                        roiVirtualRect.Width -= (mROIBorderMove.nOriginXmax - e.X)
                    End If

                    If mStretchZoomModeOn Then
                        PictureBoxVideo.ROIVirtualRect = roiVirtualRect
                    End If

                End If
                If mROIBorderMove.bYMove And Not DenyMoveY Then

                    If mStretchZoomModeOn = False Then
                        PrevKeepPos2mm = ConvertPixelToMM(0, e.Y)
                    Else
                        PosPix.X = 0
                        PosPix.Y = e.Y
                        PrevKeepPos2mm = ConvertStretchedPixelToMM(PosPix)
                    End If

                    If mROIBorderMove.YBorder = RoiBoxMoves.BorderMoveEnum.Min Then
                        mSupervisor.RegionOfInterest.Top = PrevKeepPos2mm.Y
                        roiVirtualRect.Y = e.Y
                        roiVirtualRect.Height -= (roiVirtualRect.Y - mROIBorderMove.nOriginYmin)
                    Else
                        mSupervisor.RegionOfInterest.Bottom = PrevKeepPos2mm.Y
                        roiVirtualRect.Height -= (mROIBorderMove.nOriginYmax - e.Y)
                    End If

                    If mStretchZoomModeOn Then
                        PictureBoxVideo.ROIVirtualRect = roiVirtualRect
                    End If
                End If

            ElseIf mbROIBoxMoving Then
                Dim newPos As New Aperture.DPoint(0, 0)

                'Border criteria: in neither case it should enter 
                'in the Else case because displacement not done
                If e.X < 1 Or e.X > (PictureBoxVideo.Width - 1) Then DenyMoveX = True
                If e.Y < 1 Or e.Y > (PictureBoxVideo.Height - 1) Then DenyMoveY = True


                If mROIBoxMove.PreviousPos.X <> e.X And Not DenyMoveX Then
                    If mStretchZoomModeOn = False Then
                        newPos.X = PictureBoxVideo.PixelWidth * (e.X - mROIBoxMove.PreviousPos.X)
                    Else
                        PosPix.X = e.X
                        PosPix.Y = 0
                        PosPix = ConvertStretchedPixelToMM(PosPix)

                        PrevKeepPos2.X = mROIBoxMove.PreviousPos.X
                        PrevKeepPos2.Y = 0
                        PrevKeepPos2 = ConvertStretchedPixelToMM(PrevKeepPos2)

                        newPos.X = PosPix.X - PrevKeepPos2.X
                    End If
                End If

                If mROIBoxMove.PreviousPos.Y <> e.Y And Not DenyMoveY Then
                    If mStretchZoomModeOn = False Then
                        newPos.Y = PictureBoxVideo.PixelHeight * (mROIBoxMove.PreviousPos.Y - e.Y)
                    Else
                        PosPix.X = 0
                        PosPix.Y = e.Y
                        PosPix = ConvertStretchedPixelToMM(PosPix)

                        PrevKeepPos2.X = 0
                        PrevKeepPos2.Y = mROIBoxMove.PreviousPos.Y
                        PrevKeepPos2 = ConvertStretchedPixelToMM(PrevKeepPos2)

                        newPos.Y = PosPix.Y - PrevKeepPos2.Y
                    End If
                End If
                'Calculations in mm: Must take into account the zoom factor
                If (newPos.X <> 0 Or newPos.Y <> 0) Then
                    mSupervisor.RegionOfInterest.Offset(newPos.X, newPos.Y)

                End If

                ' Updated even when a move was denied, so the next drag step measures from where
                ' the mouse actually is.
                mROIBoxMove.PreviousPos.X = e.X
                mROIBoxMove.PreviousPos.Y = e.Y
            End If
            StartDelayedUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Ends any drag and restores the arrow cursor.
    ''' </summary>
    Private Sub PictureBoxVideo_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBoxVideo.MouseUp
        If mbROIBorderMoving Then
            Me.Cursor = Cursors.Arrow
            mbROIBorderMoving = False
            PictureBoxVideo.ROIVirtualMode = False
        ElseIf mbROIBoxMoving Then
            Me.Cursor = Cursors.Arrow
            mbROIBoxMoving = False
        End If
    End Sub

    Private Sub PictureBoxColorScale_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBoxColorScale.MouseDown
        'so following line is important to catch mouse wheel events in CodeWrkshp
        Me.Focus()

    End Sub

#Region "CursorsAlignedTo"

    ''' <summary>
    ''' Re-sends the stored factor, marking distances for recalculation once a matching frame
    ''' arrives.
    ''' </summary>
    Friend Sub TreatUnfreeze()
        SetScalingFactorChanged(mScalingFactor.X, mScalingFactor.Y)
    End Sub

    ''' <summary>
    ''' Setting updates this picture and asks the supervisor to pass the value to all pictures.
    ''' Unlike this setter, SetCursorAlignedToBySupervisor returns at once when the value is
    ''' unchanged and does not call back into the supervisor.
    ''' </summary>
    Friend Property CursorAlignedTo() As Integer
        Get
            Return mCursorAlignedTo
        End Get
        Set(ByVal Value As Integer)
            'Set all cursors alignment for all displayed pictures when variant CursorAlignedTo is modified
            'watchout infinite nested mutual call
            mCursorAlignedTo = Value

            PictureBoxVideo.CursorAlignedTo = Value
            mSupervisor.SetAllTwoDPictureCursorAlignedTo(Value)
            StartDelayedUpdate()
        End Set
    End Property


    Friend Sub SetCursorAlignedToBySupervisor(ByVal Value As Integer)
        'Function used to set properties of the current picture by the supervisor
        'and avoid infinite nested mutual call "mSupervisor.SetCursorAlignedToByAllTwoDPicture"
        If Value <> mCursorAlignedTo Then
            mCursorAlignedTo = Value
            PictureBoxVideo.CursorAlignedTo = Value
            'there is no unzoom in this case
            mPp.CursorAlignmentComboBox.SelectedIndex = Value
        End If
    End Sub

    Friend Sub CancelZoom()
        mSupervisor.SetUnzoom()
    End Sub
#End Region


    ''' <summary>
    ''' Records the factor and flags distance endpoints for recalculation. Update waits for a frame
    ''' with this magnification before acting on it.
    ''' </summary>
    Friend Overrides Sub SetScalingFactorChanged(ByVal dValueX As Double, ByVal dValueY As Double)
        ' ControlPanel calls this method to update scaling factor
        mScalingFactor.X = dValueX
        mScalingFactor.Y = dValueY
        mbUpdateP2PDistancesScalingChanged = True
        StartDelayedUpdate()
    End Sub


#Region "P2P Distances"
#Region "DistanceDialog Relationship"

    ''' <summary>
    ''' Adds one couple as a row in the dialog, opening the dialog first if needed. Distances are
    ''' the absolute millimetre differences and their hypotenuse, e.g. (0, 0) to (3, 4) gives 3, 4
    ''' and 5. Values show three decimals by default, two when any coordinate reaches 100, and one
    ''' at 1000.
    ''' </summary>
    Friend Sub AddP2PDataToDistanceDlg(ByVal nValue As Integer, ByVal CoupleInfo As P2PDistance.FullCoupleInfo)
        Dim data As New TwoDDistanceDialog.TwoDDistanceDialogData()
        Dim SensVectX As Double
        Dim SensVectY As Double
        Dim SensVectTot As Double
        Dim strFormat As String = "f3" 'number of digits after the decimal point

        If Me.mP2PDistances.mbTwoDDistanceDlgOn = False Then

            mTwoDDistanceDlg = New TwoDDistanceDialog
            mTwoDDistanceDlg.MdiParent = Me.MdiParent
            mTwoDDistanceDlg.Show()
            mTwoDDistanceDlg.SetParentHandle(Me)
            mTwoDDistanceDlg.SetCaption(Me.Text + " Distance Measurement")
            mTwoDDistanceDlg.SetLineColor(Me.mP2PDistances.mDistanceLinesColor)
            Me.mP2PDistances.mbTwoDDistanceDlgOn = True
        End If

        SensVectX = Math.Abs(CoupleInfo.mPosition1mm.X - CoupleInfo.mPosition2mm.X)
        SensVectY = Math.Abs(CoupleInfo.mPosition1mm.Y - CoupleInfo.mPosition2mm.Y)

        SensVectTot = Math.Sqrt(SensVectX ^ 2 + SensVectY ^ 2)

        data.nValue = nValue

        If Math.Abs(CoupleInfo.mPosition1mm.X) >= 1000 Or Math.Abs(CoupleInfo.mPosition1mm.Y) >= 1000 Or _
            Math.Abs(CoupleInfo.mPosition2mm.X) >= 1000 Or Math.Abs(CoupleInfo.mPosition2mm.Y) >= 1000 Then
            strFormat = "f1"
        ElseIf Math.Abs(CoupleInfo.mPosition1mm.X) >= 100 Or Math.Abs(CoupleInfo.mPosition1mm.Y) >= 100 Or _
        Math.Abs(CoupleInfo.mPosition2mm.X) >= 100 Or Math.Abs(CoupleInfo.mPosition2mm.Y) >= 100 Then
            strFormat = "f2"
        End If


        data.strEndpoint1 = CoupleInfo.mPosition1mm.X.ToString(strFormat) & " , " & CoupleInfo.mPosition1mm.Y.ToString(strFormat)
        data.strEndpoint2 = CoupleInfo.mPosition2mm.X.ToString(strFormat) & " , " & CoupleInfo.mPosition2mm.Y.ToString(strFormat)
        data.strDistanceX = SensVectX.ToString(strFormat)
        data.strDistanceY = SensVectY.ToString(strFormat)
        data.strTotalDistance = SensVectTot.ToString(strFormat)

        mTwoDDistanceDlg.AddCouple(nValue, data)

    End Sub

    ''' <summary>
    ''' Closing the dialog discards every measurement, including any half-made one.
    ''' </summary>
    Friend Sub SetDistanceDlgCLosed()
        mP2PDistances.mbTwoDDistanceDlgOn = False
        mP2PDistances.RemoveAllCouple()
        PictureBoxVideo.RemoveAllDistanceCouple()
        Me.ResetP2PTreatment()
        StartDelayedUpdate()
    End Sub

    ''' <summary>
    ''' Renumbers the kept couples from 0 upward, in the order of RemindList, whose values are old
    ''' indices; values 0, 2 and 3 become 0, 1 and 2. Couples are copied out first because
    ''' RemoveAllCouple clears them.
    ''' </summary>
    Friend Sub SetDistanceDlgRemindList(ByVal RemindList As SortedList)
        'Args is a sorted list associating the new Index list with the partial old Index one

        Dim nCount As Integer = 0
        Dim CoupleInfo As New P2PDistance.FullCoupleInfo
        Dim SavedInfo As Integer
        Dim i As Integer
        Dim word As Object
        Dim TempSortedList As New SortedList
        Try
            ' put in first temporary list the hashed couples

            'watch out bug remindlist not ordered when couples removed (Dist.ID ordered is wrong)
            ' however bug repeatable only when 2P couple simultaneously selected and displayed
            nCount = RemindList.Count
            For i = 0 To nCount - 1
                word = RemindList.GetByIndex(i)
                SavedInfo = CInt(word)
                CoupleInfo = mP2PDistances.GetCouple(SavedInfo)
                ' better to determine couple to be inserted before size and keep its original index
                TempSortedList.Add(i, CoupleInfo)
            Next

            mP2PDistances.RemoveAllCouple()
            For i = 0 To nCount - 1

                word = TempSortedList.GetByIndex(i)
                CoupleInfo = CType(word, P2PDistance.FullCoupleInfo)
                mP2PDistances.AddCouple(i, CoupleInfo)


            Next
            ReFillP2PDialogDistances()
            RefillP2PDrawingDistances()
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "SetDistanceDlgRemindList")
            End If
        End Try
        StartDelayedUpdate()
    End Sub
    ''' <summary>
    ''' Redraws existing lines in the new colour.
    ''' </summary>
    Friend Sub SetDistancesDlgColor(ByVal newcolor As Drawing.Color)

        mP2PDistances.mDistanceLinesColor = newcolor
        RefillP2PDrawingDistances()
        StartDelayedUpdate()
    End Sub

    ''' <summary>
    ''' Back to waiting for a first click, with no preview line.
    ''' </summary>
    Friend Sub ResetP2PTreatment()
        mP2PDistances.mbDistanceFirstClick = True
        mP2PDistances.mbDistancePreviewLine = False
        PictureBoxVideo.CancelP2PPreviewLine()
    End Sub

    ''' <summary>
    ''' Also drops any half-made measurement.
    ''' </summary>
    Public Overrides Sub CancelP2PDistances()
        If mP2PDistances.mbTwoDDistanceDlgOn = True Then
            mP2PDistances.mbTwoDDistanceDlgOn = False
            mTwoDDistanceDlg.Close()
        End If
        ResetP2PTreatment()
    End Sub

    ''' <summary>
    ''' Recomputes stored pixel endpoints from millimetres after a zoom change. Each millimetre
    ''' coordinate is scaled by the couple's stored factor over the current one; a stored 2 against
    ''' a current 1 doubles it. Lines are then rebuilt, and any half-made measurement is dropped.
    ''' </summary>
    Private Sub TreatP2PZoomChanged()
        Dim nCount As Integer = 0
        Dim CoupleInfo As New P2PDistance.FullCoupleInfo
        Dim scalfacX As Double
        Dim scalfacY As Double
        Dim i As Integer
        Dim TempSortedList As New SortedList

        Try
            ' watchout bug remindlist not ordered when couples removed (Dist.ID ordered is wrong)
            ' this code should reproduce it.
            nCount = mP2PDistances.Count
            For i = 0 To nCount - 1

                CoupleInfo = mP2PDistances.GetCouple(i)
                scalfacX = CoupleInfo.mScalingFactor.X / mScalingFactor.X
                scalfacY = CoupleInfo.mScalingFactor.Y / mScalingFactor.Y
                'Recalculate the pixel coordinates from mm coordinates scaling by the two factors
                'The i index list is consistent because new factors take into account possible two following updates 
                'case: scaling changes between 2 updates (IxonMode no)
                'When mSupervisor.SetScalingFactors -> mdisplays.SetScalingFactorChanged  -> mbUpdateP2PDistancesScalingChanged = True
                'between mbUpdateP2PDistancesZoomChanged = True and TreatP2PZoomChanged actually performed on next update?
                CoupleInfo.mPosition1pix.X = (scalfacX * CoupleInfo.mPosition1mm.X _
                                 - PictureBoxVideo.XOffCenter) / PictureBoxVideo.PixelWidth _
                                 + (Me.PictureBoxVideo.Width - 1) / 2.0#
                CoupleInfo.mPosition1pix.Y = (PictureBoxVideo.YOffCenter - scalfacY * CoupleInfo.mPosition1mm.Y) _
                                 / PictureBoxVideo.PixelHeight + (Me.PictureBoxVideo.Height - 1) / 2.0#

                CoupleInfo.mPosition2pix.X = (scalfacX * CoupleInfo.mPosition2mm.X _
                                 - PictureBoxVideo.XOffCenter) / PictureBoxVideo.PixelWidth _
                                 + (Me.PictureBoxVideo.Width - 1) / 2.0#
                CoupleInfo.mPosition2pix.Y = (PictureBoxVideo.YOffCenter - scalfacY * CoupleInfo.mPosition2mm.Y) _
                                 / PictureBoxVideo.PixelHeight + (Me.PictureBoxVideo.Height - 1) / 2.0#

                mP2PDistances.ReplaceCouple(i, CoupleInfo)


            Next
            RefillP2PDrawingDistances()

        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "TreatP2PZoomChanged")
            End If

        End Try
        Me.ResetP2PTreatment()
        StartDelayedUpdate()

    End Sub

    ''' <summary>
    ''' After an optical scaling change, keeps each couple's pixel ends and re-derives its
    ''' millimetres from them with the current conversion, then stores the current factor. The drawn
    ''' lines stay put while the dialog figures change.
    ''' </summary>
    Private Sub TreatP2POpticalScalingFactorChanged()
        Dim nCount As Integer = 0
        Dim CoupleInfo As New P2PDistance.FullCoupleInfo
        Dim i As Integer
        Dim TempSortedList As New SortedList
        Try
            ' watchout bug remindlist not ordered when couples removed (Dist.ID ordered is wrong)
            ' this code should reproduce it.
            nCount = mP2PDistances.Count
            For i = 0 To nCount - 1

                CoupleInfo = mP2PDistances.GetCouple(i)

                'Recalculate the mm coordinates from pixel coordinates scaling by the two factors
                'The i index list is consistent because new factors take into account possible two following updates 

                'Redraw the new beam width after scaling corresponding to the updated couple info
                CoupleInfo.mPosition1mm = Me.ConvertPixelToMM(CoupleInfo.mPosition1pix.X, CoupleInfo.mPosition1pix.Y)
                CoupleInfo.mPosition2mm = Me.ConvertPixelToMM(CoupleInfo.mPosition2pix.X, CoupleInfo.mPosition2pix.Y)

                CoupleInfo.mScalingFactor.X = Me.mScalingFactor.X
                CoupleInfo.mScalingFactor.Y = Me.mScalingFactor.Y

                mP2PDistances.ReplaceCouple(i, CoupleInfo)

            Next
            ReFillP2PDialogDistances()

        Catch ex As Exception

            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "TreatP2POpticalScalingFactorChanged")
            End If
        End Try
        Me.ResetP2PTreatment()
        StartDelayedUpdate()
    End Sub
    ''' <summary>
    ''' Rebuilds the dialog list from mP2PDistances, using list positions as indices.
    ''' </summary>
    Private Sub ReFillP2PDialogDistances()
        Dim nCount As Integer = mP2PDistances.Count
        Dim CoupleInfo As P2PDistance.FullCoupleInfo
        Dim i As Integer
        Try
            mTwoDDistanceDlg.ClearAll()
            For i = 0 To nCount - 1
                CoupleInfo = mP2PDistances.GetCouple(i)
                AddP2PDataToDistanceDlg(i, CoupleInfo)
            Next

        Catch ex As Exception

            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "ReFillP2PDialogDistances")
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Clears and redraws every distance line for the current zoom, crop and scaling. In stretch
    ''' mode, millimetres are mapped to frame pixels and then to stretched pixels. A pending preview
    ''' line also gets its first point re-anchored from its millimetre position.
    ''' </summary>
    Private Sub RefillP2PDrawingDistances()

        Dim CoupleInfo As New P2PDistance.FullCoupleInfo
        Dim nCount As Integer = mP2PDistances.Count
        Dim scalfacX As Double
        Dim scalfacY As Double
        Dim i As Integer
        Dim PrevKeepPos As New Aperture.DPoint
        Dim PrevKeepPos2 As New Aperture.DPoint
        Dim sPosMm As Double
        Dim sMmPos As Double
        Dim PrevKeepPos1stPreviewClick As New Aperture.DPoint


        Try
            'Refill distance line structure with points updated UNDER a new zoom value

            PictureBoxVideo.RemoveAllDistanceCouple()

            For i = 0 To nCount - 1
                CoupleInfo = mP2PDistances.GetCouple(i)

                'These scaling factors take into account possible two following updates 
                '(due to the possible asynchron behavior concerning update and line change at freeze)
                scalfacX = CoupleInfo.mScalingFactor.X / mScalingFactor.X
                scalfacY = CoupleInfo.mScalingFactor.Y / mScalingFactor.Y
                'Recalculate the pixel coordinates from mm coordinates scaling by the two factors
                'second identical scaling factors for the second couple of positions 
                If Not Me.mStretchZoomModeOn Then
                    PrevKeepPos.X = (scalfacX * CoupleInfo.mPosition1mm.X _
                                    - PictureBoxVideo.XOffCenter) / PictureBoxVideo.PixelWidth _
                                    + (Me.PictureBoxVideo.Width - 1) / 2.0#
                    PrevKeepPos.Y = (PictureBoxVideo.YOffCenter - scalfacY * CoupleInfo.mPosition1mm.Y) _
                                     / PictureBoxVideo.PixelHeight + (Me.PictureBoxVideo.Height - 1) / 2.0#

                    PrevKeepPos2.X = (scalfacX * CoupleInfo.mPosition2mm.X _
                                     - PictureBoxVideo.XOffCenter) / PictureBoxVideo.PixelWidth _
                                     + (Me.PictureBoxVideo.Width - 1) / 2.0#
                    PrevKeepPos2.Y = (PictureBoxVideo.YOffCenter - scalfacY * CoupleInfo.mPosition2mm.Y) _
                                     / PictureBoxVideo.PixelHeight + (Me.PictureBoxVideo.Height - 1) / 2.0#

                Else
                    PrevKeepPos.X = (scalfacX * CoupleInfo.mPosition1mm.X _
                                    - PictureBoxVideo.XOffCenter) / PictureBoxVideo.PixelWidth _
                                    + (mFrame.Width - 1) / 2.0#
                    PrevKeepPos.Y = (PictureBoxVideo.YOffCenter - scalfacY * CoupleInfo.mPosition1mm.Y) _
                                     / PictureBoxVideo.PixelHeight + (mFrame.Height - 1) / 2.0#

                    PrevKeepPos2.X = (scalfacX * CoupleInfo.mPosition2mm.X _
                                     - PictureBoxVideo.XOffCenter) / PictureBoxVideo.PixelWidth _
                                     + (mFrame.Width - 1) / 2.0#
                    PrevKeepPos2.Y = (PictureBoxVideo.YOffCenter - scalfacY * CoupleInfo.mPosition2mm.Y) _
                                     / PictureBoxVideo.PixelHeight + (mFrame.Height - 1) / 2.0#

                    ConvertPixelPosToStretched(PrevKeepPos, PrevKeepPos)
                    ConvertPixelPosToStretched(PrevKeepPos2, PrevKeepPos2)

                End If

                PictureBoxVideo.AddDistanceCouple(i, _
                New Drawing.Point(PrevKeepPos.X, PrevKeepPos.Y), _
                New Drawing.Point(PrevKeepPos2.X, PrevKeepPos2.Y), _
                Me.mP2PDistances.mDistanceLinesColor)

            Next
        Catch ex As Exception

            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "RefillP2PDrawingDistances")
            End If
        End Try
        If mP2PDistances.mbDistancePreviewLine Then
            sMmPos = mDrawingCoupleInfo.mPosition1mm.X
            sPosMm = mDrawingCoupleInfo.mPosition1mm.Y

            'Calculate the new pixel coordinates on First clicked position
            PrevKeepPos1stPreviewClick = ConvertMMToPixel(sMmPos, sPosMm)
            Me.ConvertPixelPosToStretched(PrevKeepPos1stPreviewClick, PrevKeepPos1stPreviewClick)

            'Update the older pixel coordinates for First clicked position before scaling with the new scaling factor
            mDrawingCoupleInfo.mPosition1pix.X = PrevKeepPos1stPreviewClick.X
            mDrawingCoupleInfo.mPosition1pix.Y = PrevKeepPos1stPreviewClick.Y

            'Update the first click point in case of preview line
            PictureBoxVideo.UpdateP2PPreviewLineFirstPoint( _
            New Drawing.Point(PrevKeepPos1stPreviewClick.X, PrevKeepPos1stPreviewClick.Y))

        End If

    End Sub

#End Region


    ''' <summary>
    ''' Writes each couple's millimetre and pixel endpoints to zz.log with three decimals.
    ''' </summary>
    Private Sub PrintP2PDistancesDebug()

        ' print each couple analysis in the file
        Dim nCount As Integer = mP2PDistances.Count
        Globals.MessMessage2("zz.log", "PrintP2PDistancesDebug")
        Globals.MessMessage2("zz.log", "pix width " + PictureBoxVideo.PixelWidth.ToString + " pix Height " + PictureBoxVideo.PixelHeight.ToString)
        Dim CoupleInfo As P2PDistance.FullCoupleInfo
        Dim i As Integer
        For i = 0 To nCount - 1

            CoupleInfo = mP2PDistances.GetCouple(i)
            Dim pos1 As String = CoupleInfo.mPosition1mm.X.ToString("f3") _
                       + " , " + CoupleInfo.mPosition1mm.Y.ToString("f3")
            Dim pos2 As String = CoupleInfo.mPosition2mm.X.ToString("f3") _
                       + " , " + CoupleInfo.mPosition2mm.Y.ToString("f3")
            Dim pos1pix As String = CoupleInfo.mPosition1pix.X.ToString("f3") _
                       + " , " + CoupleInfo.mPosition1pix.Y.ToString("f3")
            Dim pos2pix As String = CoupleInfo.mPosition2pix.X.ToString("f3") _
                       + " , " + CoupleInfo.mPosition2pix.Y.ToString("f3")
            Globals.MessMessage2("zz.log", i.ToString + " mm " + pos1 + " " + pos2)
            Globals.MessMessage2("zz.log", "  pix " + pos1pix + " " + pos2pix)
        Next

    End Sub

    ''' <summary>
    ''' Same output as above for a single couple, bracketed by start and end lines.
    ''' </summary>
    Private Sub PrintCoupleDebug(ByVal CoupleInfo As P2PDistance.FullCoupleInfo)
        ' print new couple analysis in the file
        Globals.MessMessage2("zz.log", "PrintCoupleDebug")


        Dim pos1 As String = CoupleInfo.mPosition1mm.X.ToString("f3") _
                       + " , " + CoupleInfo.mPosition1mm.Y.ToString("f3")
        Dim pos2 As String = CoupleInfo.mPosition2mm.X.ToString("f3") _
                   + " , " + CoupleInfo.mPosition2mm.Y.ToString("f3")
        Dim pos1pix As String = CoupleInfo.mPosition1pix.X.ToString("f3") _
                   + " , " + CoupleInfo.mPosition1pix.Y.ToString("f3")
        Dim pos2pix As String = CoupleInfo.mPosition2pix.X.ToString("f3") _
                   + " , " + CoupleInfo.mPosition2pix.Y.ToString("f3")
        Globals.MessMessage2("zz.log", " mm " + pos1 + " " + pos2)
        Globals.MessMessage2("zz.log", "  pix " + pos1pix + " " + pos2pix)
        Globals.MessMessage2("zz.log", "End PrintCoupleDebug")
    End Sub

    ''' <summary>
    ''' Closes the distance dialog along with this display.
    ''' </summary>
    Private Sub TwoDPicture_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        If mP2PDistances.mbTwoDDistanceDlgOn = True Then
            mP2PDistances.mbTwoDDistanceDlgOn = False
            mTwoDDistanceDlg.Close()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Adds a PNG capture of the open distance dialog to the report images. It is named from the
    ''' dialog's caption with spaces turned into underscores, and keyed by the list's current count
    ''' so it goes last. Returns False on exceptions and True otherwise, including when there is no
    ''' dialog.
    ''' </summary>
    Public Overrides Function ReportGetAdditionalInfoGraphical(ByVal strTempDirPath As String, _
                                ByRef ImagesList As System.Collections.SortedList) As Boolean
        Dim Ci As New Report.strcImageDescription
        Try
            Dim myimage As System.Drawing.Bitmap
            Dim imageFormat As Imaging.ImageFormat
            imageFormat = Imaging.ImageFormat.Png
            Dim KeyIndex1 As Object = ImagesList.Count
            Ci.bExists = False

            If mP2PDistances.mbTwoDDistanceDlgOn = True Then
                Ci.bExists = True
                myimage = CaptureWindowInside(mTwoDDistanceDlg)
                Dim strWindowText As String

                strWindowText = mTwoDDistanceDlg.Text
                strWindowText = strWindowText.Replace(Chr(32), "_")
                Ci.strImageName = strWindowText + ".png"
                Ci.nWidth = myimage.Width
                Ci.nHeight = myimage.Height
                Using str As New IO.FileStream(strTempDirPath + "\" + strWindowText + ".png", IO.FileMode.Create)
                    myimage.Save(str, imageFormat)
                End Using
                ImagesList.Add(KeyIndex1, Ci)
            End If

        Catch ex As IO.IOException
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "ReportGetAdditionalInfoGraphical 0")
            End If

            Ci.bExists = False
            Return False
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "ReportGetAdditionalInfoGraphical 1")

            End If
            Ci.bExists = False
            Return False
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Only full reference-comparison reports get text from this display. Other report types get an
    ''' empty, non-existent entry and False.
    ''' </summary>
    Friend Overrides Function ReportGetInfoText(ByVal ReportSettings As strcReportSettings, _
                        ByRef DisplayInfo As strcReportGetInfoText) As Boolean
        If ReportSettings.ReportType = ReportTypeEnum.Full Then
            Return (ReportGetInfoTextFull(ReportSettings, DisplayInfo))
        Else
            DisplayInfo.strDisplayText = ""
            DisplayInfo.strTitle = ""
            DisplayInfo.bDisplayInfoExist = False
            DisplayInfo.bWriteNoinfo = False
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns True either way; the text is filled only while the distance dialog is open.
    ''' </summary>
    Private Function ReportGetInfoTextFull(ByVal ReportSettings As strcReportSettings, _
                    ByRef DisplayInfo As strcReportGetInfoText) As Boolean

        DisplayInfo.strDisplayText = ""
        DisplayInfo.strTitle = ""
        DisplayInfo.bDisplayInfoExist = False
        DisplayInfo.bWriteNoinfo = False

        If Me.mP2PDistances.mbTwoDDistanceDlgOn = True Then
            ReportP2PDistancesGetInfoTextFull(ReportSettings, DisplayInfo)
            Return True
        End If

        Return True

    End Function

    ''' <summary>
    ''' Formats all couples either as fixed-width text (for the CSV report format) or as an HTML
    ''' table. The text matrix holds a header row plus one row per couple, six columns wide, with
    ''' widths from ReportFillArrayOfColumnLength. Report lines are numbered from 1.
    ''' </summary>
    Private Function ReportP2PDistancesGetInfoTextFull(ByVal ReportSettings As strcReportSettings, _
                ByRef DisplayInfo As strcReportGetInfoText) As Boolean


        Dim i As Integer

        Dim Indexmax As Integer = mP2PDistances.Count

        Dim CoupleInfo As P2PDistance.FullCoupleInfo
        Dim data As New TwoDDistanceDialog.TwoDDistanceDialogData()

        Dim strFormat As String = "f3"
        Dim strtitleTable As String

        Dim strHtmlPart1 As String

        Dim strHtmlRow As String

        Dim strHtmlQuote As String

        Dim strHtmlBlank5 As String

        strHtmlQuote = Chr(34) 'Chr(34) = "

        strHtmlBlank5 = "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"

        ' VB array bounds are upper bounds, so this is Indexmax + 1 rows by 6 columns.
        Dim MatrixDist(Indexmax, 5) As String

        Dim ColumnsWidth(MatrixDist.GetUpperBound(1)) As Integer

        strtitleTable = "Point To Point Measurement(s)"

        DisplayInfo.strDisplayText = "P2P Distances"
        DisplayInfo.bDisplayInfoExist = True
        DisplayInfo.strTitle = Me.Text
        DisplayInfo.bWriteNoinfo = False

        If ReportSettings.ReportFormat = ReportFormatEnum.Text Then
            'code to treat the beam data of the displayed picture 
            ' (generic part of this code has been reused)


            StoreLabelsInMatrix(MatrixDist)

            ReportFillArrayOfColumnLength(MatrixDist, 4, ColumnsWidth)

            DisplayInfo.strDisplayText = strtitleTable + vbCr

            For i = 0 To Indexmax

                DisplayInfo.strDisplayText = DisplayInfo.strDisplayText + CompleteWithBlank(MatrixDist(i, 0), ColumnsWidth(0), True)
                DisplayInfo.strDisplayText = DisplayInfo.strDisplayText + CompleteWithBlank(MatrixDist(i, 1), ColumnsWidth(1), True)
                DisplayInfo.strDisplayText = DisplayInfo.strDisplayText + CompleteWithBlank(MatrixDist(i, 2), ColumnsWidth(2), True)
                DisplayInfo.strDisplayText = DisplayInfo.strDisplayText + CompleteWithBlank(MatrixDist(i, 3), ColumnsWidth(3), True)
                DisplayInfo.strDisplayText = DisplayInfo.strDisplayText + CompleteWithBlank(MatrixDist(i, 4), ColumnsWidth(4), True)
                DisplayInfo.strDisplayText = DisplayInfo.strDisplayText + CompleteWithBlank(MatrixDist(i, 5), ColumnsWidth(5), True) + vbCr
            Next

        Else


            ' Every cell repeats the font tag and ends with non-breaking spaces as padding.
            strHtmlPart1 = "<font face=" + strHtmlQuote + "Arial" + strHtmlQuote + " size=" + strHtmlQuote + "2" + strHtmlQuote + ">"

            DisplayInfo.strDisplayText = "<table border=" + strHtmlQuote + "0" + strHtmlQuote + ">" + vbCr

            strHtmlRow = "  <tr>" + vbCr + "    <td colspan=" + strHtmlQuote + "6" + strHtmlQuote + ">" + strHtmlPart1
            strHtmlRow = strHtmlRow + strtitleTable + "  </tr>" + vbCr
            DisplayInfo.strDisplayText = DisplayInfo.strDisplayText + strHtmlRow

            strHtmlRow = "  <tr>" + vbCr
            strHtmlRow = strHtmlRow + "    <td>" + strHtmlPart1 + "Line" + strHtmlBlank5 + "</td>" + vbCr
            strHtmlRow = strHtmlRow + "    <td>" + strHtmlPart1 + "Total Distance" + strHtmlBlank5 + "</td>" + vbCr
            strHtmlRow = strHtmlRow + "    <td>" + strHtmlPart1 + "Endpoint1" + strHtmlBlank5 + "</td>" + vbCr
            strHtmlRow = strHtmlRow + "    <td>" + strHtmlPart1 + "Endpoint2" + strHtmlBlank5 + "</td>" + vbCr
            strHtmlRow = strHtmlRow + "    <td>" + strHtmlPart1 + "DistanceX" + strHtmlBlank5 + "</td>" + vbCr
            strHtmlRow = strHtmlRow + "    <td>" + strHtmlPart1 + "DistanceY" + strHtmlBlank5 + "</td>" + vbCr
            strHtmlRow = strHtmlRow + "  </tr>" + vbCr
            DisplayInfo.strDisplayText = DisplayInfo.strDisplayText + strHtmlRow + "  </tr>" + vbCr


            Try


                For i = 0 To Indexmax - 1

                    CoupleInfo = mP2PDistances.GetCouple(i)
                    Dim SensVectX As Double
                    Dim SensVectY As Double
                    Dim SensVectTot As Double
                    SensVectX = Math.Abs(CoupleInfo.mPosition1mm.X - CoupleInfo.mPosition2mm.X)
                    SensVectY = Math.Abs(CoupleInfo.mPosition1mm.Y - CoupleInfo.mPosition2mm.Y)
                    SensVectTot = Math.Sqrt(SensVectX ^ 2 + SensVectY ^ 2)

                    data.nValue = i + 1
                    If Math.Abs(CoupleInfo.mPosition1mm.X) >= 1000 Or Math.Abs(CoupleInfo.mPosition1mm.Y) >= 1000 Or _
                     Math.Abs(CoupleInfo.mPosition2mm.X) >= 1000 Or Math.Abs(CoupleInfo.mPosition2mm.Y) >= 1000 Then
                        strFormat = "f1"
                    ElseIf Math.Abs(CoupleInfo.mPosition1mm.X) >= 100 Or Math.Abs(CoupleInfo.mPosition1mm.Y) >= 100 Or _
                    Math.Abs(CoupleInfo.mPosition2mm.X) >= 100 Or Math.Abs(CoupleInfo.mPosition2mm.Y) >= 100 Then
                        strFormat = "f2"
                    End If

                    data.strEndpoint1 = CoupleInfo.mPosition1mm.X.ToString(strFormat) & " , " & CoupleInfo.mPosition1mm.Y.ToString(strFormat)
                    data.strEndpoint2 = CoupleInfo.mPosition2mm.X.ToString(strFormat) & " , " & CoupleInfo.mPosition2mm.Y.ToString(strFormat)
                    data.strDistanceX = SensVectX.ToString(strFormat)
                    data.strDistanceY = SensVectY.ToString(strFormat)
                    data.strTotalDistance = SensVectTot.ToString(strFormat)


                    strHtmlRow = "  <tr>" + vbCr
                    strHtmlRow = strHtmlRow + "    <td>" + strHtmlPart1 + data.nValue.ToString + strHtmlBlank5 + "</td>" + vbCr
                    strHtmlRow = strHtmlRow + "    <td>" + strHtmlPart1 + data.strTotalDistance + strHtmlBlank5 + "</td>" + vbCr
                    strHtmlRow = strHtmlRow + "    <td>" + strHtmlPart1 + data.strEndpoint1 + strHtmlBlank5 + "</td>" + vbCr
                    strHtmlRow = strHtmlRow + "    <td>" + strHtmlPart1 + data.strEndpoint2 + strHtmlBlank5 + "</td>" + vbCr
                    strHtmlRow = strHtmlRow + "    <td>" + strHtmlPart1 + data.strDistanceX + strHtmlBlank5 + "</td>" + vbCr
                    strHtmlRow = strHtmlRow + "    <td>" + strHtmlPart1 + data.strDistanceY + strHtmlBlank5 + "</td>" + vbCr
                    strHtmlRow = strHtmlRow + "  </tr>" + vbCr
                    DisplayInfo.strDisplayText = DisplayInfo.strDisplayText + strHtmlRow + "  </tr>" + vbCr

                Next
            Catch ex As Exception
                If LogErrors And LogExceptions Then
                    LogExceptionToErrorLog(ex, Me, "ReportP2PDistancesGetInfoTextFull")
                End If
            End Try
            DisplayInfo.strDisplayText = DisplayInfo.strDisplayText + "</table>" + vbCr + vbLf

        End If

        Return True

    End Function

    ''' <summary>
    ''' Fills row 0 with headers and row j + 1 with couple j, formatted as in the dialog. The matrix
    ''' must have at least Count + 1 rows and 6 columns.
    ''' </summary>
    Private Sub StoreLabelsInMatrix(ByRef matrix(,) As String)
        'This method produces data needed to be displayed in the Microsoft Excel application
        ' and stores it in a matrix (Array type defining a table (KeyX,KeyY), X and Y known by the program

        Dim nCount As Integer = mP2PDistances.Count

        Dim CoupleInfo As P2PDistance.FullCoupleInfo

        Dim data As New TwoDDistanceDialog.TwoDDistanceDialogData()

        Dim SensVectX As Double

        Dim SensVectY As Double

        Dim SensVectTot As Double

        Dim j As Integer

        Dim strFormat As String = "f3"

        'Used to store header of the file along columns(-> ToString to concatenate) 
        matrix(0, 0) = "Line"
        matrix(0, 1) = "Total Distance"
        matrix(0, 2) = "Endpoint1"
        matrix(0, 3) = "Endpoint2"
        matrix(0, 4) = "DistanceX"
        matrix(0, 5) = "DistanceY"

        Try

            For j = 0 To nCount - 1

                'Used to store the data according to the right header type: index is needed to identify which header is associated
                'to what has to be stored

                CoupleInfo = mP2PDistances.GetCouple(j)

                SensVectX = Math.Abs(CoupleInfo.mPosition1mm.X - CoupleInfo.mPosition2mm.X)

                SensVectY = Math.Abs(CoupleInfo.mPosition1mm.Y - CoupleInfo.mPosition2mm.Y)

                SensVectTot = Math.Sqrt(SensVectX ^ 2 + SensVectY ^ 2)

                data.nValue = j + 1
                If Math.Abs(CoupleInfo.mPosition1mm.X) >= 1000 Or Math.Abs(CoupleInfo.mPosition1mm.Y) >= 1000 Or _
                               Math.Abs(CoupleInfo.mPosition2mm.X) >= 1000 Or Math.Abs(CoupleInfo.mPosition2mm.Y) >= 1000 Then
                    strFormat = "f1"
                ElseIf Math.Abs(CoupleInfo.mPosition1mm.X) >= 100 Or Math.Abs(CoupleInfo.mPosition1mm.Y) >= 100 Or _
                    Math.Abs(CoupleInfo.mPosition2mm.X) >= 100 Or Math.Abs(CoupleInfo.mPosition2mm.Y) >= 100 Then
                    strFormat = "f2"
                End If

                data.strEndpoint1 = CoupleInfo.mPosition1mm.X.ToString(strFormat) & " , " & CoupleInfo.mPosition1mm.Y.ToString(strFormat)
                data.strEndpoint2 = CoupleInfo.mPosition2mm.X.ToString(strFormat) & " , " & CoupleInfo.mPosition2mm.Y.ToString(strFormat)
                data.strDistanceX = SensVectX.ToString(strFormat)
                data.strDistanceY = SensVectY.ToString(strFormat)
                data.strTotalDistance = SensVectTot.ToString(strFormat)

                matrix(j + 1, 0) = data.nValue.ToString
                matrix(j + 1, 1) = data.strTotalDistance
                matrix(j + 1, 2) = data.strEndpoint1
                matrix(j + 1, 3) = data.strEndpoint2
                matrix(j + 1, 4) = data.strDistanceX
                matrix(j + 1, 5) = data.strDistanceY

            Next

        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "ReportP2PDistancesGetInfoTextFull")
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Under master control, Default alignment enables the cursor controls and turns major/minor
    ''' markers off, while One hides the cursors and enables major/minor. Outside startup, the
    ''' previous choice carries over: a major/minor setting becomes cursor visibility, and cursor
    ''' visibility becomes the major/minor setting. Without master control every control is enabled.
    ''' Returns no value.
    ''' </summary>
    Public Overrides Function ApplyMasterSettings(Optional ByVal bStartup As Boolean = False)
        'Setup the master controller and slave every picture (overriding alignment)
        'Determine the alignment following variable gl_MasterAlignment

        If gl_bMasterControl = True Then 'master control
            If gl_MasterAlignment = AxisAligned.DefaultXY Then
                If Not bStartup Then
                    If mPp.MajorMinorCheckBox.Checked = True Then
                        mPp.CursorsCheckBox.Checked = True
                    End If
                    Me.ShowDefaultCursors = mPp.CursorsCheckBox.Checked
                End If
                mPp.MajorMinorCheckBox.Checked = False
            ElseIf gl_MasterAlignment = AxisAligned.MajorMinor Then
                If Not bStartup Then
                    mPp.MajorMinorCheckBox.Checked = Me.ShowDefaultCursors
                End If
                Me.ShowDefaultCursors = False
                mPp.CursorsCheckBox.Checked = False
            End If
            mPp.CursorsCheckBox.Enabled = (gl_MasterAlignment = AxisAligned.DefaultXY)
            mPp.CursorAlignmentComboBox.Enabled = (gl_MasterAlignment = AxisAligned.DefaultXY)
            mPp.MajorMinorCheckBox.Enabled = (gl_MasterAlignment = AxisAligned.MajorMinor)

        Else 'slave
            mPp.CursorsCheckBox.Enabled = True
            mPp.CursorAlignmentComboBox.Enabled = True
            mPp.MajorMinorCheckBox.Enabled = True

        End If

        StartDelayedUpdate()
    End Function

    ''' <summary>
    ''' Does two jobs. Once startup reaches step 4 with a frame, it stops and applies any deferred
    ''' stretch zoom. For ReInitializeZoom, it waits until the pixel width matches the stored one,
    ''' then reapplies the current zoom.
    ''' </summary>
    Private Sub TwoDTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TwoDTimer.Tick
        If mStartupStep = 4 Then
            If Not IsNothing(mFrame) Then
                TwoDTimer.Enabled = False
                If mbInitStretchFromOOI Then
                    mbInitStretchFromOOI = False
                    InitStretchFromOOI()
                End If
            End If
        End If

        'following treatment repeated until ZoomChange (zoom and pan) is inoperative        
        If mbReinitZoom Then
            If mFrame.PixelWidth = mStoreWitdh Then
                mbReinitZoom = False
                TwoDTimer.Enabled = False
                ' Assigning Zoom to itself rebuilds the layout for the current frame size.
                Me.Zoom = Me.Zoom
            End If
        End If

    End Sub
End Class
