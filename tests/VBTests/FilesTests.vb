''' <summary>
''' Files (issues 7 and 9): playing back the recorded buffer, settings files, the report's pictures and
''' saving a display, through the code behind the program's file dialogs, given a path.
''' </summary>
<Collection("Program")>
Public Class FilesTests
    Private ReadOnly mProgram As RunningProgram
    Private ReadOnly c As CALVATRAComClass

    Public Sub New(ByVal program As RunningProgram)
        mProgram = program
        c = program.Client
    End Sub

    ' After Stop the buffered frames play back: Next steps one frame, Play runs to the newest.
    <Fact>
    Public Sub StoppedBufferPlaysBack()
        Dim p As Object = mProgram.Panel()
        c.InvokeMethod(p, "StopButton_Click")
        Try
            Threading.Thread.Sleep(1500)
            c.InvokeMethod(p, "ShowVideoControl", Nothing)
            Dim first As Integer = CInt(c.GetProperty(c.GetProperty(p, "FirstFrameLabel"), "Text"))
            Dim last As Integer = CInt(c.GetProperty(c.GetProperty(p, "LastFrameLabel"), "Text"))
            Assert.True(last > first)
            c.SetProperty(c.GetProperty(p, "SeekTrackBar"), "Value", first - last)
            c.InvokeMethod(c.GetProperty(p, "NextButton"), "OnClick", EventArgs.Empty)
            RunningProgram.WaitUntil(Function() mProgram.FrameNumber() = first + 1, 10)
            Assert.Equal(first + 1, mProgram.FrameNumber())
            c.InvokeMethod(c.GetProperty(p, "PlayButton"), "OnClick", EventArgs.Empty)
            ' The playback thread sets mPlaybackActive only once it runs, and the table shows its last frame a little later.
            RunningProgram.WaitUntil(Function() mProgram.FrameNumber() = last AndAlso Not c.GetField(p, "mPlaybackActive"), 20)
            Assert.Equal(last, mProgram.FrameNumber())
        Finally
            c.InvokeMethod(c.GetProperty(p, "VideoTabHideButton"), "OnClick", EventArgs.Empty)
            c.InvokeMethod(p, "StartButton_Click")
        End Try
    End Sub

    ' The settings file holds the header, the camera's serial number and one block per display.
    <Fact>
    Public Sub SavesSettingsWithSerialAndDisplays()
        Dim name As String = IO.Path.Combine(mProgram.Folder, "saved.ooi")
        c.InvokeMethod(mProgram.Panel(), "SaveConfigurationSettings", name)
        Dim lines() As String = IO.File.ReadAllLines(name)
        Assert.Equal(New String() {"CALVATRA", "CameraControlPanel Init", "Version 0000", "SerialNo 62001"}, New ArraySegment(Of String)(lines, 0, 4))
        Assert.Contains("   Type=CALVATRA.TwoDPicture", lines)
        Assert.Contains("   Type=CALVATRA.ResultsTable", lines)
    End Sub

    ' Opening the camera with a settings file applies its values and re-creates its displays.
    <Fact>
    Public Sub OpensCameraWithSettingsFile()
        Dim saved As String = IO.Path.Combine(mProgram.Folder, "before.ooi")
        Dim changed As String = IO.Path.Combine(mProgram.Folder, "changed.ooi")
        c.InvokeMethod(mProgram.Panel(), "SaveConfigurationSettings", saved)
        Dim text As String = IO.File.ReadAllText(saved)
        Assert.Contains("PlaybackSpeed=100", text)
        IO.File.WriteAllText(changed, text.Replace("PlaybackSpeed=100", "PlaybackSpeed=55"))
        Try
            Reopen(changed)
            Assert.Equal("55", c.GetProperty(c.GetProperty(mProgram.Panel(), "PlaybackSpeedLabel"), "Text"))
        Finally
            Reopen(saved)
        End Try
        Assert.Equal("100", c.GetProperty(c.GetProperty(mProgram.Panel(), "PlaybackSpeedLabel"), "Text"))
    End Sub

    ' A zoom above 200 % in the settings file is applied once the 2D display has a frame; a later
    ' change of the video format keeps the zoom chosen since.
    <Fact>
    Public Sub SavedStretchZoomIsAppliedOnce()
        Dim saved As String = IO.Path.Combine(mProgram.Folder, "before.ooi")
        Dim zoomed As String = IO.Path.Combine(mProgram.Folder, "zoomed.ooi")
        c.InvokeMethod(mProgram.Panel(), "SaveConfigurationSettings", saved)
        IO.File.WriteAllText(zoomed, Text.RegularExpressions.Regex.Replace(IO.File.ReadAllText(saved), "Zoom=[^\r\n]*", "Zoom=400"))
        Dim zoom As Func(Of Double) = Function() CDbl(c.GetProperty(mProgram.Child("2D Display 1"), "Zoom"))
        Try
            Reopen(zoomed)
            RunningProgram.WaitUntil(Function() zoom() = 400, 10)
            Assert.Equal(400.0, zoom())
            c.SetProperty(mProgram.Child("2D Display 1"), "Zoom", 300.0)
            Dim width As Func(Of Integer) = Function() CInt(c.GetProperty(c.GetField(mProgram.Child("2D Display 1"), "mFrame"), "Width"))
            For Each format As Integer In {1, 0}
                c.SetProperty(c.GetProperty(mProgram.Panel(), "VideoFormatComboBox"), "SelectedIndex", format)
                RunningProgram.WaitUntil(Function() width() = 1280 >> format, 10)
            Next
            Threading.Thread.Sleep(1000)
            Assert.Equal(300.0, zoom())
        Finally
            Reopen(saved)
        End Try
    End Sub

    ' Closes the camera, opens it with the settings file and waits for its results table to show frames.
    Private Sub Reopen(ByVal settings As String)
        mProgram.CloseCamera()
        mProgram.OpenCamera(settings)
    End Sub

    ' The report's pictures, the Camera Format tab and a display with its tab, are written as
    ' PNG files into the report's folder, named as the program builds it (with backslashes).
    <Fact>
    Public Sub ReportPicturesAreWritten()
        Dim dir As String = mProgram.Folder & "\tmp027\"
        IO.Directory.CreateDirectory(IO.Path.Combine(mProgram.Folder, "tmp027"))
        Dim tab As Object = [Enum].ToObject(Type.GetType("CALVATRA.ControlPanel+TabPageType, valsalio", True), 0)
        Assert.True(c.InvokeMethod(mProgram.Panel(), "ReportGetTabInfoGraphical", tab, False, dir, New Report.strcImageDescription))
        Assert.True(c.InvokeMethod(mProgram.Child("Numerical Values 1"), "ReportGetInfoGraphical", dir, New Collections.SortedList))
        For Each name As String In {"Control_Panel_Camera_Format", "Numerical_Values_1", "Control_Panel_Numerical_Values_1"}
            Using bmp As New Drawing.Bitmap(IO.Path.Combine(mProgram.Folder, "tmp027", name & ".png"))
                Assert.True(bmp.Width > 100 And bmp.Height > 100)
            End Using
        Next
    End Sub

    ' Save on the 2D display writes the picture named in its save dialog (typed as a user does)
    ' into the results folder, which the next save starts in.
    <Fact>
    Public Sub SaveDialogWritesThePictureAndKeepsItsFolder()
        Dim display As Object = mProgram.Child("2D Display 1")
        For Each name As String In {"first.png", "second.png"}
            RunningProgram.ThroughDialog(Sub() c.InvokeMethod(display, "FileSave", Nothing, EventArgs.Empty), "Save As", name)
            RunningProgram.WaitUntil(Function() IO.File.Exists(IO.Path.Combine(mProgram.Folder, "Results", name)), 10)
            Assert.True(IO.File.Exists(IO.Path.Combine(mProgram.Folder, "Results", name)), name)
        Next
    End Sub

    ' The 2D display saves its picture, and its full frame as pixel values peaking on the spot.
    <Fact>
    Public Sub SavesTwoDPictureAndPixelData()
        Dim display As Object = mProgram.Child("2D Display 1")
        Dim png As String = mProgram.Folder & "\display.png"  ' as a Windows path
        Dim csv As String = IO.Path.Combine(mProgram.Folder, "display.csv")
        c.InvokeMethod(display, "AutomSaveFrameToPictureFile", png, 1)
        Using bmp As New Drawing.Bitmap(IO.Path.Combine(mProgram.Folder, "display.png"))
            Assert.Equal(CInt(c.GetProperty(display, "Width")), bmp.Width)
            Assert.Equal(CInt(c.GetProperty(display, "Height")), bmp.Height)
        End Using
        c.InvokeMethod(display, "SavePixelDataToTextFile", csv, 1)
        Dim lines() As String = IO.File.ReadAllLines(csv)
        Assert.Equal("Pixel Width,,0.0067,mm", lines(0))
        ' The spot's brightest pixels (a few share the top value) centre on its column and row.
        Dim best As Integer = -1, n As Integer, sumRow As Integer, sumColumn As Integer
        For y As Integer = 6 To lines.Length - 1
            Dim cells() As String = lines(y).Split(","c)
            For x As Integer = 1 To cells.Length - 1
                If cells(x) = "" Then Continue For
                If CInt(cells(x)) > best Then best = CInt(cells(x)) : n = 0 : sumRow = 0 : sumColumn = 0
                If CInt(cells(x)) = best Then n += 1 : sumRow += CInt(cells(0)) : sumColumn += x - 1
            Next
        Next
        Assert.Equal(RunningProgram.SpotColumn, sumColumn / n, 0)
        Assert.Equal(RunningProgram.SpotRow, sumRow / n, 0)
    End Sub
