' Shared by the stand-ins for the National Instruments Measurement Studio graph ActiveX controls,
' AxCWUIControlsLib.AxCWGraph and AxCW3DGraphLib.AxCWGraph3D: a plain double-buffered Control that
' takes the designers' initialization calls and saved ActiveX state, has itself redrawn after a
' change made on any thread, and gives mouse buttons the controls' codes.
Namespace CWGraphs

    Public MustInherit Class GraphControl
        Inherits Control
        Implements ISupportInitialize

        ' Guards the plotted data, which the program may change from another thread than the one
        ' that paints.
        Friend ReadOnly SyncRoot As New Object

        Private mOcxState As AxHost.State
        Private mRedrawPending As Boolean

        Protected Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ' The designers hand over their saved ActiveX state; each control's defaults take its place.
        Public Property OcxState() As AxHost.State
            Get
                Return mOcxState
            End Get
            Set(ByVal Value As AxHost.State)
                mOcxState = Value
            End Set
        End Property

        ' Has the graph redrawn, from whichever thread the change came.
        Friend Sub Changed()
            If Not IsHandleCreated Or IsDisposed Then Return
            If InvokeRequired Then
                If mRedrawPending Then Return
                mRedrawPending = True
                Try
                    BeginInvoke(New MethodInvoker(AddressOf RedrawNow))
                Catch ex As InvalidOperationException
                    mRedrawPending = False
                End Try
            Else
                Invalidate()
            End If
        End Sub

        Private Sub RedrawNow()
            mRedrawPending = False
            Invalidate()
        End Sub

        ' The button code of the graph events: 1 left, 2 right, 4 middle, added together.
        Protected Shared Function ButtonCode(ByVal b As MouseButtons) As Short
            Dim code As Short = 0
            If (b And MouseButtons.Left) <> 0 Then code = code Or 1S
            If (b And MouseButtons.Right) <> 0 Then code = code Or 2S
            If (b And MouseButtons.Middle) <> 0 Then code = code Or 4S
            Return code
        End Function

        ' The length of an axis range, 1 where it is empty or undefined.
        Protected Shared Function Span(ByVal min As Double, ByVal max As Double) As Double
            Dim s As Double = max - min
            If s = 0 Or Double.IsNaN(s) Then Return 1
            Return s
        End Function
    End Class

End Namespace
