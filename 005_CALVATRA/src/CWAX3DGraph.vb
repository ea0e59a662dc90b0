Option Explicit On 

''' <summary>
''' Shows each incoming frame as a 3D surface in the hosted graph control and mirrors the graph's
''' view state onto a tab page of the supervising control panel. Frames arrive through Update, which
''' samples the frame to a grid, rescales the axes with hysteresis, refreshes the color map and
''' plots, all while holding a mutex that the Closing handler also takes. Startup runs once from the
''' first paint, and only then are saved settings applied. InitPack and InitUnpack move the view
''' state to and from a hashtable.
''' </summary>
Friend Class CWAX3DGraph
    Inherits Display

    ''' <summary>
    ''' Rainbow1 maps onto the graph's custom color map, whose colors and values Update fills from a
    ''' color table. The other members map one to one onto the graph's built-in styles.
    ''' </summary>
    Public Enum ColorMapStyles
        Rainbow1
        ColorSpectrum
        GrayScale
        None
        Shaded
    End Enum

    ''' <summary>
    ''' The PlotStyle property converts these both ways. The settings table stores the value, and
    ''' InitUnpack parses it back from its string form with Enum.Parse.
    ''' </summary>
    Public Enum PlotStyles
        Point
        Line
        LinePoint
        HiddenLine
        CoutourLine
        Surface
        SurfaceLine
        SurfaceCountour
        SurfaceNormal
    End Enum

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region " local variables "

    ''' <summary>
    ''' Typed view of the same page object created in the constructor. Through WithEvents its events
    ''' can reach this class.
    ''' </summary>
    Private WithEvents mPp As CWAX3DGraphTabPage
    Private mCameraModel As Global.CameraModel
    ''' <summary>
    ''' Grid sampled from the latest frame; written and read only inside Update.
    ''' </summary>
    Private m3DData As Video.Surface3D

    ''' <summary>
    ''' Update holds this for its whole run, and the Closing handler also takes it, so closing waits
    ''' for a frame being drawn. Update only tries it without waiting, so frames that arrive while
    ''' it is held are dropped.
    ''' </summary>
    Private mCloseMutex As New System.Threading.Mutex

    ''' <summary>
    ''' Maps each selectable grid size (CSize) to its display text. InitializeWireDensityControl
    ''' rebuilds it, and Update looks sizes up here when the grid must shrink.
    ''' </summary>
    Private mWireDensity As New SortedList
    ''' <summary>
    ''' Number of sample points across and down the plotted grid, not pixel counts. Update halves
    ''' both until they fit the frame.
    ''' </summary>
    Private mWireDensityWidth As Integer
    Private mWireDensityHeight As Integer

    ''' <summary>
    ''' Last z-axis maximum (OldMax) and last x/y half range (OldAmx). An axis is rescaled only when
    ''' the new value is higher, or falls below 70 % of the stored one.
    ''' </summary>
    Private OldMax As Double
    Private OldAmx As Double

    ''' <summary>
    ''' Gates only the plot call in Update. Startup sets it and closing clears it; axes and color
    ''' map are still computed while it is false.
    ''' </summary>
    Private mContinuePlotting As Boolean

    ''' <summary>
    ''' While true, FillValuesCenterControl leaves the matching center box alone, so the per-frame
    ''' refresh does not overwrite its value.
    ''' </summary>
    Private mFocusViewXCenter As Boolean = False
    Private mFocusViewYCenter As Boolean = False
    Private mFocusViewZCenter As Boolean = False

    Private mScalingMethod As Global.ScalingMethod

    ''' <summary>
    ''' The Rainbow1 colors are built only on the first frame that uses that map, then reused.
    ''' </summary>
    Private mFirstUpdate As Boolean = True
    ''' <summary>
    ''' Number of color map entries. It also sets the default grid width for the FMVU_03MTM model.
    ''' </summary>
    Private Const mColorMapLen As Integer = 128
    Private mColorMapColors(mColorMapLen - 1) As Integer

    ''' <summary>
    ''' Magnification pair last given to SetScalingFactorChanged. Update compares each frame's
    ''' magnification with it.
    ''' </summary>
    Private mScalingFactor As New Aperture.DPoint
    ''' <summary>
    ''' Starts true, so the first frame whose magnification matches forces both axis groups to be
    ''' recalculated.
    ''' </summary>
    Private mbOpticalScalingChanged As Boolean = True

#End Region

