''' <summary>
''' Live video from the stand-in camera: frames reach the displays, start/stop, camera format,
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

    ' A result of the numeric table once frames taken after the last change have reached it.
    Private Function Results(ByVal field As String) As Double
        mProgram.WaitFrames(3)
        Return CDbl(c.GetField(mProgram.Child("Numerical Values 1"), field))
    End Function

    ' Types a value into one of the program's number boxes and leaves it, as a user does.
    Private Sub Enter(ByVal box As String, ByVal value As String)
        Dim tb As Object = c.GetProperty(mProgram.Panel(), box)
        c.SetProperty(tb, "Text", value)
        c.InvokeMethod(tb, "DoubleTextBox_LostFocus")
    End Sub

    Private Sub Click(ByVal button As Object)
        c.InvokeMethod(button, "OnClick", EventArgs.Empty)
    End Sub

    ' Frames flow into the numeric table with the spot's centroid; Stop halts them and Start resumes.
    <Fact>
    Public Sub StopHaltsAndStartResumesTheStream()
        Assert.Equal(CentroidX, Results("mAutomCentroidLocationX"), 3)
        Dim p As Object = mProgram.Panel()
        c.InvokeMethod(p, "StopButton_Click")
        Dim stopped As Integer = mProgram.AssertFramesStopped()
        c.InvokeMethod(p, "StartButton_Click")
        RunningProgram.WaitUntil(Function() mProgram.FrameNumber() > stopped, 10)
        Assert.True(mProgram.FrameNumber() > stopped)
    End Sub

    ' A smaller video format delivers frames of its size, still showing the spot in place.
    <Fact>
    Public Sub SmallerFormatDeliversSmallerFrames()
        Dim combo As Object = c.GetProperty(mProgram.Panel(), "VideoFormatComboBox")
        Dim width As Func(Of Integer) = Function() CInt(c.GetProperty(c.GetField(mProgram.Child("2D Display 1"), "mFrame"), "Width"))
        c.SetProperty(combo, "SelectedIndex", 1)
        Try
            RunningProgram.WaitUntil(Function() width() = 640, 10)
            Assert.Equal(640, width())
            Assert.Equal(CentroidX, Results("mAutomCentroidLocationX"), 3)
        Finally
            c.SetProperty(combo, "SelectedIndex", 0)
            RunningProgram.WaitUntil(Function() width() = 1280, 10)
        End Try
    End Sub

    ' A typed gain goes to the camera and comes back; the power density scales by 10^(-dB/20).
    <Fact>
    Public Sub GainRoundTripsThroughTheCamera()
        Dim before As Double = Results("mAutomPeakPowerDensity")
        Enter("GainDoubleTextBox", "6")
        Try
            Assert.Equal(6.0, CDbl(c.GetProperty(c.GetProperty(mProgram.Panel(), "GainDoubleTextBox"), "Value")), 3)
            Assert.Equal(10 ^ (-6 / 20), Results("mAutomPeakPowerDensity") / before, 3)
        Finally
            Enter("GainDoubleTextBox", "0")
        End Try
    End Sub

    ' An enlarged beam (factor 2) halves the distances measured on the sensor.
    <Fact>
    Public Sub OpticalScalingDividesDistances()
        Enter("ScalingFactorDoubleTextBox", "2")
        Try
            Assert.Equal(CentroidX / 2, Results("mAutomCentroidLocationX"), 3)
        Finally
            Enter("ScalingFactorDoubleTextBox", "1")
        End Try
    End Sub

    ' A reference taken of the beam itself, once subtracted, leaves no power; unticking restores it.
    <Fact>
    Public Sub SubtractedReferenceRemovesTheBeam()
        Dim p As Object = mProgram.Panel()
        Dim power As Double = Results("mAutomTotalPower")
        c.InvokeMethod(p, "AcquireReferenceButton_Click")
        Dim box As Object = c.GetProperty(p, "SubtractReferenceCheckBox")
        RunningProgram.WaitUntil(Function() c.GetProperty(box, "Enabled"), 20)
        c.SetProperty(box, "Checked", True)
        Try
            Assert.Equal(0.0, Results("mAutomTotalPower"), 3)
        Finally
            c.SetProperty(box, "Checked", False)
        End Try
        Assert.Equal(power, Results("mAutomTotalPower"), 0)
    End Sub

    ' With averaging on, the displays get one frame per block of 25 camera frames, of the same beam.
    <Fact>
    Public Sub AveragingShowsOneFramePerBlock()
        Dim p As Object = mProgram.Panel()
        Dim count As Object = c.GetProperty(p, "AverageFramesNumericUpDown")
        Dim combo As Object = c.GetProperty(p, "AverageFramesComboBox")
        c.SetProperty(count, "Value", 25D)
        c.SetProperty(combo, "SelectedIndex", 1)
        Try
            ' The first frame shown after the change may have been taken before it.
            mProgram.WaitFrames(2)
            Dim first As Integer = mProgram.FrameNumber()
            RunningProgram.WaitUntil(Function() mProgram.FrameNumber() <> first, 10)
            Dim n As Integer = mProgram.FrameNumber()
            Assert.True(n - first >= 25, "frame " & first & " then " & n)
            Assert.Equal(CentroidX, CDbl(c.GetField(mProgram.Child("Numerical Values 1"), "mAutomCentroidLocationX")), 3)
        Finally
            c.SetProperty(combo, "SelectedIndex", 0)
            c.SetProperty(count, "Value", 4D)
        End Try
    End Sub

    ' A tab hidden with its "Hide Me" button comes back through the Add dialog's button.
    <Fact>
    Public Sub HiddenTabComesBackThroughAdd()
        Dim p As Object = mProgram.Panel()
        Dim page As Object = c.GetProperty(p, "NoiseTabPage")
        Click(c.GetProperty(p, "NoiseTabHideButton"))
        Assert.Null(c.GetProperty(page, "Parent"))
        Click(c.GetProperty(c.GetProperty(p, "mAddDlg"), "NoiseControlButton"))
        Assert.NotNull(c.GetProperty(page, "Parent"))
    End Sub

    ' After one of its buttons has ended the Add dialog, the main window takes clicks again: the
    ' toolbar's Stop button, clicked with the mouse, stops the frames.
    <Fact>
    Public Sub MainWindowTakesClicksAfterTheAddDialog()
        Dim p As Object = mProgram.Panel()
        Dim dialog As Object = c.GetProperty(p, "mAddDlg")
        Click(c.GetProperty(p, "NoiseTabHideButton"))
        Dim shown As Threading.Tasks.Task = Threading.Tasks.Task.Run(Sub() Click(c.GetProperty(p, "AddButton")))
        RunningProgram.WaitUntil(Function() c.GetProperty(dialog, "Visible"), 10)
        Click(c.GetProperty(dialog, "NoiseControlButton"))
        Assert.True(shown.Wait(10000))
        Dim toolbar As Object = c.GetField(mProgram.MainForm(), "_ToolBar1")
        Dim stopButton As Drawing.Rectangle = c.GetProperty(c.GetProperty(mProgram.MainForm(), "StopToolBarButton"), "Rectangle")
        RunningProgram.Xdotool("mousemove --window " & CType(c.GetProperty(toolbar, "Handle"), IntPtr).ToInt64() & " " & stopButton.X + 5 & " " & stopButton.Y + 5 & " click 1")
        Try
            mProgram.AssertFramesStopped()
        Finally
            c.InvokeMethod(p, "StartButton_Click")
        End Try
    End Sub

    ' Each "Hide Me" button hides its tab while that tab is the selected last one and holds the
    ' focus, and the program goes on showing frames.
    <Theory>
    <InlineData("VideoTabPage", "VideoTabHideButton", "ShowVideoControl")>
    <InlineData("NoiseTabPage", "NoiseTabHideButton", "AddDlg_AddNoiseControl")>
    <InlineData("RegionOfInterestTabPage", "ROITabHideButton", "ShowRegionOfInterest")>
    Public Sub HidingTheSelectedLastTabKeepsTheProgram(ByVal page As String, ByVal button As String, ByVal show As String)
        Dim p As Object = mProgram.Panel()
        Click(c.GetProperty(p, button))
        c.InvokeMethod(p, show, Nothing)
        c.InvokeMethod(c.GetProperty(p, button), "Focus", Nothing)
        Click(c.GetProperty(p, button))
        Assert.Null(c.GetProperty(c.GetProperty(p, page), "Parent"))
        mProgram.WaitFrames(2)
    End Sub

    ' The 2D display's picture is lit at the spot and dark in the corner.
    <Fact>
    Public Sub TwoDDisplayShowsTheSpot()
        mProgram.WaitFrames(1)
        Dim bmp As Drawing.Bitmap = c.GetProperty(c.GetProperty(mProgram.Child("2D Display 1"), "PictureBoxVideo"), "Image")
        Dim x As Integer = CInt((RunningProgram.SpotColumn - 639.5) * bmp.Width / 1280 + (bmp.Width - 1) / 2)
        Dim y As Integer = CInt((RunningProgram.SpotRow - 479.5) * bmp.Height / 960 + (bmp.Height - 1) / 2)
        Assert.NotEqual(bmp.GetPixel(0, 0).ToArgb(), bmp.GetPixel(x, y).ToArgb())
        Assert.NotNull(c.GetProperty(c.GetProperty(mProgram.Child("2D Display 1"), "PictureBoxColorScale"), "Image"))
    End Sub
End Class