End Class

''' <summary>
''' Pixel data under a culture whose decimal mark is a comma, with the CSV numbers set to en-US in the
''' options; the test starts a program of its own, as the ExitTests do.
''' </summary>
Public Class CsvCultureTests
    ' The viewed area's block averages are written with the CSV culture's decimal point, so every
    ' row has one cell per column label.
    <Fact>
    Public Sub ViewedAreaAveragesKeepTheirColumns()
        Using program As New RunningProgram("de_DE.UTF-8")
            RunningProgram.WaitUntil(Function() program.Child("Numerical Values 1") IsNot Nothing)
            program.WaitFrames(2)
            Dim display As Object = program.Child("2D Display 1")
            program.Client.InvokeMethod(program.Client.GetProperty(program.Client.GetField(display, "mPp"), "InterpolationRadioButton"), "OnClick", EventArgs.Empty)
            Dim csv As String = Path.Combine(program.Folder, "area.csv")
            program.Client.InvokeMethod(display, "SavePixelDataToTextFile", csv, 0)
            Dim lines() As String = File.ReadAllLines(csv)
            Dim columns As Integer = lines(5).Split(","c).Length
            Assert.Contains(lines, Function(line) line.Contains("."))
            For y As Integer = 6 To lines.Length - 2
                Assert.Equal(columns, lines(y).Split(","c).Length)
            Next
        End Using
    End Sub
End Class