#Region " Dispose, close "

    ''' <summary>
    ''' Keeps the saved settings table. It is applied only on the first paint, after Startup, by
    ''' InitUnpack.
    ''' </summary>
    Sub New(ByVal supervisor As ControlPanel, ByVal tbl As Hashtable)
        Me.New(supervisor)
        mInitTable = tbl
    End Sub

    ''' <summary>
    ''' Creates the tab page, adds it to the supervisor's tab control and selects it, then picks a
    ''' default grid size by camera model. FMVU_03MTM gets 128 by 3*128\4 = 96 with integer
    ''' division, KOLA_01 gets 200 by 150, and all others 80 by 60.
    ''' </summary>
    Friend Sub New(ByVal supervisor As ControlPanel)
        Me.New()

        mSupervisor = supervisor
        mPropertyPage = New CWAX3DGraphTabPage(Me, mSupervisor.VideoSource.Model)

        mSupervisor.TabControl1.SuspendLayout()
        mSupervisor.TabControl1.Controls.Add(mPropertyPage)
        mSupervisor.TabControl1.ResumeLayout()
        mSupervisor.TabControl1.SelectedTab = mPropertyPage

        mVideoSource = mSupervisor.VideoSource
        ' mCamera is set only for camera sources. Its VideoFormatChanged event rebuilds the grid
        ' size list.
        If TypeOf mVideoSource Is Video.Camera Then mCamera = CType(mVideoSource, Video.Camera)

        If mVideoSource.Model = Global.CameraModel.FMVU_03MTM Then
            mWireDensityWidth = mColorMapLen ' IEEE1394-1.0
            mWireDensityHeight = 3 * mWireDensityWidth \ 4
        ElseIf mVideoSource.Model = Global.CameraModel.KOLA_01 Then
            mWireDensityWidth = 200         ' KoalaHD1
            mWireDensityHeight = 150
        Else
            mWireDensityWidth = 80 'initiale Stuetzstellendichte
            mWireDensityHeight = 60
        End If

        ' Both the plotting flag and the thread loop stay off until Startup runs.
        mContinuePlotting = False
        mContinueThread = False
        mPp = CType(mPropertyPage, CWAX3DGraphTabPage)

        ' These summary entries are disabled on this display's page.
        mPp.CursorsCaptionLabel.Enabled = False
        mPp.CursorsLabel.Enabled = False
        mPp.ApertureCaptionLabel.Enabled = False
        mPp.ApertureLabel.Enabled = False
        mPp.RegionOfInterestCaptionLabel.Enabled = False
        mPp.RegionOfInterestLabel.Enabled = False
        mPp.FrameAveragingCaptionLabel.Enabled = False
        mPp.FrameAveragingLabel.Enabled = False
        mPp.SpatialFilteringCaptionLabel.Enabled = False
        mPp.SpatialFilteringLabel.Enabled = False
        mPp.UpdateBehaviorCaptionLabel.Enabled = False
        mPp.UpdateBehaviorLabel.Enabled = False
        mPp.DelayCaptionLabel.Enabled = False
        mPp.DelayLabel.Enabled = False

        ' Reads the current magnification into mScalingFactor. The first frame that matches it
        ' then triggers the forced axis rescale in Update.
        mSupervisor.getScalingFactor(mScalingFactor.X, mScalingFactor.Y)


        AddHandler mPp.PrintButton.Click, AddressOf Print
        AddHandler mPp.SaveButton.Click, AddressOf FileSave

        AddHandler mPp.FreezeButton.Click, AddressOf FreezeButton_Click

        ' Color map auto scaling is off. When Rainbow1 is selected, Update supplies the value
        ' breakpoints itself.
        AxCWGraph3D1.Plots.Item(1).ColorMapAutoScale = False

    End Sub

    ''' <summary>
    ''' Writes the view state after the base settings. Each center is saved as a fraction of its
    ''' axis range, so InitUnpack can map it onto whatever range the axes have by then. For example,
    ''' center 2 on an axis from -4 to 4 is stored as (2+4)/8 = 0.75. Hashtable.Add throws on a key
    ''' that already exists; any failure is logged, and the keys after it are not written.
    ''' </summary>
    Friend Overrides Sub InitPack(ByVal tbl As Hashtable)
        Try
            MyBase.InitPack(tbl)

            ' The grid size is stored as the combo box index, so it only means the same size when
            ' the list is rebuilt in the same order.
            tbl.Add("WireDensity", mPp.WireDensityComboBox.SelectedIndex)
            tbl.Add("ViewLatitude", ViewLatitude)
            tbl.Add("ViewLongitude", ViewLongitude)
            tbl.Add("Distance", mPp.DistanceDoubleTextBox.Value)
            tbl.Add("DistanceAuto", mPp.DistanceAutoCheckBox.Checked)
            tbl.Add("ViewXCenter", (ViewXCenter - AxCWGraph3D1.Axes.Item(1).Minimum) / (AxCWGraph3D1.Axes.Item(1).Maximum - AxCWGraph3D1.Axes.Item(1).Minimum))
            tbl.Add("ViewYCenter", (ViewYCenter - AxCWGraph3D1.Axes.Item(2).Minimum) / (AxCWGraph3D1.Axes.Item(2).Maximum - AxCWGraph3D1.Axes.Item(2).Minimum))
            tbl.Add("ViewZCenter", (ViewZCenter - AxCWGraph3D1.Axes.Item(3).Minimum) / (AxCWGraph3D1.Axes.Item(3).Maximum - AxCWGraph3D1.Axes.Item(3).Minimum))

            tbl.Add("PlotStyle", PlotStyle)
            tbl.Add("Perspective", Perspective)
            tbl.Add("ProjectionXZ", ProjectionXZ)
            tbl.Add("ProjectionYZ", ProjectionYZ)
            tbl.Add("GridsAxes", GridsAxes)
            tbl.Add("PlotLineWidth", PlotLineWidth)
            tbl.Add("FastDraw", FastDraw)
            tbl.Add("ColorMap", ColorMap)

            ' Colors are stored as four separate channels; InitUnpack rebuilds them with
            ' Color.FromArgb.
            tbl.Add("PlotAreaColorA", AxCWGraph3D1.PlotAreaColor.A)
            tbl.Add("PlotAreaColorR", AxCWGraph3D1.PlotAreaColor.R)
            tbl.Add("PlotAreaColorG", AxCWGraph3D1.PlotAreaColor.G)
            tbl.Add("PlotAreaColorB", AxCWGraph3D1.PlotAreaColor.B)

            tbl.Add("GridFrameColorA", AxCWGraph3D1.GridFrameColor.A)
            tbl.Add("GridFrameColorR", AxCWGraph3D1.GridFrameColor.R)
            tbl.Add("GridFrameColorG", AxCWGraph3D1.GridFrameColor.G)
            tbl.Add("GridFrameColorB", AxCWGraph3D1.GridFrameColor.B)

            ' Stored as the enum value. InitUnpack parses it back from its string form.
            tbl.Add("ScalingMethod", mScalingMethod)

        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitPack")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Each saved setting is applied in its own Try, so a missing or unparsable entry is logged and
    ''' the rest still load. Besides setting the graph, each step updates the matching page control
    ''' or label.
    ''' </summary>
    Protected Overrides Sub InitUnpack(ByVal tbl As Hashtable)
        Try
            MyBase.InitUnpack(tbl)
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 0")
            End If
        End Try

        Try
            ' Restored by index, so it needs the list that InitializeWireDensityControl fills
            ' during Startup. The first paint runs Startup before this method.
            If tbl.Contains("WireDensity") Then mPp.WireDensityComboBox.SelectedIndex = CInt(ExtractSettingFromHashtable(tbl, "WireDensity"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 1")
            End If
        End Try

        Try
            If tbl.Contains("ViewLatitude") Then
                ViewLatitude = CDbl(ExtractSettingFromHashtable(tbl, "ViewLatitude"))
                ' The page shows whole degrees, while the graph keeps the exact value.
                mPp.LatitudeIntegerTextBox.Value = CInt(ViewLatitude)
            End If
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 2")
            End If
        End Try

        Try
            If tbl.Contains("ViewLongitude") Then
                ViewLongitude = CDbl(ExtractSettingFromHashtable(tbl, "ViewLongitude"))
                mPp.LongitudeIntegerTextBox.Value = CInt(ViewLongitude)
            End If
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 3")
            End If
        End Try

        Try
            If tbl.Contains("Distance") Then
                ' The ViewDistance setter also clears the auto check box. The step after this
                ' restores that box from the table when the key exists, so the two steps must stay
                ' in this order.
                ViewDistance = CDbl(ExtractSettingFromHashtable(tbl, "Distance"))
                mPp.DistanceDoubleTextBox.Value = ViewDistance
            End If
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 4")
            End If
        End Try

        Try
            If tbl.Contains("DistanceAuto") Then
                mPp.DistanceAutoCheckBox.Checked = CBool(ExtractSettingFromHashtable(tbl, "DistanceAuto"))
            End If
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 5")
            End If
        End Try

        Try
            If tbl.Contains("ViewXCenter") Then
                ' Inverse of the fraction saved in InitPack. For example, 0.75 on an axis now
                ' running from -2 to 2 gives -2 + 0.75*4 = 1.
                ViewXCenter = CDbl(AxCWGraph3D1.Axes.Item(1).Minimum + ExtractSettingFromHashtable(tbl, "ViewXCenter") * (AxCWGraph3D1.Axes.Item(1).Maximum - AxCWGraph3D1.Axes.Item(1).Minimum))
                mPp.CenterXDoubleTextBox.Value = ViewXCenter
            End If
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 6")
            End If
        End Try

        Try
            If tbl.Contains("ViewYCenter") Then
                ViewYCenter = CDbl(AxCWGraph3D1.Axes.Item(2).Minimum + ExtractSettingFromHashtable(tbl, "ViewYCenter") * (AxCWGraph3D1.Axes.Item(2).Maximum - AxCWGraph3D1.Axes.Item(2).Minimum))
                mPp.CenterYDoubleTextBox.Value = ViewYCenter
            End If
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 7")
            End If
        End Try

        Try
            If tbl.Contains("ViewZCenter") Then
                ViewZCenter = CDbl(AxCWGraph3D1.Axes.Item(3).Minimum + ExtractSettingFromHashtable(tbl, "ViewZCenter") * (AxCWGraph3D1.Axes.Item(3).Maximum - AxCWGraph3D1.Axes.Item(3).Minimum))
                mPp.CenterZDoubleTextBox.Value = ViewZCenter
            End If
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 8")
            End If
        End Try

        Try
            If tbl.Contains("PlotStyle") Then
                ' Parsed from its string form. The label switches to the small font for names over
                ' 12 characters: SurfaceCountour (15) gets it, Surface (7) does not.
                PlotStyle = CType(System.Enum.Parse(GetType(PlotStyles), CStr(ExtractSettingFromHashtable(tbl, "PlotStyle"))), PlotStyles)
                mPp.PlotStyleLabel.Text = CType(PlotStyle, PlotStyles).ToString
                If mPp.PlotStyleLabel.Text.Length > 12 Then
                    mPp.PlotStyleLabel.Font = mPp.SmallFont
                Else
                    mPp.PlotStyleLabel.Font = mPp.NormalFont
                End If
            End If
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 9")
            End If
        End Try

        Try
            If tbl.Contains("Perspective") Then
                Perspective = CBool(ExtractSettingFromHashtable(tbl, "Perspective"))
                Select Case Perspective
                    Case True
                        mPp.PerspectiveLabel.Text = "On"
                    Case False
                        mPp.PerspectiveLabel.Text = "Off"
                End Select
            End If
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 10")
            End If
        End Try

        Try
            ' Either key alone is enough. A missing key keeps the graph's current value, and the
            ' label is always built from both.
            If tbl.Contains("ProjectionXZ") Or tbl.Contains("ProjectionYZ") Then
                If tbl.Contains("ProjectionXZ") Then ProjectionXZ = CBool(ExtractSettingFromHashtable(tbl, "ProjectionXZ"))
                If tbl.Contains("ProjectionYZ") Then ProjectionYZ = CBool(ExtractSettingFromHashtable(tbl, "ProjectionYZ"))
                If Not (ProjectionXZ) And Not (ProjectionYZ) Then
                    mPp.ProjectionsLabel.Text = "None"
                ElseIf ProjectionXZ And Not (ProjectionYZ) Then
                    mPp.ProjectionsLabel.Text = "XZ"
                ElseIf Not (ProjectionXZ) And ProjectionYZ Then
                    mPp.ProjectionsLabel.Text = "YZ"
                ElseIf ProjectionXZ And ProjectionYZ Then
                    ' The doubled ampersand shows as a single one, because a Windows Forms label
                    ' otherwise treats it as a mnemonic prefix.
                    mPp.ProjectionsLabel.Text = "XZ && YZ"
                End If
            End If
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 11")
            End If
        End Try

        Try
            If tbl.Contains("GridsAxes") Then
                GridsAxes = CBool(ExtractSettingFromHashtable(tbl, "GridsAxes"))
                Select Case GridsAxes
                    Case True
                        mPp.GridsAxesLabel.Text = "On"
                    Case False
                        mPp.GridsAxesLabel.Text = "Off"
                End Select
            End If
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 12")
            End If
        End Try

        Try
            If tbl.Contains("PlotLineWidth") Then
                PlotLineWidth = CDbl(ExtractSettingFromHashtable(tbl, "PlotLineWidth"))
                mPp.LineWidthLabel.Text = CStr(PlotLineWidth)
            End If
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 13")
            End If
        End Try

        Try
            If tbl.Contains("FastDraw") Then
                FastDraw = CBool(ExtractSettingFromHashtable(tbl, "FastDraw"))
                Select Case FastDraw
                    Case True
                        mPp.FastDrawLabel.Text = "On"
                    Case False
                        mPp.FastDrawLabel.Text = "Off"
                End Select
            End If
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 14")
            End If
        End Try

        Try
            If tbl.Contains("ColorMap") Then
                ColorMap = CType(System.Enum.Parse(GetType(ColorMapStyles), CStr(ExtractSettingFromHashtable(tbl, "ColorMap"))), ColorMapStyles)
                mPp.ColorMapLabel.Text = CType(ColorMap, ColorMapStyles).ToString
                ' Only this name gets a space for display. The length check that follows then
                ' picks the font, as for plot styles.
                If mPp.ColorMapLabel.Text = "Rainbow1" Then mPp.ColorMapLabel.Text = "Rainbow 1"
                If mPp.ColorMapLabel.Text.Length > 12 Then
                    mPp.ColorMapLabel.Font = mPp.SmallFont
                Else
                    mPp.ColorMapLabel.Font = mPp.NormalFont
                End If
            End If
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 15")
            End If
        End Try

        Try
            ' All of R, G and B must be present. Alpha defaults to 255 (opaque) when the table has
            ' no alpha entry.
            If tbl.Contains("PlotAreaColorR") And tbl.Contains("PlotAreaColorG") And tbl.Contains("PlotAreaColorB") Then
                Dim r, g, b, a As Integer

                a = 255
                If tbl.Contains("PlotAreaColorA") Then a = CInt(ExtractSettingFromHashtable(tbl, "PlotAreaColorA"))
                If tbl.Contains("PlotAreaColorR") Then r = CInt(ExtractSettingFromHashtable(tbl, "PlotAreaColorR"))
                If tbl.Contains("PlotAreaColorG") Then g = CInt(ExtractSettingFromHashtable(tbl, "PlotAreaColorG"))
                If tbl.Contains("PlotAreaColorB") Then b = CInt(ExtractSettingFromHashtable(tbl, "PlotAreaColorB"))
                AxCWGraph3D1.PlotAreaColor = Drawing.Color.FromArgb(a, r, g, b)
                mPp.PlotAreaColorLabel.BackColor = AxCWGraph3D1.PlotAreaColor
            End If
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 16")
            End If
        End Try

        Try
            If tbl.Contains("GridFrameColorR") And tbl.Contains("GridFrameColorG") And tbl.Contains("GridFrameColorB") Then
                Dim r, g, b, a As Integer

                a = 255
                If tbl.Contains("GridFrameColorA") Then a = CInt(ExtractSettingFromHashtable(tbl, "GridFrameColorA"))
                If tbl.Contains("GridFrameColorR") Then r = CInt(ExtractSettingFromHashtable(tbl, "GridFrameColorR"))
                If tbl.Contains("GridFrameColorG") Then g = CInt(ExtractSettingFromHashtable(tbl, "GridFrameColorG"))
                If tbl.Contains("GridFrameColorB") Then b = CInt(ExtractSettingFromHashtable(tbl, "GridFrameColorB"))
                AxCWGraph3D1.GridFrameColor = Drawing.Color.FromArgb(a, r, g, b)
                ' Besides the graph, the page's grid color control is updated through
                ' SetGridPlaneColor.
                mPp.SetGridPlaneColor(AxCWGraph3D1.GridFrameColor)
            End If
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 17")
            End If
        End Try

        Try
            If tbl.Contains("ScalingMethod") Then _
                mScalingMethod = CType(System.Enum.Parse(GetType(Global.ScalingMethod), CStr(ExtractSettingFromHashtable(tbl, "ScalingMethod"))), Global.ScalingMethod)
                ' This line is outside the single-line If, so the label shows the current method
                ' even when the key is absent.
                mPp.WireDensityMethodLabel.Text = CType(mScalingMethod, Global.ScalingMethod).ToString
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 3")
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Empty override; nothing is read from the table at the early stage.
    ''' </summary>
    Protected Overrides Sub InitUnpackEarly(ByVal tbl As Hashtable)

    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' This setter, like the grid size setters, restarts the delayed update only when the value
    ''' actually changes, so assigning the same value causes no redraw.
    ''' </summary>
    Friend Property ScaleMethod() As Global.ScalingMethod
        Get
            Return mScalingMethod
        End Get
        Set(ByVal Value As Global.ScalingMethod)
            If Value <> mScalingMethod Then
                mScalingMethod = Value
                StartDelayedUpdate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the live list, not a copy, so callers see later rebuilds.
    ''' </summary>
    Friend ReadOnly Property WireDensityList() As SortedList
        Get
            Return (mWireDensity)
        End Get
    End Property

    Friend Property WireDensityWidth() As Integer
        Get
            Return mWireDensityWidth
        End Get
        Set(ByVal Value As Integer)
            If mWireDensityWidth <> Value Then
                mWireDensityWidth = Value
                StartDelayedUpdate()
            End If
        End Set
    End Property

    Friend Property WireDensityHeight() As Integer
        Get
            Return mWireDensityHeight
        End Get
        Set(ByVal Value As Integer)
            If mWireDensityHeight <> Value Then
                mWireDensityHeight = Value
                StartDelayedUpdate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The view properties pass straight through to the graph control. They therefore also reflect
    ''' changes made by mouse rotation, zoom and pan.
    ''' </summary>
    Friend Property ViewLatitude() As Double
        Get
            Return AxCWGraph3D1.ViewLatitude()
        End Get
        Set(ByVal Lat As Double)
            AxCWGraph3D1.ViewLatitude() = Lat
        End Set
    End Property

    Friend Property ViewLongitude() As Double
        Get
            Return AxCWGraph3D1.ViewLongitude()
        End Get
        Set(ByVal Lon As Double)
            AxCWGraph3D1.ViewLongitude() = Lon
        End Set
    End Property

    ''' <summary>
    ''' Setting a fixed distance always clears the auto check box on the page, the same as a mouse
    ''' zoom does.
    ''' </summary>
    Friend Property ViewDistance() As Double
        Get
            Return AxCWGraph3D1.ViewDistance()
        End Get
        Set(ByVal Db As Double)
            AxCWGraph3D1.ViewDistance() = Db
            mPp.DistanceAutoCheckBox.Checked = False
        End Set
    End Property

    ''' <summary>
    ''' After switching, the page shows the distance the graph now reports.
    ''' </summary>
    Friend Property ViewAutoDistance() As Boolean
        Get
            Return AxCWGraph3D1.ViewAutoDistance()
        End Get
        Set(ByVal ABe As Boolean)
            AxCWGraph3D1.ViewAutoDistance() = ABe
            mPp.DistanceDoubleTextBox.Value = AxCWGraph3D1.ViewDistance()
        End Set
    End Property

    Friend Property ViewXCenter() As Double
        Get
            Return AxCWGraph3D1.ViewXCenter()
        End Get
        Set(ByVal Xo As Double)
            AxCWGraph3D1.ViewXCenter() = Xo
        End Set
    End Property

    Friend Property ViewYCenter() As Double
        Get
            Return AxCWGraph3D1.ViewYCenter()
        End Get
        Set(ByVal Yo As Double)
            AxCWGraph3D1.ViewYCenter() = Yo
        End Set
    End Property

    Friend Property ViewZCenter() As Double
        Get
            Return AxCWGraph3D1.ViewZCenter()
        End Get
        Set(ByVal Zo As Double)
            AxCWGraph3D1.ViewZCenter() = Zo
        End Set
    End Property

    ''' <summary>
    ''' Only stores the flag. FillValuesCenterControl reads it on every frame.
    ''' </summary>
    Friend Property FocusViewXCenter() As Boolean
        Get
            Return mFocusViewXCenter
        End Get
        Set(ByVal Value As Boolean)
            mFocusViewXCenter = Value
        End Set
    End Property

    Friend Property FocusViewYCenter() As Boolean
        Get
            Return mFocusViewYCenter
        End Get
        Set(ByVal Value As Boolean)
            mFocusViewYCenter = Value
        End Set
    End Property

    Friend Property FocusViewZCenter() As Boolean
        Get
            Return mFocusViewZCenter
        End Get
        Set(ByVal Value As Boolean)
            mFocusViewZCenter = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter compares the graph's style against one value after another. The setter leaves at
    ''' the first match through Exit Property.
    ''' </summary>
    Friend Property PlotStyle() As PlotStyles
        Get
            If AxCWGraph3D1.Plots.Item(1).Style = CW3DGraphLib.CWPlot3DStyles.cwPoint Then Return (PlotStyles.Point)
            If AxCWGraph3D1.Plots.Item(1).Style = CW3DGraphLib.CWPlot3DStyles.cwLine Then Return (PlotStyles.Line)
            If AxCWGraph3D1.Plots.Item(1).Style = CW3DGraphLib.CWPlot3DStyles.cwLinePoint Then Return (PlotStyles.LinePoint)
            If AxCWGraph3D1.Plots.Item(1).Style = CW3DGraphLib.CWPlot3DStyles.cwHiddenLine Then Return (PlotStyles.HiddenLine)
            If AxCWGraph3D1.Plots.Item(1).Style = CW3DGraphLib.CWPlot3DStyles.cwContourLine Then Return (PlotStyles.CoutourLine)
            If AxCWGraph3D1.Plots.Item(1).Style = CW3DGraphLib.CWPlot3DStyles.cwSurface Then Return (PlotStyles.Surface)
            If AxCWGraph3D1.Plots.Item(1).Style = CW3DGraphLib.CWPlot3DStyles.cwSurfaceLine Then Return (PlotStyles.SurfaceLine)
            If AxCWGraph3D1.Plots.Item(1).Style = CW3DGraphLib.CWPlot3DStyles.cwSurfaceContour Then Return (PlotStyles.SurfaceCountour)
            If AxCWGraph3D1.Plots.Item(1).Style = CW3DGraphLib.CWPlot3DStyles.cwSurfaceNormal Then Return (PlotStyles.SurfaceNormal)
        End Get
        Set(ByVal Ps As PlotStyles)
            If Ps = PlotStyles.Point Then AxCWGraph3D1.Plots.Item(1).Style() = CW3DGraphLib.CWPlot3DStyles.cwPoint : Exit Property
            If Ps = PlotStyles.Line Then AxCWGraph3D1.Plots.Item(1).Style() = CW3DGraphLib.CWPlot3DStyles.cwLine : Exit Property
            If Ps = PlotStyles.LinePoint Then AxCWGraph3D1.Plots.Item(1).Style() = CW3DGraphLib.CWPlot3DStyles.cwLinePoint : Exit Property
            If Ps = PlotStyles.HiddenLine Then AxCWGraph3D1.Plots.Item(1).Style() = CW3DGraphLib.CWPlot3DStyles.cwHiddenLine : Exit Property
            If Ps = PlotStyles.CoutourLine Then AxCWGraph3D1.Plots.Item(1).Style() = CW3DGraphLib.CWPlot3DStyles.cwContourLine : Exit Property
            If Ps = PlotStyles.Surface Then AxCWGraph3D1.Plots.Item(1).Style() = CW3DGraphLib.CWPlot3DStyles.cwSurface : Exit Property
            If Ps = PlotStyles.SurfaceLine Then AxCWGraph3D1.Plots.Item(1).Style() = CW3DGraphLib.CWPlot3DStyles.cwSurfaceLine : Exit Property
            If Ps = PlotStyles.SurfaceCountour Then AxCWGraph3D1.Plots.Item(1).Style() = CW3DGraphLib.CWPlot3DStyles.cwSurfaceContour : Exit Property
            If Ps = PlotStyles.SurfaceNormal Then AxCWGraph3D1.Plots.Item(1).Style() = CW3DGraphLib.CWPlot3DStyles.cwSurfaceNormal : Exit Property
        End Set
    End Property

    ''' <summary>
    ''' True only for perspective projection; any other style reads as False. Setting False selects
    ''' orthographic projection.
    ''' </summary>
    Friend Property Perspective() As Boolean
        Get
            Return AxCWGraph3D1.ProjectionStyle = CW3DGraphLib.CWGraph3DProjectionStyles.cwPerspective
        End Get
        Set(ByVal Persp As Boolean)
            If Persp Then
                AxCWGraph3D1.ProjectionStyle() = CW3DGraphLib.CWGraph3DProjectionStyles.cwPerspective
            Else
                AxCWGraph3D1.ProjectionStyle() = CW3DGraphLib.CWGraph3DProjectionStyles.cwOrthographic
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads only the XY grid but sets all three planes. The getter therefore speaks for all of
    ''' them only as long as the planes are changed only here.
    ''' </summary>
    Friend Property GridsAxes() As Boolean
        Get
            Return AxCWGraph3D1.GridXY()
        End Get
        Set(ByVal Persp As Boolean)
            AxCWGraph3D1.GridXY() = Persp
            AxCWGraph3D1.GridXZ() = Persp
            AxCWGraph3D1.GridYZ() = Persp
        End Set
    End Property

    Friend Property ProjectionXZ() As Boolean
        Get
            Return AxCWGraph3D1.Plots.Item(1).ProjectionXZ()
        End Get
        Set(ByVal PrjXZ As Boolean)
            AxCWGraph3D1.Plots.Item(1).ProjectionXZ() = PrjXZ
        End Set
    End Property

    Friend Property ProjectionYZ() As Boolean
        Get
            Return AxCWGraph3D1.Plots.Item(1).ProjectionYZ()
        End Get
        Set(ByVal PrjYZ As Boolean)
            AxCWGraph3D1.Plots.Item(1).ProjectionYZ() = PrjYZ
        End Set
    End Property

    Friend Property PlotLineWidth() As Double
        Get
            Return AxCWGraph3D1.Plots.Item(1).LineWidth()
        End Get
        Set(ByVal LW As Double)
            AxCWGraph3D1.Plots.Item(1).LineWidth() = LW
        End Set
    End Property

    Friend Property FastDraw() As Boolean
        Get
            Return AxCWGraph3D1.FastDraw()
        End Get
        Set(ByVal FD As Boolean)
            AxCWGraph3D1.FastDraw() = FD
        End Set
    End Property

    ''' <summary>
    ''' Rainbow1 corresponds to the graph's custom style. Its values and colors are written on every
    ''' frame in Update.
    ''' </summary>
    Friend Property ColorMap() As ColorMapStyles
        Get
            If AxCWGraph3D1.Plots.Item(1).ColorMapStyle = CW3DGraphLib.CWColorMapStyles.cwCustom Then Return ColorMapStyles.Rainbow1
            If AxCWGraph3D1.Plots.Item(1).ColorMapStyle = CW3DGraphLib.CWColorMapStyles.cwColorSpectrum Then Return ColorMapStyles.ColorSpectrum
            If AxCWGraph3D1.Plots.Item(1).ColorMapStyle = CW3DGraphLib.CWColorMapStyles.cwGrayScale Then Return ColorMapStyles.GrayScale
            If AxCWGraph3D1.Plots.Item(1).ColorMapStyle = CW3DGraphLib.CWColorMapStyles.cwNone Then Return ColorMapStyles.None
            If AxCWGraph3D1.Plots.Item(1).ColorMapStyle = CW3DGraphLib.CWColorMapStyles.cwShaded Then Return ColorMapStyles.Shaded
        End Get
        Set(ByVal CMS As ColorMapStyles)
            If CMS = ColorMapStyles.Rainbow1 Then AxCWGraph3D1.Plots.Item(1).ColorMapStyle() = CW3DGraphLib.CWColorMapStyles.cwCustom : Exit Property
            If CMS = ColorMapStyles.ColorSpectrum Then AxCWGraph3D1.Plots.Item(1).ColorMapStyle() = CW3DGraphLib.CWColorMapStyles.cwColorSpectrum : Exit Property
            If CMS = ColorMapStyles.GrayScale Then AxCWGraph3D1.Plots.Item(1).ColorMapStyle() = CW3DGraphLib.CWColorMapStyles.cwGrayScale : Exit Property
            If CMS = ColorMapStyles.None Then AxCWGraph3D1.Plots.Item(1).ColorMapStyle() = CW3DGraphLib.CWColorMapStyles.cwNone : Exit Property
            If CMS = ColorMapStyles.Shaded Then AxCWGraph3D1.Plots.Item(1).ColorMapStyle() = CW3DGraphLib.CWColorMapStyles.cwShaded : Exit Property
        End Set
    End Property

#End Region

#Region " Cyclic update "

    ''' <summary>
    ''' Per frame: shrink the grid to fit the frame, sample the frame, rescale the axes, refresh the
    ''' color map, mirror the view center to the page, then plot. If another thread holds the close
    ''' mutex, the whole step is skipped.
    ''' </summary>
    Friend Overrides Sub Update(ByVal frame As Video.VideoFrame)

        MyBase.Update(frame)

        ' Halves both grid dimensions until they fit the frame. For example, 200 by 150 on a 160
        ' by 120 frame becomes 100 by 75; CInt rounds halves to even, so a further halving turns
        ' 75 into 38. The combo box is then pointed at the list entry for the new size.
        While mWireDensityWidth > mFrame.Width Or mWireDensityHeight > mFrame.Height
            mWireDensityWidth = CInt(mWireDensityWidth / 2)
            mWireDensityHeight = CInt(mWireDensityHeight / 2)
            mPp.WireDensityComboBox.SelectedItem = mWireDensity.Item(New CSize(mWireDensityWidth, mWireDensityHeight))
        End While

        ' With a zero timeout the call returns at once. When the mutex is held, for example by
        ' Closing, this frame is dropped.
        Dim m As Boolean = mCloseMutex.WaitOne(0, False)
        If m Then
            Try
                '##############################################################
                ' Zeichnung der Aufnahmeobjektivebene

                Dim fxi, fz, fExponent, fMantisse As Double
                Dim l As Boolean

                ' Samples the frame into a grid of the chosen size. It passes the grid-to-frame
                ' size ratios, zero offsets and the chosen scaling method.
                m3DData = frame.Get3DSurface(CInt(mWireDensityWidth), CInt(mWireDensityHeight), CDbl(mWireDensityWidth) / CDbl(frame.Width), CDbl(mWireDensityHeight) / CDbl(frame.Height), 0.0, 0.0, mScalingMethod)

                ' Takes the last X coordinate and the first Y coordinate and keeps the one of
                ' larger magnitude. That value becomes the half range of both horizontal axes, so
                ' X and Y share one symmetric range.
                fxi = m3DData.X(m3DData.X.GetUpperBound(0))
                fz = m3DData.Y(m3DData.Y.GetLowerBound(0))
                If Math.Abs(fxi) < Math.Abs(fz) Then fxi = fz

                l = False

                ' Rounds the half range up to a tidy value. Mantissas 1 and 4 to 10 stay whole,
                ' mantissa 3 moves to halves and mantissa 2 to fifths. For example, 3.7 becomes 4;
                ' 2.3 rounds up to mantissa 3 and becomes ceil(4.6)/2 = 2.5; 1.3 rounds up to
                ' mantissa 2 and becomes ceil(6.5)/5 = 1.4.
                fExponent = Math.Pow(10, Math.Floor(Math.Log10(fxi)))
                fMantisse = Math.Ceiling(fxi / fExponent)

                Select Case fMantisse
                    Case 3 : fMantisse = Math.Ceiling(2 * fxi / fExponent) / 2
                    Case 2 : fMantisse = Math.Ceiling(5 * fxi / fExponent) / 5
                End Select

                fxi = fMantisse * fExponent
                ' l is true on a frame whose magnification equals the stored scaling factor while
                ' the change flag is set. It forces both axis groups to rescale, and the flag is
                ' cleared once used.
                l = (mbOpticalScalingChanged And (frame.XMagnification = mScalingFactor.X) And (frame.YMagnification = mScalingFactor.Y))

                ' Otherwise the axes are rescaled only when the new half range exceeds the old one
                ' or drops below 70 % of it. With an old value of 4, a new 2.5 (below 2.8)
                ' rescales but 3 does not, so small changes between frames leave the axes still.
                If l Or ((fxi > OldAmx) Or (fxi < 0.7 * OldAmx)) Then
                    If l Then mbOpticalScalingChanged = False
                    OldAmx = fxi
                    AxCWGraph3D1.Axes.Item(1).Minimum = -fxi
                    AxCWGraph3D1.Axes.Item(1).Maximum = fxi
                    AxCWGraph3D1.Axes.Item(2).Minimum = -fxi
                    AxCWGraph3D1.Axes.Item(2).Maximum = fxi
                    ' The major tick count depends on the mantissa. A value of 7 gives 14
                    ' divisions over -7..7 (step 1), 2.5 gives 10 over -2.5..2.5 (step 0.5), and
                    ' 1.4 gives 14 over -1.4..1.4 (step 0.2).
                    If fMantisse > 4.5 Then
                        AxCWGraph3D1.Axes.Item(1).Ticks.MajorDivisions = Math.Round(2 * fMantisse)
                        AxCWGraph3D1.Axes.Item(2).Ticks.MajorDivisions = Math.Round(2 * fMantisse)
                        AxCWGraph3D1.Axes.Item(1).Ticks.MinorDivisions = 5
                        AxCWGraph3D1.Axes.Item(2).Ticks.MinorDivisions = 5
                    ElseIf fMantisse > 1.9 Then
                        AxCWGraph3D1.Axes.Item(1).Ticks.MajorDivisions = Math.Round(4 * fMantisse)
                        AxCWGraph3D1.Axes.Item(2).Ticks.MajorDivisions = Math.Round(4 * fMantisse)
                        AxCWGraph3D1.Axes.Item(1).Ticks.MinorDivisions = 5
                        AxCWGraph3D1.Axes.Item(2).Ticks.MinorDivisions = 5
                    Else
                        AxCWGraph3D1.Axes.Item(1).Ticks.MajorDivisions = Math.Round(10 * fMantisse)
                        AxCWGraph3D1.Axes.Item(2).Ticks.MajorDivisions = Math.Round(10 * fMantisse)
                        AxCWGraph3D1.Axes.Item(1).Ticks.MinorDivisions = 2
                        AxCWGraph3D1.Axes.Item(2).Ticks.MinorDivisions = 2
                    End If
                End If

                '##############################################################
                ' Zeichnung der z-Achse

                Dim fz0, fPeakPowerDensity, fPeakPowerDensityCount As Double
                Dim ptPeakPos As Video.IPoint
                Dim st As Integer

                ' The peak power density is turned into percent. It is then divided by the raw
                ' pixel value at the peak and multiplied by 32768, giving the value a pixel count
                ' of 32768 would stand for at the same proportion. For example, a peak of 0.5 (50
                ' %) at pixel value 16384 gives 50 * 2 = 100.
                fPeakPowerDensity = 100.0 * frame.GetPeakPowerDensity ' Prozentangaben im IPP Aperture PD-Control
                ptPeakPos = frame.PeakPosition
                st = frame.Pixel(ptPeakPos.J, ptPeakPos.I)
                ' A zero pixel value at the peak leaves the z axis and color map as they are.
                If st <> 0 Then
                fz0 = fPeakPowerDensity * 32768.0 / st
                ' The unrounded value is kept for the color map breakpoints; the axis uses the
                ' rounded one.
                fPeakPowerDensityCount = fz0

                ' Same rounding as for the horizontal axes; 100 stays 100 (exponent 100, mantissa
                ' 1).
                fExponent = Math.Pow(10, Math.Floor(Math.Log10(fz0)))
                fMantisse = Math.Ceiling(fz0 / fExponent)

                ' nur Teiler von 100 zulassen, bzw. 1,2,4,5,6,10 bei Ganzzahlige Hauptunterteilung
                Select Case fMantisse
                    Case 3 : fMantisse = Math.Ceiling(2 * fz0 / fExponent) / 2
                    Case 2 : fMantisse = Math.Ceiling(5 * fz0 / fExponent) / 5
                End Select

                fz0 = fMantisse * fExponent

                ' Same forced rescale and 70 % band as above, but only the maximum is set, so the
                ' z minimum stays as the graph has it. Tick counts are half those used for x and
                ' y, because this range is not doubled. A mantissa of 1 gives 5 major divisions
                ' with 2 minor each.
                If l Or ((fz0 > OldMax) Or (fz0 < 0.7 * OldMax)) Then
                    OldMax = fz0
                    AxCWGraph3D1.Axes.Item(3).Maximum = fz0
                    If fMantisse > 4.5 Then
                        AxCWGraph3D1.Axes.Item(3).Ticks.MajorDivisions = Math.Round(fMantisse)
                        AxCWGraph3D1.Axes.Item(3).Ticks.MinorDivisions = 5
                    ElseIf fMantisse > 1.9 Then
                        AxCWGraph3D1.Axes.Item(3).Ticks.MajorDivisions = Math.Round(2 * fMantisse)
                        AxCWGraph3D1.Axes.Item(3).Ticks.MinorDivisions = 5
                    Else
                        AxCWGraph3D1.Axes.Item(3).Ticks.MajorDivisions = Math.Round(5 * fMantisse)
                        AxCWGraph3D1.Axes.Item(3).Ticks.MinorDivisions = 2
                    End If
                End If

                '##############################################################
                ' Farbcodierung

                If ColorMap = ColorMapStyles.Rainbow1 Then

                    ' The 128 colors are built once and reused. Entry i takes table index
                    ' CInt(i*256/128) = 2i, that is, every second entry of the table.
                    If mFirstUpdate Then
                        mFirstUpdate = False

                        Dim ct As New ColorTable.ColorTable(0)
                        Dim c As Color
                        Dim l1 As Long

                        With ct.Table()
                            For i As Integer = 0 To mColorMapLen - 1
                                l1 = System.Convert.ToInt64(.GetValue(CInt((i * 256) / mColorMapLen)))
                                ' Values above Int32.MaxValue lose 2^31 so they fit an Integer;
                                ' for example, 4278190080 becomes 2130706432. The color is then
                                ' rebuilt with red and blue swapped and alpha 255.
                                If l1 > System.Int32.MaxValue Then
                                    l1 -= 2147483648L
                                End If
                                c = Color.FromArgb(CType(l1, Integer))
                                mColorMapColors(i) = Color.FromArgb(c.B, c.G, c.R).ToArgb()
                            Next
                        End With
                    End If

                    ' Breakpoints are evenly spaced from zero up to just below the unrounded peak
                    ' count. With 100 they step by 100/128 = 0.78125 up to 127 * 0.78125 = 99.22,
                    ' so the last color starts just below the peak.
                    Dim Val(mColorMapLen - 1) As Double
                    Dim dv As Double
                    dv = fPeakPowerDensityCount / mColorMapLen

                    For i As Integer = 0 To mColorMapLen - 1
                        Val(i) = i * dv
                    Next
                    AxCWGraph3D1.Plots.Item(1).ColorMapValues = Val
                    AxCWGraph3D1.Plots.Item(1).ColorMapColors = mColorMapColors
                End If
                End If

                ' Mirrors the graph's view center into the page on every frame, except for boxes
                ' whose focus flag is set.
                FillValuesCenterControl()

                Try
                    ' Yields the rest of the time slice before the plot call.
                    System.Threading.Thread.Sleep(0)
                    ' Plotting is skipped before Startup and once closing has begun, but
                    ' mLastUpdated is still stamped.
                    If mContinuePlotting Then
                        AxCWGraph3D1.Plot3DSurface(m3DData.X, m3DData.Y, m3DData.Z)
                    End If
                    mLastUpdated = Now
                Catch ex As System.InvalidOperationException
                    If LogErrors And LogExceptions Then
                        LogExceptionToErrorLog(ex, Me, "Update 0")
                    End If
                Catch ex As System.ApplicationException
                    If LogErrors And LogExceptions Then
                        LogExceptionToErrorLog(ex, Me, "Update 1")
                    End If
                Catch ex As System.ExecutionEngineException
                    If LogErrors And LogExceptions Then
                        LogExceptionToErrorLog(ex, Me, "Update 2")
                    End If
                Catch ex As Exception
                    If LogErrors And LogExceptions Then
                        LogExceptionToErrorLog(ex, Me, "Update 3")
                    End If
                Finally

                End Try
            Catch ex As System.InvalidOperationException
                If LogErrors And LogExceptions Then
                    LogExceptionToErrorLog(ex, Me, "Update 4")
                End If
            Catch ex As System.ApplicationException
                If LogErrors And LogExceptions Then
                    LogExceptionToErrorLog(ex, Me, "Update 5")
                End If
            Catch ex As System.ExecutionEngineException
                If LogErrors And LogExceptions Then
                    LogExceptionToErrorLog(ex, Me, "Update 6")
                End If
            Catch ex As System.Runtime.InteropServices.COMException
                If LogErrors And LogExceptions Then
                    LogExceptionToErrorLog(ex, Me, "Update 7")
                End If
            Finally
                ' Runs on every path, including exceptions caught above, so other threads, among
                ' them the Closing handler, can take the mutex afterwards.
                mCloseMutex.ReleaseMutex()
            End Try
        End If

    End Sub
#End Region

#Region " startup "

    ''' <summary>
    ''' Enables plotting and, when mIndependentThread is set, starts Cycle on a lowest-priority
    ''' background thread. It always starts the ActivateMe thread, fills the grid size list, waits
    ''' 100 ms and requests a delayed update. Background threads do not keep the process alive after
    ''' the main thread ends.
    ''' </summary>
    Protected Overrides Sub Startup()
        mContinuePlotting = True
        If mIndependentThread Then
            mContinueThread = True
            mStart = New System.Threading.ThreadStart(AddressOf Cycle)
            mThread = New System.Threading.Thread(mStart)
            mThread.Name() = "calvatraCWAX3DGraphUpdate"
            mThread.IsBackground() = True
            mThread.Priority() = System.Threading.ThreadPriority.Lowest
            If LogErrors And LogThreadInfo Then LogEventToErrorLog("Next line starts thread ""calvatraCWAX3DGraphUpdate""", Me, "CWAX3DGraph_Load")
            mThread.Start()
            If LogErrors And LogThreadInfo Then LogEventToErrorLog("Previous line started thread ""calvatraCWAX3DGraphUpdate""", Me, "CWAX3DGraph_Load")
        End If

        mActivateMe = New System.Threading.Thread(AddressOf ActivateMe)
        mActivateMe.Name() = "calvatraCWAX3DGraphActivate"
        mActivateMe.IsBackground() = True
        If LogErrors And LogThreadInfo Then LogEventToErrorLog("Next line starts thread ""calvatraCWAX3DGraphActivate""", Me, "CWAX3DGraph_Load")
        mActivateMe.Start()

        ' initialize wire density control
        InitializeWireDensityControl()

        If LogErrors And LogThreadInfo Then LogEventToErrorLog("Previous line started thread ""calvatraCWAX3DGraphActivate""", Me, "CWAX3DGraph_Load")
        System.Threading.Thread.Sleep(100)

        StartDelayedUpdate()

    End Sub

    ''' <summary>
    ''' Fills the size list by camera model and passes the current width and height, so the page can
    ''' select the matching entry. For other sources, 1280 by 960 appears only at a height of
    ''' exactly 960, and 640 by 480 only from a height of 480 up.
    ''' </summary>
    Private Sub InitializeWireDensityControl()
        mWireDensity.Clear()
        If mVideoSource.Model = Global.CameraModel.FMVU_03MTM Then
            mWireDensity.Add(New CSize(1024, 768), "1024 x 768")
            mWireDensity.Add(New CSize(512, 384), "512 x 384")
            mWireDensity.Add(New CSize(256, 192), "256 x 192")
            mWireDensity.Add(New CSize(128, 96), "128 x 96")
            mWireDensity.Add(New CSize(64, 48), "64 x 48")
            mPp.FillWireDensityComboBox(mWireDensity, New CSize(mWireDensityWidth, mWireDensityHeight))
        ElseIf mVideoSource.Model = Global.CameraModel.KOLA_01 Then
            mWireDensity.Add(New CSize(1600, 1200), "1600 x 1200")
            mWireDensity.Add(New CSize(800, 600), "800 x 600")
            mWireDensity.Add(New CSize(400, 300), "400 x 300")
            mWireDensity.Add(New CSize(200, 150), "200 x 150")
            mWireDensity.Add(New CSize(100, 75), "100 x 75")
            mPp.FillWireDensityComboBox(mWireDensity, New CSize(mWireDensityWidth, mWireDensityHeight))
        Else
            If mVideoSource.Height = 960 Then mWireDensity.Add(New CSize(1280, 960), "1280 x 960")
            If mVideoSource.Height >= 480 Then mWireDensity.Add(New CSize(640, 480), "640 x 480")
            mWireDensity.Add(New CSize(320, 240), "320 x 240")
            mWireDensity.Add(New CSize(160, 120), "160 x 120")
            mWireDensity.Add(New CSize(80, 60), "80 x 60")
            mWireDensity.Add(New CSize(64, 48), "64 x 48")
            mWireDensity.Add(New CSize(40, 30), "40 x 30")
            mPp.FillWireDensityComboBox(mWireDensity, New CSize(mWireDensityWidth, mWireDensityHeight))
        End If
    End Sub

    ''' <summary>
    ''' Copies the graph's view center into each center box whose focus flag is false.
    ''' </summary>
    Private Sub FillValuesCenterControl()

        If Not FocusViewXCenter Then mPp.CenterXDoubleTextBox.Value = (CDbl(AxCWGraph3D1.ViewXCenter))
        If Not FocusViewYCenter Then mPp.CenterYDoubleTextBox.Value = (CDbl(AxCWGraph3D1.ViewYCenter))
        If Not FocusViewZCenter Then mPp.CenterZDoubleTextBox.Value = (CDbl(AxCWGraph3D1.ViewZCenter))

    End Sub

    ''' <summary>
    ''' Stores the new magnification and marks it changed. Update then forces all axes to rescale on
    ''' the first frame whose magnification matches.
    ''' </summary>
    Friend Overrides Sub SetScalingFactorChanged(ByVal dValueX As Double, ByVal dValueY As Double)
        mScalingFactor.X = dValueX
        mScalingFactor.Y = dValueY
        mbOpticalScalingChanged = True
        StartDelayedUpdate()
    End Sub

    ''' <summary>
    ''' The button text also serves as the state. Freezing sets Freeze and shows Unfreeze;
    ''' unfreezing clears Freeze and forces a rescale.
    ''' </summary>
    Private Sub FreezeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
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
    ''' Re-sends the unchanged scaling factor only to set the change flag, so the first matching
    ''' frame after unfreezing rescales all axes.
    ''' </summary>
    Friend Sub TreatUnfreeze()
        SetScalingFactorChanged(mScalingFactor.X, mScalingFactor.Y) ' global optical scaling has changed
    End Sub

#End Region

#Region " startup, terminate "

    ''' <summary>
    ''' Runs Startup and the settings restore once, on the first paint, with the form disabled
    ''' meanwhile. mStartupStep is set first, so a repaint during startup does not repeat them.
    ''' Startup must come before InitUnpack, because restoring the grid size index needs the list
    ''' Startup fills.
    ''' </summary>
    Private Sub CWAX3DGraph_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        If mStartupStep < 2 Then
            mStartupStep = 2
            Me.Enabled = False
            Try
                Startup()
                InitUnpack(mInitTable)
            Catch ex As Exception
                If LogErrors And LogExceptions Then
                    LogExceptionToErrorLog(ex, Me, "CWAX3DGraph_Paint")
                End If
            End Try
            mSupervisor.InitUnpackDisplay()
            Me.Enabled = True
        End If
    End Sub

    Private Sub CWAX3DGraph_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The graph always fills the client area.
        AxCWGraph3D1.Size = ClientSize()
    End Sub

    ''' <summary>
    ''' Stops both loops first. It then waits up to 500 ms for the mutex so an Update in progress
    ''' can finish, and gives the update thread up to 2 s to end.
    ''' </summary>
    Private Sub CWAX3DGraph_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        mContinueThread = False
        mContinuePlotting = False
        mCloseMutex.WaitOne(500, False)
        If mIndependentThread Then
            If LogErrors And LogThreadInfo Then LogEventToErrorLog("Next line joins thread ""calvatraCWAX3DGraphUpdate""", Me, "CWAX3DGraph_Closing")
            mThread.Join(2000)
            If LogErrors And LogThreadInfo Then LogEventToErrorLog("Previous line joined thread ""calvatraCWAX3DGraphUpdate""", Me, "CWAX3DGraph_Closing")
        End If
    End Sub

#End Region

#Region " event handlers "

    ''' <summary>
    ''' The generic size list depends on the source height, so a new format rebuilds it.
    ''' </summary>
    Private Sub mCamera_VideoFormatChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mCamera.VideoFormatChanged
        InitializeWireDensityControl()
    End Sub

    ''' <summary>
    ''' Latitude is folded into -180..180: 270 becomes -90 and -200 becomes 160. Longitude goes to
    ''' 0..359: -30 becomes 330.
    ''' </summary>
    Private Sub AxCWGraph3D1_Rotate(ByVal sender As Object, ByVal e As AxCW3DGraphLib._DCWGraph3DEvents_RotateEvent) Handles AxCWGraph3D1.Rotate
        Dim i As Integer

        i = CInt(e.newLatitude)
        i = i Mod 360
        If i > 180 Then i -= 360
        If i < -180 Then i = 360 + i
        mPp.LatitudeIntegerTextBox.Value = i

        i = CInt(e.newLongitude)
        i = i Mod 360
        If i < 0 Then i = 360 + i
        mPp.LongitudeIntegerTextBox.Value = i

    End Sub

    ''' <summary>
    ''' A mouse zoom sets a fixed distance, so auto distance is unchecked, as in the ViewDistance
    ''' setter.
    ''' </summary>
    Private Sub AxCWGraph3D1_Zoom(ByVal sender As Object, ByVal e As AxCW3DGraphLib._DCWGraph3DEvents_ZoomEvent) Handles AxCWGraph3D1.Zoom
        mPp.DistanceDoubleTextBox.Value = CDbl(e.newDistance)
        mPp.DistanceAutoCheckBox.Checked = False
    End Sub

    ''' <summary>
    ''' Unlike FillValuesCenterControl, a pan writes all three center boxes whatever the focus flags
    ''' say.
    ''' </summary>
    Private Sub AxCWGraph3D1_Pan(ByVal sender As Object, ByVal e As AxCW3DGraphLib._DCWGraph3DEvents_PanEvent) Handles AxCWGraph3D1.Pan
        mPp.CenterXDoubleTextBox.Value = CDbl(e.newXCenter)
        mPp.CenterYDoubleTextBox.Value = CDbl(e.newYCenter)
        mPp.CenterZDoubleTextBox.Value = CDbl(e.newZCenter)
    End Sub

    ''' <summary>
    ''' A click on the form gives the form the focus; a click on the graph does the same through its
    ''' own handler below.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        Me.Focus()
    End Sub

    Private Sub AxCWGraph3D1_MouseDownEvent(ByVal sender As Object, ByVal e As AxCW3DGraphLib._DCWGraph3DEvents_MouseDownEvent) Handles AxCWGraph3D1.MouseDownEvent
        Me.Focus()
    End Sub

#End Region

End Class
