''' <summary>
''' The recorded buffer: saved through the Video tab's Save button and reopened through
''' Source > Open > File, the path typed into each file dialog as a user does.
''' </summary>
<Collection("Program")>
Public Class PlaybackTests
    Private ReadOnly mProgram As RunningProgram
    Private ReadOnly c As CALVATRAComClass

    Public Sub New(ByVal program As RunningProgram)
        mProgram = program
        c = program.Client
    End Sub

    ' The first and last frame numbers the panel's Video tab shows.
    Private Function FirstAndLast(ByVal p As Object) As Integer()
        Return {CInt(c.GetProperty(c.GetProperty(p, "FirstFrameLabel"), "Text")), CInt(c.GetProperty(c.GetProperty(p, "LastFrameLabel"), "Text"))}
    End Function

    ' The stopped camera's buffer, saved and opened again, comes back as a file with the
    ' same first and last frames, the first with its time stamp. The camera is opened again after.
    <Fact>
    Public Sub SavedBufferReopensWithTheSameFrames()
        Dim main As Object = mProgram.MainForm()
        Dim p As Object = mProgram.Panel()
        Dim name As String = IO.Path.Combine(mProgram.Folder, "buffer.oor")
        c.InvokeMethod(p, "StopButton_Click")
        Try
            Threading.Thread.Sleep(1500)
            c.InvokeMethod(p, "ShowVideoControl", Nothing)
            Dim frames() As Integer = FirstAndLast(p)
            c.SetProperty(c.GetProperty(p, "SeekTrackBar"), "Value", frames(0) - frames(1))
            RunningProgram.WaitUntil(Function() mProgram.FrameNumber() = frames(0), 10)
            Dim first As CALVATRA.Video.VideoFrame = c.GetField(mProgram.Child("2D Display 1"), "mFrame")
            Assert.Equal(frames(0), CInt(first.SerialNumber))
            RunningProgram.ThroughDialog(Sub() c.InvokeMethod(c.GetProperty(p, "SaveButton"), "OnClick", EventArgs.Empty), "Save As", name)
            c.InvokeMethod(c.GetProperty(p, "VideoTabHideButton"), "OnClick", EventArgs.Empty)

            ' Opening a file closes the camera; the file's panel opens a second later.
            RunningProgram.ThroughDialog(Sub() c.InvokeMethod(main, "MenuOpenFile_Click"), "Open", name)
            RunningProgram.WaitUntil(Function() mProgram.Child("2D Display 1") IsNot Nothing)
            Assert.EndsWith(" File " & name, c.GetProperty(mProgram.Panel(), "Text"))
            Assert.Equal(frames, FirstAndLast(mProgram.Panel()))
            Dim reopened As CALVATRA.Video.VideoFrame = c.GetField(mProgram.Child("2D Display 1"), "mFrame")
            Assert.Equal(first.SerialNumber, reopened.SerialNumber)
            Assert.Equal(first.TimeStamp, reopened.TimeStamp)
        Finally
            ' Closes the file's panel (or the camera, had the file not opened) and opens the camera again.
            c.InvokeMethod(main, "CloseCamera", Nothing)
            RunningProgram.WaitUntil(Function() c.GetField(p, "mClosedAlready"), 10)
            mProgram.OpenCamera()
        End Try
    End Sub
End Class
