Public Class PlaybackTests
    ' J-07: a video source laid out as FileSaveVideo writes it (three header lines, the
    ' BinaryFormatter stream at byte 1024) reopens through FileControlPanel.New(stream, name), after
    ' the header is read as Form1.OpenFile reads it, with the same frames.
    <Fact>
    Public Sub SavedVideoReopensWithTheSameFrames()
        Dim source As New CALVATRA.Video.VideoSource
        source.RawFrame = New SortedList
        For n As Integer = 7 To 9
            Dim frame As New CALVATRA.Video.SingleVideoFrame
            frame.SerialNumber = n
            frame.TimeStamp = New DateTime(2020, 1, 1).AddMilliseconds(40 * n)
            source.RawFrame.Add(n, frame)
        Next
        Dim path As String = IO.Path.GetTempFileName()
        Dim str As IO.Stream = IO.File.Open(path, IO.FileMode.Create)
        Dim sw As New IO.StreamWriter(str)
        sw.WriteLine("CALVATRA")
        sw.WriteLine("Raw Video")
        sw.WriteLine("Version " & source.OORFileVerionNum.ToString("d4"))
        sw.Flush()
        str.Position = 1024
        Dim bf As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
        bf.Serialize(str, source)
        sw.Close()

        str = IO.File.OpenRead(path)
        Dim sr As New IO.StreamReader(str)
        Assert.Equal("CALVATRA", sr.ReadLine())
        Assert.Equal("Raw Video", sr.ReadLine())
        Dim version As String = sr.ReadLine()
        CALVATRA.Globals.OORFileVerNum = CInt(version.Substring(version.IndexOf("0")))
        Dim panelType As Type = Type.GetType("CALVATRA.FileControlPanel, valsalio", True)
        Dim panel As Object = Activator.CreateInstance(panelType, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public, Nothing, New Object() {str, path}, Nothing)
        str.Close()
        Try
            Dim reopened As CALVATRA.Video.VideoSource = panelType.GetProperty("VideoSource", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(panel)
            Assert.Equal(3, reopened.RawFrame.Count)
            For n As Integer = 7 To 9
                Dim frame As CALVATRA.Video.VideoFrame = reopened.RawFrame(n)
                Assert.Equal(n, frame.SerialNumber)
                Assert.Equal(New DateTime(2020, 1, 1).AddMilliseconds(40 * n), frame.TimeStamp)
            Next
        Finally
            CType(panel, IDisposable).Dispose()
            IO.File.Delete(path)
        End Try
    End Sub
End Class
