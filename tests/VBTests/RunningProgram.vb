''' <summary>
''' Starts the program (bin/valsalio.exe) under Mono the way run.sh does, on the stand-in BeamStar USB
''' camera (serial 62001) showing a known test image, and connects the automation client to it. The
''' program runs from a copy of the program folder without the BC101 capture library, so that one
''' camera is attached and Startup opens it without asking which; without that library the start-up
''' driver check says it could not install the BC10x driver, and the fixture answers OK as a user does.
''' </summary>
Public Class RunningProgram
    Implements IDisposable

    ' The test image: a Gaussian spot on the 1280 x 960 sensor of 6.7 um pixels.
    Public Const SpotColumn As Integer = 700, SpotRow As Integer = 480, SpotSigma As Double = 40
    Public Const PixelMM As Double = 0.0067

    Public ReadOnly Folder As String
    Public ReadOnly Client As CALVATRAComClass
    Private ReadOnly mProcess As Process

    Public Sub New()
        Me.New(Nothing)
    End Sub

    ''' <summary>Starts the program under the given culture (LANG), as a user there runs it, with the
    ''' Options' CSV culture set to en-US (CsvLocalCulture 0 in the user's registry).</summary>
    Friend Sub New(ByVal culture As String)
        Dim bin As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", ".."))
        Folder = Path.Combine(Path.GetTempPath(), "valsalio-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        For Each f As String In Directory.GetFiles(bin)
            If Path.GetFileName(f) <> "libpgrflycapture.so" Then File.Copy(f, Path.Combine(Folder, Path.GetFileName(f)))
        Next
        CopyTree(Path.Combine(bin, "..", "stubs", "registry", "LocalMachine"), Path.Combine(Folder, "registry", "LocalMachine"))
        Directory.CreateDirectory(Path.Combine(Folder, "home"))
        WriteSpot(Path.Combine(Folder, "spot.pgm"))

        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(Folder, "valsalio.exe") & """")
        info.UseShellExecute = False
        info.WorkingDirectory = Folder
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        info.EnvironmentVariables("MONO_REGISTRY_PATH") = Path.Combine(Folder, "registry")
        info.EnvironmentVariables("HOME") = Path.Combine(Folder, "home")
        info.EnvironmentVariables("CAMERA_STANDIN_IMAGE") = Path.Combine(Folder, "spot.pgm")
        If culture IsNot Nothing Then
            Dim key As String = Path.Combine(Folder, "home", ".mono", "registry", "CurrentUser", "software", "mivelin optronics", "beamstar")
            Directory.CreateDirectory(key)
            File.WriteAllText(Path.Combine(key, "values.xml"), "<values><value name=""CsvLocalCulture"" type=""int"">0</value></values>")
            info.EnvironmentVariables("LANG") = culture
        End If
        mProcess = Process.Start(info)
        PressEnterOn("Camera Drivers")

        ' The automation server is the last thing Startup creates.
        Dim deadline As DateTime = DateTime.Now.AddSeconds(120)
        Do
            Threading.Thread.Sleep(1000)
            Try
                Using tcp As New Net.Sockets.TcpClient("localhost", CALVATRA.Application.Port)
                End Using
                Exit Do
            Catch ex As Net.Sockets.SocketException
                If mProcess.HasExited OrElse DateTime.Now > deadline Then Throw New InvalidOperationException("The program did not start its automation server.", ex)
            End Try
        Loop
        Client = New CALVATRAComClass("localhost")
    End Sub

    ''' <summary>Presses Enter on the program's message box with this title once it shows (xdotool, on the
    ''' tests' display); False when none showed within a minute.</summary>
    Public Shared Function PressEnterOn(ByVal title As String) As Boolean
        Dim xdotool As Process = Process.Start("bash", "-c ""timeout 60 xdotool search --sync --onlyvisible --name '^" & title & "$' && sleep 0.5 && xdotool key Return""")
        xdotool.WaitForExit()
        Return xdotool.ExitCode = 0
    End Function

    ' Runs a handler that shows a file dialog, then types the path into the dialog and presses Enter.
    Public Shared Sub ThroughDialog(ByVal handler As Action, ByVal title As String, ByVal name As String)
        Dim shown As Threading.Tasks.Task = Threading.Tasks.Task.Run(handler)
        Dim window As String = Nothing
        ' A search fails while windows close (xdotool stops on them); it is tried again.
        WaitUntil(Function()
                      window = Xdotool("search --onlyvisible --name ""^" & title & "$""")
                      Return window IsNot Nothing
                  End Function)
        Xdotool("windowfocus --sync " & window & " sleep 1 type """ & name & """")
        Xdotool("key Return")
        Assert.True(shown.Wait(30000), "The " & title & " dialog did not close.")
    End Sub

    ' Runs xdotool; the first line it writes, or Nothing when it failed.
    Public Shared Function Xdotool(ByVal args As String) As String
        Dim info As New ProcessStartInfo("xdotool", args)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        Using xdo As Process = Process.Start(info)
            Dim output As String = xdo.StandardOutput.ReadToEnd()
            xdo.WaitForExit()
            Return If(xdo.ExitCode = 0, output.Split(CChar(vbLf))(0), Nothing)
        End Using
    End Function

    Private Shared Sub CopyTree(ByVal src As String, ByVal dst As String)
        Directory.CreateDirectory(dst)
        For Each f As String In Directory.GetFiles(src)
            File.Copy(f, Path.Combine(dst, Path.GetFileName(f)))
        Next
        For Each d As String In Directory.GetDirectories(src)
            CopyTree(d, Path.Combine(dst, Path.GetFileName(d)))
        Next
    End Sub

    Private Shared Sub WriteSpot(ByVal name As String)
        Using str As New FileStream(name, FileMode.Create)
            Dim header() As Byte = Text.Encoding.ASCII.GetBytes("P5" & vbLf & "1280 960" & vbLf & "255" & vbLf)
            str.Write(header, 0, header.Length)
            Dim row(1279) As Byte
            For y As Integer = 0 To 959
                For x As Integer = 0 To 1279
                    row(x) = CByte(Math.Round(200 * Math.Exp(-((x - SpotColumn) ^ 2 + (y - SpotRow) ^ 2) / (2 * SpotSigma ^ 2))))
                Next
                str.Write(row, 0, row.Length)
            Next
        End Using
    End Sub

    ''' <summary>The main window, found as the automation client finds it.</summary>
    Public Function MainForm() As Object
        Return Client.GetProperty(Client.GetFormField("_ToolBar1"), "Parent")
    End Function

    ''' <summary>The main window's active control panel.</summary>
    Public Function Panel() As Object
        Return Client.GetProperty(MainForm(), "ActiveControlPanel")
    End Function

    ''' <summary>The open MDI child with this caption, or Nothing.</summary>
    Public Function Child(ByVal title As String) As Object
        For Each f As Object In Client.GetProperty(MainForm(), "MdiChildren")
            If Client.GetProperty(f, "Text") = title Then Return f
        Next
        Return Nothing
    End Function

    ''' <summary>The frame number "Numerical Values 1" shows.</summary>
    Public Function FrameNumber() As Integer
        Dim grid As Array = Client.GetField(Child("Numerical Values 1"), "mGrid")
        Return CInt(Val(Client.GetProperty(grid.GetValue(0, 2), "Text")))
    End Function

    ''' <summary>Waits until the results table has shown n more frames (it may skip frame numbers).</summary>
    Public Sub WaitFrames(ByVal n As Integer)
        Dim label As Object = CType(Client.GetField(Child("Numerical Values 1"), "mGrid"), Array).GetValue(0, 2)
        Dim last As Integer = CInt(Val(Client.GetProperty(label, "Text")))
        Dim deadline As DateTime = DateTime.Now.AddSeconds(30)
        While n > 0
            If DateTime.Now > deadline Then Throw New TimeoutException("No new frames")
            Threading.Thread.Sleep(100)
            Dim shown As Integer = CInt(Val(Client.GetProperty(label, "Text")))
            If shown <> last Then last = shown : n -= 1
        End While
    End Sub

    ''' <summary>Closes the open panel through Form1.CloseCamera and waits until it has released its source,
    ''' so that a camera opened next does not find it in use.</summary>
    Public Sub CloseCamera()
        Dim old As Object = Panel()
        Client.InvokeMethod(MainForm(), "CloseCamera", Nothing)
        WaitUntil(Function() Client.GetField(old, "mClosedAlready"), 10)
    End Sub

    ''' <summary>Opens the camera as Startup does, with a settings file or none, and waits for its results table to show frames.</summary>
    Public Sub OpenCamera(Optional ByVal settings As String = "")
        Client.InvokeMethod(MainForm(), "OpenCamera", settings, "")
        WaitUntil(Function() Child("Numerical Values 1") IsNot Nothing)
        Assert.NotNull(Child("Numerical Values 1"))
        WaitFrames(2)
    End Sub

    ''' <summary>Waits up to 30 seconds for the program to end, as a test asked it to.</summary>
    Public Function Ends() As Boolean
        Return mProcess.WaitForExit(30000)
    End Function

    ''' <summary>Asserts that the results table shows no new frame for 1.5 s, after 1.5 s for frames already
    ''' on their way; returns the frame number it stopped at.</summary>
    Public Function AssertFramesStopped() As Integer
        Threading.Thread.Sleep(1500)
        Dim stopped As Integer = FrameNumber()
        Threading.Thread.Sleep(1500)
        Assert.Equal(stopped, FrameNumber())
        Return stopped
    End Function

    ''' <summary>Waits up to the given seconds for a condition; the caller asserts afterwards.</summary>
    Public Shared Sub WaitUntil(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 30)
        Dim deadline As DateTime = DateTime.Now.AddSeconds(seconds)
        While Not condition() AndAlso DateTime.Now < deadline
            Threading.Thread.Sleep(100)
        End While
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Client.Disconnect()
        Catch
        End Try
        If Not mProcess.HasExited Then mProcess.Kill()
        mProcess.WaitForExit(10000)
        Try
            Directory.Delete(Folder, True)
        Catch
        End Try
    End Sub
End Class

<CollectionDefinition("Program")>
Public Class ProgramCollection
    Implements ICollectionFixture(Of RunningProgram)
End Class
