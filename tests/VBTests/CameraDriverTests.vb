''' <summary>
''' Camera drivers and trigger on the started program: Tools > Refresh Camera Drivers and the
''' BeamStar USB camera's external trigger.
''' </summary>
<Collection("Program")>
Public Class CameraDriverTests
    Private ReadOnly mProgram As RunningProgram
    Private ReadOnly c As CALVATRAComClass

    Public Sub New(ByVal program As RunningProgram)
        mProgram = program
        c = program.Client
    End Sub

    ' With the camera closed, Refresh Camera Drivers checks the BC10x driver, says it could not
    ' install it (no BC101 library here), and opens the camera again.
    <Fact>
    Public Sub RefreshCameraDriversReopensTheCamera()
        Dim main As Object = mProgram.MainForm()
        mProgram.CloseCamera()
        Dim refresh As Threading.Tasks.Task = Threading.Tasks.Task.Run(Sub() c.InvokeMethod(main, "RefreshCameraDriversMenuItem_Click", Nothing, EventArgs.Empty))
        Assert.True(RunningProgram.PressEnterOn("Camera Drivers"))
        Assert.True(refresh.Wait(30000))
        RunningProgram.WaitUntil(Function() mProgram.Child("Numerical Values 1") IsNot Nothing)
        mProgram.WaitFrames(2)
    End Sub

    ' Ticking External Trigger on the camera panel stops the frames (no trigger comes); unticking resumes them.
    <Fact>
    Public Sub ExternalTriggerStopsAndResumesFrames()
        Dim box As Object = c.GetProperty(mProgram.Panel(), "ExternalTriggerCheckBox")
        mProgram.WaitFrames(1)
        c.SetProperty(box, "Checked", True)
        Try
            mProgram.AssertFramesStopped()
        Finally
            c.SetProperty(box, "Checked", False)
        End Try
        mProgram.WaitFrames(2)
    End Sub
End Class
