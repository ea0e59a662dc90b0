<Collection("Program")>
Public Class StartupTests
    Private ReadOnly mProgram As RunningProgram
    Public Sub New(ByVal program As RunningProgram)
        mProgram = program
    End Sub

    ' J-01/J-06/J-47: the program starts, opens the default camera with its default displays and hosts the automation server.
    <Fact>
    Public Sub StartsWithTheDefaultCameraAndDisplays()
        Dim main As Object = mProgram.MainForm()
        Dim panel As Object = mProgram.Client.GetProperty(main, "ActiveControlPanel")
        Assert.NotNull(panel)
        Dim names As New List(Of String)
        For Each child As Windows.Forms.Form In mProgram.Client.GetProperty(main, "MdiChildren")
            names.Add(child.Text)
        Next
        Assert.Contains("Numerical Values 1", names)
        Assert.Contains("2D Display 1", names)
    End Sub
End Class
