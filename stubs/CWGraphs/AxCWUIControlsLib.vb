' Stands in for AxCWUIControlsLib.AxCWGraph, the National Instruments Measurement Studio 2D graph
' ActiveX control of part 005 (profile, fit, beam wander and M-squared graphs). A plain Control: it
' keeps axes "XAxis" and "YAxis-1", 12 plots and 2 hidden cursors from the start (what the missing
' OcxState held), draws the plots, cursors and annotation texts as plain lines and text, and turns
' mouse actions into the graph events, positions in data units, button 1 left and 2 right.
Namespace AxCWUIControlsLib

    Public Class _DCWGraphEvents_MouseDownEvent
        Public button As Short
        Public Sub New(ByVal button As Short)
            Me.button = button
        End Sub
    End Class

    Public Class _DCWGraphEvents_MouseUpEvent
        Public button As Short
        Public Sub New(ByVal button As Short)
            Me.button = button
        End Sub
    End Class

    Public Class _DCWGraphEvents_CursorChangeEvent
        Public xPos As Double
        Public Sub New(ByVal xPos As Double)
            Me.xPos = xPos
        End Sub
    End Class

    ' cursorIndex counts the graph's cursors from 0.
    Public Class _DCWGraphEvents_CursorMouseMoveEvent
        Public button As Short
        Public cursorIndex As Integer
        Public xPos As Double
        Public Sub New(ByVal button As Short, ByVal cursorIndex As Integer, ByVal xPos As Double)
            Me.button = button
            Me.cursorIndex = cursorIndex
            Me.xPos = xPos
        End Sub
    End Class

    Public Class _DCWGraphEvents_PlotAreaMouseDownEvent
        Public button As Short
        Public xPos As Double
        Public Sub New(ByVal button As Short, ByVal xPos As Double)
            Me.button = button
            Me.xPos = xPos
        End Sub
    End Class

    Public Class _DCWGraphEvents_PlotAreaMouseMoveEvent
        Public button As Short
        Public xPos As Double
        Public Sub New(ByVal button As Short, ByVal xPos As Double)
            Me.button = button
            Me.xPos = xPos
        End Sub
    End Class

    ' xData is the X value of the plotted point under the mouse.
    Public Class _DCWGraphEvents_PlotMouseDownEvent
        Public button As Short
        Public xData As Double
        Public Sub New(ByVal button As Short, ByVal xData As Double)
            Me.button = button
            Me.xData = xData
        End Sub
    End Class

    Public Class _DCWGraphEvents_PlotMouseMoveEvent
        Public button As Short
        Public xData As Double
        Public Sub New(ByVal button As Short, ByVal xData As Double)
            Me.button = button
            Me.xData = xData
        End Sub
    End Class

    Public Delegate Sub _DCWGraphEvents_MouseDownEventHandler(ByVal sender As Object, ByVal e As _DCWGraphEvents_MouseDownEvent)
    Public Delegate Sub _DCWGraphEvents_MouseUpEventHandler(ByVal sender As Object, ByVal e As _DCWGraphEvents_MouseUpEvent)
    Public Delegate Sub _DCWGraphEvents_CursorChangeEventHandler(ByVal sender As Object, ByVal e As _DCWGraphEvents_CursorChangeEvent)
    Public Delegate Sub _DCWGraphEvents_CursorMouseMoveEventHandler(ByVal sender As Object, ByVal e As _DCWGraphEvents_CursorMouseMoveEvent)
    Public Delegate Sub _DCWGraphEvents_PlotAreaMouseDownEventHandler(ByVal sender As Object, ByVal e As _DCWGraphEvents_PlotAreaMouseDownEvent)
    Public Delegate Sub _DCWGraphEvents_PlotAreaMouseMoveEventHandler(ByVal sender As Object, ByVal e As _DCWGraphEvents_PlotAreaMouseMoveEvent)
    Public Delegate Sub _DCWGraphEvents_PlotMouseDownEventHandler(ByVal sender As Object, ByVal e As _DCWGraphEvents_PlotMouseDownEvent)
    Public Delegate Sub _DCWGraphEvents_PlotMouseMoveEventHandler(ByVal sender As Object, ByVal e As _DCWGraphEvents_PlotMouseMoveEvent)

    Public Class AxCWGraph
        Inherits CWGraphs.GraphControl

        Public Event MouseDownEvent As _DCWGraphEvents_MouseDownEventHandler
        Public Event MouseUpEvent As _DCWGraphEvents_MouseUpEventHandler
        Public Event CursorChange As _DCWGraphEvents_CursorChangeEventHandler
        Public Event CursorMouseMove As _DCWGraphEvents_CursorMouseMoveEventHandler
        Public Event PlotAreaMouseDown As _DCWGraphEvents_PlotAreaMouseDownEventHandler
        Public Event PlotAreaMouseMove As _DCWGraphEvents_PlotAreaMouseMoveEventHandler
        Public Event PlotMouseDown As _DCWGraphEvents_PlotMouseDownEventHandler
        Public Event PlotMouseMove As _DCWGraphEvents_PlotMouseMoveEventHandler

        Private ReadOnly mAxes As CWUIControlsLib.CWAxes
        Private ReadOnly mPlots As CWUIControlsLib.CWPlots
        Private ReadOnly mCursors As CWUIControlsLib.CWCursors
        Private ReadOnly mAnnotations As CWUIControlsLib.CWAnnotations
        Private mCaption As String = ""
        Private mChartLength As Integer = 1000
        Private mTrackMode As CWUIControlsLib.CWGraphTrackModes
        Private mDragCursor As Integer = -1

        Private Shared ReadOnly PlotColors() As Color = {Color.Blue, Color.Red, Color.Green, Color.Magenta, Color.DarkOrange, Color.Teal, Color.Brown, Color.Purple}

        Public Sub New()
            BackColor = Color.White
            mAxes = New CWUIControlsLib.CWAxes(Me)
            mPlots = New CWUIControlsLib.CWPlots(Me, 12)
            mCursors = New CWUIControlsLib.CWCursors(Me)
            mAnnotations = New CWUIControlsLib.CWAnnotations(Me)
        End Sub

        Public ReadOnly Property Axes() As CWUIControlsLib.CWAxes
            Get
                Return mAxes
            End Get
        End Property

        Public ReadOnly Property Plots() As CWUIControlsLib.CWPlots
            Get
                Return mPlots
            End Get
        End Property

        Public ReadOnly Property Cursors() As CWUIControlsLib.CWCursors
            Get
                Return mCursors
            End Get
        End Property

        Public ReadOnly Property Annotations() As CWUIControlsLib.CWAnnotations
            Get
                Return mAnnotations
            End Get
        End Property

        Public Property Caption() As String
            Get
                Return mCaption
            End Get
            Set(ByVal Value As String)
                mCaption = Value
                Changed()
            End Set
        End Property

        ' The number of points ChartXvsY keeps; older points drop out.
        Public Property ChartLength() As Integer
            Get
                Return mChartLength
            End Get
            Set(ByVal Value As Integer)
                mChartLength = Value
            End Set
        End Property

        Public Property TrackMode() As CWUIControlsLib.CWGraphTrackModes
            Get
                Return mTrackMode
            End Get
            Set(ByVal Value As CWUIControlsLib.CWGraphTrackModes)
                ' Stored only: the mouse handlers raise plot-area, plot and cursor events and let
                ' a cursor be dragged whatever mode is set, whereas the Measurement Studio graph
                ' raises those events and allows cursor dragging only in the matching track modes.
                mTrackMode = Value
            End Set
        End Property

        ''' <summary>
        ''' Row 0 holds the X values; each further row is drawn against it on the next plot (row 1 on
        ''' plot 1). Plots beyond those rows keep their data. Nothing plots nothing.
        ''' </summary>
        Public Sub PlotXY(ByVal xyData(,) As Double)
            If xyData Is Nothing Then Return
            Dim xRow As Integer = xyData.GetLowerBound(0)
            SyncLock SyncRoot
                For r As Integer = xRow + 1 To xyData.GetUpperBound(0)
                    mPlots.AtLeast(r - xRow - 1).SetRows(xyData, xRow, r)
                Next
            End SyncLock
            DataChanged()
        End Sub

        ''' <summary>
        ''' Each row of yData is drawn against xVector on the next plot (row 0 on plot 1).
        ''' </summary>
        Public Sub PlotXvsY(ByVal xVector() As Double, ByVal yData(,) As Double)
            SyncLock SyncRoot
                For r As Integer = yData.GetLowerBound(0) To yData.GetUpperBound(0)
                    Dim p As CWUIControlsLib.CWPlot = mPlots.AtLeast(r - yData.GetLowerBound(0))
                    p.X.Clear()
                    p.Y.Clear()
                    Dim n As Integer = Math.Min(xVector.Length, yData.GetLength(1))
                    For j As Integer = 0 To n - 1
                        p.X.Add(xVector(xVector.GetLowerBound(0) + j))
                        p.Y.Add(yData(r, yData.GetLowerBound(1) + j))
                    Next
                Next
            End SyncLock
            DataChanged()
        End Sub

        ''' <summary>
        ''' Appends one point to plot 1, keeping the last ChartLength points.
        ''' </summary>
        Public Sub ChartXvsY(ByVal xData As Double, ByVal yData As Double)
            SyncLock SyncRoot
                Dim p As CWUIControlsLib.CWPlot = mPlots(1)
                p.X.Add(xData)
                p.Y.Add(yData)
                If p.X.Count > mChartLength Then
                    p.X.RemoveRange(0, p.X.Count - mChartLength)
                    p.Y.RemoveRange(0, p.Y.Count - mChartLength)
                End If
            End SyncLock
            DataChanged()
        End Sub

        ' Empties every plot; the axes keep their ranges.
        Public Sub ClearData()
            SyncLock SyncRoot
                For Each p As CWUIControlsLib.CWPlot In mPlots.All
                    p.X.Clear()
                    p.Y.Clear()
                Next
            End SyncLock
            DataChanged()
        End Sub

        ''' <summary>
        ''' The range of all plotted X (or Y) values; False when no plot has a finite value.
        ''' </summary>
        Friend Function DataRange(ByVal isX As Boolean, ByRef min As Double, ByRef max As Double) As Boolean
            Dim found As Boolean = False
            SyncLock SyncRoot
                For Each p As CWUIControlsLib.CWPlot In mPlots.All
                    For Each v As Double In If(isX, p.X, p.Y)
                        If Double.IsNaN(v) Or Double.IsInfinity(v) Then Continue For
                        If Not found Then
                            min = v
                            max = v
                            found = True
                        Else
                            min = Math.Min(min, v)
                            max = Math.Max(max, v)
                        End If
                    Next
                Next
            End SyncLock
            Return found
        End Function

        ' New data: the autoscaled axes take its range.
        Friend Sub DataChanged()
            For Each a As CWUIControlsLib.CWAxis In mAxes.All
                If a.AutoScale Then a.AutoScaleNow()
            Next
            Changed()
        End Sub

#Region "Drawing"
        Private Function PlotArea() As Rectangle
            Return New Rectangle(60, 28, Math.Max(10, ClientSize.Width - 75), Math.Max(10, ClientSize.Height - 68))
        End Function

        Private Function ToPixelX(ByVal x As Double, ByVal area As Rectangle) As Single
            Dim a As CWUIControlsLib.CWAxis = mAxes(1)
            Return Clip(area.Left + (x - a.Minimum) / Span(a.Minimum, a.Maximum) * area.Width)
        End Function

        Private Function ToPixelY(ByVal y As Double, ByVal area As Rectangle) As Single
            Dim a As CWUIControlsLib.CWAxis = mAxes(2)
            Return Clip(area.Bottom - (y - a.Minimum) / Span(a.Minimum, a.Maximum) * area.Height)
        End Function

        Private Function ToDataX(ByVal px As Integer, ByVal area As Rectangle) As Double
            Dim a As CWUIControlsLib.CWAxis = mAxes(1)
            Return a.Minimum + (px - area.Left) / CDbl(area.Width) * Span(a.Minimum, a.Maximum)
        End Function

        ' Keeps far-off points within what GDI+ can draw.
        Private Shared Function Clip(ByVal v As Double) As Single
            If Double.IsNaN(v) Then Return -100000
            Return CSng(Math.Max(-100000, Math.Min(100000, v)))
        End Function

        Private Shared Function OleColor(ByVal c As UInteger) As Color
            ' Masking to the low 24 bits drops the high byte, so an OLE_COLOR that names a system
            ' colour (high byte &H80) is drawn as the RGB value of its index bits, for example
            ' &H80000005 as almost black, instead of the system colour the Measurement Studio
            ' control would show.
            Return ColorTranslator.FromOle(CInt(c And &HFFFFFFUI))
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            Dim area As Rectangle = PlotArea()
            Dim xa As CWUIControlsLib.CWAxis = mAxes(1)
            Dim ya As CWUIControlsLib.CWAxis = mAxes(2)
            g.Clear(BackColor)
            Using textBrush As New SolidBrush(ForeColor), gridPen As New Pen(Color.Gainsboro), framePen As New Pen(ForeColor)
                Dim sf As New StringFormat
                sf.Alignment = StringAlignment.Center
                g.DrawString(mCaption, Font, textBrush, ClientSize.Width / 2.0F, 4, sf)
                ' Grid and tick labels at the major divisions.
                Dim nx As Integer = If(xa.Ticks.AutoDivisions, 5, Math.Max(1, xa.Ticks.MajorDivisions))
                Dim ny As Integer = If(ya.Ticks.AutoDivisions, 5, Math.Max(1, ya.Ticks.MajorDivisions))
                For i As Integer = 0 To nx
                    Dim px As Single = area.Left + CSng(area.Width * i / nx)
                    g.DrawLine(gridPen, px, area.Top, px, area.Bottom)
                    g.DrawString((xa.Minimum + (xa.Maximum - xa.Minimum) * i / nx).ToString("g4"), Font, textBrush, px, area.Bottom + 2, sf)
                Next
                For i As Integer = 0 To ny
                    Dim py As Single = area.Bottom - CSng(area.Height * i / ny)
                    g.DrawLine(gridPen, area.Left, py, area.Right, py)
                    Dim label As String = (ya.Minimum + (ya.Maximum - ya.Minimum) * i / ny).ToString("g4")
                    g.DrawString(label, Font, textBrush, area.Left - g.MeasureString(label, Font).Width - 2, py - Font.Height / 2.0F)
                Next
                g.DrawRectangle(framePen, area)
                g.DrawString(xa.Caption, Font, textBrush, area.Left + area.Width / 2.0F, area.Bottom + 4 + Font.Height, sf)
                g.DrawString(ya.Caption, Font, textBrush, 2, 4 + Font.Height)

                g.SetClip(area)
                SyncLock SyncRoot
                    For i As Integer = 0 To mPlots.All.Count - 1
                        Dim p As CWUIControlsLib.CWPlot = mPlots.All(i)
                        If p.X.Count = 0 Then Continue For
                        Dim pts(p.X.Count - 1) As PointF
                        For j As Integer = 0 To p.X.Count - 1
                            pts(j) = New PointF(ToPixelX(p.X(j), area), ToPixelY(p.Y(j), area))
                        Next
                        Using pen As New Pen(PlotColors(i Mod PlotColors.Length))
                            If pts.Length = 1 Then
                                g.DrawRectangle(pen, pts(0).X - 2, pts(0).Y - 2, 4, 4)
                            Else
                                g.DrawLines(pen, pts)
                            End If
                        End Using
                    Next
                End SyncLock
                For Each c As CWUIControlsLib.CWCursor In mCursors.All
                    If Not c.Visible Then Continue For
                    Using pen As New Pen(OleColor(c.Color))
                        Dim px As Single = ToPixelX(c.XPosition, area)
                        g.DrawLine(pen, px, area.Top, px, area.Bottom)
                        If Not Double.IsNaN(c.YPosition) And c.CrosshairStyle <> CWUIControlsLib.CWCrosshairStyles.cwCrosshairMajorX Then
                            Dim py As Single = ToPixelY(c.YPosition, area)
                            g.DrawLine(pen, area.Left, py, area.Right, py)
                        End If
                    End Using
                Next
                g.ResetClip()

                SyncLock SyncRoot
                    For Each a As CWUIControlsLib.CWAnnotation In mAnnotations.All
                        If a.Caption.Text = "" Then Continue For
                        Using b As New SolidBrush(OleColor(a.Caption.Color))
                            g.DrawString(a.Caption.Text, Font, b, CSng(a.Caption.XCoordinate), CSng(a.Caption.YCoordinate))
                        End Using
                    Next
                End SyncLock
            End Using
        End Sub
#End Region

#Region "Mouse"
        ' The 0-based index of the visible, enabled cursor nearest to pixel column px, within 4
        ' pixels; -1 if none.
        Private Function CursorAt(ByVal px As Integer, ByVal area As Rectangle) As Integer
            Dim best As Integer = -1
            Dim bestDistance As Single = 4.5F
            For i As Integer = 0 To mCursors.All.Count - 1
                Dim c As CWUIControlsLib.CWCursor = mCursors.All(i)
                If Not (c.Visible And c.Enabled) Then Continue For
                Dim d As Single = Math.Abs(ToPixelX(c.XPosition, area) - px)
                If d < bestDistance Then
                    bestDistance = d
                    best = i
                End If
            Next
            Return best
        End Function

        ' The X value of the plotted point nearest to (px, py), within 5 pixels.
        Private Function PointAt(ByVal px As Integer, ByVal py As Integer, ByVal area As Rectangle, ByRef xData As Double) As Boolean
            Dim bestDistance As Double = 5.5
            Dim found As Boolean = False
            SyncLock SyncRoot
                For Each p As CWUIControlsLib.CWPlot In mPlots.All
                    For j As Integer = 0 To p.X.Count - 1
                        Dim dx As Double = ToPixelX(p.X(j), area) - px
                        Dim dy As Double = ToPixelY(p.Y(j), area) - py
                        Dim d As Double = Math.Sqrt(dx * dx + dy * dy)
                        If d < bestDistance Then
                            bestDistance = d
                            xData = p.X(j)
                            found = True
                        End If
                    Next
                Next
            End SyncLock
            Return found
        End Function

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Dim button As Short = ButtonCode(e.Button)
            Dim area As Rectangle = PlotArea()
            RaiseEvent MouseDownEvent(Me, New _DCWGraphEvents_MouseDownEvent(button))
            If Not area.Contains(e.Location) Then Return
            If button = 1 Then mDragCursor = CursorAt(e.X, area)
            RaiseEvent PlotAreaMouseDown(Me, New _DCWGraphEvents_PlotAreaMouseDownEvent(button, ToDataX(e.X, area)))
            Dim xData As Double
            If PointAt(e.X, e.Y, area, xData) Then
                RaiseEvent PlotMouseDown(Me, New _DCWGraphEvents_PlotMouseDownEvent(button, xData))
            End If
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim button As Short = ButtonCode(e.Button)
            Dim area As Rectangle = PlotArea()
            Dim xPos As Double = ToDataX(Math.Max(area.Left, Math.Min(area.Right, e.X)), area)
            If mDragCursor >= 0 And mDragCursor < mCursors.Count Then
                ' A cursor grabbed with the left button follows the mouse within the plot area.
                mCursors.All(mDragCursor).XPosition = xPos
                RaiseEvent CursorChange(Me, New _DCWGraphEvents_CursorChangeEvent(xPos))
                RaiseEvent CursorMouseMove(Me, New _DCWGraphEvents_CursorMouseMoveEvent(button, mDragCursor, xPos))
            End If
            If Not area.Contains(e.Location) Then Return
            If mDragCursor < 0 Then
                Dim index As Integer = CursorAt(e.X, area)
                If index >= 0 Then RaiseEvent CursorMouseMove(Me, New _DCWGraphEvents_CursorMouseMoveEvent(button, index, xPos))
            End If
            RaiseEvent PlotAreaMouseMove(Me, New _DCWGraphEvents_PlotAreaMouseMoveEvent(button, xPos))
            Dim xData As Double
            If PointAt(e.X, e.Y, area, xData) Then
                RaiseEvent PlotMouseMove(Me, New _DCWGraphEvents_PlotMouseMoveEvent(button, xData))
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If e.Button = MouseButtons.Left Then mDragCursor = -1
            RaiseEvent MouseUpEvent(Me, New _DCWGraphEvents_MouseUpEvent(ButtonCode(e.Button)))
        End Sub
#End Region

    End Class

End Namespace
