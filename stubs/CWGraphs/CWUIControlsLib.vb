' Stands in for CWUIControlsLib, the object model of the National Instruments Measurement Studio
' 2D graph (axes, ticks, plots, cursors, annotations) as part 005 calls it. Every object belongs to
' one AxCWUIControlsLib.AxCWGraph, keeps what is set on it and has the graph redrawn.
Namespace CWUIControlsLib

    Public Enum CWGraphTrackModes
        cwGTrackPlotAreaEvents = 1
    End Enum

    ' A crosshair of the major X style is a vertical line through the cursor.
    Public Enum CWCrosshairStyles
        cwCrosshairMajorX = 2
    End Enum

    Public Enum CWPointStyles
        cwPointNone = 0
    End Enum

    Public Enum CWAnnotationStyles
        cwAnnotationStyleDefault = 0
    End Enum

    ' Annotation captions are placed in pixels from the graph's top left corner.
    Public Enum CWCoordinateTypes
        cwPixels = 1
    End Enum

    ''' <summary>
    ''' The graph's axes, from 1: 1 is "XAxis", 2 is "YAxis-1". An index may also be the axis name.
    ''' </summary>
    Public Class CWAxes
        Private ReadOnly mList As New List(Of CWAxis)

        Friend Sub New(ByVal graph As AxCWUIControlsLib.AxCWGraph)
            mList.Add(New CWAxis(graph, "XAxis", True))
            mList.Add(New CWAxis(graph, "YAxis-1", False))
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Object) As CWAxis
            Get
                If TypeOf Index Is String Then
                    For Each a As CWAxis In mList
                        If String.Compare(a.Name, CStr(Index), True) = 0 Then Return a
                    Next
                    Throw New ArgumentException("No axis named " & CStr(Index))
                End If
                Return mList(CInt(Index) - 1)
            End Get
        End Property

        Friend ReadOnly Property All() As List(Of CWAxis)
            Get
                Return mList
            End Get
        End Property
    End Class

    ''' <summary>
    ''' One axis. While AutoScale is True, every change of the plotted data sets Minimum and Maximum
    ''' to the data's range on this axis; values set by hand hold until then.
    ''' </summary>
    Public Class CWAxis
        Private ReadOnly mGraph As AxCWUIControlsLib.AxCWGraph
        Private ReadOnly mName As String
        Private ReadOnly mIsX As Boolean
        Private mCaption As String = ""
        Private mAutoScale As Boolean = True
        Private mMinimum As Double = 0
        Private mMaximum As Double = 10
        Private ReadOnly mTicks As CWTicks

        Friend Sub New(ByVal graph As AxCWUIControlsLib.AxCWGraph, ByVal name As String, ByVal isX As Boolean)
            mGraph = graph
            mName = name
            mIsX = isX
            mTicks = New CWTicks(graph)
        End Sub

        Friend ReadOnly Property Name() As String
            Get
                Return mName
            End Get
        End Property

        Public Property Caption() As String
            Get
                Return mCaption
            End Get
            Set(ByVal Value As String)
                mCaption = Value
                mGraph.Changed()
            End Set
        End Property

        Public Property AutoScale() As Boolean
            Get
                Return mAutoScale
            End Get
            Set(ByVal Value As Boolean)
                mAutoScale = Value
                If Value Then AutoScaleNow()
            End Set
        End Property

        Public Property Minimum() As Double
            Get
                Return mMinimum
            End Get
            Set(ByVal Value As Double)
                mMinimum = Value
                mGraph.Changed()
            End Set
        End Property

        Public Property Maximum() As Double
            Get
                Return mMaximum
            End Get
            Set(ByVal Value As Double)
                mMaximum = Value
                mGraph.Changed()
            End Set
        End Property

        Public ReadOnly Property Ticks() As CWTicks
            Get
                Return mTicks
            End Get
        End Property

        Public Sub SetMinMax(ByVal Min As Double, ByVal Max As Double)
            mMinimum = Min
            mMaximum = Max
            mGraph.Changed()
        End Sub

        ''' <summary>
        ''' Sets the range to the plotted data once; without data the range stays. A single value
        ''' gets a range of one unit around it.
        ''' </summary>
        Public Sub AutoScaleNow()
            Dim min, max As Double
            If mGraph.DataRange(mIsX, min, max) Then
                If min = max Then
                    min -= 0.5
                    max += 0.5
                End If
                mMinimum = min
                mMaximum = max
            End If
            mGraph.Changed()
        End Sub
    End Class

    Public Class CWTicks
        Private ReadOnly mGraph As AxCWUIControlsLib.AxCWGraph
        Private mAutoDivisions As Boolean = True
        Private mMajorDivisions As Integer = 5
        Private mMinorDivisions As Integer = 5

        Friend Sub New(ByVal graph As AxCWUIControlsLib.AxCWGraph)
            mGraph = graph
        End Sub

        Public Property AutoDivisions() As Boolean
            Get
                Return mAutoDivisions
            End Get
            Set(ByVal Value As Boolean)
                mAutoDivisions = Value
                mGraph.Changed()
            End Set
        End Property

        Public Property MajorDivisions() As Integer
            Get
                Return mMajorDivisions
            End Get
            Set(ByVal Value As Integer)
                mMajorDivisions = Value
                mGraph.Changed()
            End Set
        End Property

        Public Property MinorDivisions() As Integer
            Get
                Return mMinorDivisions
            End Get
            Set(ByVal Value As Integer)
                mMinorDivisions = Value
                mGraph.Changed()
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The graph's plots, from 1. The graph has 12 plots from the start; the graph's own plot
    ''' methods add more when given more rows.
    ''' </summary>
    Public Class CWPlots
        Private ReadOnly mGraph As AxCWUIControlsLib.AxCWGraph
        Private ReadOnly mList As New List(Of CWPlot)

        Friend Sub New(ByVal graph As AxCWUIControlsLib.AxCWGraph, ByVal count As Integer)
            mGraph = graph
            For i As Integer = 1 To count
                mList.Add(New CWPlot(graph))
            Next
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Object) As CWPlot
            Get
                Return mList(CInt(Index) - 1)
            End Get
        End Property

        ''' <summary>
        ''' The plot with the given 0-based position, created (with those before it) if missing.
        ''' </summary>
        Friend Function AtLeast(ByVal position As Integer) As CWPlot
            While mList.Count <= position
                mList.Add(New CWPlot(mGraph))
            End While
            Return mList(position)
        End Function

        Friend ReadOnly Property All() As List(Of CWPlot)
            Get
                Return mList
            End Get
        End Property
    End Class

    ''' <summary>
    ''' One plot: a list of points drawn as a line.
    ''' </summary>
    Public Class CWPlot
        Private ReadOnly mGraph As AxCWUIControlsLib.AxCWGraph
        Friend X As New List(Of Double)
        Friend Y As New List(Of Double)

        Friend Sub New(ByVal graph As AxCWUIControlsLib.AxCWGraph)
            mGraph = graph
        End Sub

        Public Sub ClearData()
            SyncLock mGraph.SyncRoot
                X.Clear()
                Y.Clear()
            End SyncLock
            mGraph.DataChanged()
        End Sub

        ''' <summary>
        ''' Row 0 holds the X values and row 1 the Y values.
        ''' </summary>
        Public Sub PlotXY(ByVal xyData(,) As Double)
            SyncLock mGraph.SyncRoot
                SetRows(xyData, 0, 1)
            End SyncLock
            mGraph.DataChanged()
        End Sub

        ' Replaces the points by column j of rows xRow (X) and yRow (Y); Nothing leaves no points.
        Friend Sub SetRows(ByVal data(,) As Double, ByVal xRow As Integer, ByVal yRow As Integer)
            X.Clear()
            Y.Clear()
            If data Is Nothing Then Return
            For j As Integer = data.GetLowerBound(1) To data.GetUpperBound(1)
                X.Add(data(xRow, j))
                Y.Add(data(yRow, j))
            Next
        End Sub
    End Class

    ''' <summary>
    ''' The graph's cursors, from 1. Two hidden cursors exist from the start; Add appends a visible
    ''' one.
    ''' </summary>
    Public Class CWCursors
        Private ReadOnly mGraph As AxCWUIControlsLib.AxCWGraph
        Private ReadOnly mList As New List(Of CWCursor)

        Friend Sub New(ByVal graph As AxCWUIControlsLib.AxCWGraph)
            mGraph = graph
            For i As Integer = 1 To 2
                mList.Add(New CWCursor(graph))
                mList(mList.Count - 1).Visible = False
            Next
        End Sub

        Public Function Add() As CWCursor
            Dim c As New CWCursor(mGraph)
            mList.Add(c)
            mGraph.Changed()
            Return c
        End Function

        Public ReadOnly Property Count() As Integer
            Get
                Return mList.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As CWCursor
            Get
                Return mList(CInt(Index) - 1)
            End Get
        End Property

        Friend ReadOnly Property All() As List(Of CWCursor)
            Get
                Return mList
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A cursor at XPosition (and at a Y position once SetPosition gave one). The user drags it
    ''' with the left button while it is visible and enabled.
    ''' </summary>
    Public Class CWCursor
        Private ReadOnly mGraph As AxCWUIControlsLib.AxCWGraph
        Private mXPosition As Double = 0
        Private mYPosition As Double = Double.NaN
        Private mVisible As Boolean = True
        Private mEnabled As Boolean = True
        Private mColor As UInteger = 0
        Private mCrosshairStyle As CWCrosshairStyles
        Private mPointStyle As CWPointStyles

        Friend Sub New(ByVal graph As AxCWUIControlsLib.AxCWGraph)
            mGraph = graph
        End Sub

        Public Property XPosition() As Double
            Get
                Return mXPosition
            End Get
            Set(ByVal Value As Double)
                mXPosition = Value
                mGraph.Changed()
            End Set
        End Property

        ' NaN until SetPosition gives one.
        Friend ReadOnly Property YPosition() As Double
            Get
                Return mYPosition
            End Get
        End Property

        Public Sub SetPosition(ByVal XPosition As Double, ByVal YPosition As Double)
            mXPosition = XPosition
            mYPosition = YPosition
            mGraph.Changed()
        End Sub

        Public Property Visible() As Boolean
            Get
                Return mVisible
            End Get
            Set(ByVal Value As Boolean)
                mVisible = Value
                mGraph.Changed()
            End Set
        End Property

        Public Property Enabled() As Boolean
            Get
                Return mEnabled
            End Get
            Set(ByVal Value As Boolean)
                mEnabled = Value
            End Set
        End Property

        ' An OLE colour: red in the low byte, then green, then blue.
        Public Property Color() As UInteger
            Get
                Return mColor
            End Get
            Set(ByVal Value As UInteger)
                mColor = Value
                mGraph.Changed()
            End Set
        End Property

        Public Property CrosshairStyle() As CWCrosshairStyles
            Get
                Return mCrosshairStyle
            End Get
            Set(ByVal Value As CWCrosshairStyles)
                mCrosshairStyle = Value
                mGraph.Changed()
            End Set
        End Property

        Public Property PointStyle() As CWPointStyles
            Get
                Return mPointStyle
            End Get
            Set(ByVal Value As CWPointStyles)
                mPointStyle = Value
            End Set
        End Property
    End Class

    Public Class CWAnnotations
        Private ReadOnly mGraph As AxCWUIControlsLib.AxCWGraph
        Private ReadOnly mList As New List(Of CWAnnotation)

        Friend Sub New(ByVal graph As AxCWUIControlsLib.AxCWGraph)
            mGraph = graph
        End Sub

        Public Function Add() As CWAnnotation
            Dim a As New CWAnnotation(mGraph)
            SyncLock mGraph.SyncRoot
                mList.Add(a)
            End SyncLock
            Return a
        End Function

        Friend ReadOnly Property All() As List(Of CWAnnotation)
            Get
                Return mList
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A text on the graph. Enabled only says whether the user may move it; it is drawn either way.
    ''' </summary>
    Public Class CWAnnotation
        Private ReadOnly mCaption As CWCaption
        Private mCoordinateType As CWCoordinateTypes = CWCoordinateTypes.cwPixels
        Private mEnabled As Boolean = True
        Private mStyle As CWAnnotationStyles

        Friend Sub New(ByVal graph As AxCWUIControlsLib.AxCWGraph)
            mCaption = New CWCaption(graph)
        End Sub

        Public ReadOnly Property Caption() As CWCaption
            Get
                Return mCaption
            End Get
        End Property

        Public Property CoordinateType() As CWCoordinateTypes
            Get
                Return mCoordinateType
            End Get
            Set(ByVal Value As CWCoordinateTypes)
                mCoordinateType = Value
            End Set
        End Property

        Public Property Enabled() As Boolean
            Get
                Return mEnabled
            End Get
            Set(ByVal Value As Boolean)
                mEnabled = Value
            End Set
        End Property

        Public Sub SetBuiltinStyle(ByVal Style As CWAnnotationStyles)
            mStyle = Style
        End Sub
    End Class

    ''' <summary>
    ''' An annotation's text, its OLE colour and its place in pixels.
    ''' </summary>
    Public Class CWCaption
        Private ReadOnly mGraph As AxCWUIControlsLib.AxCWGraph
        Private mText As String = ""
        Private mColor As UInteger = 0
        Private mXCoordinate As Double = 0
        Private mYCoordinate As Double = 0

        Friend Sub New(ByVal graph As AxCWUIControlsLib.AxCWGraph)
            mGraph = graph
        End Sub

        Public Property Text() As String
            Get
                Return mText
            End Get
            Set(ByVal Value As String)
                mText = Value
                mGraph.Changed()
            End Set
        End Property

        Public Property Color() As UInteger
            Get
                Return mColor
            End Get
            Set(ByVal Value As UInteger)
                mColor = Value
                mGraph.Changed()
            End Set
        End Property

        Public Property XCoordinate() As Double
            Get
                Return mXCoordinate
            End Get
            Set(ByVal Value As Double)
                mXCoordinate = Value
                mGraph.Changed()
            End Set
        End Property

        Public Property YCoordinate() As Double
            Get
                Return mYCoordinate
            End Get
            Set(ByVal Value As Double)
                mYCoordinate = Value
                mGraph.Changed()
            End Set
        End Property
    End Class

End Namespace
