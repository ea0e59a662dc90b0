' Stands in for CW3DGraphLib, the object model of the National Instruments Measurement Studio 3D
' graph (axes, ticks, labels, plots, styles) as part 005's 3D display calls it. Each object keeps
' what is set on it.
Namespace CW3DGraphLib

    Public Enum CWPlot3DStyles
        cwPoint
        cwLine
        cwLinePoint
        cwHiddenLine
        cwContourLine
        cwSurface
        cwSurfaceLine
        cwSurfaceContour
        cwSurfaceNormal
    End Enum

    Public Enum CWColorMapStyles
        cwNone
        cwShaded
        cwColorSpectrum
        cwGrayScale
        cwCustom
    End Enum

    Public Enum CWGraph3DProjectionStyles
        cwOrthographic
        cwPerspective
    End Enum

    ''' <summary>
    ''' The three axes, X, Y and Z, from 1.
    ''' </summary>
    Public Class CWAxes3D
        Private ReadOnly mList As New List(Of CWAxis3D)

        Friend Sub New(ByVal graph As AxCW3DGraphLib.AxCWGraph3D)
            For i As Integer = 1 To 3
                mList.Add(New CWAxis3D(graph))
            Next
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Object) As CWAxis3D
            Get
                Return mList(CInt(Index) - 1)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' One axis. Until Minimum or Maximum is set, Plot3DSurface sets its range to the data's.
    ''' </summary>
    Public Class CWAxis3D
        Private ReadOnly mGraph As AxCW3DGraphLib.AxCWGraph3D
        Private mMinimum As Double = 0
        Private mMaximum As Double = 10
        Private mCaptionColor As UInteger
        Private ReadOnly mLabels As New CWLabels3D
        Private ReadOnly mTicks As New CWTicks3D
        Friend AutoScale As Boolean = True

        Friend Sub New(ByVal graph As AxCW3DGraphLib.AxCWGraph3D)
            mGraph = graph
        End Sub

        Public Property Minimum() As Double
            Get
                Return mMinimum
            End Get
            Set(ByVal Value As Double)
                mMinimum = Value
                AutoScale = False
                mGraph.Changed()
            End Set
        End Property

        Public Property Maximum() As Double
            Get
                Return mMaximum
            End Get
            Set(ByVal Value As Double)
                mMaximum = Value
                AutoScale = False
                mGraph.Changed()
            End Set
        End Property

        ' Takes the data's range while the axis autoscales.
        Friend Sub Scale(ByVal min As Double, ByVal max As Double)
            If AutoScale Then
                mMinimum = min
                mMaximum = max
            End If
        End Sub

        Public Property CaptionColor() As UInteger
            Get
                Return mCaptionColor
            End Get
            Set(ByVal Value As UInteger)
                mCaptionColor = Value
            End Set
        End Property

        Public ReadOnly Property Labels() As CWLabels3D
            Get
                Return mLabels
            End Get
        End Property

        Public ReadOnly Property Ticks() As CWTicks3D
            Get
                Return mTicks
            End Get
        End Property
    End Class

    Public Class CWLabels3D
        Private mColor As UInteger

        Public Property Color() As UInteger
            Get
                Return mColor
            End Get
            Set(ByVal Value As UInteger)
                mColor = Value
            End Set
        End Property
    End Class

    Public Class CWTicks3D
        Private mMajorDivisions As Integer = 5
        Private mMinorDivisions As Integer = 5
        Private mMajorTickColor As UInteger
        Private mMinorTickColor As UInteger
        Private mMajorGridColor As UInteger

        Public Property MajorDivisions() As Integer
            Get
                Return mMajorDivisions
            End Get
            Set(ByVal Value As Integer)
                mMajorDivisions = Value
            End Set
        End Property

        Public Property MinorDivisions() As Integer
            Get
                Return mMinorDivisions
            End Get
            Set(ByVal Value As Integer)
                mMinorDivisions = Value
            End Set
        End Property

        Public Property MajorTickColor() As UInteger
            Get
                Return mMajorTickColor
            End Get
            Set(ByVal Value As UInteger)
                mMajorTickColor = Value
            End Set
        End Property

        Public Property MinorTickColor() As UInteger
            Get
                Return mMinorTickColor
            End Get
            Set(ByVal Value As UInteger)
                mMinorTickColor = Value
            End Set
        End Property

        Public Property MajorGridColor() As UInteger
            Get
                Return mMajorGridColor
            End Get
            Set(ByVal Value As UInteger)
                mMajorGridColor = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The graph's one plot, item 1.
    ''' </summary>
    Public Class CWPlots3D
        Private ReadOnly mPlot As New CWPlot3D

        Default Public ReadOnly Property Item(ByVal Index As Object) As CWPlot3D
            Get
                ' Only plot 1 exists in this stub and any other index throws, unlike the
                ' Measurement Studio 3D graph, whose Plots collection can hold more than one plot.
                If CInt(Index) <> 1 Then Throw New ArgumentOutOfRangeException("Index")
                Return mPlot
            End Get
        End Property
    End Class

    Public Class CWPlot3D
        Private mStyle As CWPlot3DStyles = CWPlot3DStyles.cwSurface
        Private mColorMapStyle As CWColorMapStyles = CWColorMapStyles.cwShaded
        Private mColorMapAutoScale As Boolean = True
        Private mColorMapValues As Object
        Private mColorMapColors As Object
        Private mLineWidth As Double = 1
        Private mProjectionXZ As Boolean
        Private mProjectionYZ As Boolean

        Public Property Style() As CWPlot3DStyles
            Get
                Return mStyle
            End Get
            Set(ByVal Value As CWPlot3DStyles)
                mStyle = Value
            End Set
        End Property

        Public Property ColorMapStyle() As CWColorMapStyles
            Get
                Return mColorMapStyle
            End Get
            Set(ByVal Value As CWColorMapStyles)
                mColorMapStyle = Value
            End Set
        End Property

        Public Property ColorMapAutoScale() As Boolean
            Get
                Return mColorMapAutoScale
            End Get
            Set(ByVal Value As Boolean)
                mColorMapAutoScale = Value
            End Set
        End Property

        ' The values at which the colours of ColorMapColors begin (Double()).
        Public Property ColorMapValues() As Object
            Get
                Return mColorMapValues
            End Get
            Set(ByVal Value As Object)
                mColorMapValues = Value
            End Set
        End Property

        ' ARGB colours (Integer()).
        Public Property ColorMapColors() As Object
            Get
                Return mColorMapColors
            End Get
            Set(ByVal Value As Object)
                mColorMapColors = Value
            End Set
        End Property

        Public Property LineWidth() As Double
            Get
                Return mLineWidth
            End Get
            Set(ByVal Value As Double)
                mLineWidth = Value
            End Set
        End Property

        Public Property ProjectionXZ() As Boolean
            Get
                Return mProjectionXZ
            End Get
            Set(ByVal Value As Boolean)
                mProjectionXZ = Value
            End Set
        End Property

        Public Property ProjectionYZ() As Boolean
            Get
                Return mProjectionYZ
            End Get
            Set(ByVal Value As Boolean)
                mProjectionYZ = Value
            End Set
        End Property
    End Class

End Namespace
