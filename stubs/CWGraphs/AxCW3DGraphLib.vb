' Stands in for AxCW3DGraphLib.AxCWGraph3D, the National Instruments Measurement Studio 3D graph
' ActiveX control of part 005's 3D display. A plain Control with 3 axes and 1 plot from the start
' (what the missing OcxState held). It keeps the view and style settings, draws the surface as a
' wire mesh seen from ViewLatitude/ViewLongitude, and raises Rotate (left drag), Pan (Shift + left
' drag) and Zoom (mouse wheel or Ctrl + left drag) with the new view values.
Namespace AxCW3DGraphLib

    Public Class _DCWGraph3DEvents_RotateEvent
        Public newLatitude As Double
        Public newLongitude As Double
        Public Sub New(ByVal newLatitude As Double, ByVal newLongitude As Double)
            Me.newLatitude = newLatitude
            Me.newLongitude = newLongitude
        End Sub
    End Class

    Public Class _DCWGraph3DEvents_ZoomEvent
        Public newDistance As Double
        Public Sub New(ByVal newDistance As Double)
            Me.newDistance = newDistance
        End Sub
    End Class

    Public Class _DCWGraph3DEvents_PanEvent
        Public newXCenter As Double
        Public newYCenter As Double
        Public newZCenter As Double
        Public Sub New(ByVal newXCenter As Double, ByVal newYCenter As Double, ByVal newZCenter As Double)
            Me.newXCenter = newXCenter
            Me.newYCenter = newYCenter
            Me.newZCenter = newZCenter
        End Sub
    End Class

    Public Class _DCWGraph3DEvents_MouseDownEvent
        Public button As Short
        Public Sub New(ByVal button As Short)
            Me.button = button
        End Sub
    End Class

    Public Delegate Sub _DCWGraph3DEvents_RotateEventHandler(ByVal sender As Object, ByVal e As _DCWGraph3DEvents_RotateEvent)
    Public Delegate Sub _DCWGraph3DEvents_ZoomEventHandler(ByVal sender As Object, ByVal e As _DCWGraph3DEvents_ZoomEvent)
    Public Delegate Sub _DCWGraph3DEvents_PanEventHandler(ByVal sender As Object, ByVal e As _DCWGraph3DEvents_PanEvent)
    Public Delegate Sub _DCWGraph3DEvents_MouseDownEventHandler(ByVal sender As Object, ByVal e As _DCWGraph3DEvents_MouseDownEvent)

    Public Class AxCWGraph3D
        Inherits CWGraphs.GraphControl

        Public Event Rotate As _DCWGraph3DEvents_RotateEventHandler
        Public Event Zoom As _DCWGraph3DEvents_ZoomEventHandler
        Public Event Pan As _DCWGraph3DEvents_PanEventHandler
        Public Event MouseDownEvent As _DCWGraph3DEvents_MouseDownEventHandler

        Private ReadOnly mAxes As CW3DGraphLib.CWAxes3D
        Private ReadOnly mPlots As New CW3DGraphLib.CWPlots3D
        Private mX() As Double
        Private mY() As Double
        Private mZ(,) As Double
        Private mViewLatitude As Double = 45
        Private mViewLongitude As Double = 45
        Private mViewDistance As Double = 2.5
        Private mViewAutoDistance As Boolean = True
        Private mViewXCenter As Double = 0
        Private mViewYCenter As Double = 0
        Private mViewZCenter As Double = 0
        Private mPlotAreaColor As Color = Color.Black
        Private mGridFrameColor As Color = Color.Gray
        Private mGridXY As Boolean = True
        Private mGridXZ As Boolean = True
        Private mGridYZ As Boolean = True
        Private mFastDraw As Boolean
        Private mProjectionStyle As CW3DGraphLib.CWGraph3DProjectionStyles = CW3DGraphLib.CWGraph3DProjectionStyles.cwOrthographic
        Private mLastMouse As Point

        Public Sub New()
            mAxes = New CW3DGraphLib.CWAxes3D(Me)
        End Sub

        Public ReadOnly Property Axes() As CW3DGraphLib.CWAxes3D
            Get
                Return mAxes
            End Get
        End Property

        Public ReadOnly Property Plots() As CW3DGraphLib.CWPlots3D
            Get
                Return mPlots
            End Get
        End Property

        ''' <summary>
        ''' zMatrix(i, j) is the height at xVector(i), yVector(j). Axes that still autoscale take
        ''' the data's range.
        ''' </summary>
        Public Sub Plot3DSurface(ByVal xVector() As Double, ByVal yVector() As Double, ByVal zMatrix(,) As Double)
            SyncLock SyncRoot
                mX = xVector
                mY = yVector
                mZ = zMatrix
            End SyncLock
            If xVector.Length > 0 Then mAxes(1).Scale(xVector.Min(), xVector.Max())
            If yVector.Length > 0 Then mAxes(2).Scale(yVector.Min(), yVector.Max())
            If zMatrix.Length > 0 Then mAxes(3).Scale(zMatrix.Cast(Of Double).Min(), zMatrix.Cast(Of Double).Max())
            Changed()
        End Sub

        Public Property ViewLatitude() As Double
            Get
                Return mViewLatitude
            End Get
            Set(ByVal Value As Double)
                mViewLatitude = Value
                Changed()
            End Set
        End Property

        Public Property ViewLongitude() As Double
            Get
                Return mViewLongitude
            End Get
            Set(ByVal Value As Double)
                mViewLongitude = Value
                Changed()
            End Set
        End Property

        Public Property ViewDistance() As Double
            Get
                Return mViewDistance
            End Get
            Set(ByVal Value As Double)
                mViewDistance = Value
                Changed()
            End Set
        End Property

        Public Property ViewAutoDistance() As Boolean
            Get
                Return mViewAutoDistance
            End Get
            Set(ByVal Value As Boolean)
                ' Stored only: Project always scales by ViewDistance, while the Measurement Studio
                ' control works out the viewing distance itself when this is True.
                mViewAutoDistance = Value
                Changed()
            End Set
        End Property

        Public Property ViewXCenter() As Double
            Get
                Return mViewXCenter
            End Get
            Set(ByVal Value As Double)
                mViewXCenter = Value
                Changed()
            End Set
        End Property

        Public Property ViewYCenter() As Double
            Get
                Return mViewYCenter
            End Get
            Set(ByVal Value As Double)
                mViewYCenter = Value
                Changed()
            End Set
        End Property

        Public Property ViewZCenter() As Double
            Get
                Return mViewZCenter
            End Get
            Set(ByVal Value As Double)
                mViewZCenter = Value
                Changed()
            End Set
        End Property

        Public Property PlotAreaColor() As Color
            Get
                Return mPlotAreaColor
            End Get
            Set(ByVal Value As Color)
                mPlotAreaColor = Value
                Changed()
            End Set
        End Property

        Public Property GridFrameColor() As Color
            Get
                Return mGridFrameColor
            End Get
            Set(ByVal Value As Color)
                mGridFrameColor = Value
                Changed()
            End Set
        End Property

        Public Property GridXY() As Boolean
            Get
                Return mGridXY
            End Get
            Set(ByVal Value As Boolean)
                mGridXY = Value
                Changed()
            End Set
        End Property

        Public Property GridXZ() As Boolean
            Get
                Return mGridXZ
            End Get
            Set(ByVal Value As Boolean)
                ' Unlike GridXY, setting this does not repaint, and OnPaint never draws an XZ grid
                ' plane whatever the value, whereas the Measurement Studio 3D graph draws each
                ' grid plane that is switched on.
                mGridXZ = Value
            End Set
        End Property

        Public Property GridYZ() As Boolean
            Get
                Return mGridYZ
            End Get
            Set(ByVal Value As Boolean)
                ' Stored only, as with GridXZ: no repaint, and no YZ grid plane is ever drawn,
                ' unlike the Measurement Studio control.
                mGridYZ = Value
            End Set
        End Property

        Public Property FastDraw() As Boolean
            Get
                Return mFastDraw
            End Get
            Set(ByVal Value As Boolean)
                mFastDraw = Value
            End Set
        End Property

        Public Property ProjectionStyle() As CW3DGraphLib.CWGraph3DProjectionStyles
            Get
                Return mProjectionStyle
            End Get
            Set(ByVal Value As CW3DGraphLib.CWGraph3DProjectionStyles)
                ' Stored only: Project never reads it and draws every view as a parallel
                ' projection, so a perspective style shows no change here, unlike the Measurement
                ' Studio control.
                mProjectionStyle = Value
            End Set
        End Property

        ''' <summary>
        ''' Projects a data point: each axis range maps to -1..1 around the view centre, turned by
        ''' the longitude about Z and tilted by the latitude, then scaled to the control.
        ''' </summary>
        Private Function Project(ByVal x As Double, ByVal y As Double, ByVal z As Double) As PointF
            Dim u As Double = Unit(x, mViewXCenter, mAxes(1))
            Dim v As Double = Unit(y, mViewYCenter, mAxes(2))
            Dim w As Double = Unit(z, mViewZCenter, mAxes(3))
            Dim lon As Double = mViewLongitude * Math.PI / 180
            Dim lat As Double = mViewLatitude * Math.PI / 180
            Dim sx As Double = u * Math.Cos(lon) - v * Math.Sin(lon)
            Dim depth As Double = u * Math.Sin(lon) + v * Math.Cos(lon)
            Dim sy As Double = w * Math.Cos(lat) + depth * Math.Sin(lat)
            Dim scale As Double = Math.Min(ClientSize.Width, ClientSize.Height) / 3.2 * 2.5 / Math.Max(0.1, mViewDistance)
            Return New PointF(CSng(ClientSize.Width / 2 + sx * scale), CSng(ClientSize.Height / 2 - sy * scale))
        End Function

        Private Shared Function Unit(ByVal value As Double, ByVal center As Double, ByVal axis As CW3DGraphLib.CWAxis3D) As Double
            Dim u As Double = 2 * (value - center) / Span(axis.Minimum, axis.Maximum)
            Return Math.Max(-100, Math.Min(100, u))
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            g.Clear(mPlotAreaColor)
            Dim lineColor As Color = If(mPlotAreaColor.GetBrightness() < 0.5, Color.White, Color.Black)
            Using framePen As New Pen(mGridFrameColor), meshPen As New Pen(lineColor)
                If mGridXY Then
                    ' The XY floor of the axis box.
                    Dim x0 As Double = mAxes(1).Minimum, x1 As Double = mAxes(1).Maximum
                    Dim y0 As Double = mAxes(2).Minimum, y1 As Double = mAxes(2).Maximum
                    Dim z0 As Double = mAxes(3).Minimum
                    g.DrawPolygon(framePen, New PointF() {Project(x0, y0, z0), Project(x1, y0, z0), Project(x1, y1, z0), Project(x0, y1, z0)})
                End If
                ' Only the last surface passed to Plot3DSurface is drawn, as a plain wire mesh in
                ' black or white chosen by the plot area's brightness; the Plots collection is
                ' never read and no axis ticks or labels are drawn, whereas the Measurement Studio
                ' 3D graph draws each plot in its own style and labels its axes.
                SyncLock SyncRoot
                    If mZ Is Nothing OrElse mX.Length = 0 OrElse mY.Length = 0 Then Return
                    ' At most about 40 mesh lines each way.
                    Dim stepI As Integer = Math.Max(1, mX.Length \ 40)
                    Dim stepJ As Integer = Math.Max(1, mY.Length \ 40)
                    Dim nx As Integer = Math.Min(mX.Length, mZ.GetLength(0))
                    Dim ny As Integer = Math.Min(mY.Length, mZ.GetLength(1))
                    For i As Integer = 0 To nx - 1 Step stepI
                        Dim pts As New List(Of PointF)
                        For j As Integer = 0 To ny - 1 Step stepJ
                            pts.Add(Project(mX(i), mY(j), mZ(i, j)))
                        Next
                        If pts.Count > 1 Then g.DrawLines(meshPen, pts.ToArray())
                    Next
                    For j As Integer = 0 To ny - 1 Step stepJ
                        Dim pts As New List(Of PointF)
                        For i As Integer = 0 To nx - 1 Step stepI
                            pts.Add(Project(mX(i), mY(j), mZ(i, j)))
                        Next
                        If pts.Count > 1 Then g.DrawLines(meshPen, pts.ToArray())
                    Next
                End SyncLock
            End Using
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            mLastMouse = e.Location
            RaiseEvent MouseDownEvent(Me, New _DCWGraph3DEvents_MouseDownEvent(ButtonCode(e.Button)))
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If e.Button <> MouseButtons.Left Then Return
            Dim dx As Integer = e.X - mLastMouse.X
            Dim dy As Integer = e.Y - mLastMouse.Y
            mLastMouse = e.Location
            If dx = 0 And dy = 0 Then Return
            If (ModifierKeys And Keys.Shift) <> 0 Then
                ' The view centre moves against the drag, by the axis range per control size.
                Dim size As Double = Math.Max(1, Math.Min(ClientSize.Width, ClientSize.Height))
                Dim lon As Double = mViewLongitude * Math.PI / 180
                Dim du As Double = -dx / size * 2
                Dim dv As Double = dy / size * 2
                mViewXCenter += (du * Math.Cos(lon)) * (mAxes(1).Maximum - mAxes(1).Minimum) / 2
                mViewYCenter += (-du * Math.Sin(lon)) * (mAxes(2).Maximum - mAxes(2).Minimum) / 2
                mViewZCenter += -dv * (mAxes(3).Maximum - mAxes(3).Minimum) / 2
                Changed()
                RaiseEvent Pan(Me, New _DCWGraph3DEvents_PanEvent(mViewXCenter, mViewYCenter, mViewZCenter))
            ElseIf (ModifierKeys And Keys.Control) <> 0 Then
                ZoomBy(dy)
            Else
                mViewLongitude -= dx * 0.5
                mViewLatitude += dy * 0.5
                Changed()
                RaiseEvent Rotate(Me, New _DCWGraph3DEvents_RotateEvent(mViewLatitude, mViewLongitude))
            End If
        End Sub

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            ZoomBy(-e.Delta \ 12)
        End Sub

        ' Moving down or wheeling back takes the eye further away.
        Private Sub ZoomBy(ByVal amount As Integer)
            mViewDistance = Math.Max(0.1, mViewDistance * (1 + amount * 0.01))
            mViewAutoDistance = False
            Changed()
            RaiseEvent Zoom(Me, New _DCWGraph3DEvents_ZoomEvent(mViewDistance))
        End Sub

    End Class

End Namespace
