''' <summary>
''' The client library (part 004) against the started program's automation server, on loopback.
''' Positions are in mm from the frame centre, x to the right and y up.
''' </summary>
<Collection("Program")>
Public Class AutomationTests
    Private ReadOnly mProgram As RunningProgram
    Public Sub New(ByVal program As RunningProgram)
        mProgram = program
    End Sub

    ' Waits for the numeric display to show a centroid: the results of the first frames.
    Private Shared Function ConnectedClient() As CALVATRAClientHLL
        Dim client As New CALVATRAClientHLL()
        Dim value As Double
        RunningProgram.WaitUntil(Function() client.GetCentroidLocationX(value) = 0 AndAlso value <> 0, 20)
        client.RefreshNumericalValues()
        Return client
    End Function

    ' The centroid and 4-sigma width read through the client match the spot of the test image.
    <Fact>
    Public Sub ReadsCentroidAndFourSigmaOfTheSpot()
        Dim client As CALVATRAClientHLL = ConnectedClient()
        Dim frame(,) As Short = client.FrameData
        Dim x As Double = (RunningProgram.SpotColumn - (frame.GetLength(1) - 1) / 2) * RunningProgram.PixelMM
        Dim y As Double = ((frame.GetLength(0) - 1) / 2 - RunningProgram.SpotRow) * RunningProgram.PixelMM
        Assert.InRange(client.CentroidLocationX, x - 0.002, x + 0.002)
        Assert.InRange(client.CentroidLocationY, y - 0.002, y + 0.002)
        Dim width As Double = 4 * RunningProgram.SpotSigma * RunningProgram.PixelMM, value As Double
        Assert.Equal(0, client.GetFourSigmaX(value))
        Assert.InRange(value, width * 0.97, width * 1.03)
        Assert.InRange(client.FourSigmaY, width * 0.97, width * 1.03)
    End Sub

    ' The automation Gaussian fit finds the 1/e^2 radius w = 2 sigma of the spot.
    <Fact>
    Public Sub GaussianFitFindsTheSpotRadius()
        Dim client As CALVATRAClientHLL = ConnectedClient()
        Dim w As Double = 2 * RunningProgram.SpotSigma * RunningProgram.PixelMM
        Assert.InRange(client.GaussGetReadout(0), w * 0.98, w * 1.02)
    End Sub

    ' The region of interest set through the client reads back from the camera panel; the old one is put back.
    <Fact>
    Public Sub SetsAndReadsBackTheRegionOfInterest()
        Dim client As New CALVATRAClientHLL()
        Dim wasOn As Boolean = client.RegionOfInterestEnable
        Dim old() As Double = {client.RegionOfInterestCenterX, client.RegionOfInterestCenterY, client.RegionOfInterestSizeX, client.RegionOfInterestSizeY}
        Try
            client.RegionOfInterestEnable = True
            client.RegionOfInterestCenterX = 0.4
            client.RegionOfInterestCenterY = -0.2
            client.RegionOfInterestSizeX = 1.5
            client.RegionOfInterestSizeY = 1.2
            Assert.True(client.RegionOfInterestEnable)
            Assert.Equal({0.4, -0.2, 1.5, 1.2}, {client.RegionOfInterestCenterX, client.RegionOfInterestCenterY, client.RegionOfInterestSizeX, client.RegionOfInterestSizeY})
        Finally
            client.RegionOfInterestCenterX = old(0)
            client.RegionOfInterestCenterY = old(1)
            client.RegionOfInterestSizeX = old(2)
            client.RegionOfInterestSizeY = old(3)
            client.RegionOfInterestEnable = wasOn
        End Try
    End Sub

    ' A locked frame keeps its number while the camera streams; unlocked, the number moves on.
    <Fact>
    Public Sub LockedFrameKeepsItsNumberUntilUnlocked()
        Dim client As CALVATRAClientHLL = ConnectedClient()
        Dim locked As Integer
        Assert.Equal(1, client.LockFrame())
        Try
            locked = client.GetFrameNumber()
            Threading.Thread.Sleep(1500)
            Assert.Equal(locked, client.GetFrameNumber())
        Finally
            Assert.Equal(1, client.UnlockFrame())
        End Try
        RunningProgram.WaitUntil(Function() client.GetFrameNumber() <> locked, 10)
        Assert.NotEqual(locked, client.GetFrameNumber())
    End Sub

    ' A subscribed client hears once for each frame the numeric display shows, with the rows
    ' the table shows: the frame number, and the spot's centroid and 4-sigma width among them.
    <Fact>
    Public Sub SubscriberHearsTheResultsOfEachFrame()
        Dim client As New CALVATRAComClass("localhost")
        Dim heard As New Concurrent.ConcurrentQueue(Of String())
        Dim handler As CALVATRA.Application.ResultsDataEventHandler = client.SubscribetoResults(Sub(sender, e) heard.Enqueue(e.ResultsData.Split(ChrW(10))))
        Try
            mProgram.WaitFrames(3)
        Finally
            client.UnsubscribetoResults(handler)
        End Try
        Assert.True(heard.Count >= 3)
        Dim frames As New List(Of String)
        For Each rows() As String In heard
            frames.Add(rows(0).Split(ChrW(9))(2))
        Next
        Assert.Equal(frames.Count, New HashSet(Of String)(frames).Count)
        Dim cell As Func(Of String, Integer, Double) = Function(caption, column) Val(Array.Find(heard.Last(), Function(r) r.Split(ChrW(9))(0).Trim() = caption).Split(ChrW(9))(column))
        Dim x As Double = (RunningProgram.SpotColumn - 639.5) * RunningProgram.PixelMM
        Assert.InRange(cell("Centroid", 2), x - 0.002, x + 0.002)
        Assert.InRange(cell("4 Sigma", 2), 0.96 * 4 * RunningProgram.SpotSigma * RunningProgram.PixelMM, 1.01 * 4 * RunningProgram.SpotSigma * RunningProgram.PixelMM)
    End Sub

    ' The shutter, video format and frame rate set through the client reach the camera panel; a
    ' frame rate that is not in the list leaves the selected one, as on Windows.
    <Fact>
    Public Sub SetsCameraFormatAndExposure()
        Dim client As New CALVATRAClientHLL()
        Dim formats() As Object = client.VideoFormats, rates() As Object = client.FrameRates
        Dim rate As String = client.FrameRate, shutter As Double = client.ShutterSpeed
        Try
            client.ShutterSpeed = shutter * 2
            Assert.InRange(client.ShutterSpeed, shutter * 1.98, shutter * 2.02)
            client.VideoFormat = formats(1)
            Assert.Equal(formats(1), client.VideoFormat)
            client.VideoFormat = formats(0)
            client.FrameRate = rates(rates.Length - 1)
            Assert.Equal(rates(rates.Length - 1), client.FrameRate)
            client.FrameRate = "no such rate"
            Assert.Equal(rates(rates.Length - 1), client.FrameRate)
        Finally
            client.VideoFormat = formats(0)
            client.FrameRate = rate
            client.ShutterSpeed = shutter
        End Try
    End Sub

    ' HideApp hides the main window and ShowApp brings it back.
    <Fact>
    Public Sub ShowAppBringsBackTheHiddenWindow()
        Dim client As New CALVATRAClientHLL()
        Dim main As Object = mProgram.MainForm()
        Try
            Assert.Equal(0, client.HideApp())
            Assert.False(mProgram.Client.GetProperty(main, "Visible"))
            Assert.Equal(0, client.ShowApp())
            Assert.True(mProgram.Client.GetProperty(main, "Visible"))
        Finally
            mProgram.Client.InvokeMethod(main, "Show", Nothing)
        End Try
    End Sub

    ' With the numeric display closed the client answers NumericDisplayNotOpen (302), also one built
    ' while it is closed; the display is then added again as the Add dialog does, where it was.
    <Fact>
    Public Sub ReportsNumericDisplayNotOpen()
        Dim client As New CALVATRAClientHLL()
        Dim lo As CALVATRAComClass = client.LowLevelClient
        Dim panel As Object = mProgram.Panel()
        Dim table As Object = mProgram.Child("Numerical Values 1")
        Dim bounds As Object = lo.GetProperty(table, "Bounds")
        lo.InvokeMethod(table, "Close", Nothing)
        Try
            Dim value As Double
            Assert.Equal(302, client.GetCentroidLocationX(value))
            Assert.Equal(302, New CALVATRAClientHLL().GetCentroidLocationX(value))
        Finally
            lo.InvokeMethod(panel, "AddDlg_AddResultsTable", Nothing)
            lo.SetProperty(mProgram.Child("Numerical Values 1"), "Bounds", bounds)
        End Try
    End Sub
End Class
