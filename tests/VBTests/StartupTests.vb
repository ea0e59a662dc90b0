<Collection("Program")>
Public Class StartupTests
    Private ReadOnly mProgram As RunningProgram
    Public Sub New(ByVal program As RunningProgram)
        mProgram = program
    End Sub

    ' The program starts, opens the default camera with its default displays and hosts the automation server.
    <Fact>
    Public Sub StartsWithTheDefaultCameraAndDisplays()
        Assert.NotNull(mProgram.Panel())
        Assert.NotNull(mProgram.Child("Numerical Values 1"))
        Assert.NotNull(mProgram.Child("2D Display 1"))
    End Sub
End Class
