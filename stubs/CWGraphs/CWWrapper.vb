' Stands in for CWWrapper.CWStat / CWStatClass, the National Instruments Measurement Studio
' analysis object whose non-linear fit part 005 uses for the M-squared caustic (MSquareStats.vb).
' NonLinearFit is a Levenberg-Marquardt least-squares fit that evaluates the model through the
' NonLinearFitModelProcedure event; Math.NET Numerics solves its normal equations.
Namespace CWWrapper

    Public Delegate Sub _DCWStatEvents_NonLinearFitModelProcedureEventHandler(ByRef x As Object, ByRef Coefficients As Object, ByRef f As Object)

    Public Interface CWStat
        Function NonLinearFit(ByVal x() As Double, ByVal y() As Double, ByRef Coefficients() As Double, ByRef mse As Double, ByVal maxIterations As Integer) As Double()
        Event NonLinearFitModelProcedure As _DCWStatEvents_NonLinearFitModelProcedureEventHandler
    End Interface

    Public Class CWStatClass
        Implements CWStat

        Public Event NonLinearFitModelProcedure As _DCWStatEvents_NonLinearFitModelProcedureEventHandler Implements CWStat.NonLinearFitModelProcedure

        ' f(x) for the coefficients p, as the handler of NonLinearFitModelProcedure computes it.
        Private Function Model(ByVal x As Double, ByVal p() As Double) As Double
            Dim xo As Object = x
            Dim co As Object = p
            Dim fo As Object = Nothing
            RaiseEvent NonLinearFitModelProcedure(xo, co, fo)
            Return CDbl(fo)
        End Function

        Private Function SumOfSquares(ByVal x() As Double, ByVal y() As Double, ByVal p() As Double) As Double
            Dim s As Double = 0
            For i As Integer = 0 To x.Length - 1
                Dim r As Double = y(i) - Model(x(i), p)
                s += r * r
            Next
            Return s
        End Function

        ''' <summary>
        ''' Fits the model to the points (x(i), y(i)) starting from Coefficients, which receive the
        ''' best coefficients found. mse receives the mean of the squared residuals. Returns the
        ''' model's values at x for those coefficients. Stops when an iteration no longer lowers the
        ''' sum of squares noticeably, or after maxIterations iterations.
        ''' </summary>
        Public Function NonLinearFit(ByVal x() As Double, ByVal y() As Double, ByRef Coefficients() As Double, ByRef mse As Double, ByVal maxIterations As Integer) As Double() Implements CWStat.NonLinearFit
            Dim n As Integer = x.Length
            Dim m As Integer = Coefficients.Length
            Dim p() As Double = CType(Coefficients.Clone(), Double())
            Dim lambda As Double = 0.001
            Dim s As Double = SumOfSquares(x, y, p)
            Dim jac As Matrix(Of Double) = Matrix(Of Double).Build.Dense(n, m)
            Dim resid As Vector(Of Double) = Vector(Of Double).Build.Dense(n)
            Dim needJacobian As Boolean = True

            For iteration As Integer = 1 To maxIterations
                If needJacobian Then
                    ' Residuals and forward-difference derivatives of the model.
                    For i As Integer = 0 To n - 1
                        Dim f0 As Double = Model(x(i), p)
                        resid(i) = y(i) - f0
                        For k As Integer = 0 To m - 1
                            Dim h As Double = 0.00000001 * Math.Max(Math.Abs(p(k)), 1)
                            Dim pk As Double = p(k)
                            p(k) = pk + h
                            jac(i, k) = (Model(x(i), p) - f0) / h
                            p(k) = pk
                        Next
                    Next
                    needJacobian = False
                End If
                ' Normal equations (JtJ + lambda diag(JtJ)) delta = Jt r.
                Dim a As Matrix(Of Double) = jac.TransposeThisAndMultiply(jac)
                For k As Integer = 0 To m - 1
                    a(k, k) += lambda * Math.Max(a(k, k), 0.000000000001)
                Next
                Dim trial() As Double = (Vector(Of Double).Build.DenseOfArray(p) + a.Solve(jac.TransposeThisAndMultiply(resid))).ToArray()
                Dim sTrial As Double = SumOfSquares(x, y, trial)
                If sTrial < s Then
                    Dim improvement As Double = s - sTrial
                    p = trial
                    s = sTrial
                    lambda = Math.Max(lambda / 10, 1.0E-15)
                    needJacobian = True
                    If improvement <= 0.000000000001 * s Or s = 0 Then Exit For
                Else
                    lambda *= 10
                    If lambda > 1.0E+15 Then Exit For
                End If
            Next

            For k As Integer = 0 To m - 1
                Coefficients(k) = p(k)
            Next
            mse = If(n > 0, s / n, 0)
            Dim fitted(n - 1) As Double
            For i As Integer = 0 To n - 1
                fitted(i) = Model(x(i), p)
            Next
            Return fitted
        End Function
    End Class

End Namespace
