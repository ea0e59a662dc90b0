Option Explicit On 

Imports oobscpp
Imports calvatra.HashtableWithEnforcedStringType
Imports ArrayListWithEnforcedStringType
Imports System.IO

''' <summary>
''' Hosts every open control panel as an MDI child and routes menu, toolbar and automation requests
''' to them. Construction only lays out controls, starts the error log and reads registry settings;
''' the heavier work in Startup waits for the second Paint. Open panels live in mSOpenCameras and
''' leave it through their CameraClosing event. When an open follows the closing of a camera, it is
''' parked in mDelayOpen and carried out by Timer1 one tick later.
''' </summary>
Friend Class Form1

    ''' <summary>
    ''' InitializeComponent has to come first because NewInitialization reads ToolBar1.Buttons,
    ''' which only exist once the designer code has built the toolbar.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        NewInitialization()

    End Sub

#Region " Implementation "

    ''' <summary>
    ''' Backing list for mSOpenCameras, holding camera and file control panels; every read or change
    ''' in this class goes through the wrapper rather than this field.
    ''' </summary>
    Private mOpenCameras As New ArrayList
    ''' <summary>
    ''' Field initializers run in declaration order, so mOpenCameras already exists when it is
    ''' wrapped here. The wrapper serializes each single call such as Add, Remove, Count or Item,
    ''' but a For Each over it takes no lock of its own.
    ''' </summary>
    Private mSOpenCameras As ArrayList = ArrayList.Synchronized(mOpenCameras)

    ''' <summary>
    ''' Named mutex created and owned in Startup; whichever process creates it runs the driver
    ''' installation, and the field keeps it referenced for the life of the form.
    ''' </summary>
    Private mInstallCameraDriversMutex As System.Threading.Mutex

    ''' <summary>
    ''' A pending open request saved while panels are closing. Timer1_Tick reads the fields in a
    ''' fixed order, Stream, then Filename, then Serialno, and opens the default camera when all
    ''' three are Nothing.
    ''' </summary>
    Private Structure DelayOpen
        Public Filename As String
        Public Serialno As String
        Public Stream As IO.Stream
    End Structure
    ''' <summary>
    ''' Only one request can wait at a time; a second menu or automation request before the timer
    ''' fires overwrites the first. Because this is a structure held in a field, setting its members
    ''' changes the stored request directly.
    ''' </summary>
    Private mDelayOpen As DelayOpen

    ''' <summary>
    ''' Startup sequence counter: -1 until Load, 0 after Load, 1 after the first Paint, 2 once
    ''' Startup has been called. Paint only acts at 0 and 1, so Startup runs at most once.
    ''' </summary>
    Private mStartupStep As Integer = -1
    ''' <summary>
    ''' Single-instance mutex created in Form1_HandleCreated; storing it in a field keeps it
    ''' referenced while the form exists.
    ''' </summary>
    Private mSingletonAppMutex As System.Threading.Mutex

    ''' <summary>
    ''' Created at the very end of Startup, after RegisterAutomation has returned.
    ''' </summary>
    Private mServer As AutomationServer

    ' Automation Server, normally the app under control, creates an object that makes itself visible to other apps.
    <STAThread()> Public Shared Sub Main()
        ' The constructor runs here, before the message loop starts, so everything in
        ' NewInitialization happens before the window is shown; Startup runs later from
        ' Form1_Paint.
        System.Windows.Forms.Application.Run(New Form1)
    End Sub

    ''' <summary>
    ''' Intercepts WM_CLOSE so every child panel is closed before the base class handles the message
    ''' and raises Closing. Errors from the panels are logged and swallowed, and the Finally block
    ''' passes the message on whatever happened, so a failing panel cannot stop the main window from
    ''' closing.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        Try
            Select Case m.Msg
                Case &H10     'WM_CLOSE
                    ' Each panel that closes raises CameraClosing, which removes it from
                    ' mSOpenCameras before Form1_Closing saves the settings.
                    CloseAllCameras()
            End Select
        Catch exc As Exception
            If LogErrors = True And LogExceptions = True Then
                LogExceptionToErrorLog(exc, Me, "WndProc 0")
            End If
        Finally
            Try
                ' A second Try keeps an exception from the base handler from leaving WndProc; it
                ' is logged only when error and exception logging are both on.
                MyBase.WndProc(m)
            Catch exc As Exception
                If LogErrors = True And LogExceptions = True Then
                    LogExceptionToErrorLog(exc, Me, "WndProc 1")
                End If
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Runs inside the constructor. It names the UI thread and lowers its priority, publishes this
    ''' form through MainWindow, and sets the default log and settings folders. It then starts the
    ''' error log if LogErrors is already on, loads registry settings, and shows or hides the last
    ''' toolbar button.
    ''' </summary>
    Private Sub NewInitialization()
        ' Name primary thread
        System.Threading.Thread.CurrentThread.Name = "calvatraWindowsMainLoop"
        ' Priority to BelowNormal
        System.Threading.Thread.CurrentThread.Priority = System.Threading.ThreadPriority.BelowNormal

        'Initialize global variables
        MainWindow = Me

        'Allow paths to be overridden via registry
        LogPath = System.Windows.Forms.Application.StartupPath & "\Logs"
        ' InitPath is the default folder for the settings files used by the load and save dialogs.
        InitPath = System.Windows.Forms.Application.StartupPath & "\Init"

        ' StartErrorLogging uses LogPath at once, before GetApplicationDataFromReg runs below, so
        ' this run's log is written under the default folder; any registry value replaces the
        ' paths only for code that reads them afterward. StartErrorLogging sets LogErrors True
        ' when the file is created and False if it fails.
        If LogErrors = True Then
            StartErrorLogging()
            LogEventToErrorLog("ApplicationStart", Me, "NewInitialization")
        End If

        Try
            ' A failed read is only logged; the form continues with whatever values the globals
            ' already had.
            GetApplicationDataFromReg()
        Catch exc As Exception
            If LogErrors = True And LogExceptions = True Then
                LogExceptionToErrorLog(exc, Me, "GetApplicationDataFromReg failed")
            End If
        End Try

        ' With nine toolbar buttons lastTool is 8, the double-peak button. It is shown and enabled
        ' only when gl_bDoubleBeam232 is True, which is why this step follows the registry read.
        Dim lastTool As Integer = ToolBar1.Buttons.Count - 1
        ToolBar1.Buttons(lastTool).Visible = gl_bDoubleBeam232
        ToolBar1.Buttons(lastTool).Enabled = gl_bDoubleBeam232
    End Sub

    ''' <summary>
    ''' Called once, from the second Paint, while the form is disabled. In order it installs camera
    ''' drivers when this process creates the named mutex, resets menu states, opens whatever the
    ''' command line asks for, and registers and starts the automation server. An exception escaping
    ''' here is caught and logged by Form1_Paint, which also re-enables the form.
    ''' </summary>
    Private Sub Startup()
        Dim args() As String
        Dim firstInstance As Boolean

        '************************************************************************************************************
        'Allow a mutex to be shared inter-process.
        'Windows Syncronization objects - Windows NT/2000/XP and Windows 95/98 support the use of "named"
        'Sync objects and are used to share intra- and interprocess. A name may be assigned to the object during creation. 
        'Only a single object with a given name exists- In other words, whereas the handles to a Sync Object are 
        'private and process specific, a name belongs to the operating system and is separate to the process. 
        'This feature is used to share sync objects between processes, and identified by two Win API calls:

        'The OpenMutex() call - This call returns the handle to an existing event if one exists with the name 
        'specified in the parameter list. 

        'the CreateMutex() call-  When a mutex is created using CreateMutex, in order to uniquely identify a Mutex Object, 
        'a name must passed to CreateMutex. This name may then be used to share this object between processes.

        '************************************************************************************************************
        ' Call the constructor for a named mutex.
        ' See if the mutex already exists, otherwise create a new mutex.
        mInstallCameraDriversMutex = New System.Threading.Mutex(True, "InstallCameraDriversMutex", firstInstance)
        ' firstInstance is True only when this call created the named mutex, that is when no other
        ' process still holds it; any exception from the driver install is logged and startup
        ' continues.
        If firstInstance Then
            Try
                MFC.InstallCameraDrivers(Me.Handle)
            Catch exc As Exception
                If LogErrors = True And LogExceptions = True Then
                    LogExceptionToErrorLog(exc, Me, "Startup 0")
                End If
            End Try
        End If

        ' No panel is open yet, so Close starts disabled and driver refresh enabled; OpenCamera
        ' flips both if a camera panel opens below.
        MenuClose.Enabled = False
        RefreshCameraDriversMenuItem.Enabled = True

        'Check for arguments
        args = System.Environment.GetCommandLineArgs()

        'Handle cases: 0, 1, and >2 args 
        If args.Length = 1 Then
            ' args(0) is the program path, so a length of 1 means no arguments and the default
            ' camera is opened with no settings file and no serial number. Two or more arguments
            ' after the program path open nothing.
            OpenCamera("", "")
        Else
            ' With one argument, a name ending in ".ooi" after ToLower is a settings file for
            ' OpenCamera, e.g. "C:\Cfg\Lab.OOI" becomes "c:\cfg\lab.ooi" and matches; any other
            ' name is treated as a raw video file.
            If args.Length = 2 Then
                'Open either a settings (.ooi) file or a video file
                If args(1).ToLower.EndsWith(".ooi") Then
                    OpenCamera(args(1), "")
                Else
                    Try
                        ' FileMode.Open throws when the file is missing or locked; the exception
                        ' is logged without a message box, and on success OpenFile takes over the
                        ' stream and closes it.
                        Dim str As Stream = File.Open(args(1), FileMode.Open, FileAccess.Read)
                        OpenFile(str, args(1))
                    Catch exc As Exception
                        If LogErrors = True And LogExceptions = True Then
                            LogExceptionToErrorLog(exc, Me, "Startup 1")
                        End If
                    End Try
                End If
            End If
        End If

        ' Add/Update automation information in registry
        ' Create automation server
        RegisterAutomation()
        ' RegisterAutomation and this constructor sit outside any local Try, so a registry or
        ' registration exception skips the server and is only logged by Form1_Paint.
        mServer = New AutomationServer(Me)
    End Sub

    ' Registers automation
    Private Sub RegisterAutomation()
        ' Registration runs once per machine: a Registered value of "1" under the Automation key
        ' ends it at once. Otherwise the automation assembly is registered with regasm, the
        ' Registered flag and the matching uninstall command are stored, and netsh is run. Writing
        ' under LocalMachine needs write access to that hive, and any failure propagates to
        ' Startup.
        Dim key As Microsoft.Win32.RegistryKey
        Dim fspec As String
        Dim cmd As String = ""
        Dim cmdline As String = ""
        Dim q As String
        Dim reg As String = ""

        ' Open or create location for automation info
        q = """"
        fspec = gl_BeamStarPathInRegStr & "\Automation"
        ' OpenSubKey with True asks for write access and returns Nothing when the key does not
        ' exist, which sends control to CreateSubKey.
        key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(fspec, True)
        If Not IsNothing(key) Then
            ' GetValue returns the "" default when the value is absent, so anything other than
            ' exactly "1" repeats the registration.
            reg = key.GetValue("Registered", "")
            If reg = "1" Then
                ' Already done
                key.Close()
                Exit Sub
            End If
        Else
            ' Create registry subkey for automation
            key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(fspec)
        End If

        ' Register calvatra automation dll- use Microsoft regasm.exe so you get a codebase key.
        cmd = q & System.Runtime.InteropServices.RuntimeEnvironment.GetRuntimeDirectory & "regasm.exe" & q
        ' cmd is the quoted path of regasm.exe in the directory of the running runtime, which
        ' GetRuntimeDirectory returns with a trailing separator; quotes keep paths with spaces
        ' intact. Shell runs it hidden and waits up to 120000 ms, two minutes, before the
        ' Registered flag is written.
        cmdline = "/codebase " & q & System.Windows.Forms.Application.StartupPath & "\CALVATRAAutomation.dll" & q
        ' Make synchronous so DLL is registered before going on
        Shell(cmd & " " & cmdline, AppWinStyle.Hide, True, 120000)
        ' Set registry value to registered
        key.SetValue("Registered", "1")
        ' Set removal values in registry for use by unInstaller upon uninstall
        key.SetValue("RemoveCmd", cmd)
        ' The uninstall line reuses the same regasm path with /u in place of /codebase, so
        ' RemoveCmd and RemoveCmdLine together reverse the registration.
        cmdline = "/u " & q & System.Windows.Forms.Application.StartupPath & "\CALVATRAAutomation.dll" & q
        key.SetValue("RemoveCmdLine", cmdline)
        ' The key is closed and already marked Registered before netsh runs, so the netsh step is
        ' also skipped on every later start once registration has been recorded.
        key.Close()

        'make sure firewall will allow automation server
        cmd = q & System.Environment.SystemDirectory & "\netsh.exe" & q
        ' netsh runs hidden and synchronously with the same two-minute limit as regasm.
        cmdline = "firewall set allowedprogram " & q & System.Windows.Forms.Application.ExecutablePath & q & " valsalio.exe ENABLE"
        ' Make synchronous so firewall OK before proceding.
        Shell(cmd & " " & cmdline, AppWinStyle.Hide, True, 120000)

    End Sub

    ' Mono answers Nothing for ActiveMdiChild while this window is hidden (HideApp), where Windows
    ' still gives the active child: the child that was active when it was hidden stands in then.
    Private mActiveMdiChildWhenHidden As Form
    Protected Overrides Sub SetVisibleCore(ByVal value As Boolean)
        If Not value Then mActiveMdiChildWhenHidden = Me.ActiveMdiChild
        MyBase.SetVisibleCore(value)
    End Sub

    ''' <summary>
    ''' Maps the active MDI child to its control panel: a Display gives its Boss, a ControlPanel
    ''' gives itself, a TwoDDistanceDialog gives its own active panel. Any other child, or no active
    ''' child, yields Nothing, so callers check the result. IsSubclassOf is False for the type
    ''' itself, so only classes derived from Display or ControlPanel match those two branches.
    ''' </summary>
    Private ReadOnly Property ActiveControlPanel() As ControlPanel
        Get
            Dim activeChild As Form = If(Me.Visible, Me.ActiveMdiChild, mActiveMdiChildWhenHidden)
            If Not IsNothing(activeChild) Then
                Dim activeChildCP As ControlPanel = Nothing
                If activeChild.GetType.IsSubclassOf(GetType(Display)) Then
                    Dim display As Display = CType(activeChild, Display)
                    activeChildCP = display.Boss
                ElseIf activeChild.GetType.IsSubclassOf(GetType(ControlPanel)) Then
                    activeChildCP = CType(activeChild, ControlPanel)
                ElseIf TypeOf activeChild Is TwoDDistanceDialog Then
                    Dim aTwoDDistanceDialog As TwoDDistanceDialog = CType(activeChild, TwoDDistanceDialog)
                    activeChildCP = aTwoDDistanceDialog.GetActiveControlPanel
                End If
                Return activeChildCP
            Else
                Return Nothing
            End If
        End Get
    End Property

    'WARNING - this function closes the file stream when the function returns
    Private Sub OpenFile(ByVal str As IO.Stream, ByVal name As String)
        ' Checks the three header lines, reads the format version, builds a FileControlPanel on
        ' the same stream, wires it up and shows it. Whenever str is not Nothing it is closed on
        ' every path, success or failure; a Nothing stream makes the call do nothing.
        Dim strval0 As String
        Dim strval1 As String
        Dim strval2 As String
        Dim childForm As FileControlPanel

        'Confirm the file exists and can be opened
        If Not str Is Nothing Then

            Dim sr As New System.IO.StreamReader(str)
            Try
                ' ReadLine returns Nothing at the end of the stream, so a file with fewer than
                ' three lines does not throw here; its missing lines fail the header test below
                ' instead.
                strval0 = sr.ReadLine()
                strval1 = sr.ReadLine()
                strval2 = sr.ReadLine()
            Catch exc As Exception
                If LogErrors = True And LogExceptions = True Then
                    LogExceptionToErrorLog(exc, Me, "OpenFile 0")
                End If
                str.Close()
                System.Windows.Forms.MessageBox.Show(Me, "This is not a .oor BeamStar video file.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try

            'Raw video file format versions 0, 1 and 2 are supported
            If Not ((strval0 = "CALVATRA") And (strval1 = "Raw Video") And _
                ((strval2 = "Version 0000") Or (strval2 = "Version 0001") Or (strval2 = "Version 0002"))) Then
                ' Reached unless the lines are exactly the expected marker line, "Raw Video" and
                ' one of the three version lines; comparisons are on whole lines, so extra text or
                ' trailing spaces fail.
                str.Close()
                MessageBox.Show(Me, "This is not a .oor BeamStar video file.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            Try
                ' The version is taken from the first "0": "Version 0002" becomes "0002" and CInt
                ' gives 2, so OORFileVerNum is 0, 1 or 2 before FileControlPanel is constructed.
                strval2 = strval2.Substring(strval2.IndexOf("0"))
                OORFileVerNum = CInt(strval2)
                ' Any exception from the panel constructor is reported to the user as a corrupted
                ' file.
                childForm = New FileControlPanel(str, name)
            Catch exc As Exception
                If LogErrors = True And LogExceptions = True Then
                    LogExceptionToErrorLog(exc, Me, "OpenFile 1")
                End If
                str.Close()
                System.Windows.Forms.MessageBox.Show(Me, "The file is corrupted.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                If Not childForm Is Nothing Then
                    childForm.Close()
                End If
                Exit Sub
            End Try

            ' The handler is attached before the panel joins the list, so that when the panel
            ' later closes, CameraClosing removes it and detaches itself.
            AddHandler childForm.CameraClosing, AddressOf CameraClosing
            mSOpenCameras.Add(childForm)

            ' MdiParent is set before Show so the panel opens inside this window.
            childForm.MdiParent = Me
            childForm.Show()
            ' The stream is closed once the panel has been constructed and shown, so whatever the
            ' panel needs from it must be taken by then.
            str.Close()
            ' Only Close is enabled here; a file panel leaves the driver-refresh item as it was.
            MenuClose.Enabled = True

        End If
    End Sub

    ''' <summary>
    ''' Created on first use and reused; its folder, filter and RestoreDirectory are set again on
    ''' every use.
    ''' </summary>
    Dim mLoadSettingsDialog As OpenFileDialog
    Private Sub OpenCamera( _
            Optional ByVal initFileName As String = "", _
            Optional ByVal serialno As String = "")

        ' Builds a CameraControlPanel with this form, the settings file name and the serial
        ' number, passing an empty string for either straight to the constructor. A panel that
        ' constructs joins the list and is shown; either failure path logs, re-enables driver
        ' refresh and adds nothing to the list.
        Try
            Dim childForm As New CameraControlPanel(Me, initFileName, serialno)
            AddHandler childForm.CameraClosing, AddressOf CameraClosing
            mSOpenCameras.Add(childForm)
            childForm.Show()
            MenuClose.Enabled = True
            ' Driver refresh stays disabled while a camera panel is open; CameraClosing re-enables
            ' it when the list becomes empty.
            RefreshCameraDriversMenuItem.Enabled = False
        Catch exc As FormToCloseException
            If LogErrors = True And LogExceptions = True Then
                LogExceptionToErrorLog(exc, Me, "OpenCamera 0")
            End If
            ' 101005: The bandaid implemented in the other OpenCamera routine did not solve the problem of 
            ' not being able to re-open the camera if the camera window is closed due to a camera error. Refer to the comments 
            ' marked 101005 in the "Closing" event handler in the CameraControlPanel class for the solution
            RefreshCameraDriversMenuItem.Enabled = True

            Try
                ' The exception carries the form that was being built, which is closed here; an
                ' error from that close is logged separately so it cannot escape OpenCamera.
                exc.FormToClose.Close()
            Catch exc2 As Exception
                If LogErrors = True And LogExceptions = True Then
                    LogExceptionToErrorLog(exc2, Me, "OpenCamera 1")
                End If
            End Try
            ' Nothing follows End Try, so Exit Try here behaves the same as reaching the end of
            ' the handler.
            Exit Try
        Catch exc As Exception
            If LogErrors = True And LogExceptions = True Then
                LogExceptionToErrorLog(exc, Me, "OpenCamera 2")
            End If
            RefreshCameraDriversMenuItem.Enabled = True
            Exit Try
        End Try

    End Sub

    ''' <summary>
    ''' Handler for each panel's CameraClosing event. It drops the panel from the list and restores
    ''' the menu state once no panel is left. It then unhooks itself so this form is no longer
    ''' subscribed to the closed panel. ArrayList.Remove does nothing if the panel is not in the
    ''' list.
    ''' </summary>
    Private Sub CameraClosing(ByVal cc As Object)
        mSOpenCameras.Remove(cc)
        ' A count below 1 means the last panel just closed: Close is disabled and driver refresh
        ' becomes available again.
        If mSOpenCameras.Count < 1 Then
            MenuClose.Enabled = False
            RefreshCameraDriversMenuItem.Enabled = True
        End If
        ' The cast assumes the sender is a ControlPanel, which holds because only control panels
        ' are ever added and hooked.
        RemoveHandler CType(cc, ControlPanel).CameraClosing, AddressOf CameraClosing
    End Sub

    ''' <summary>
    ''' Walks the open panels from the end, closing them, and returns True when one it closed was a
    ''' CameraControlPanel. The menu and automation handlers use that True to push the next open
    ''' onto Timer1 instead of opening at once.
    ''' </summary>
    Private Function CloseCamera() As Boolean
        Dim i As Integer
        Dim nForms As Integer
        Dim bCameraClosed As Boolean = False

        ' The count is taken before any Close, because each Close shrinks the list through
        ' CameraClosing.
        nForms = mSOpenCameras.Count
        If nForms > 0 Then
            For i = nForms - 1 To 0 Step -1
                If TypeOf mSOpenCameras.Item(i) Is CameraControlPanel Then
                    bCameraClosed = True
                End If
                CType(mSOpenCameras.Item(i), ControlPanel).Close()
            Next

        End If

        ' False when the list was empty or only file panels were closed.
        Return bCameraClosed
    End Function

    ''' <summary>
    ''' Closes every open panel from the end, so when CameraClosing removes an entry the lower
    ''' indices still to be visited keep their positions. A failure is logged and shown in a message
    ''' box and the loop moves on; an empty list does nothing. It runs from Dispose, from WM_CLOSE
    ''' and before a driver refresh.
    ''' </summary>
    Private Sub CloseAllCameras()
        Dim i As Integer
        For i = mSOpenCameras.Count - 1 To 0 Step -1
            Try
                Dim cp As ControlPanel = CType(mSOpenCameras.Item(i), ControlPanel)
                cp.Close()
            Catch exc As Exception
                If LogErrors = True And LogExceptions = True Then
                    LogExceptionToErrorLog(exc, Me, "CloseAllCameras")
                End If
                MessageBox.Show(Me, exc.Message)
            End Try
        Next
    End Sub

    ' 020304: This routine starts writing error log data to disk
    Friend Sub StartErrorLogging()
        ' Finds the highest existing numbered log, creates the next one, publishes its writer
        ' through ErrorLogStream and turns LogErrors on. It then hooks the application events and
        ' writes a diagnostic header about the machine, runtime, installed files and drivers. Each
        ' header section has its own Try, so a failing section is logged and the rest still run.
        ' Only a failure to create the folder or the file reaches the outer Catch, which leaves
        ' LogErrors False.
        Dim errLogFiles() As String   'use later to get file name
        Dim fileStream As System.IO.FileStream
        Dim i, k, lastErrLogNum As Integer
        Dim filename As String
        Dim cmp As NumericStringCompare
        Dim bIsNumeric As Boolean


        Try
            ' CreateDirectory also creates any missing parent folders of LogPath.
            If Not System.IO.Directory.Exists(LogPath) Then
                System.IO.Directory.CreateDirectory(LogPath)
            End If

            '061918: Check if error logs exist, and return a list.
            errLogFiles = System.IO.Directory.GetFiles(LogPath, "Err*.log")

            ' If no file exist then lastErrLogNum = 0, then the count +1 = 1 for very first log file
            If errLogFiles.Length = 0 Then
                ' With no logs yet the number starts at 0, so the first file becomes Err0001.log.
                lastErrLogNum = 0
            Else
                cmp = New NumericStringCompare
                ' THIS LINE IS A KEY ONE !!!
                '061917: 1. It sorts the error log files by their numbers, then walks backward and compares.
                '061917: 2. Gets the last error file created.
                Array.Sort(errLogFiles, cmp)

                ' Retrieve the number from the last error log filename i.e if file has not been erased then 
                ' retrieved value represents the number of error logs
                For i = errLogFiles.GetUpperBound(0) To errLogFiles.GetLowerBound(0) Step -1
                    ' Walks the sorted list backward; the first name whose middle part is all
                    ' digits supplies the number and ends the loop, so names such as ErrOld.log
                    ' are passed over. Example: "C:\App\Logs\Err0042.log" loses its folder to give
                    ' "Err0042.log", then "Err" to give "0042.log", then ".log" to give "0042".
                    filename = errLogFiles(i)   'i.e.c:\Program Files\CALVATRA-v1.52\Logs\Err0001.log
                    Dim slashPos As Integer = filename.LastIndexOfAny(New Char() {"\"c, "/"c})   'last occurance of a "\" or "/" char
                    If slashPos >= 0 Then
                        filename = filename.Remove(0, slashPos + 1)    'removing path and retaining the filename Err0001.log
                    End If
                    filename = filename.Remove(0, 3)    ' removes "Err" from filename resulting in 0001.log
                    filename = filename.Remove(filename.Length - 4, 4)  'removes the file extension resulting in 0001
                    Try
                        ' IsNumeric also accepts text such as "1e3" or " 12", so each character is
                        ' tested as well; "1e3" fails at the "e" and that file is skipped.
                        If IsNumeric(filename) Then
                            bIsNumeric = True
                            For k = 0 To filename.Length - 1
                                If Not System.Char.IsNumber(filename, k) Then
                                    bIsNumeric = False
                                End If
                            Next
                            If bIsNumeric = True Then
                                ' Val("0042") gives 42, so the next log is number 43.
                                lastErrLogNum = Val(filename)   'this gets the int 0001 from 0001
                                Exit For
                            End If
                        End If
                    Catch exc As Exception
                        'Ignore the file if the check fails
                    End Try
                Next
            End If

            ' ToString("d4") pads to at least four digits: 42 + 1 gives "Err0043.log", while 9999
            ' + 1 gives "Err10000.log". File.Create overwrites a file that already has the name.
            lastErrLogNum = lastErrLogNum + 1
            fileStream = System.IO.File.Create(LogPath & "\Err" & lastErrLogNum.ToString("d4") & ".log")
            '061818: This creates an error log and returns a writer for strings.
            ErrorLogStream = New System.IO.StreamWriter(fileStream)
            ' LogErrors goes True only once the writer exists, so every LogExceptionToErrorLog
            ' call in the header sections below has a stream to write to.
            LogErrors = True

            ' ApplicationExit closes the log through OnApplicationExit, ThreadExit writes an event
            ' line, and ThreadException logs exceptions that escape UI event handlers;
            ' StopErrorLogging removes all three.
            AddHandler System.Windows.Forms.Application.ApplicationExit, AddressOf OnApplicationExit
            AddHandler System.Windows.Forms.Application.ThreadExit, AddressOf OnThreadExit
            AddHandler System.Windows.Forms.Application.ThreadException, AddressOf OnThreadException

            'Report machine name
            ErrorLogStream.WriteLine("MachineName: {0}", System.Environment.MachineName)

            Try
                ' Each numbered subkey of this registry key describes one processor. lastErrLogNum
                ' is reused from here on as a loop count and no longer holds the log number. A
                ' missing key gives Nothing, and the SubKeyCount call then fails into the
                ' section's Catch.
                Dim cpu As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("HARDWARE\DESCRIPTION\System\CentralProcessor")
                ' Get subkey count from registry key
                lastErrLogNum = cpu.SubKeyCount
                For i = 0 To lastErrLogNum - 1
                    Try
                        Dim cpui As Microsoft.Win32.RegistryKey = cpu.OpenSubKey(i.ToString)
                        ErrorLogStream.WriteLine("CPU {0} {1} MHz {2} {3}", i, cpui.GetValue("~MHz"), cpui.GetValue("VendorIdentifier"), cpui.GetValue("Identifier"))
                        ' FlushLog forces each line to disk as soon as it is written, rather than
                        ' when the writer's buffer fills or the log is closed.
                        If FlushLog = True Then
                            ErrorLogStream.Flush()
                        End If
                    Catch exc As Exception
                        If LogErrors = True And LogExceptions = True Then
                            LogExceptionToErrorLog(exc, Me, "StartErrorLogging 0")
                        End If
                    End Try
                Next
            Catch exc As Exception
                If LogErrors = True And LogExceptions = True Then
                    LogExceptionToErrorLog(exc, Me, "StartErrorLogging 1")
                End If
            End Try

            ' Log versioning and configuration.
            ErrorLogStream.WriteLine("OSVersion: {0}", System.Environment.OSVersion)
            If FlushLog = True Then
                ErrorLogStream.Flush()
            End If
            ' Log the CLR version
            ErrorLogStream.WriteLine("CLR Version: {0}", System.Environment.Version)
            If FlushLog = True Then
                ErrorLogStream.Flush()
            End If

            ' ProductName and ProductVersion come from the attributes of the running assembly.
            ErrorLogStream.WriteLine("{0} Version: {1}", System.Windows.Forms.Application.ProductName, System.Windows.Forms.Application.ProductVersion)
            If FlushLog = True Then
                ErrorLogStream.Flush()
            End If

            ' Log directory listing
            ' Log file info for .exe and .dll files in:
            '   Application.StartupPath
            Try
                ' One line per file in the program folder: name left-aligned in 30 characters,
                ' size right-aligned in 10, then the last write time.
                Dim DirInfo As New System.IO.DirectoryInfo(System.Windows.Forms.Application.StartupPath)
                Dim arrFi() As System.IO.FileInfo = DirInfo.GetFiles
                Dim fi As System.IO.FileInfo
                ErrorLogStream.WriteLine("Application.StartupPath dir")
                For Each fi In arrFi
                    ErrorLogStream.WriteLine("   {0,-30} {1,10}  {2}", fi.Name, fi.Length, fi.LastWriteTime)
                    If FlushLog = True Then
                        ErrorLogStream.Flush()
                    End If
                Next
            Catch exc As Exception
                If LogErrors = True And LogExceptions = True Then
                    LogExceptionToErrorLog(exc, Me, "StartErrorLogging 2")
                End If
            End Try

            ' Log version info and description of relevant assemblies
            ' Log version and description for:
            '   valsalio.exe
            Try
                ' GetVersionInfo throws when the file is missing, which lands in the section's
                ' Catch. FileVersionInfo.ToString spans several lines, so line breaks become
                ' spaces. The While loop then repeats until no double space remains: four spaces
                ' become two on one pass and one on the next.
                Dim FileVersions As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo( _
                    System.Windows.Forms.Application.StartupPath & "\valsalio.exe")
                Dim versionInfo As String
                versionInfo = "valsalio FileVersionInfo: " & FileVersions.ToString
                versionInfo = versionInfo.Replace(System.Environment.NewLine, " ")
                ' Condense multiple contiguous spaces
                While versionInfo.IndexOf("  ") >= 0
                    versionInfo = versionInfo.Replace("  ", " ")
                End While
                versionInfo = versionInfo.Trim(" ".ToCharArray())
                ErrorLogStream.WriteLine(versionInfo)
                If FlushLog = True Then
                    ErrorLogStream.Flush()
                End If
            Catch exc As Exception
                If LogErrors = True And LogExceptions = True Then
                    LogExceptionToErrorLog(exc, Me, "StartErrorLogging 3")
                End If
            End Try

            Try
                ' Assembly.ToString gives the full display name: name, version, culture and public
                ' key token.
                Dim a As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
                Dim versionInfo As String
                versionInfo = "valsalio Asssembly: " & a.ToString
                versionInfo = versionInfo.Replace(System.Environment.NewLine, " ")
                ' Condense multiple contiguous spaces
                While versionInfo.IndexOf("  ") >= 0
                    versionInfo = versionInfo.Replace("  ", " ")
                End While
                versionInfo = versionInfo.Trim(" ".ToCharArray())
                ErrorLogStream.WriteLine(versionInfo)
                If FlushLog = True Then
                    ErrorLogStream.Flush()
                End If
            Catch exc As Exception
                If LogErrors = True And LogExceptions = True Then
                    LogExceptionToErrorLog(exc, Me, "StartErrorLogging 4")
                End If
            End Try

            ' Log version and desciption for:
            '   oobscpp.dll
            Try
                ' The assembly is found through a type it defines, so the line describes the copy
                ' this program actually loaded.
                Dim a As System.Reflection.Assembly = System.Reflection.Assembly.GetAssembly(GetType(CALVATRA.Video.Camera))
                Dim versionInfo As String
                versionInfo = "oobscpp Assembly: " & a.ToString
                versionInfo = versionInfo.Replace(System.Environment.NewLine, " ")
                ' Condense multiple contiguous spaces
                While versionInfo.IndexOf("  ") >= 0
                    versionInfo = versionInfo.Replace("  ", " ")
                End While
                versionInfo = versionInfo.Trim(" ".ToCharArray())
                ErrorLogStream.WriteLine(versionInfo)
                If FlushLog = True Then
                    ErrorLogStream.Flush()
                End If
            Catch exc As Exception
                If LogErrors = True And LogExceptions = True Then
                    LogExceptionToErrorLog(exc, Me, "StartErrorLogging 5")
                End If
            End Try

            ' Log version info for:
            '   oobsmfc.dll
            Try
                Dim FileVersions As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo( _
                    System.Windows.Forms.Application.StartupPath & "\oobsmfc.dll")
                Dim versionInfo As String
                versionInfo = "oobsmfc FileVersionInfo: " & FileVersions.ToString
                versionInfo = versionInfo.Replace(System.Environment.NewLine, " ")
                ' Condense multiple contiguous spaces
                While versionInfo.IndexOf("  ") >= 0
                    versionInfo = versionInfo.Replace("  ", " ")
                End While
                versionInfo = versionInfo.Trim(" ".ToCharArray())
                ErrorLogStream.WriteLine(versionInfo)
                If FlushLog = True Then
                    ErrorLogStream.Flush()
                End If
            Catch exc As Exception
                If LogErrors = True And LogExceptions = True Then
                    LogExceptionToErrorLog(exc, Me, "StartErrorLogging 6")
                End If
            End Try

            ' Log version and assembly for:
            '   oobsclassbc101.dll
            Try   'SRM-SM0251
                ' The file is tested before LogBC101Info is called; because the type that method
                ' names is resolved only when that separate method is compiled, a missing file
                ' skips the line instead of failing to load.
                If System.IO.File.Exists(System.Windows.Forms.Application.StartupPath & "\oobsclassbc101.dll") = True Then
                    LogBC101Info()
                    If FlushLog = True Then
                        ErrorLogStream.Flush()
                    End If
                End If
            Catch exc As Exception
                If LogErrors = True And LogExceptions = True Then
                    LogExceptionToErrorLog(exc, Me, "StartErrorLogging 7")
                End If
            End Try

            ' Log version and assembly for:
            '   oobsclassbc201.dll
            Try
                If System.IO.File.Exists(System.Windows.Forms.Application.StartupPath & "\oobsclassbc201.dll") = True Then
                    LogBC201Info()
                    If FlushLog = True Then
                        ErrorLogStream.Flush()
                    End If
                End If
            Catch exc As Exception
                If LogErrors = True And LogExceptions = True Then
                    LogExceptionToErrorLog(exc, Me, "StartErrorLogging 8")
                End If
            End Try

            ' Log version and assembly for:
            '   oobsclassBeamStarUSB.dll
            Try
                If System.IO.File.Exists(System.Windows.Forms.Application.StartupPath & "\oobsclassBeamStarUSB.dll") = True Then
                    LogBeamStarUSBInfo()
                    If FlushLog = True Then
                        ErrorLogStream.Flush()
                    End If
                End If
            Catch exc As Exception
                If LogErrors = True And LogExceptions = True Then
                    LogExceptionToErrorLog(exc, Me, "StartErrorLogging 9")
                End If
            End Try

            ' Log version info for:
            '   BeamStarUSBAPI.dll
            Try
                If System.IO.File.Exists(System.Windows.Forms.Application.StartupPath & "\BeamStarUSBAPI.dll") = True Then
                    Dim FileVersions As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo( _
                        System.Windows.Forms.Application.StartupPath & "\BeamStarUSBAPI.dll")
                    Dim versionInfo As String
                    versionInfo = "BeamStarUSBAPI FileVersionInfo: " & FileVersions.ToString
                    versionInfo = versionInfo.Replace(System.Environment.NewLine, " ")
                    ' Condense multiple contiguous spaces
                    While versionInfo.IndexOf("  ") >= 0
                        versionInfo = versionInfo.Replace("  ", " ")
                    End While
                    versionInfo = versionInfo.Trim(" ".ToCharArray())
                    ErrorLogStream.WriteLine(versionInfo)
                    If FlushLog = True Then
                        ErrorLogStream.Flush()
                    End If
                End If
            Catch exc As Exception
                If LogErrors = True And LogExceptions = True Then
                    LogExceptionToErrorLog(exc, Me, "StartErrorLogging 10")
                End If
            End Try


            ' Log version info for:
            '   PGRFlyCapture.dll
            Try
                If System.IO.File.Exists(System.Windows.Forms.Application.StartupPath & "\PGRFlyCapture.dll") = True Then
                    Dim FileVersions As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo( _
                        System.Windows.Forms.Application.StartupPath & "\PGRFlyCapture.dll")
                    Dim versionInfo As String
                    versionInfo = "PGRFlyCapture FileVersionInfo: " & FileVersions.ToString
                    versionInfo = versionInfo.Replace(System.Environment.NewLine, " ")
                    ' Condense multiple contiguous spaces
                    While versionInfo.IndexOf("  ") >= 0
                        versionInfo = versionInfo.Replace("  ", " ")
                    End While
                    versionInfo = versionInfo.Trim(" ".ToCharArray())
                    ErrorLogStream.WriteLine(versionInfo)
                    If FlushLog = True Then
                        ErrorLogStream.Flush()
                    End If
                End If
            Catch exc As Exception
                If LogErrors = True And LogExceptions = True Then
                    LogExceptionToErrorLog(exc, Me, "StartErrorLogging 11")
                End If
            End Try

            ' Log version info for:
            '   calvatra_bc201.dll
            Try
                If System.IO.File.Exists(System.Windows.Forms.Application.StartupPath & "\calvatra_bc201.dll") = True Then
                    Dim FileVersions As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo( _
                        System.Windows.Forms.Application.StartupPath & "\calvatra_bc201.dll")
                    Dim versionInfo As String
                    versionInfo = "calvatra_bc201 FileVersionInfo: " & FileVersions.ToString
                    versionInfo = versionInfo.Replace(System.Environment.NewLine, " ")
                    ' Condense multiple contiguous spaces
                    While versionInfo.IndexOf("  ") >= 0
                        versionInfo = versionInfo.Replace("  ", " ")
                    End While
                    versionInfo = versionInfo.Trim(" ".ToCharArray())
                    ErrorLogStream.WriteLine(versionInfo)
                    If FlushLog = True Then
                        ErrorLogStream.Flush()
                    End If
                End If
            Catch exc As Exception
                If LogErrors = True And LogExceptions = True Then
                    LogExceptionToErrorLog(exc, Me, "StartErrorLogging 12")
                End If
            End Try

            ' Log version info for:
            '   Interop.CWUIControlsLib.dll
            Try
                ' Unlike the optional files above there is no existence test here, so a missing
                ' file is recorded through the section's Catch.
                Dim FileVersions As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo( _
                    System.Windows.Forms.Application.StartupPath & "\Interop.CWUIControlsLib.dll")
                Dim versionInfo As String
                versionInfo = "Interop.CWUIControlsLib FileVersionInfo: " & FileVersions.ToString
                versionInfo = versionInfo.Replace(System.Environment.NewLine, " ")
                ' Condense multiple contiguous spaces
                While versionInfo.IndexOf("  ") >= 0
                    versionInfo = versionInfo.Replace("  ", " ")
                End While
                versionInfo = versionInfo.Trim(" ".ToCharArray())
                ErrorLogStream.WriteLine(versionInfo)
                If FlushLog = True Then
                    ErrorLogStream.Flush()
                End If
            Catch exc As Exception
                If LogErrors = True And LogExceptions = True Then
                    LogExceptionToErrorLog(exc, Me, "StartErrorLogging 13")
                End If
            End Try

            ' Log version info for:
            '   AxInterop.CWUIControlsLib.dll
            Try
                Dim FileVersions As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo( _
                    System.Windows.Forms.Application.StartupPath & "\AxInterop.CWUIControlsLib.dll")
                Dim versionInfo As String
                versionInfo = "AxInterop.CWUIControlsLib FileVersionInfo: " & FileVersions.ToString
                versionInfo = versionInfo.Replace(System.Environment.NewLine, " ")
                ' Condense multiple contiguous spaces
                While versionInfo.IndexOf("  ") >= 0
                    versionInfo = versionInfo.Replace("  ", " ")
                End While
                versionInfo = versionInfo.Trim(" ".ToCharArray())
                ErrorLogStream.WriteLine(versionInfo)
                If FlushLog = True Then
                    ErrorLogStream.Flush()
                End If
            Catch exc As Exception
                If LogErrors = True And LogExceptions = True Then
                    LogExceptionToErrorLog(exc, Me, "StartErrorLogging 14")
                End If
            End Try

            ' Log version info for:
            '   Interop.CW3DGraphLib.dll
            Try
                Dim FileVersions As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo( _
                    System.Windows.Forms.Application.StartupPath & "\Interop.CW3DGraphLib.dll")
                Dim versionInfo As String
                versionInfo = "Interop.CW3DGraphLib FileVersionInfo: " & FileVersions.ToString
                versionInfo = versionInfo.Replace(System.Environment.NewLine, " ")
                ' Condense multiple contiguous spaces
                While versionInfo.IndexOf("  ") >= 0
                    versionInfo = versionInfo.Replace("  ", " ")
                End While
                versionInfo = versionInfo.Trim(" ".ToCharArray())
                ErrorLogStream.WriteLine(versionInfo)
                If FlushLog = True Then
                    ErrorLogStream.Flush()
                End If
            Catch exc As Exception
                If LogErrors = True And LogExceptions = True Then
                    LogExceptionToErrorLog(exc, Me, "StartErrorLogging 15")
                End If
            End Try

            ' Log version info for:
            '   AxInterop.CW3DGraphLib.dll
            Try
                Dim FileVersions As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo( _
                    System.Windows.Forms.Application.StartupPath & "\AxInterop.CW3DGraphLib.dll")
                Dim versionInfo As String
                versionInfo = "AxInterop.CW3DGraphLib FileVersionInfo: " & FileVersions.ToString
                versionInfo = versionInfo.Replace(System.Environment.NewLine, " ")
                ' Condense multiple contiguous spaces
                While versionInfo.IndexOf("  ") >= 0
                    versionInfo = versionInfo.Replace("  ", " ")
                End While
                versionInfo = versionInfo.Trim(" ".ToCharArray())
                ErrorLogStream.WriteLine(versionInfo)
                If FlushLog = True Then
                    ErrorLogStream.Flush()
                End If
            Catch exc As Exception
                If LogErrors = True And LogExceptions = True Then
                    LogExceptionToErrorLog(exc, Me, "StartErrorLogging 16")
                End If
            End Try

            ' Reads the Enum subkey of a driver service, whose Count value says how many numbered
            ' device entries follow. A missing service or Enum key gives Nothing and the next call
            ' fails into the outer Catch; a missing Count converts to 0 and no lines are written.
            Try
                ' Get info about the ohci1394 service
                Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine. _
                    OpenSubKey("SYSTEM\CurrentControlSet\Services\ohci1394")
                key = key.OpenSubKey("Enum")
                lastErrLogNum = key.GetValue("Count")
                For i = 0 To lastErrLogNum - 1
                    Try
                        ErrorLogStream.WriteLine("ohci1394 Service {0}: {1}", i, key.GetValue(i.ToString))
                        If FlushLog = True Then
                            ErrorLogStream.Flush()
                        End If
                    Catch exc As Exception
                        If LogErrors = True And LogExceptions = True Then
                            LogExceptionToErrorLog(exc, Me, "StartErrorLogging 17")
                        End If
                    End Try
                Next
            Catch exc As Exception
                If LogErrors = True And LogExceptions = True Then
                    LogExceptionToErrorLog(exc, Me, "StartErrorLogging 18")
                End If
            End Try

            ' Check the Vista/Win7 version info in the registry
            Try
                ' Log version info for:
                '   c:\Windows\system32\Drivers\usbvideo.sys
                Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine. _
                    OpenSubKey("SYSTEM\CurrentControlSet\Services\usbvideo")
                If Not IsNothing(key) Then
                    Try
                        Dim FileVersions As System.Diagnostics.FileVersionInfo
                        Dim filespec As String
                        filespec = System.Environment.SystemDirectory
                        filespec = filespec.Substring(0, filespec.LastIndexOf("\") + 1)
                        filespec &= key.GetValue("ImagePath")
                        FileVersions = System.Diagnostics.FileVersionInfo.GetVersionInfo(filespec)
                        Dim versionInfo As String
                        versionInfo = "USBVideo FileVersionInfo: " & FileVersions.ToString
                        versionInfo = versionInfo.Replace(System.Environment.NewLine, " ")
                        ' Condense multiple contiguous spaces
                        While versionInfo.IndexOf("  ") >= 0
                            versionInfo = versionInfo.Replace("  ", " ")
                        End While
                        versionInfo = versionInfo.Trim(" ".ToCharArray())
                        ErrorLogStream.WriteLine(versionInfo)
                        If FlushLog = True Then
                            ErrorLogStream.Flush()
                        End If
                    Catch exc As Exception
                        If LogErrors = True And LogExceptions = True Then
                            LogExceptionToErrorLog(exc, Me, "StartErrorLogging 19")
                        End If
                    End Try
                End If
            Catch exc As Exception
                If LogErrors = True And LogExceptions = True Then
                    LogExceptionToErrorLog(exc, Me, "StartErrorLogging 20")
                End If
            End Try

            ' Check the Vista/Win7 version info in the registry
            Try
                ' Log version info for:
                '   c:\Windows\system32\Drivers\PGRCAM.sys
                Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine. _
                    OpenSubKey("SYSTEM\CurrentControlSet\Services\PGRCAM")
                ' Same path rebuild as above for this driver, followed by the numbered device
                ' entries from its Enum subkey when that subkey exists.
                If Not IsNothing(key) Then
                    Try
                        Dim FileVersions As System.Diagnostics.FileVersionInfo
                        Dim filespec As String
                        filespec = System.Environment.SystemDirectory
                        filespec = filespec.Substring(0, filespec.LastIndexOf("\") + 1)
                        filespec &= key.GetValue("ImagePath")
                        FileVersions = System.Diagnostics.FileVersionInfo.GetVersionInfo(filespec)
                        Dim versionInfo As String
                        versionInfo = "PGRCAM FileVersionInfo: " & FileVersions.ToString
                        versionInfo = versionInfo.Replace(System.Environment.NewLine, " ")
                        ' Condense multiple contiguous spaces
                        While versionInfo.IndexOf("  ") >= 0
                            versionInfo = versionInfo.Replace("  ", " ")
                        End While
                        versionInfo = versionInfo.Trim(" ".ToCharArray())
                        ErrorLogStream.WriteLine(versionInfo)
                        If FlushLog = True Then
                            ErrorLogStream.Flush()
                        End If
                    Catch exc As Exception
                        If LogErrors = True And LogExceptions = True Then
                            LogExceptionToErrorLog(exc, Me, "StartErrorLogging 21")
                        End If
                    End Try
                    ' Get info about the PGRCAM service
                    key = key.OpenSubKey("Enum")
                    If Not IsNothing(key) Then
                        lastErrLogNum = key.GetValue("Count")
                        For i = 0 To lastErrLogNum - 1
                            Try
                                ErrorLogStream.WriteLine("PGRCAM Service {0}: {1}", i, key.GetValue(i.ToString))
                                If FlushLog = True Then
                                    ErrorLogStream.Flush()
                                End If
                            Catch exc As Exception
                                If LogErrors = True And LogExceptions = True Then
                                    LogExceptionToErrorLog(exc, Me, "StartErrorLogging 22")
                                End If
                            End Try
                        Next
                    End If
                End If
            Catch exc As Exception
                If LogErrors = True And LogExceptions = True Then
                    LogExceptionToErrorLog(exc, Me, "StartErrorLogging 23")
                End If
            End Try

            ' Check the Vista/Win7 version info in the registry
            Try
                ' Log version info for:
                '   c:\Windows\system32\Drivers\p1394cam.sys
                Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine. _
                    OpenSubKey("SYSTEM\CurrentControlSet\Services\p1394cam")
                ' Same steps as the previous driver section, for another driver service.
                If Not IsNothing(key) Then
                    Try
                        Dim FileVersions As System.Diagnostics.FileVersionInfo
                        Dim filespec As String
                        filespec = System.Environment.SystemDirectory
                        filespec = filespec.Substring(0, filespec.LastIndexOf("\") + 1)
                        filespec &= key.GetValue("ImagePath")
                        FileVersions = System.Diagnostics.FileVersionInfo.GetVersionInfo(filespec)
                        Dim versionInfo As String
                        versionInfo = "p1394cam FileVersionInfo: " & FileVersions.ToString
                        versionInfo = versionInfo.Replace(System.Environment.NewLine, " ")
                        ' Condense multiple contiguous spaces
                        While versionInfo.IndexOf("  ") >= 0
                            versionInfo = versionInfo.Replace("  ", " ")
                        End While
                        versionInfo = versionInfo.Trim(" ".ToCharArray())
                        ErrorLogStream.WriteLine(versionInfo)
                        If FlushLog = True Then
                            ErrorLogStream.Flush()
                        End If
                    Catch exc As Exception
                        If LogErrors = True And LogExceptions = True Then
                            LogExceptionToErrorLog(exc, Me, "StartErrorLogging 24")
                        End If
                    End Try
                    ' Get info about the p1394cam service
                    key = key.OpenSubKey("Enum")
                    If Not IsNothing(key) Then
                        lastErrLogNum = key.GetValue("Count")
                        For i = 0 To lastErrLogNum - 1
                            Try
                                ErrorLogStream.WriteLine("p1394cam Service {0}: {1}", i, key.GetValue(i.ToString))
                                If FlushLog = True Then
                                    ErrorLogStream.Flush()
                                End If
                            Catch exc As Exception
                                If LogErrors = True And LogExceptions = True Then
                                    LogExceptionToErrorLog(exc, Me, "StartErrorLogging 25")
                                End If
                            End Try
                        Next
                    End If
                End If
            Catch exc As Exception
                If LogErrors = True And LogExceptions = True Then
                    LogExceptionToErrorLog(exc, Me, "StartErrorLogging 26")
                End If
            End Try

            Try
                ' The loop variable is typed CameraControlPanel, so a file panel in the list ends
                ' this section through an invalid cast. When called from the constructor the list
                ' is still empty and nothing is written.
                For Each acp As CameraControlPanel In mSOpenCameras
                    acp.LogCameraInfo()
                    If FlushLog = True Then
                        ErrorLogStream.Flush()
                    End If
                Next
            Catch exc As Exception
                If LogErrors = True And LogExceptions = True Then
                    LogExceptionToErrorLog(exc, Me, "StartErrorLogging 27")
                End If
            End Try
        Catch exc As Exception
            ' Error logging could not be started
            LogErrors = False
        End Try

    End Sub

    ''' <summary>
    ''' Writes the display name of the assembly defining the type named below as one log line, with
    ''' line breaks and repeated spaces reduced as in StartErrorLogging. It is called only after the
    ''' File.Exists test there, and flushing is left to the caller.
    ''' </summary>
    Private Sub LogBC101Info()

        '061918
        Dim a As System.Reflection.Assembly = _
            System.Reflection.Assembly.GetAssembly(GetType(CALVATRA.Video.BC101))

        Dim versionInfo As String
        versionInfo = "oobsclassbc101 Assembly: " & a.ToString ' Write out information to Error Logger.
        versionInfo = versionInfo.Replace(System.Environment.NewLine, " ")

        ' Condense multiple contiguous spaces by replacing the double spaces with single space.
        While versionInfo.IndexOf("  ") >= 0
            versionInfo = versionInfo.Replace("  ", " ")
        End While
        versionInfo = versionInfo.Trim(" ".ToCharArray())
        ErrorLogStream.WriteLine(versionInfo)    ' Write out to error logger.
    End Sub

    ''' <summary>
    ''' As LogBC101Info, for the assembly that defines Video.BC201.
    ''' </summary>
    Private Sub LogBC201Info()
        Dim a As System.Reflection.Assembly = _
            System.Reflection.Assembly.GetAssembly(GetType(CALVATRA.Video.BC201))

        Dim versionInfo As String
        versionInfo = "oobsclassbc201 Assembly: " & a.ToString
        versionInfo = versionInfo.Replace(System.Environment.NewLine, " ")
        ' Condense multiple contiguous spaces
        While versionInfo.IndexOf("  ") >= 0
            versionInfo = versionInfo.Replace("  ", " ")
        End While
        versionInfo = versionInfo.Trim(" ".ToCharArray())
        ErrorLogStream.WriteLine(versionInfo)
    End Sub

    ''' <summary>
    ''' As LogBC101Info, for the assembly that defines the Video type named in this method.
    ''' </summary>
    Private Sub LogBeamStarUSBInfo()
        Dim a As System.Reflection.Assembly = _
            System.Reflection.Assembly.GetAssembly(GetType(CALVATRA.Video.BeamStarUSB))

        Dim versionInfo As String
        versionInfo = "oobsclassBeamStarUSB Assembly: " & a.ToString
        versionInfo = versionInfo.Replace(System.Environment.NewLine, " ")
        ' Condense multiple contiguous spaces
        While versionInfo.IndexOf("  ") >= 0
            versionInfo = versionInfo.Replace("  ", " ")
        End While
        versionInfo = versionInfo.Trim(" ".ToCharArray())
        ErrorLogStream.WriteLine(versionInfo)
    End Sub

    ' 020304: This will notify system to stop logging errors 
    Friend Sub StopErrorLogging()
        ' Turns LogErrors off first so code that checks it stops writing, then waits up to 100 ms
        ' for ErrorLogStreamMutex, closes the writer whether or not the mutex was obtained, and
        ' releases the mutex only if obtained. When ErrorLogStream is already Nothing, a call only
        ' resets the flag and the reference.
        Dim bAcquiredMutex As Boolean

        ' Set LogErrors to stop more errors from being sent to the ErrorLogStream.
        ' LogErrors needs to be set before ErrorLogStream is closed
        LogErrors = False

        If Not IsNothing(ErrorLogStream) Then
            Try
                ' Clean up error logging
                ' Wait for ErrorLogStreamMutex to be available
                bAcquiredMutex = ErrorLogStreamMutex.WaitOne(100, False)
                ' Close and dispose of the ErrorLogStream
                ErrorLogStream.Close()
                ' ReleaseMutex on a mutex this thread does not own throws, hence the test.
                If bAcquiredMutex = True Then
                    ' Release ErrorLogStreamMutex
                    ErrorLogStreamMutex.ReleaseMutex()
                End If

                ' The handlers are removed only if the close steps above did not throw; an
                ' exception skips them and is ignored.
                RemoveHandler System.Windows.Forms.Application.ApplicationExit, AddressOf OnApplicationExit
                RemoveHandler System.Windows.Forms.Application.ThreadExit, AddressOf OnThreadExit
                RemoveHandler System.Windows.Forms.Application.ThreadException, AddressOf OnThreadException
            Catch exc As Exception
                ' It is too late in the game and the object reference may already be Nothing
                ' Ignore any exceptions thrown
            End Try
        End If

        ' Set reference to the ErrorLogStream to Nothing indicating that the error logging has been un-initialized
        ErrorLogStream = Nothing

    End Sub

    ''' <summary>
    ''' Writes one timestamped line of the form "&lt;time&gt;, Event: Idle, Sender: Application",
    ''' with the time formatted by LogDateTimeFormat.
    ''' </summary>
    Private Sub OnIdle(ByVal sender As Object, ByVal e As EventArgs)
        Dim errLogLineText As String

        errLogLineText = Now.ToString(LogDateTimeFormat)

        ' AndAlso stops before WaitOne when the writer is Nothing; when the mutex cannot be had
        ' within 100 ms the line is dropped rather than waiting longer.
        errLogLineText = errLogLineText & _
            ", Event: Idle" & _
            ", Sender: Application"

        ' Wait for ErrorLogStreamMutex to be available
        If Not IsNothing(ErrorLogStream) AndAlso ErrorLogStreamMutex.WaitOne(100, False) Then
            ErrorLogStream.WriteLine(errLogLineText)
            ' Release ErrorLogStreamMutex
            ErrorLogStreamMutex.ReleaseMutex()
        End If

    End Sub

    ''' <summary>
    ''' Attached in StartErrorLogging; with a handler on the ThreadException event, an exception
    ''' escaping a UI event handler is logged and the message loop carries on.
    ''' </summary>
    Private Sub OnThreadException(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
        If LogErrors = True And LogExceptions = True Then
            LogExceptionToErrorLog(e.Exception, Me, "OnThreadException")
        End If
    End Sub

    ''' <summary>
    ''' Writes a thread-exit line only when thread logging is also on.
    ''' </summary>
    Private Sub OnThreadExit(ByVal sender As Object, ByVal e As EventArgs)
        If LogErrors = True And LogThreadInfo = True Then
            LogEventToErrorLog("ThreadExit", Me, "OnThreadExit")
        End If
    End Sub

    ''' <summary>
    ''' Last point where the log is written: the exit event line goes out, then StopErrorLogging
    ''' closes the file and detaches these handlers. Nothing happens if logging was never started.
    ''' </summary>
    Private Sub OnApplicationExit(ByVal sender As Object, ByVal e As EventArgs)
        If LogErrors = True Then
            ' Log APPLICATION_EXIT event and close error logging
            LogEventToErrorLog("ApplicationExit", Me, "OnApplicationExit")
            StopErrorLogging()
        End If
    End Sub

    ''' <summary>
    ''' Form.Close sends WM_CLOSE, so WndProc closes every panel before Form1_Closing saves the
    ''' settings.
    ''' </summary>
    Private Sub MenuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The returned flag is ignored; nothing is reopened afterward.
    ''' </summary>
    Private Sub MenuClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuClose.Click
        CloseCamera()
    End Sub

    ''' <summary>
    ''' Dialog created on first use and reused; folder and filter are set again each time.
    ''' </summary>
    Dim mOpenFileDialog As OpenFileDialog

    ''' <summary>
    ''' Lets the user choose a raw video file, starting in the video folder, remembers that folder,
    ''' and opens the file as a stream. If closing the open panels included a camera, the stream is
    ''' parked in mDelayOpen, left open, and passed to OpenFile by Timer1 about a second later.
    ''' Otherwise the file opens now, and a cancelled dialog changes nothing.
    ''' </summary>
    Private Sub MenuOpenFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuOpenFile.Click
        If IsNothing(mOpenFileDialog) Then
            mOpenFileDialog = New OpenFileDialog
        End If
        mOpenFileDialog.InitialDirectory = GetVideoFilesPath(Me)
        mOpenFileDialog.Filter = "BeamStar Raw Video (*.oor)|*.oor|All files (*.*)|*.*"
        mOpenFileDialog.FilterIndex = 1

        Dim dir As String
        Dim fname As String
        If mOpenFileDialog.ShowDialog = DialogResult.OK Then
            ' The folder is written to the registry only when GetPathAndFileName returns True.
            If GetPathAndFileName(mOpenFileDialog.FileName, dir, fname) = True Then
                SetVideoFilesPathSettingsToReg(dir)
            End If

            ' OpenFileDialog.OpenFile opens the chosen file read-only; OpenFile closes the stream
            ' later.
            Dim str As IO.Stream = mOpenFileDialog.OpenFile

            'Attempt to close all open cameras.  If at least 1 was closed,
            'the to-be-opened file will be presented after no more than 
            '1 sec.  If the file open action is synchronous, the ensuing
            'close action delays the file open completion which affects
            'auto-tiled thumbnail placement nearly negating that feature.
            If CloseCamera() = True Then
                'Delay the opening of the file until all cameras are closed.
                mDelayOpen.Stream = str
                ' Serialno is not cleared, but Timer1_Tick tests Stream first, so a leftover
                ' serial number is never reached.
                mDelayOpen.Filename = mOpenFileDialog.FileName
                ' Timer1's interval is 1000 ms and the tick disables it, so the parked file opens
                ' once, about one second later.
                Timer1.Enabled = True
            Else
                OpenFile(str, mOpenFileDialog.FileName)
            End If
        End If
    End Sub

    Dim mOpenDemoDialog As OpenFileDialog
    ''' <summary>
    ''' Same flow as MenuOpenFile_Click, but the dialog starts in the Samples folder under the
    ''' program folder and the chosen folder is not saved to the registry.
    ''' </summary>
    Private Sub MenuOpenDemo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuOpenDemo.Click
        If IsNothing(mOpenDemoDialog) Then
            mOpenDemoDialog = New OpenFileDialog
        End If
        mOpenDemoDialog.InitialDirectory = System.Windows.Forms.Application.StartupPath & "\Samples"
        mOpenDemoDialog.Filter = "BeamStar Raw Video (*.oor)|*.oor|All files (*.*)|*.*"
        mOpenDemoDialog.FilterIndex = 1
        If mOpenDemoDialog.ShowDialog = DialogResult.OK Then
            Dim str As IO.Stream = mOpenDemoDialog.OpenFile

            'Attempt to close all open cameras.  If at least 1 was closed,
            'the to-be-opened file will be presented after no more than 
            '1 sec.  If the file open action is synchronous, the ensuing
            'close action delays the file open completion which affects
            'auto-tiled thumbnail placement nearly negating that feature.
            If CloseCamera() = True Then
                'Delay the opening of the file until all cameras are closed.
                mDelayOpen.Stream = str
                mDelayOpen.Filename = mOpenDemoDialog.FileName
                Timer1.Enabled = True
            Else
                OpenFile(str, mOpenDemoDialog.FileName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' All three request fields are cleared so that Timer1_Tick falls through to opening the
    ''' default camera with no settings file or serial number.
    ''' </summary>
    Private Sub MenuOpenCamera_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuOpenCamera.Click
        'Attempt to close all open cameras.  If at least 1 was closed,
        'the to-be-opened file will be presented after no more than 
        '1 sec.  If the file open action is synchronous, the ensuing
        'close action delays the file open completion which affects
        'auto-tiled thumbnail placement nearly negating that feature.
        If CloseCamera() = True Then
            'Delay the opening of the file until all cameras are closed.
            mDelayOpen.Stream = Nothing
            mDelayOpen.Filename = Nothing
            mDelayOpen.Serialno = Nothing

            Timer1.Enabled = True
        Else
            OpenCamera("", "")
        End If
    End Sub

    ''' <summary>
    ''' Picks a settings file and opens a camera panel with it. When a camera was closed only
    ''' Filename is parked, which Timer1_Tick turns into OpenCamera with that name. RestoreDirectory
    ''' puts the process's current folder back after the dialog.
    ''' </summary>
    Private Sub MenuLoadSettings_Click1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuLoadSettings.Click
        If IsNothing(mLoadSettingsDialog) Then
            mLoadSettingsDialog = New OpenFileDialog
        End If
        mLoadSettingsDialog.InitialDirectory = InitPath
        mLoadSettingsDialog.Filter = "BeamStar Settings (*.ooi)|*.ooi|All files (*.*)|*.*"
        mLoadSettingsDialog.FilterIndex = 1
        mLoadSettingsDialog.RestoreDirectory = True
        If mLoadSettingsDialog.ShowDialog = DialogResult.OK Then
            'Attempt to close all open cameras.  If at least 1 was closed,
            'the to-be-opened file will be presented after no more than 
            '1 sec.  If the file open action is synchronous, the ensuing
            'close action delays the file open completion which affects
            'auto-tiled thumbnail placement nearly negating that feature.
            If CloseCamera() = True Then
                'Delay the opening of the file until all cameras are closed.
                mDelayOpen.Stream = Nothing
                mDelayOpen.Filename = mLoadSettingsDialog.FileName
                Timer1.Enabled = True
            Else
                OpenCamera(mLoadSettingsDialog.FileName, "")
            End If
        End If
    End Sub

    Dim mSaveSettingsDialog As SaveFileDialog
    ''' <summary>
    ''' Saves the active camera panel's settings. MenuFile_Popup enables the item only when the
    ''' active panel is exactly a CameraControlPanel, and the cast here depends on that. InitPath is
    ''' created first so the dialog can start in it.
    ''' </summary>
    Private Sub MenuSaveSettings_Click1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSaveSettings.Click
        If IsNothing(mSaveSettingsDialog) Then
            mSaveSettingsDialog = New SaveFileDialog
        End If

        'Create InitPath if it does not exist
        If Not Directory.Exists(InitPath) Then
            Directory.CreateDirectory(InitPath)
        End If

        mSaveSettingsDialog.InitialDirectory = InitPath
        mSaveSettingsDialog.Filter = "BeamStar Settings (*.ooi)|*.ooi|All files (*.*)|*.*"
        mSaveSettingsDialog.FilterIndex = 1
        mSaveSettingsDialog.RestoreDirectory = True
        If mSaveSettingsDialog.ShowDialog = DialogResult.OK Then
            CType(ActiveControlPanel, CameraControlPanel).SaveConfigurationSettings(mSaveSettingsDialog.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Picks the action by the clicked button's position in ToolBar1.Buttons, which follows the
    ''' designer order, so reordering buttons changes which action runs. Start, stop, zero
    ''' background and M-square act only on a camera panel. Beam wander, report, region of interest
    ''' and double peak act on any panel. With no active panel only the alignment button does
    ''' anything.
    ''' </summary>
    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        Dim cp As ControlPanel
        Dim isActiveCameraCP As Boolean
        Dim activeCCP As CameraControlPanel

        cp = Me.ActiveControlPanel
        If Not IsNothing(cp) Then
            ' GetType.Equals matches the exact class only, so a class derived from
            ' CameraControlPanel would not count as a camera here.
            isActiveCameraCP = cp.GetType.Equals(GetType(CameraControlPanel))
            If isActiveCameraCP = True Then
                activeCCP = CType(cp, CameraControlPanel)
            End If
            Select Case ToolBar1.Buttons.IndexOf(e.Button)
                Case 0   'START_VIDEO_BUTTON
                    If isActiveCameraCP = True Then
                        activeCCP.StartVideoStream()
                    End If
                Case 1  'STOP_VIDEO_BUTTON
                    If isActiveCameraCP = True Then
                        activeCCP.StopVideoStream()
                    End If
                Case 2   'ZERO_BACKGROUND_BUTTON
                    If isActiveCameraCP = True Then
                        activeCCP.ZeroBackground()
                    End If
                Case 3    'BEAM_WANDER_BUTTON
                    cp.LaunchBeamWander()
                Case 4   'MSQUARE_BUTTON
                    If isActiveCameraCP = True Then
                        activeCCP.LaunchMSquare()
                    End If
                Case 5    ' REPORT_BUTTON
                    cp.CreateReport()
                Case 6    'REGION_OF_INTEREST_BUTTON
                    cp.ShowRegionOfInterest()
                Case 8   'DOUBLEPEAK_BUTTON
                    cp.LaunchDoublepeak()
            End Select
        End If

        ' Position 7 is handled outside the panel test, so the alignment dialog opens even with no
        ' panel; OK passes the choice to MasterAlignment, which pushes it to every open panel.
        If ToolBar1.Buttons.IndexOf(e.Button) = 7 Then  ' SHOW_ALIGN_VALUES_BUTTON
            Dim aMasterAlignDialog As New MasterAlignDialog

            If Not IsNothing(cp) Then
                aMasterAlignDialog.DisplayDistinctMessage = cp.IsDistinctOpticalScalingFactorMode
            End If
            If aMasterAlignDialog.ShowDialog = DialogResult.OK Then
                MasterAlignment = aMasterAlignDialog.Alignment
            End If
            aMasterAlignDialog.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' When any camera panel is open, asks the user first, with No as the default button, and on
    ''' Yes closes every panel, file panels included. It then calls MFC.RefreshCameraDrivers and
    ''' opens the default camera when nCameras is 0 after that call.
    ''' </summary>
    Private Sub RefreshCameraDriversMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshCameraDriversMenuItem.Click
        Dim haveTwin31Cams As Boolean = False
        Dim result As DialogResult
        Dim nCameras As Integer = 0

        ' Camera Wizard: all cameras need to be closed since Camera Wizard does not close
        ' the cameras on the fly with the forced shutdown.
        ' The GUI needs to inform the user that the camera(s) are in use

        ' Check to see if any cameras are open
        For Each acp As ControlPanel In mSOpenCameras
            ' TypeOf also matches subclasses, unlike the exact type test in the toolbar handler.
            If TypeOf acp Is CameraControlPanel Then
                haveTwin31Cams = True
                Exit For
            End If
        Next

        If haveTwin31Cams = True Then
            Dim messageTextStr As String
            Dim captionStr As String
            messageTextStr = "This operation will force the camera to close." & System.Environment.NewLine & _
                "Do you still want to continue?"
            captionStr = "Camera Closing"
            result = MessageBox.Show( _
                Me, _
                messageTextStr, _
                captionStr, _
                MessageBoxButtons.YesNo, _
                MessageBoxIcon.Question, _
                MessageBoxDefaultButton.Button2)
            If result = DialogResult.No Then
                Return
            End If
            CloseAllCameras()
        End If

        'Make sure cameras are explicitly installed before running
        MFC.RefreshCameraDrivers(Me.Handle, nCameras)
        If nCameras = 0 Then
            OpenCamera("", "")
        End If

    End Sub

    ''' <summary>
    ''' Does nothing when no panel is active; MenuFile_Popup also disables the item then.
    ''' </summary>
    Private Sub GenerateReportMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GenerateReportMenuItem.Click
        Dim cp As ControlPanel = Me.ActiveControlPanel
        If Not (IsNothing(cp)) Then
            cp.CreateReport()
        End If
    End Sub

    Private Sub AboutMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AboutMenuItem.Click
        Dim aboutBox As New AboutBox
        aboutBox.ShowDialog()
        aboutBox.Dispose()
    End Sub

    ''' <summary>
    ''' Shows the options dialog and, on OK, applies its alignment through MasterAlignment. When the
    ''' dialog reports a new default percent of peak, only the active panel's results tables receive
    ''' gl_dDefaultSettablePercentOfPeak.
    ''' </summary>
    Private Sub OptionsMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptionsMenuItem.Click
        Dim cp As ControlPanel = Me.ActiveControlPanel
        Dim optionsDLG As New OptionsDialog(Me)
        If Not (IsNothing(cp)) Then
            optionsDLG.DisplayDistinctMessage = cp.IsDistinctOpticalScalingFactorMode
        End If
        If optionsDLG.ShowDialog = DialogResult.OK Then
            MasterAlignment = optionsDLG.Alignment
            If optionsDLG.UpdateDefaultPercOfPeak = True Then
                If Not IsNothing(cp) Then
                    cp.SetAllResultsTablesDefaultPercOfPeak(gl_dDefaultSettablePercentOfPeak)
                End If
            End If
        End If
        optionsDLG.Dispose()
    End Sub

    ' 102704: Access BeamStarHelp from the top toolbar.
    Private Sub HelpMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpMenuItem.Click
        ' Opens the compiled help file from the Help folder under the program folder.
        System.Windows.Forms.Help.ShowHelp(Me, System.Windows.Forms.Application.StartupPath & "\Help\BeamStar.chm")
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If LogErrors = True And LogMainFormEvents = True Then
            LogEventToErrorLog("Form1 Load Event", Me, "Form1_Load")
        End If
        ' Setting 0 arms the two-step sequence in Form1_Paint.
        mStartupStep = 0
    End Sub

    ''' <summary>
    ''' Delays Startup until the window has painted once. The first Paint after Load disables the
    ''' form and moves to step 1. The next Paint moves to step 2 and runs Startup, and Finally
    ''' re-enables the form even if Startup throws. Paints before Load or after step 2 do nothing
    ''' beyond optional logging.
    ''' </summary>
    Private Sub Form1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        If LogErrors = True And LogMainFormEvents = True Then
            LogEventToErrorLog("Form1 Paint Event", Me, "Form1_Paint")
        End If
        If mStartupStep = 0 Then
            mStartupStep = 1
            Me.Enabled = False
        ElseIf mStartupStep = 1 Then
            mStartupStep = 2
            Try
                Startup()
            Catch exc As Exception
                If LogErrors = True And LogExceptions = True Then
                    LogExceptionToErrorLog(exc, Me, "Form1_Paint")
                End If
            Finally
                Me.Enabled = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Like the other form event handlers below, it only writes an event line when LogErrors and
    ''' LogMainFormEvents are both on, and changes no state.
    ''' </summary>
    Private Sub Form1_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles MyBase.Layout
        If LogErrors = True And LogMainFormEvents = True Then
            LogEventToErrorLog("Form1 Layout Event", Me, "Form1_Layout")
        End If
    End Sub

    Private Sub Form1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If LogErrors = True And LogMainFormEvents = True Then
            LogEventToErrorLog("Form1 Resize Event", Me, "Form1_Resize")
        End If

    End Sub

    Private Sub Form1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        If LogErrors = True And LogMainFormEvents = True Then
            LogEventToErrorLog("Form1 SizeChanged Event", Me, "Form1_SizeChanged")
        End If
    End Sub

    ''' <summary>
    ''' The single-instance check runs when the window handle is created, before Load and before
    ''' Startup. createdNew is False when the named mutex already exists, in which case the user is
    ''' told and Application.Exit ends the message loop.
    ''' </summary>
    Private Sub Form1_HandleCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.HandleCreated
        Dim createdNew As Boolean
        If LogErrors = True And LogMainFormEvents = True Then
            LogEventToErrorLog("Form1 HandleCreated Event", Me, "Form1_HandleCreated")
        End If

        ' Create a uniquely named global mutex.
        mSingletonAppMutex = New System.Threading.Mutex(True, "BeamStar Mutexovitch", createdNew)
        If createdNew Then
            ' No instance running
        Else
            ' An instance is already running
            MessageBox.Show(Me, "BeamStar Application is already running!!", "BeamStar", MessageBoxButtons.OK, MessageBoxIcon.Information)
            System.Windows.Forms.Application.Exit()
        End If
    End Sub

    Private Sub Form1_Invalidated(ByVal sender As Object, ByVal e As System.Windows.Forms.InvalidateEventArgs) Handles MyBase.Invalidated
        If LogErrors = True And LogMainFormEvents = True Then
            LogEventToErrorLog("Form1 Invalidated Event", Me, "Form1_Invalidated")
        End If
    End Sub

    Private Sub Form1_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If LogErrors = True And LogMainFormEvents = True Then
            LogEventToErrorLog("Form1 Activated Event", Me, "Form1_Activated")
        End If

    End Sub

    Private Sub Form1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        If LogErrors = True And LogMainFormEvents = True Then
            LogEventToErrorLog("Form1 GotFocus Event", Me, "Form1_GotFocus")
        End If
    End Sub

    Private Sub Form1_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        If LogErrors = True And LogMainFormEvents = True Then
            LogEventToErrorLog("Form1 VisibleChanged Event", Me, "Form1_VisibleChanged")
        End If
    End Sub

    Private Sub Form1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        If LogErrors = True And LogMainFormEvents = True Then
            LogEventToErrorLog("Form1 LostFocus Event", Me, "Form1_LostFocus")
        End If
    End Sub

    Private Sub Form1_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        If LogErrors = True And LogMainFormEvents = True Then
            LogEventToErrorLog("Form1 Deactivate Event", Me, "Form1_Deactivate")
        End If
    End Sub

    Private Sub Form1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Validating
        If LogErrors = True And LogMainFormEvents = True Then
            LogEventToErrorLog("Form1 Validating Event", Me, "Form1_Validating")
        End If
    End Sub

    Private Sub Form1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Validated
        If LogErrors = True And LogMainFormEvents = True Then
            LogEventToErrorLog("Form1 Validated Event", Me, "Form1_Validated")
        End If

    End Sub

    Private Sub Form1_CausesValidationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.CausesValidationChanged
        If LogErrors = True And LogMainFormEvents = True Then
            LogEventToErrorLog("Form1 CausesValidationChanged Event", Me, "Form1_CausesValidationChanged")
        End If
    End Sub

    Private Sub Form1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Enter
        If LogErrors = True And LogMainFormEvents = True Then
            LogEventToErrorLog("Form1 Enter Event", Me, "Form1_Enter")
        End If
    End Sub

    Private Sub Form1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave
        If LogErrors = True And LogMainFormEvents = True Then
            LogEventToErrorLog("Form1 Leave Event", Me, "Form1_Leave")
        End If
    End Sub

    Private Sub Form1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.TextChanged
        If LogErrors = True And LogMainFormEvents = True Then
            LogEventToErrorLog("Form1 TextChanged Event", Me, "Form1_TextChanged")
        End If

    End Sub

    Private Sub Form1_MenuComplete(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MenuComplete
        If LogErrors = True And LogMainFormEvents = True Then
            LogEventToErrorLog("Form1 MenuComplete Event", Me, "Form1_MenuComplete")
        End If
    End Sub

    ''' <summary>
    ''' Saves application settings to the registry; an exception is logged and the close still goes
    ''' ahead, since e.Cancel is never set. When the close came through WM_CLOSE, WndProc has
    ''' already closed the panels.
    ''' </summary>
    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            ' This is the opportunity to persist the application settings to the registry before
            ' allowing the App to conclude.
            SetApplicationDataToReg()
        Catch exc As Exception
            If LogErrors = True And LogExceptions = True Then
                LogExceptionToErrorLog(exc, Me, "SetApplicationDataToReg failed")
            End If
        End Try
        If LogErrors = True And LogMainFormEvents = True Then
            LogEventToErrorLog("Form1 Closing Event", Me, "Form1_Closing")
        End If

    End Sub

    ''' <summary>
    ''' Runs a parked open once: the timer is disabled, the first non-Nothing field wins in the
    ''' order Stream, Filename, Serialno, and the field used is cleared. Example: load settings
    ''' leaves Filename "a.ooi", giving OpenCamera("a.ooi", ""). An automation request leaves only
    ''' Serialno "1234", giving OpenCamera("", "1234"), and all Nothing opens the default camera.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        If Not IsNothing(mDelayOpen.Stream) Then
            OpenFile(mDelayOpen.Stream, mDelayOpen.Filename)
            mDelayOpen.Stream = Nothing
            mDelayOpen.Filename = Nothing
        ElseIf Not IsNothing(mDelayOpen.Filename) Then
            OpenCamera(mDelayOpen.Filename, "")
            mDelayOpen.Filename = Nothing
        ElseIf Not IsNothing(mDelayOpen.Serialno) Then
            OpenCamera("", mDelayOpen.Serialno)
            mDelayOpen.Serialno = Nothing
        Else
            OpenCamera("", "")
        End If


    End Sub

    ''' <summary>
    ''' Runs each time the File menu opens. Save settings is enabled only for an exact
    ''' CameraControlPanel and report generation for any active panel; both are disabled when there
    ''' is none.
    ''' </summary>
    Private Sub MenuFile_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuFile.Popup
        Dim cp As ControlPanel = ActiveControlPanel

        If Not IsNothing(cp) Then
            MenuSaveSettings.Enabled = cp.GetType.Equals(GetType(CameraControlPanel))
            GenerateReportMenuItem.Enabled = True
        Else
            MenuSaveSettings.Enabled = False
            GenerateReportMenuItem.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Current pixel height of the toolbar, read from the control each time it is asked.
    ''' </summary>
    Public Function GetToolbarHeight() As Integer
        Return Me.ToolBar1.Height
    End Function

    ' This property is used to allow programmatic control of
    ' the Master alignment state.  It expects "Localness" to be
    ' taken into consideration.  "Localness" means that if multiple open .oor files
    ' are active in independent control panels, and one or some
    ' (but not all) of the control panels have been "Put On Hold",
    ' then the master alignment shall only be applied to those
    ' control panels that are active.
    Public Property MasterAlignment() As AlignmentType
        Get
            ' Combines two globals into one of four values: master control on gives BeamAxis or
            ' DefaultXY, off gives LocalBeamAxis or LocalXY, chosen by gl_MasterAlignment. Any
            ' other gl_MasterAlignment value falls off the end and the getter returns the enum's
            ' zero value.
            If gl_bMasterControl = True Then
                If gl_MasterAlignment = AxisAligned.MajorMinor Then
                    Return AlignmentType.BeamAxis
                ElseIf gl_MasterAlignment = AxisAligned.DefaultXY Then
                    Return AlignmentType.DefaultXY
                End If
            Else
                If gl_MasterAlignment = AxisAligned.MajorMinor Then
                    Return AlignmentType.LocalBeamAxis
                ElseIf gl_MasterAlignment = AxisAligned.DefaultXY Then
                    Return AlignmentType.LocalXY
                End If
            End If
        End Get
        Set(ByVal Value As AlignmentType)
            ' Compares against the getter first, so setting the current value skips the globals
            ' and the push to the panels; the active panel's distinct scaling state is updated
            ' either way.
            If MasterAlignment <> Value Then
                ' Only the first = assigns; the rest compare, so master control is True for
                ' BeamAxis or DefaultXY. Example: LocalXY sets it False, the branch below sets
                ' AxisAligned.DefaultXY, and the getter then returns LocalXY.
                gl_bMasterControl = Value = AlignmentType.BeamAxis Or Value = AlignmentType.DefaultXY

                ' 082205: The scheme handles only two cases (beam axis
                ' and XY alignment) merged with a third independent tagging variable (master or local control).
                If Value = AlignmentType.BeamAxis Or Value = AlignmentType.LocalBeamAxis Then
                    gl_MasterAlignment = AxisAligned.MajorMinor
                End If
                If Value = AlignmentType.DefaultXY Or Value = AlignmentType.LocalXY Then
                    gl_MasterAlignment = AxisAligned.DefaultXY
                End If

                ' Fast reset of All control panels to Master Alignment
                Dim acp As ControlPanel
                ' Each open panel, camera or file, is told to apply the new master settings to all
                ' its displays.
                For Each acp In mSOpenCameras
                    acp.ApplyMasterSettingsToAllDisplays(False)
                Next

            End If

            Dim cp As ControlPanel = ActiveControlPanel
            If Not IsNothing(cp) Then
                ' Distinct optical scaling is enabled only in DefaultXY; every other alignment
                ' disables it on the active panel.
                If MasterAlignment = AlignmentType.DefaultXY Then
                    cp.EnableDisableDistinctOpticalScalingFactor(True)
                Else
                    cp.EnableDisableDistinctOpticalScalingFactor(False)
                End If
            End If
        End Set
    End Property


    ' 102407
    Public Function AutomGetMasterAlignment() As Integer
        ' The enum's numeric value is returned to the automation caller as is.
        Return CType(MasterAlignment, Integer)
    End Function

    ' 102407
    Public Function AutomSetMasterAlignment(ByVal nValue As Integer) As Integer
        ' Return codes
        ' 0: successfully set
        ' 1: Error setting MasterAlignment
        ' 2: nValue out of bounds
        If nValue < 0 Or nValue > 3 Then
            ' Values below 0 or above 3 return 2 before anything changes, e.g. 5 or -1.
            Return 2
        End If

        Try
            ' An exception from the setter, including one from any panel it updates, becomes
            ' return code 1.
            MasterAlignment = CType(nValue, AlignmentType)
        Catch exc As Exception
            ' Error setting MasterAlignment
            Return 1
        End Try
        Return 0
    End Function

    ' 102407
    Public Function AutomOpenCamera(ByVal serialno As String) As Integer
        ' Try to convert for this side of the process
        ' Return codes
        ' 0: successfully opened
        ' 1: Another camera open - another OpenCamera command has been queued
        ' 2: Invalid serialno (not convertable to UInt32)
        Dim testconvert As UInt32

        Try
            ' Only the test matters: "-1" or "abc" fails and returns 2, and the original string,
            ' not the converted number, is what reaches OpenCamera.
            testconvert = System.Convert.ToUInt32(serialno)
        Catch exc As Exception
            ' serialno could not be converted.  Must be out of bounds 
            Return 2
        End Try

        'Attempt to close all open cameras.  If at least 1 was closed,
        'the to-be-opened file will be presented after no more than
        '1 sec.  If the file open action is synchronous, the ensuing
        'close action delays the file open completion which affects
        'auto-tiled thumbnail placement nearly negating that feature.
        If CloseCamera() = True Then
            'Delay the opening of the file until all cameras are closed.
            mDelayOpen.Stream = Nothing
            mDelayOpen.Filename = Nothing
            mDelayOpen.Serialno = serialno
            Timer1.Enabled = True
            ' Code 1 means the open was parked and Timer1 runs it about a second later, so the
            ' camera is not yet open when the caller gets this.
            Return 1
        Else
            ' No camera was closed so go ahead and open it
            OpenCamera("", serialno)
        End If

        ' OpenCamera logs its own failures instead of throwing, so 0 means the open was attempted,
        ' not that a panel is open.
        Return 0
    End Function

#End Region

End Class
