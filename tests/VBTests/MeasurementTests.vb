''' <summary>
''' Displays and measurements on the running program's live spot image. The
''' stand-in sensor is 1280 x 960 pixels; positions are in mm from the frame centre, Y upward.
''' </summary>
<Collection("Program")>
Public Class MeasurementTests
    Private ReadOnly mProgram As RunningProgram
    Private ReadOnly mClient As CALVATRAComClass
    Private Const X0 As Double = (RunningProgram.SpotColumn - 639.5) * RunningProgram.PixelMM
    Private Const Y0 As Double = (479.5 - RunningProgram.SpotRow) * RunningProgram.PixelMM
    Private Const FourSigma As Double = 4 * RunningProgram.SpotSigma * RunningProgram.PixelMM

    Public Sub New(ByVal program As RunningProgram)
        mProgram = program
        mClient = program.Client
    End Sub

    ' The display the control panel has registered under this name, or Nothing.
    Private Function Display(ByVal name As String) As Object
        Return CType(mClient.GetField(mProgram.Panel(), "mSControlObject"), SortedList)(name)
    End Function

    ' Nothing, not an empty list: the server hands an empty list on as an event's (sender, e).
    Private Function Invoke(ByVal obj As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return mClient.InvokeMethod(obj, name, If(args.Length = 0, Nothing, args))
    End Function

    ' Types into a DoubleTextBox and leaves it, as the user does.
    Private Sub Enter(ByVal box As Object, ByVal value As Double)
        mClient.SetProperty(box, "Text", value.ToString("R", Globalization.CultureInfo.InvariantCulture))
        mClient.InvokeMethod(box, "DoubleTextBox_LostFocus")
    End Sub

    ' The X (or single) and Y values of the results-table row with this caption.
    Private Function Row(ByVal caption As String) As Double()
        Dim grid As Array = CType(mClient.GetField(Display("Numerical Values 1"), "mGrid"), Array)
        For i As Integer = 0 To grid.GetUpperBound(0)
            If CType(grid.GetValue(i, 0), Windows.Forms.Label).Text.Trim() = caption Then
                Return New Double() {Val(CType(grid.GetValue(i, 2), Windows.Forms.Label).Text), Val(CType(grid.GetValue(i, 3), Windows.Forms.Label).Text)}
            End If
        Next
        Throw New Xunit.Sdk.XunitException("No row " & caption)
    End Function

    ' The numeric table shows the spot's centroid and 4-sigma widths.
    <Fact>
    Public Sub NumericTableShowsCentroidAndFourSigmaOfTheSpot()
        mProgram.WaitFrames(1)
        Dim centroid() As Double = Row("Centroid"), width() As Double = Row("4 Sigma")
        Assert.InRange(centroid(0), X0 - 0.002, X0 + 0.002)
        Assert.InRange(centroid(1), Y0 - 0.002, Y0 + 0.002)
        ' The tails below the 0.7 % threshold are left out, which narrows 4 sigma by about 2 %.
        Assert.InRange(width(0), 0.96 * FourSigma, 1.01 * FourSigma)
        Assert.InRange(width(1), 0.96 * FourSigma, 1.01 * FourSigma)
    End Sub

    ' A 0.5 mm square on the spot holds erf(37 / 40 / Sqrt(2))^2, about 43 %, of its power.
    <Fact>
    Public Sub RegionOfInterestLimitsTheMeasurement()
        Dim cp As Object = mProgram.Panel()
        Dim full As Double = Row("Total Power")(0)
        Enter(mClient.GetProperty(cp, "ROICenterXDoubleTextBox"), X0)
        Enter(mClient.GetProperty(cp, "ROICenterYDoubleTextBox"), Y0)
        Enter(mClient.GetProperty(cp, "ROISizeXDoubleTextBox"), 0.5)
        Enter(mClient.GetProperty(cp, "ROISizeYDoubleTextBox"), 0.5)
        Dim enable As Object = mClient.GetProperty(cp, "ROIEnableCheckBox")
        mClient.SetProperty(enable, "Checked", True)
        Try
            mProgram.WaitFrames(2)
            Assert.InRange(Row("Total Power")(0) / full, 0.38, 0.48)
            Assert.True(Row("4 Sigma")(0) < 0.6)
        Finally
            mClient.SetProperty(enable, "Checked", False)
        End Try
        mProgram.WaitFrames(2)
        Assert.InRange(Row("Total Power")(0) / full, 0.99, 1.01)
    End Sub

    ' Typing the known power into the table rescales total power and power density alike.
    <Fact>
    Public Sub CalibrationRescalesTotalPower()
        Dim before As Double = Row("Total Power")(0), density As Double = Row("Peak Power Density")(0)
        Dim box As Object = mClient.GetProperty(Display("Numerical Values 1"), "mTotalPowerTB")
        Enter(box, 5)
        Try
            mProgram.WaitFrames(2)
            Assert.InRange(Row("Total Power")(0), 4.99, 5.01)
            Dim expected As Double = density * 5 / before
            Assert.InRange(Row("Peak Power Density")(0), 0.99 * expected, 1.01 * expected)
        Finally
            Enter(box, before)
        End Try
    End Sub

    ' Start Log then Stop writes the three header lines and a row per frame.
    <Fact>
    Public Sub LoggingWritesCsvRows()
        Dim rt As Object = Display("Numerical Values 1")
        mClient.SetProperty(rt, "LogData", True)
        Try
            mProgram.WaitFrames(3)
        Finally
            mClient.SetProperty(rt, "LogData", False)
        End Try
        Dim name As String = CStr(mClient.GetField(rt, "mstrLogFileFullPathName")).Replace("\"c, "/"c)
        Dim lines() As String = IO.File.ReadAllLines(name)
        Dim header() As String = lines(0).Split(","c)
        Assert.Equal("Time", header(0))
        Assert.True(lines.Length >= 5)
        Dim fields() As String = lines(3).Split(","c)
        Assert.Equal(header.Length, fields.Length)
        Assert.InRange(CDbl(Val(fields(Array.IndexOf(header, "Centroid Location")))), X0 - 0.002, X0 + 0.002)
        ' A frame that reaches the table twice is logged once.
        For i As Integer = 4 To lines.Length - 1
            Assert.True(Val(lines(i).Split(","c)(1)) > Val(lines(i - 1).Split(","c)(1)))
        Next
    End Sub

    ' A new log never overwrites the last one; it takes the next free number.
    <Fact>
    Public Sub SecondLogTakesTheNextNumber()
        Dim rt As Object = Display("Numerical Values 1")
        Dim names(1) As String
        For k As Integer = 0 To 1
            mClient.SetProperty(rt, "LogData", True)
            mProgram.WaitFrames(1)
            mClient.SetProperty(rt, "LogData", False)
            names(k) = CStr(mClient.GetField(rt, "mstrLogFileFullPathName")).Replace("\"c, "/"c)
        Next
        Dim first As Integer = CInt(IO.Path.GetFileNameWithoutExtension(names(0)).Substring(7))
        Assert.Equal("DataLog" & (first + 1).ToString("0000") & ".csv", IO.Path.GetFileName(names(1)))
        Assert.True(IO.File.ReadAllLines(names(0)).Length > 3)
    End Sub

    ' The Add dialog's event opens a numbered window and registers it; closing removes it.
    <Fact>
    Public Sub AddDialogOpensANumberedDisplay()
        Invoke(mProgram.Panel(), "AddDlg_AddTopHatFit")
        Dim fit As Object = Display("1D Top Hat Fit 1")
        Assert.NotNull(fit)
        Assert.Equal("1D Top Hat Fit 1", CType(fit, Windows.Forms.Form).Text)
        ' Its first paints run the staged start-up that enables the window and starts plotting.
        RunningProgram.WaitUntil(Function() CInt(mClient.GetField(fit, "mStartupStep")) >= 2, 10)
        Assert.True(CType(fit, Windows.Forms.Form).Enabled)
        Assert.True(CBool(mClient.GetField(fit, "mContinuePlotting")))
        Invoke(fit, "Close")
        Assert.Null(Display("1D Top Hat Fit 1"))
    End Sub

    ' The fitted 1/e^2 radius w of the spot is 2 sigma.
    <Fact>
    Public Sub GaussianFitWidthMatchesTheSpot()
        Invoke(mProgram.Panel(), "AddDlg_AddGaussianFit")
        Dim fit As Object = Display("1D Gaussian Fit 1")
        Try
            mProgram.WaitFrames(2)
            Dim lines() As String = CStr(Invoke(fit, "GetReadoutsString", "")).Split(ChrW(10))
            Dim w As String = Array.Find(lines, Function(l) l.StartsWith("w "))
            Assert.InRange(Val(w.Substring(1)), 0.49 * FourSigma, 0.51 * FourSigma)
        Finally
            Invoke(fit, "Close")
        End Try
    End Sub

    ' Between graph cursors 0.3 mm either side of the spot, as a saved layout places them, the
    ' top-hat readouts give the window width and the Gaussian's Max/Min, Exp(0.3^2 / (2 sigma^2)).
    <Fact>
    Public Sub TopHatFitReadsBetweenItsCursors()
        Invoke(mProgram.Panel(), "AddDlg_AddTopHatFit")
        Dim fit As Object = Display("1D Top Hat Fit 1")
        Try
            Dim page As Object = mClient.GetProperty(fit, "mPp")
            mClient.SetProperty(mClient.GetProperty(page, "WidthHeightCheckBox"), "Checked", True)
            mClient.SetProperty(mClient.GetProperty(page, "MaxOverMinCheckBox"), "Checked", True)
            Dim layout As New Hashtable
            layout("Cursor0X") = X0 - 0.3
            layout("Cursor1X") = X0 + 0.3
            Invoke(fit, "InitUnpack", layout)
            mProgram.WaitFrames(2)
            Dim lines() As String = CStr(Invoke(fit, "GetReadoutsString", "")).Split(ChrW(10))
            Assert.InRange(Val(Array.Find(lines, Function(l) l.StartsWith("Width")).Substring(5)), 0.59, 0.61)
            Dim sigma As Double = RunningProgram.SpotSigma * RunningProgram.PixelMM
            Dim ratio As Double = Math.Exp(0.3 ^ 2 / (2 * sigma ^ 2))
            Assert.InRange(Val(Array.Find(lines, Function(l) l.StartsWith("Max/Min")).Substring(7)), 0.97 * ratio, 1.03 * ratio)
        Finally
            Invoke(fit, "Close")
        End Try
    End Sub

    ' A cursor left outside the profile (a layout saved on a wider frame) is pulled back to
    ' the profile's first point, so the window runs from the frame's left edge.
    <Fact>
    Public Sub TopHatCursorOutsideTheProfileIsClamped()
        Invoke(mProgram.Panel(), "AddDlg_AddTopHatFit")
        Dim fit As Object = Display("1D Top Hat Fit 1")
        Try
            mClient.SetProperty(mClient.GetProperty(mClient.GetProperty(fit, "mPp"), "WidthHeightCheckBox"), "Checked", True)
            Dim layout As New Hashtable
            layout("Cursor0X") = -1000.0
            layout("Cursor1X") = X0
            Invoke(fit, "InitUnpack", layout)
            mProgram.WaitFrames(2)
            Dim lines() As String = CStr(Invoke(fit, "GetReadoutsString", "")).Split(ChrW(10))
            Dim expected As Double = X0 + 639.5 * RunningProgram.PixelMM
            Assert.InRange(Val(Array.Find(lines, Function(l) l.StartsWith("Width")).Substring(5)), expected - 0.01, expected + 0.01)
        Finally
            Invoke(fit, "Close")
        End Try
    End Sub

    ' The horizontal line profile peaks at the spot's column.
    <Fact>
    Public Sub ProfileGraphPeaksAtTheSpot()
        mProgram.WaitFrames(1)
        Dim data(,) As Double = CType(mClient.GetField(Display("Profile Graph 1"), "mPlotData"), Double(,))
        Dim best As Integer = 0
        For j As Integer = 0 To data.GetUpperBound(1)
            If data(1, j) > data(1, best) Then best = j
        Next
        Assert.InRange(data(0, best), X0 - 3 * RunningProgram.PixelMM, X0 + 3 * RunningProgram.PixelMM)
    End Sub

    ' The 3D surface (80 x 60 cells of 16 pixels) peaks in the cell holding the spot.
    <Fact>
    Public Sub SurfacePeaksAtTheSpot()
        mProgram.WaitFrames(1)
        Dim surface As CALVATRA.Video.Surface3D = CType(mClient.GetField(Display("3D Display 1"), "m3DData"), CALVATRA.Video.Surface3D)
        Dim bi As Integer = 0, bj As Integer = 0
        For i As Integer = 0 To surface.Z.GetUpperBound(0)
            For j As Integer = 0 To surface.Z.GetUpperBound(1)
                If surface.Z(i, j) > surface.Z(bi, bj) Then bi = i : bj = j
            Next
        Next
        Dim cell As Double = 16 * RunningProgram.PixelMM
        Assert.InRange(surface.X(bi), X0 - cell, X0 + cell)
        Assert.InRange(surface.Y(bj), Y0 - cell, Y0 + cell)
    End Sub

    ' Aligning the cursors to the centroid moves the shared cursor there, and the profile
    ' graphs aligned to the cursors pass through it.
    <Fact>
    Public Sub CursorsAlignToTheCentroid()
        Dim cp As Object = mProgram.Panel()
        Invoke(cp, "SetAllTwoDPictureCursorAlignedTo", 2)
        Try
            mProgram.WaitFrames(3)
            Dim page As Object = mClient.GetProperty(Display("Profile Graph 1"), "mPpBase")
            Assert.InRange(CDbl(mClient.GetProperty(mClient.GetProperty(page, "XDoubleTextBox"), "Value")), X0 - 0.05, X0 + 0.05)
            Assert.InRange(CDbl(mClient.GetProperty(mClient.GetProperty(page, "YDoubleTextBox"), "Value")), Y0 - 0.05, Y0 + 0.05)
        Finally
            Invoke(cp, "SetAllTwoDPictureCursorAlignedTo", 0)
        End Try
    End Sub

    ' Two right clicks on one picture row give a line with no Y distance; closing the
    ' dialog removes it.
    <Fact>
    Public Sub TwoRightClicksMeasureADistance()
        Dim picture As Object = Display("2D Display 1")
        Invoke(picture, "TreatRightClick", 20, 30)
        Invoke(picture, "TreatRightClick", 60, 30)
        Dim dialog As Object = mClient.GetField(picture, "mTwoDDistanceDlg")
        Try
            Assert.Equal("2D Display 1 Distance Measurement", CType(dialog, Windows.Forms.Form).Text)
            Dim item As Windows.Forms.ListViewItem = CType(mClient.GetProperty(mClient.GetProperty(dialog, "DistancesListView"), "TopItem"), Windows.Forms.ListViewItem)
            Dim total As Double = Val(item.SubItems(1).Text), dx As Double = Val(item.SubItems(4).Text)
            Assert.True(total > 0)
            Assert.Equal(total, dx)
            Assert.Equal(0, Val(item.SubItems(5).Text))
        Finally
            Invoke(dialog, "Close")
        End Try
    End Sub
End Class
