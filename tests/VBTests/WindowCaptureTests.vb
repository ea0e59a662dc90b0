Public Class WindowCaptureTests
    ' J-40: a display saved the way FileSave saves it (SaveImageToFile with "png") is captured from
    ' the screen through Util.CaptureWindowInside, so the picture has the window's size and shows
    ' its caption bar above its body.
    <Fact>
    Public Sub SavedDisplayHasTheWindowSizeAndIsNotBlank()
        Dim displayType As Type = Type.GetType("CALVATRA.Display, valsalio", True)
        Dim main As New Windows.Forms.Form
        main.IsMdiContainer = True
        main.Size = New Drawing.Size(800, 600)
        Dim display As Windows.Forms.Form = Activator.CreateInstance(displayType)
        display.MdiParent = main
        display.Size = New Drawing.Size(320, 240)
        Dim path As String = IO.Path.GetTempFileName()
        Try
            main.Show()
            display.Show()
            Windows.Forms.Application.DoEvents()
            displayType.GetMethod("SaveImageToFile", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic, Nothing, New Type() {GetType(String), GetType(String)}, Nothing).Invoke(display, New Object() {path, "png"})
            Using saved As New Drawing.Bitmap(path)
                Assert.Equal(display.Size, saved.Size)
                Assert.NotEqual(saved.GetPixel(saved.Width \ 2, 10), saved.GetPixel(saved.Width \ 2, saved.Height \ 2))
            End Using
        Finally
            main.Close()
            IO.File.Delete(path)
        End Try
    End Sub
End Class
