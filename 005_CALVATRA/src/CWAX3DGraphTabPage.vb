Partial Class CWAX3DGraphTabPage
    ''' <summary>
    ''' Built in code rather than in the designer. The constructor places it where LineWidthLabel
    ''' sits and hides it, and the label and this box take turns being visible while the line width
    ''' is edited.
    ''' </summary>
    Private WithEvents mLineWidthDoubleTextBox As New DoubleTextBox
    ''' <summary>
    ''' Read only by DefaultButton_Click, to choose the default wire density size.
    ''' </summary>
    Private mCameraModel As CameraModel
    ''' <summary>
    ''' The graph that every handler writes to. Only the three-argument constructor sets it, and
    ''' every handler except DistanceAutoCheckBox_CheckedChanged uses it without a Nothing check.
    ''' </summary>
    Private mBoss As CWAX3DGraph

    ''' <summary>
    ''' Chains to the parameterless constructor, then registers with the container so that disposing
    ''' the container disposes this page.
    ''' </summary>
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyClass.New()
        Container.Add(Me)
    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The constructor the graph uses. It runs InitializeComponent through Me.New() before mBoss is
    ''' assigned, so any designer property setting that raises an event reaches its handler while
    ''' mBoss is still Nothing.
    ''' </summary>
    Friend Sub New(ByVal boss As CWAX3DGraph, ByVal CamModel As CameraModel)
        Me.New()
        mBoss = boss
        mCameraModel = CamModel

        ' MenuItems.Add with a handler wires each item's Click to the matching method below. The
        ' order of the calls here is the order the items appear in the menu.
        mPlotStylePointMenuItem = PlotStyleContextMenu.MenuItems.Add("Point", AddressOf PlotStylePoint)
        mPlotStyleLineMenuItem = PlotStyleContextMenu.MenuItems.Add("Line", AddressOf PlotStyleLine)
        mPlotStyleLinePointMenuItem = PlotStyleContextMenu.MenuItems.Add("LinePoint", AddressOf PlotStyleLinePoint)
        mPlotStyleHiddenLineMenuItem = PlotStyleContextMenu.MenuItems.Add("HiddenLine", AddressOf PlotStyleHiddenLine)
        mPlotStyleContourLineMenuItem = PlotStyleContextMenu.MenuItems.Add("ContourLine", AddressOf PlotStyleContourLine)
        mPlotStyleSurfaceMenuItem = PlotStyleContextMenu.MenuItems.Add("Surface", AddressOf PlotStyleSurface)
        mPlotStyleSurfaceLineMenuItem = PlotStyleContextMenu.MenuItems.Add("SurfaceLine", AddressOf PlotStyleSurfaceLine)
        mPlotStyleSurfaceContourMenuItem = PlotStyleContextMenu.MenuItems.Add("SurfaceContour", AddressOf PlotStyleSurfaceContour)
        mPlotStyleSurfaceNormalMenuItem = PlotStyleContextMenu.MenuItems.Add("SurfaceNormal", AddressOf PlotStyleSurfaceNormal)

        mProjectionNoneMenuItem = ProjectionsContextMenu.MenuItems.Add("None", AddressOf ProjectionNone)
        mProjectionXZMenuItem = ProjectionsContextMenu.MenuItems.Add("XZ", AddressOf ProjectionXZ)
        mProjectionYZMenuItem = ProjectionsContextMenu.MenuItems.Add("YZ", AddressOf ProjectionYZ)
        ' The doubled ampersand shows as a single & in the menu, matching the text that
        ' ProjectionXZYZ writes to the label.
        mProjectionXZYZMenuItem = ProjectionsContextMenu.MenuItems.Add("XZ && YZ", AddressOf ProjectionXZYZ)

        mColorMapRainbow1MenuItem = ColorMapContextMenu.MenuItems.Add("Rainbow 1", AddressOf ColorMapRainbow1)
        mColorMapColorSpectrumMenuItem = ColorMapContextMenu.MenuItems.Add("Color Spectrum", AddressOf ColorMapColorSpectrum)
        mColorMapGrayScaleMenuItem = ColorMapContextMenu.MenuItems.Add("Gray Scale", AddressOf ColorMapGrayScale)
        mColorMapNoneMenuItem = ColorMapContextMenu.MenuItems.Add("None", AddressOf ColorMapNone)
        mColorMapShadedMenuItem = ColorMapContextMenu.MenuItems.Add("Shaded", AddressOf ColorMapShaded)

        ' The range is 0 to 10 with a three-decimal fixed format. The box takes the label's
        ' location, moved up 3 pixels, and stays hidden until LineWidthLabel is clicked.
        With mLineWidthDoubleTextBox
            .MinValue = 0
            .MaxValue = 10
            .Value = 0
            .FormatString = "f3"
            .Location = LineWidthLabel.Location
            .Top -= 3
            .Width = 36
            Me.Controls.Add(mLineWidthDoubleTextBox)
            .Hide()
        End With
        
    End Sub
    ''' <summary>
    ''' Both fonts pass 177 as the GDI character set, the same value the designer gives the caption
    ''' labels. The menu handlers switch the value labels between these two fonts depending on the
    ''' chosen name.
    ''' </summary>
    Private mFont As New System.Drawing.Font("Microsoft Sans Serif", 8.25, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
    Private mSmallFont As New System.Drawing.Font("Arial Narrow", 8.25, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
    Friend ReadOnly Property NormalFont() As System.Drawing.Font
        Get
            Return mFont
        End Get
    End Property
    Friend ReadOnly Property SmallFont() As System.Drawing.Font
        Get
            Return mSmallFont
        End Get
    End Property

    ''' <summary>
    ''' Adds the list's values in key order, so combo index i matches list index i, and IndexOfKey
    ''' can turn a key into a selection. A key of Nothing leaves the freshly cleared box with no
    ''' selection. A key not in the list gives IndexOfKey -1, which also clears the selection.
    ''' </summary>
    Friend Sub FillWireDensityComboBox(ByVal source As SortedList, ByVal key As Object)
        WireDensityComboBox.Items.Clear()
        Dim i As Integer

        For i = 0 To source.Count - 1
            WireDensityComboBox.Items.Add(source.GetByIndex(i))
        Next
        If Not IsNothing(key) Then
            WireDensityComboBox.SelectedIndex = source.IndexOfKey(key)
        End If
    End Sub

    Private mPlotStylePointMenuItem As MenuItem
    ''' <summary>
    ''' Each plot style handler sets the graph's style, writes the menu text to the label and sets
    ''' the normal font back. That undoes the narrow font a longer name may have left.
    ''' </summary>
    Private Sub PlotStylePoint(ByVal sender As Object, ByVal e As System.EventArgs)
        mBoss.PlotStyle = CWAX3DGraph.PlotStyles.Point
        PlotStyleLabel.Text = "Point"
        PlotStyleLabel.Font = mFont
    End Sub
    Private mPlotStyleLineMenuItem As MenuItem
    Private Sub PlotStyleLine(ByVal sender As Object, ByVal e As System.EventArgs)
        mBoss.PlotStyle = CWAX3DGraph.PlotStyles.Line
        PlotStyleLabel.Text = "Line"
        PlotStyleLabel.Font = mFont
    End Sub
    Private mPlotStyleLinePointMenuItem As MenuItem
    Private Sub PlotStyleLinePoint(ByVal sender As Object, ByVal e As System.EventArgs)
        mBoss.PlotStyle = CWAX3DGraph.PlotStyles.LinePoint
        PlotStyleLabel.Text = "LinePoint"
        PlotStyleLabel.Font = mFont
    End Sub
    Private mPlotStyleHiddenLineMenuItem As MenuItem
    Private Sub PlotStyleHiddenLine(ByVal sender As Object, ByVal e As System.EventArgs)
        mBoss.PlotStyle = CWAX3DGraph.PlotStyles.HiddenLine
        PlotStyleLabel.Text = "HiddenLine"
        PlotStyleLabel.Font = mFont
    End Sub
    Private mPlotStyleContourLineMenuItem As MenuItem
    Private Sub PlotStyleContourLine(ByVal sender As Object, ByVal e As System.EventArgs)
        mBoss.PlotStyle = CWAX3DGraph.PlotStyles.CoutourLine
        PlotStyleLabel.Text = "ContourLine"
        PlotStyleLabel.Font = mFont
    End Sub
    Private mPlotStyleSurfaceMenuItem As MenuItem
    Private Sub PlotStyleSurface(ByVal sender As Object, ByVal e As System.EventArgs)
        mBoss.PlotStyle = CWAX3DGraph.PlotStyles.Surface
        PlotStyleLabel.Text = "Surface"
        PlotStyleLabel.Font = mFont
    End Sub
    Private mPlotStyleSurfaceLineMenuItem As MenuItem
    Private Sub PlotStyleSurfaceLine(ByVal sender As Object, ByVal e As System.EventArgs)
        mBoss.PlotStyle = CWAX3DGraph.PlotStyles.SurfaceLine
        PlotStyleLabel.Text = "SurfaceLine"
        PlotStyleLabel.Font = mFont
    End Sub
    Private mPlotStyleSurfaceContourMenuItem As MenuItem
    ''' <summary>
    ''' The two longest style names, SurfaceContour and SurfaceNormal, take the narrow font instead
    ''' of the normal one.
    ''' </summary>
    Private Sub PlotStyleSurfaceContour(ByVal sender As Object, ByVal e As System.EventArgs)
        mBoss.PlotStyle = CWAX3DGraph.PlotStyles.SurfaceCountour
        PlotStyleLabel.Text = "SurfaceContour"
        PlotStyleLabel.Font = mSmallFont
    End Sub
    Private mPlotStyleSurfaceNormalMenuItem As MenuItem
    Private Sub PlotStyleSurfaceNormal(ByVal sender As Object, ByVal e As System.EventArgs)
        mBoss.PlotStyle = CWAX3DGraph.PlotStyles.SurfaceNormal
        PlotStyleLabel.Text = "SurfaceNormal"
        PlotStyleLabel.Font = mSmallFont
    End Sub

    Private mProjectionNoneMenuItem As MenuItem
    ''' <summary>
    ''' All four projection handlers set both flags every time, so a projection from an earlier
    ''' choice never stays switched on.
    ''' </summary>
    Private Sub ProjectionNone(ByVal sender As Object, ByVal e As System.EventArgs)
        mBoss.ProjectionXZ = False
        mBoss.ProjectionYZ = False
        ProjectionsLabel.Text = "None"
    End Sub
    Private mProjectionXZMenuItem As MenuItem
    Private Sub ProjectionXZ(ByVal sender As Object, ByVal e As System.EventArgs)
        mBoss.ProjectionXZ = True
        mBoss.ProjectionYZ = False
        ProjectionsLabel.Text = "XZ"
    End Sub
    Private mProjectionYZMenuItem As MenuItem
    Private Sub ProjectionYZ(ByVal sender As Object, ByVal e As System.EventArgs)
        mBoss.ProjectionXZ = False
        mBoss.ProjectionYZ = True
        ProjectionsLabel.Text = "YZ"
    End Sub
    Private mProjectionXZYZMenuItem As MenuItem
    Private Sub ProjectionXZYZ(ByVal sender As Object, ByVal e As System.EventArgs)
        mBoss.ProjectionXZ = True
        mBoss.ProjectionYZ = True
        ProjectionsLabel.Text = "XZ && YZ"
    End Sub

    Private mColorMapRainbow1MenuItem As MenuItem
    Private Sub ColorMapRainbow1(ByVal sender As Object, ByVal e As System.EventArgs)
        mBoss.ColorMap = CWAX3DGraph.ColorMapStyles.Rainbow1
        ColorMapLabel.Text = "Rainbow 1"
        ColorMapLabel.Font = mFont
    End Sub
    Private mColorMapColorSpectrumMenuItem As MenuItem
    ''' <summary>
    ''' Color Spectrum is the only color map name given the narrow font; the other handlers set the
    ''' normal font back.
    ''' </summary>
    Private Sub ColorMapColorSpectrum(ByVal sender As Object, ByVal e As System.EventArgs)
        mBoss.ColorMap = CWAX3DGraph.ColorMapStyles.ColorSpectrum
        ColorMapLabel.Text = "Color Spectrum"
        ColorMapLabel.Font = mSmallFont
    End Sub
    Private mColorMapGrayScaleMenuItem As MenuItem
    Private Sub ColorMapGrayScale(ByVal sender As Object, ByVal e As System.EventArgs)
        mBoss.ColorMap = CWAX3DGraph.ColorMapStyles.GrayScale
        ColorMapLabel.Text = "Gray Scale"
        ColorMapLabel.Font = mFont
    End Sub
    Private mColorMapNoneMenuItem As MenuItem
    Private Sub ColorMapNone(ByVal sender As Object, ByVal e As System.EventArgs)
        mBoss.ColorMap = CWAX3DGraph.ColorMapStyles.None
        ColorMapLabel.Text = "None"
        ColorMapLabel.Font = mFont
    End Sub
    Private mColorMapShadedMenuItem As MenuItem
    Private Sub ColorMapShaded(ByVal sender As Object, ByVal e As System.EventArgs)
        mBoss.ColorMap = CWAX3DGraph.ColorMapStyles.Shaded
        ColorMapLabel.Text = "Shaded"
        ColorMapLabel.Font = mFont
    End Sub

    ''' <summary>
    ''' Works backwards from the shown text. IndexOfValue finds the first entry whose value equals
    ''' the string, GetKey returns that entry's CSize key, and CInt converts its width and height.
    ''' If the key CSize(128, 96) is shown as some text, choosing that text sets width 128 and
    ''' height 96. A repeated display string always resolves to the first matching key.
    ''' </summary>
    Private Sub WireDensityComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WireDensityComboBox.SelectedIndexChanged
        Dim str As String = CStr(WireDensityComboBox.SelectedItem)
        Dim tmpList As SortedList
        With mBoss
            tmpList = .WireDensityList
            Dim tmpSize As CSize = tmpList.GetKey(tmpList.IndexOfValue(str))
            .WireDensityWidth = CInt(tmpSize.Width)
            .WireDensityHeight = CInt(tmpSize.Height)
        End With
    End Sub

#Region "View"
    ''' <summary>
    ''' The view and center handlers pass each new value straight to the graph, with no range check
    ''' of their own.
    ''' </summary>
    Private Sub LatitudeIntegerTextBox_ValueChanged(ByVal value As Integer) Handles LatitudeIntegerTextBox.ValueChanged
        mBoss.ViewLatitude = value
    End Sub
    Private Sub LongitudeIntegerTextBox_ValueChanged(ByVal value As Integer) Handles LongitudeIntegerTextBox.ValueChanged
        mBoss.ViewLongitude = value
    End Sub
    Private Sub DistanceDoubleTextBox_ValueChanged(ByVal value As Double) Handles DistanceDoubleTextBox.ValueChanged
        mBoss.ViewDistance = value
    End Sub
    ''' <summary>
    ''' InitializeComponent sets Checked to True, which raises this event before the constructor has
    ''' assigned mBoss; the Nothing check covers that first call.
    ''' </summary>
    Private Sub DistanceAutoCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DistanceAutoCheckBox.CheckedChanged
        If Not IsNothing(mBoss) Then
            mBoss.ViewAutoDistance = DistanceAutoCheckBox.Checked
        End If
    End Sub

#End Region
#Region "Center"
    Private Sub CenterXDoubleTextBox_ValueChanged(ByVal value As Double) Handles CenterXDoubleTextBox.ValueChanged
        mBoss.ViewXCenter = value
    End Sub
    Private Sub CenterYDoubleTextBox_ValueChanged(ByVal value As Double) Handles CenterYDoubleTextBox.ValueChanged
        mBoss.ViewYCenter = value
    End Sub
    Private Sub CenterZDoubleTextBox_ValueChanged(ByVal value As Double) Handles CenterZDoubleTextBox.ValueChanged
        mBoss.ViewZCenter = value
    End Sub
    ''' <summary>
    ''' Each center box sets its axis flag on the graph while it holds focus, and clears it on
    ''' LostFocus.
    ''' </summary>
    Private Sub CenterXDoubleTextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CenterXDoubleTextBox.GotFocus
        mBoss.FocusViewXCenter = True
    End Sub
    Private Sub CenterXDoubleTextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CenterXDoubleTextBox.LostFocus
        mBoss.FocusViewXCenter = False
    End Sub
    Private Sub CenterYDoubleTextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CenterYDoubleTextBox.GotFocus
        mBoss.FocusViewYCenter = True
    End Sub
    Private Sub CenterYDoubleTextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CenterYDoubleTextBox.LostFocus
        mBoss.FocusViewYCenter = False
    End Sub
    Private Sub CenterZDoubleTextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CenterZDoubleTextBox.GotFocus
        mBoss.FocusViewZCenter = True
    End Sub
    Private Sub CenterZDoubleTextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CenterZDoubleTextBox.LostFocus
        mBoss.FocusViewZCenter = False
    End Sub
    ''' <summary>
    ''' The label's text is the only record of the state being toggled. "On" switches perspective
    ''' off and any other text switches it on, so a label out of step with the graph makes the click
    ''' set the opposite of what the graph has. Both branches re-read ViewDistance after the switch,
    ''' so the distance box shows what the graph reports in the new mode.
    ''' </summary>
    Private Sub PerspectiveLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PerspectiveLabel.Click
        If PerspectiveLabel.Text = "On" Then
            mBoss.Perspective = False
            PerspectiveLabel.Text = "Off"
            DistanceDoubleTextBox.Value = mBoss.ViewDistance
        Else
            mBoss.Perspective = True
            PerspectiveLabel.Text = "On"
            DistanceDoubleTextBox.Value = mBoss.ViewDistance
        End If
    End Sub
    ''' <summary>
    ''' The same text-driven toggle as perspective, without the distance refresh.
    ''' </summary>
    Private Sub GridsAxesLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridsAxesLabel.Click
        If GridsAxesLabel.Text = "On" Then
            mBoss.GridsAxes = False
            GridsAxesLabel.Text = "Off"
        Else
            mBoss.GridsAxes = True
            GridsAxesLabel.Text = "On"
        End If
    End Sub
    ''' <summary>
    ''' The designer starts this label at On, while DefaultButton_Click resets it to Off. Until
    ''' defaults are applied, the first click turns fast draw off.
    ''' </summary>
    Private Sub FastDrawLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FastDrawLabel.Click
        If FastDrawLabel.Text = "On" Then
            mBoss.FastDraw = False
            FastDrawLabel.Text = "Off"
        Else
            mBoss.FastDraw = True
            FastDrawLabel.Text = "On"
        End If
    End Sub
#End Region
#Region "Plot Style"
    Private Sub PlotStyleLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlotStyleLabel.Click
        ' Point (0, 0) is in the label's own coordinates, so the menu opens at the label's
        ' top-left corner.
        PlotStyleContextMenu.Show(PlotStyleLabel, New Point(0, 0))
    End Sub
#End Region
#Region "Projections"
    Private Sub ProjectionsLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProjectionsLabel.Click
        ProjectionsContextMenu.Show(ProjectionsLabel, New Point(0, 0))
    End Sub
#End Region
#Region "LineWidth"
    ''' <summary>
    ''' Swaps the label for the edit box. The box is loaded from the graph's current width rather
    ''' than the label text, and its text is selected so typing replaces the old value.
    ''' </summary>
    Private Sub LineWidthLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LineWidthLabel.Click
        LineWidthLabel.Hide()
        mLineWidthDoubleTextBox.Value = mBoss.PlotLineWidth
        mLineWidthDoubleTextBox.Show()
        mLineWidthDoubleTextBox.Enabled = True
        mLineWidthDoubleTextBox.Focus()
        mLineWidthDoubleTextBox.SelectAll()
    End Sub
    ''' <summary>
    ''' Commits the width and swaps back. The label copies the box's Text rather than its Value, so
    ''' it shows the number as the box formats it.
    ''' </summary>
    Private Sub mLineWidthDoubleTextBox_ValueChanged(ByVal value As Double) Handles mLineWidthDoubleTextBox.ValueChanged
        mBoss.PlotLineWidth = value
        mLineWidthDoubleTextBox.Hide()
        LineWidthLabel.Text = mLineWidthDoubleTextBox.Text
        LineWidthLabel.Show()
    End Sub
#End Region
#Region "Color Map"
    Private Sub ColorMapLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ColorMapLabel.Click
        ColorMapContextMenu.Show(ColorMapLabel, New Point(0, 0))
    End Sub
    Private Sub PlotAreaColorLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlotAreaColorLabel.Click
        ' Starts from the graph's current color rather than the swatch. On Cancel neither the
        ' swatch nor the graph changes.
        ColorDialog1.Color = mBoss.AxCWGraph3D1.PlotAreaColor
        If ColorDialog1.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            PlotAreaColorLabel.BackColor = ColorDialog1.Color
            mBoss.AxCWGraph3D1.PlotAreaColor = ColorDialog1.Color
        End If
    End Sub
    Private Sub GridPlaneColorLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridPlaneColorLabel.Click
        ' Unlike the plot area color, this dialog starts from the swatch, so it relies on the
        ' swatch matching the graph.
        ColorDialog1.Color = GridPlaneColorLabel.BackColor

        If ColorDialog1.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            SetGridPlaneColor(ColorDialog1.Color)
        End If
    End Sub
    ''' <summary>
    ''' Sets the swatch and the grid frame from the color as given. It then repacks the color as an
    ''' unsigned number for the caption, label, tick and grid colors of the three axes, fifteen
    ''' properties in all.
    ''' </summary>
    Friend Sub SetGridPlaneColor(ByVal color As System.Drawing.Color)
        Dim newColor As UInteger
        GridPlaneColorLabel.BackColor = color
        mBoss.AxCWGraph3D1.GridFrameColor = color

        ' Swaps red and blue while packing. FromArgb with three arguments sets alpha to 255, so
        ' ToArgb yields the bytes FF, B, G, R, with red in the lowest byte. For example, red 255,
        ' green 128, blue 0 becomes FF0080FF.
        Dim iColor As System.Drawing.Color = System.Drawing.Color.FromArgb(color.B, color.G, color.R)
        Dim tmpColor As Int64 = System.Convert.ToInt64(iColor.ToArgb)
        ' This branch is always taken, because alpha 255 sets the sign bit; adding 2^31 clears
        ' that bit alone. For Silver (192, 192, 192), ToArgb gives -4144960 and the sum is
        ' 2143338688, which is 7FC0C0C0 in hex and fits a UInt32.
        If tmpColor < 0 Then
            tmpColor += System.Convert.ToInt64(2147483648)
        End If

        newColor = System.Convert.ToUInt32(tmpColor)
        ' Axes are indexed from 1, and each of the three gets the same value in the same five
        ' properties.
        mBoss.AxCWGraph3D1.Axes(1).CaptionColor = newColor
        mBoss.AxCWGraph3D1.Axes(1).Labels.Color = newColor
        mBoss.AxCWGraph3D1.Axes(1).Ticks.MajorTickColor = newColor
        mBoss.AxCWGraph3D1.Axes(1).Ticks.MinorTickColor = newColor
        mBoss.AxCWGraph3D1.Axes(1).Ticks.MajorGridColor = newColor
        mBoss.AxCWGraph3D1.Axes(2).CaptionColor = newColor
        mBoss.AxCWGraph3D1.Axes(2).Labels.Color = newColor
        mBoss.AxCWGraph3D1.Axes(2).Ticks.MajorTickColor = newColor
        mBoss.AxCWGraph3D1.Axes(2).Ticks.MinorTickColor = newColor
        mBoss.AxCWGraph3D1.Axes(2).Ticks.MajorGridColor = newColor
        mBoss.AxCWGraph3D1.Axes(3).CaptionColor = newColor
        mBoss.AxCWGraph3D1.Axes(3).Labels.Color = newColor
        mBoss.AxCWGraph3D1.Axes(3).Ticks.MajorTickColor = newColor
        mBoss.AxCWGraph3D1.Axes(3).Ticks.MinorTickColor = newColor
        mBoss.AxCWGraph3D1.Axes(3).Ticks.MajorGridColor = newColor
    End Sub
#End Region

    ''' <summary>
    ''' Resets every setting on the tab, writing both the control that shows it and the graph, so
    ''' the two agree afterwards.
    ''' </summary>
    Private Sub DefaultButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DefaultButton.Click
        Dim tmpColor As System.Drawing.Color

        'Wire Density
        If mCameraModel = CameraModel.CameraKodak Then
            ' The default size depends on the camera model, and the chosen key must exist in
            ' WireDensityList. Setting SelectedIndex raises SelectedIndexChanged, which passes the
            ' size to the graph.
            WireDensityComboBox.SelectedIndex = mBoss.WireDensityList.IndexOfKey(New CSize(128, 96))
        ElseIf mCameraModel = CameraModel.CameraOrca_Pro Then
            WireDensityComboBox.SelectedIndex = mBoss.WireDensityList.IndexOfKey(New CSize(200, 150))
        Else
            WireDensityComboBox.SelectedIndex = mBoss.WireDensityList.IndexOfKey(New CSize(80, 60))
        End If


        'View
        LatitudeIntegerTextBox.Value = 45
        ' Latitude and longitude are written straight to the graph control as well as to their
        ' boxes.
        mBoss.AxCWGraph3D1.ViewLatitude = 45
        LongitudeIntegerTextBox.Value = 45
        mBoss.AxCWGraph3D1.ViewLongitude = 45
        ' Only the check box is set here; its CheckedChanged handler passes the change on. If the
        ' box is already checked, no event is raised.
        DistanceAutoCheckBox.Checked = True

        'Center
        Dim avg As Double
        ' The default center is the midpoint of each axis range; for example, an axis from 0 to
        ' 640 gives 320.
        avg = (mBoss.AxCWGraph3D1.Axes(1).Minimum + mBoss.AxCWGraph3D1.Axes(1).Maximum) / 2
        CenterXDoubleTextBox.Value = avg
        mBoss.AxCWGraph3D1.ViewXCenter = avg

        avg = (mBoss.AxCWGraph3D1.Axes(2).Minimum + mBoss.AxCWGraph3D1.Axes(2).Maximum) / 2
        CenterYDoubleTextBox.Value = avg
        mBoss.AxCWGraph3D1.ViewYCenter = avg

        avg = (mBoss.AxCWGraph3D1.Axes(3).Minimum + mBoss.AxCWGraph3D1.Axes(3).Maximum) / 2
        CenterZDoubleTextBox.Value = avg
        mBoss.AxCWGraph3D1.ViewZCenter = avg

        'Plot Style
        mBoss.PlotStyle = CWAX3DGraph.PlotStyles.Line
        ' Gives the same result as choosing Line from the plot style menu.
        PlotStyleLabel.Text = "Line"
        PlotStyleLabel.Font = mFont
        'Perspective
        mBoss.Perspective = False
        ' Perspective is switched off before ViewDistance is read, so the box shows the distance
        ' the graph reports for the non-perspective view.
        PerspectiveLabel.Text = "Off"
        DistanceDoubleTextBox.Value = mBoss.ViewDistance

        'Projection
        mBoss.ProjectionXZ = False
        mBoss.ProjectionYZ = False
        ProjectionsLabel.Text = "None"

        'Grids/Axes
        mBoss.GridsAxes = False
        GridsAxesLabel.Text = "Off"

        'Line Width
        mBoss.PlotLineWidth = 0
        ' The label is set directly. The hidden width box keeps its last value until the next edit
        ' loads it from the graph again.
        LineWidthLabel.Text = "0"

        ' The default here is Off, though the designer starts the label at On.
        mBoss.FastDraw = False
        FastDrawLabel.Text = "Off"

        'Color Map
        mBoss.ColorMap = CWAX3DGraph.ColorMapStyles.Rainbow1
        ColorMapLabel.Text = "Rainbow 1"
        ColorMapLabel.Font = mFont

        'Plot Area Color
        tmpColor = System.Drawing.Color.FromArgb(60, 60, 60)
        ' 60, 60, 60 matches the swatch color the designer starts with.
        PlotAreaColorLabel.BackColor = tmpColor
        ' The grid plane color is set next through SetGridPlaneColor, so the axis colors follow
        ' the swatch too.
        mBoss.AxCWGraph3D1.PlotAreaColor = tmpColor

        'Grid Plane Color
        SetGridPlaneColor(System.Drawing.Color.Silver)
    End Sub


    Private Sub MenuDecimation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuDecimation.Click
        mBoss.ScaleMethod = ScalingMethod.Decimation
        WireDensityMethodLabel.Text = "Decimation"
    End Sub
    Private Sub MenuInterpolation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuInterpolation.Click
        ' The Interpolation menu item sets the Averaging method, the name both the menu and the label show.
        mBoss.ScaleMethod = ScalingMethod.Averaging
        WireDensityMethodLabel.Text = "Averaging"
    End Sub
    Private Sub WireDensityMethodLabel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles WireDensityMethodLabel.LinkClicked
        methodContextMenu.Show(WireDensityMethodLabel, New Point(0, 0))
    End Sub
    Private Sub HelpLinkLabel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles HelpLinkLabel.LinkClicked
        ' Opens the compiled help file from the Help folder beside the executable, with this page
        ' as the parent of the help window.
        System.Windows.Forms.Help.ShowHelp(Me, System.Windows.Forms.Application.StartupPath & "\Help\3DDisplayMouse.chm")
    End Sub

End Class
