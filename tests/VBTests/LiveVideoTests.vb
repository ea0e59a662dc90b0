''' <summary>
''' Live video from the stand-in camera (issue 7): frames reach the displays, start/stop, camera format,
''' exposure, optical scaling, reference subtraction, averaging, the tabs and the 2D display.
''' </summary>
<Collection("Program")>
Public Class LiveVideoTests
    Private ReadOnly mProgram As RunningProgram
    Private ReadOnly c As CALVATRAComClass
    ' The stand-in frame (1280 x 960) is centred on column 639.5 and row 479.5.
    Private Const CentroidX As Double = (RunningProgram.SpotColumn - 639.5) * RunningProgram.PixelMM

    Public Sub New(ByVal program As RunningProgram)
        mProgram = program
        c = program.Client
    End Sub

    Private Function Panel() As Object
        Return c.GetProperty(mProgram.MainForm(), "ActiveControlPanel")
    End Function

    Private Function Child(ByVal title As String) As Object
        For Each f As Object In c.GetProperty(mProgram.MainForm(), "MdiChildren")
            If c.GetProperty(f, "Text") = title Then Return f
        Next
        Throw New Xunit.Sdk.XunitException(title & " is not open")
    End Function

    Private Function Results(ByVal field As String) As Double
        Threading.Thread.Sleep(2000)
        Return CDbl(c.GetField(Child("Numerical Values 1"), field))
    End Function

    Private Function FrameNumber() As Integer
        Dim grid As Array = c.GetField(Child("Numerical Values 1"), "mGrid")
        Return CInt(c.GetProperty(grid.GetValue(0, 2), "Text"))
    End Function

    ' Types a value into one of the program's number boxes and leaves it, as a user does.
    Private Sub Enter(ByVal box As String, ByVal value As String)
        Dim tb As Object = c.GetProperty(Panel(), box)
        c.SetProperty(tb, "Text", value)
        c.InvokeMethod(tb, "DoubleTextBox_LostFocus")
    End Sub

    Private Sub Click(ByVal button As Object)
        c.InvokeMethod(button, "OnClick", EventArgs.Empty)
    End Sub

    ' J-06: frames flow into the numeric table with the spot's centroid; Stop halts them and Start resumes.
    <Fact>
    Public Sub StopHaltsAndStartResumesTheStream()
        Assert.Equal(CentroidX, Results("mAutomCentroidLocationX"), 3)
        Dim p As Object = Panel()
        c.InvokeMethod(p, "StopButton_Click")
        Threading.Thread.Sleep(1500)
        Dim stopped As Integer = FrameNumber()
        Threading.Thread.Sleep(1500)
        Assert.Equal(stopped, FrameNumber())
        c.InvokeMethod(p, "StartButton_Click")
        Threading.Thread.Sleep(2000)
        Assert.True(FrameNumber() > stopped)
    End Sub

    ' J-12: a smaller video format delivers frames of its size, still showing the spot in place.
    <Fact>
    Public Sub SmallerFormatDeliversSmallerFrames()
        Dim combo As Object = c.GetProperty(Panel(), "VideoFormatComboBox")
        c.SetProperty(combo, "SelectedIndex", 1)
        Try
            Threading.Thread.Sleep(2500)
            Assert.Equal(640, CInt(c.GetProperty(c.GetField(Child("2D Display 1"), "mFrame"), "Width")))
            Assert.Equal(CentroidX, Results("mAutomCentroidLocationX"), 3)
        Finally
            c.SetProperty(combo, "SelectedIndex", 0)
        End Try
    End Sub

    ' J-14: a typed gain goes to the camera and comes back; the power density scales by 10^(-dB/20).
    <Fact>
    Public Sub GainRoundTripsThroughTheCamera()
        Dim before As Double = Results("mAutomPeakPowerDensity")
        Enter("GainDoubleTextBox", "6")
        Try
            Assert.Equal(6.0, CDbl(c.GetProperty(c.GetProperty(Panel(), "GainDoubleTextBox"), "Value")), 3)
            Assert.Equal(10 ^ (-6 / 20), Results("mAutomPeakPowerDensity") / before, 3)
        Finally
            Enter("GainDoubleTextBox", "0")
        End Try
    End Sub

    ' J-15: an enlarged beam (factor 2) halves the distances measured on the sensor.
    <Fact>
    Public Sub OpticalScalingDividesDistances()
        Enter("ScalingFactorDoubleTextBox", "2")
        Try
            Assert.Equal(CentroidX / 2, Results("mAutomCentroidLocationX"), 3)
        Finally
            Enter("ScalingFactorDoubleTextBox", "1")
        End Try
    End Sub

    ' J-16: a reference taken of the beam itself, once subtracted, leaves no power; unticking restores it.
    <Fact>
    Public Sub SubtractedReferenceRemovesTheBeam()
        Dim p As Object = Panel()
        Dim power As Double = Results("mAutomTotalPower")
        c.InvokeMethod(p, "AcquireReferenceButton_Click")
        Dim box As Object = c.GetProperty(p, "SubtractReferenceCheckBox")
        For i As Integer = 1 To 40
            If c.GetProperty(box, "Enabled") Then Exit For
            Threading.Thread.Sleep(500)
        Next
        c.SetProperty(box, "Checked", True)
        Try
            Assert.Equal(0.0, Results("mAutomTotalPower"), 3)
        Finally
            c.SetProperty(box, "Checked", False)
        End Try
        Assert.Equal(power, Results("mAutomTotalPower"), 0)
    End Sub

    ' J-17: with averaging on, the displays get one frame per block of 25 camera frames, of the same beam.
    <Fact>
    Public Sub AveragingShowsOneFramePerBlock()
        Dim p As Object = Panel()
        Dim count As Object = c.GetProperty(p, "AverageFramesNumericUpDown")
        Dim combo As Object = c.GetProperty(p, "AverageFramesComboBox")
        c.SetProperty(count, "Value", 25D)
        c.SetProperty(combo, "SelectedIndex", 1)
        Try
            Threading.Thread.Sleep(2000)
            Dim first As Integer = FrameNumber(), n As Integer = first
            For i As Integer = 1 To 40
                Threading.Thread.Sleep(250)
                n = FrameNumber()
                If n <> first Then Exit For
            Next
            Assert.True(n - first >= 25, "frame " & first & " then " & n)
            Assert.Equal(CentroidX, CDbl(c.GetField(Child("Numerical Values 1"), "mAutomCentroidLocationX")), 3)
        Finally
            c.SetProperty(combo, "SelectedIndex", 0)
            c.SetProperty(count, "Value", 4D)
        End Try
    End Sub

    ' J-04: a tab hidden with its "Hide Me" button comes back through the Add dialog's button.
    <Fact>
    Public Sub HiddenTabComesBackThroughAdd()
        Dim p As Object = Panel()
        Dim page As Object = c.GetProperty(p, "NoiseTabPage")
        Click(c.GetProperty(p, "NoiseTabHideButton"))
        Assert.Null(c.GetProperty(page, "Parent"))
        Click(c.GetProperty(c.GetProperty(p, "mAddDlg"), "NoiseControlButton"))
        Assert.NotNull(c.GetProperty(page, "Parent"))
    End Sub

    ' J-20: the 2D display's picture is lit at the spot and dark in the corner.
    <Fact>
    Public Sub TwoDDisplayShowsTheSpot()
        Threading.Thread.Sleep(1000)
        Dim bmp As Drawing.Bitmap = c.GetProperty(c.GetProperty(Child("2D Display 1"), "PictureBoxVideo"), "Image")
        Dim x As Integer = CInt((RunningProgram.SpotColumn - 639.5) * bmp.Width / 1280 + (bmp.Width - 1) / 2)
        Dim y As Integer = CInt((RunningProgram.SpotRow - 479.5) * bmp.Height / 960 + (bmp.Height - 1) / 2)
        Assert.NotEqual(bmp.GetPixel(0, 0).ToArgb(), bmp.GetPixel(x, y).ToArgb())
        Assert.NotNull(c.GetProperty(c.GetProperty(Child("2D Display 1"), "PictureBoxColorScale"), "Image"))
    End Sub
End Class
