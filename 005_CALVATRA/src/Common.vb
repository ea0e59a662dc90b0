Imports Parameters
Imports Microsoft.Win32
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms.Application

Module Common
#Region "Declarations"
    Public Const HOURS_UNITS As Integer = 0
    Public Const MIN_UNITS As Integer = 1
    Public Const SEC_UNITS As Integer = 2
    Public gl_LogCsvFileSuffixStr As String = ".csv"
    Public gl_LogTxtFileSuffixStr As String = ".txt"
#End Region

#Region "Subroutines"
#Region "Registry Actions"

    ''' <summary>
    ''' Per-user settings key under HKEY_CURRENT_USER. The Report subkey and the ResultsPath and
    ''' VideoFilesPath values all sit under this path.
    ''' </summary>
    Public gl_BeamStarPathInRegStr As String = "Software\Mivelin Optronics\BeamStar"
    ''' <summary>
    ''' Machine-wide key under HKEY_LOCAL_MACHINE. Only whether it exists is checked; its values are
    ''' never read.
    ''' </summary>
    Private BeamStarDoubleBeam232PathInRegStr As String = "SOFTWARE\Mivelin Optronics\BeamStar Specials\DoubleBeam232"
    ''' <summary>
    ''' Settings shared by the whole application. GetApplicationDataFromReg fills them and
    ''' SetApplicationDataToReg writes them back, so a change made elsewhere is saved only when the
    ''' setter runs.
    ''' </summary>
    Public gl_bStartUpWithLast As Boolean
    Public gl_bCsvLocalCulture As Boolean
    Public gl_bDoubleBeam232 As Boolean
    Public gl_bMasterControl As Boolean
    Public gl_MasterAlignment As AxisAligned
    Public gl_EnteringExtTriggerPref As EnteringExtTrigger
    Public gl_dDefaultSettablePercentOfPeak As Double

    ''' <summary>
    ''' Loads the startup options. Every global is set to its default before the key is opened, so a
    ''' missing key leaves the defaults in place. For a missing value inside an existing key, the
    ''' second argument of GetValue supplies the same default.
    ''' </summary>
    Public Sub GetApplicationDataFromReg()
        Dim AppKey As Microsoft.Win32.RegistryKey
        Dim value As Integer

        ' Opened with write access, although this routine only reads from it.
        AppKey = Registry.CurrentUser.OpenSubKey(gl_BeamStarPathInRegStr, True)
        gl_bStartUpWithLast = True
        gl_bCsvLocalCulture = True
        gl_bMasterControl = True
        gl_MasterAlignment = AxisAligned.DefaultXY
        gl_EnteringExtTriggerPref = EnteringExtTrigger.SetShutter
        gl_dDefaultSettablePercentOfPeak = 50.0
        If (Not IsNothing(AppKey)) Then
            ' Flags are stored as integers. Only 0 means False, so any other number, for example
            ' 2, reads back as True.
            value = CInt(AppKey.GetValue("StartUpWithLast", 1))
            If (value = 0) Then
                gl_bStartUpWithLast = False
            End If

            value = CInt(AppKey.GetValue("CsvLocalCulture", 1))
            If (value = 0) Then
                gl_bCsvLocalCulture = False
            End If

            value = CInt(AppKey.GetValue("MasterControl", 1))
            If (value = 0) Then
                gl_bMasterControl = False
            End If
            ' The stored value is turned into a string and parsed. Enum.Parse accepts either a
            ' member name or a number, so the integer written by SetApplicationDataToReg is read
            ' back by its numeric value.
            gl_MasterAlignment = CType([Enum].Parse(GetType(AxisAligned), CStr(AppKey.GetValue("MasterAlignment", AxisAligned.DefaultXY))), AxisAligned)
            gl_EnteringExtTriggerPref = CType([Enum].Parse(GetType(EnteringExtTrigger), CStr(AppKey.GetValue("EnteringExtTrigger", EnteringExtTrigger.SetShutter))), EnteringExtTrigger)
            Dim strPercentOfPeak As String = CStr(AppKey.GetValue("DefaultSettablePercentOfPeak", "50"))
            gl_dDefaultSettablePercentOfPeak = Convert.ToDouble(strPercentOfPeak)
            AppKey.Close()
        End If

        ' The double-beam option depends only on this key being present. The key is opened
        ' read-only and checked again on every call.
        AppKey = Registry.LocalMachine.OpenSubKey(BeamStarDoubleBeam232PathInRegStr, False)
        gl_bDoubleBeam232 = Not AppKey Is Nothing
        If (Not IsNothing(AppKey)) Then AppKey.Close()
    End Sub

    ''' <summary>
    ''' Writes the globals back, creating the key the first time. Booleans are saved as 1 or 0 so
    ''' GetApplicationDataFromReg can read them with CInt.
    ''' </summary>
    Public Sub SetApplicationDataToReg()
        Dim AppKey As Microsoft.Win32.RegistryKey
        Dim value As Integer = 0

        AppKey = Registry.CurrentUser.OpenSubKey(gl_BeamStarPathInRegStr, True)
        If (AppKey Is Nothing) Then AppKey = Registry.CurrentUser.CreateSubKey(gl_BeamStarPathInRegStr)

        If (gl_bStartUpWithLast = True) Then
            value = 1
        Else
            value = 0
        End If
        AppKey.SetValue("StartUpWithLast", value)

        If (gl_bCsvLocalCulture = True) Then
            value = 1
        Else
            value = 0
        End If
        AppKey.SetValue("CsvLocalCulture", value)

        If (gl_bMasterControl = True) Then
            value = 1
        Else
            value = 0
        End If
        AppKey.SetValue("MasterControl", value)

        ' Saved as 0 for DefaultXY and 1 for any other member. On reading, Enum.Parse turns that
        ' number back into the member with the same numeric value.
        If (gl_MasterAlignment = AxisAligned.DefaultXY) Then
            value = 0
        Else
            value = 1
        End If
        AppKey.SetValue("MasterAlignment", value)

        ' Same scheme as the alignment: 0 for SetShutter, 1 for any other member.
        If (gl_EnteringExtTriggerPref = EnteringExtTrigger.SetShutter) Then
            value = 0
        Else
            value = 1
        End If
        AppKey.SetValue("EnteringExtTrigger", value)

        ' Saved with one decimal place in the current culture. For example, 50 is written as
        ' "50.0" and 62.46 as "62.5", so any precision past tenths is lost on the next read.
        Dim strDefaultSettablePercentOfPeak As String = gl_dDefaultSettablePercentOfPeak.ToString("f1")
        AppKey.SetValue("DefaultSettablePercentOfPeak", strDefaultSettablePercentOfPeak)
        AppKey.Close()
    End Sub
#End Region '<-REGION Registry Actions->

#Region "Report Settings"
    ''' <summary>
    ''' Fills the three ByRef outputs from the Report subkey. Each output gets its default first,
    ''' and every later read checks the same AppKey. With no subkey the caller gets
    ''' ReportAndCalibrationInfoAndVideo, Html, camera settings included, view report True and an
    ''' empty path.
    ''' </summary>
    Public Sub GetReportSettingsFromReg(ByRef ReportSettings As Report.strcReportSettings, ByRef bViewGeneratedReport As Boolean, ByRef strReportPath As String)

        Dim AppKey As Microsoft.Win32.RegistryKey
        Dim RegKey As String

        Dim value As Integer

        RegKey = Common.gl_BeamStarPathInRegStr & "\Report"

        ' ReportType
        ReportSettings.ReportType = Report.ReportTypeEnum.Full
        AppKey = Registry.CurrentUser.OpenSubKey(RegKey, True)
        If (Not IsNothing(AppKey)) Then
            value = CInt(AppKey.GetValue("Report Type", 0))
            ' A number outside the range, say a hand-edited 99, falls back to the default instead
            ' of becoming an undefined enum value. The test assumes
            ' Full and Pass_Fail are the lowest and highest members.
            If (value < Report.ReportTypeEnum.Full Or value > Report.ReportTypeEnum.Pass_Fail) Then
                value = Report.ReportTypeEnum.Full
            End If
            ReportSettings.ReportType = CType(value, Report.ReportTypeEnum)
        End If

        ' ReportFormat
        ReportSettings.ReportFormat = Report.ReportFormatEnum.Graphic
        If (Not IsNothing(AppKey)) Then
            value = CInt(AppKey.GetValue("Report Format", 1))
            ' Valid formats run from 0 through Mixed. Anything else, including a negative number,
            ' reverts to Graphic.
            If (value < 0 Or value > Report.ReportFormatEnum.Mixed) Then
                value = Report.ReportFormatEnum.Graphic
            End If
            ReportSettings.ReportFormat = CType(value, Report.ReportFormatEnum)
        End If

        ' bIncludeCameraSettings
        ReportSettings.bIncludeCameraSettings = True
        If (Not IsNothing(AppKey)) Then
            value = CInt(AppKey.GetValue("Include Camera Settings", 1))
            ' Values outside 0..1 count as 1, so only a stored 0 turns the camera settings off.
            If (value < 0 Or value > 1) Then
                value = 1
            End If
            If (value = 1) Then
                ReportSettings.bIncludeCameraSettings = True
            Else
                ReportSettings.bIncludeCameraSettings = False
            End If
        End If
        '
        'bViewGeneratedReport
        bViewGeneratedReport = True
        If (Not IsNothing(AppKey)) Then
            ' When the key exists but this value does not, the default 0 gives False. That differs
            ' from the True used when the whole key is absent.
            value = CInt(AppKey.GetValue("View Generated Report", 0))
            If (value = 1) Then
                bViewGeneratedReport = True
            Else
                bViewGeneratedReport = False
            End If
        End If

        ' report Path
        strReportPath = ""
        If (Not IsNothing(AppKey)) Then
            ' Stays empty until a path is saved. The path is written by
            ' SetReportPathSettingsToReg, not by SetReportSettingsToReg.
            strReportPath = CStr(AppKey.GetValue("Path", ""))
        End If

        If (Not IsNothing(AppKey)) Then AppKey.Close()
    End Sub

    ''' <summary>
    ''' Saves everything except the path. The enums are stored as their integer values so the range
    ''' checks in GetReportSettingsFromReg accept them when read back.
    ''' </summary>
    Public Sub SetReportSettingsToReg(ByVal ReportSettings As Report.strcReportSettings, ByVal bViewGeneratedReport As Boolean)

        Dim AppKey As Microsoft.Win32.RegistryKey
        Dim RegKey As String
        Dim value As Integer
        RegKey = Common.gl_BeamStarPathInRegStr & "\Report"
        AppKey = Registry.CurrentUser.OpenSubKey(RegKey, True)
        If (AppKey Is Nothing) Then AppKey = Registry.CurrentUser.CreateSubKey(RegKey)
        value = CType(ReportSettings.ReportType, Integer)
        AppKey.SetValue("Report Type", value)
        value = CType(ReportSettings.ReportFormat, Integer)
        AppKey.SetValue("Report Format", value)
        If (ReportSettings.bIncludeCameraSettings) Then
            value = 1
        Else
            value = 0
        End If
        AppKey.SetValue("Include Camera Settings", value)
        If (bViewGeneratedReport) Then
            value = 1
        Else
            value = 0
        End If
        AppKey.SetValue("View Generated Report", value)
        AppKey.Close()
    End Sub
    ''' <summary>
    ''' An empty path is ignored and any stored path stays unchanged. The key is still created if it
    ''' is missing.
    ''' </summary>
    Public Sub SetReportPathSettingsToReg(ByVal strPath As String)
        Dim AppKey As Microsoft.Win32.RegistryKey
        Dim RegKey As String

        RegKey = Common.gl_BeamStarPathInRegStr & "\Report"
        AppKey = Registry.CurrentUser.OpenSubKey(RegKey, True)
        If (AppKey Is Nothing) Then AppKey = Registry.CurrentUser.CreateSubKey(RegKey)
        If (strPath <> "") Then
            AppKey.SetValue("Path", strPath)
        End If
        AppKey.Close()

    End Sub
#End Region

#Region "Set and get ResultsPath in the reg"
    ''' <summary>
    ''' Returns the results folder. An empty registry value and a stored folder that no longer
    ''' exists both fall back to the Results folder beside the executable, which is created if
    ''' needed. The fallback is not written to the registry, so the same check runs on every call.
    ''' </summary>
    Public Function GetResultsPath(ByVal classInstance As Object) As String
        Dim ResultsPath As String
        Dim bNeedToCreate As Boolean = False

        ' Get the path from the reg
        GetResultsPathSettingsFromReg(ResultsPath)

        ' --- Check if the path retrived is valid - and if not cope with it :-)

        ' if the path is an empty string:
        If (ResultsPath = "") Then
            ' set the results dir to Application.StartupPath+"\Results"
            ResultsPath = StartupPath & "\Results"
            bNeedToCreate = True
            ' else: the dir may not exist
        ElseIf (Not System.IO.Directory.Exists(ResultsPath)) Then
            'set the results dir to Application.StartupPath+"\Results"
            ResultsPath = StartupPath & "\Results"
            bNeedToCreate = True
        End If

        If (bNeedToCreate) Then
            Try
                ' A failure to create the folder is only logged, and the path is returned anyway,
                ' so the caller can receive a folder that does not exist. classInstance is used
                ' only as the source object in the log entry.
                If (IO.Directory.Exists(ResultsPath) = False) Then IO.Directory.CreateDirectory(ResultsPath)
            Catch ex As Exception
                If ((LogErrors And LogExceptions)) Then LogExceptionToErrorLog(ex, classInstance, "GetResultsPath 1")
            End Try
        End If

        Return ResultsPath
    End Function

    ''' <summary>
    ''' Leaves strPath empty when either the key or the value is missing. GetResultsPath treats an
    ''' empty path as a request for the default folder.
    ''' </summary>
    Private Sub GetResultsPathSettingsFromReg(ByRef strPath As String)
        Dim AppKey As Microsoft.Win32.RegistryKey
        Dim RegKey As String

        RegKey = Common.gl_BeamStarPathInRegStr
        AppKey = Registry.CurrentUser.OpenSubKey(RegKey, True)

        strPath = ""
        If (Not IsNothing(AppKey)) Then
            strPath = CStr(AppKey.GetValue("ResultsPath", ""))
            AppKey.Close()
        End If

    End Sub

    ''' <summary>
    ''' Creates the key if needed, but an empty path leaves any stored ResultsPath untouched.
    ''' </summary>
    Public Sub SetResultsPathSettingsToReg(ByVal strPath As String)
        Dim AppKey As Microsoft.Win32.RegistryKey
        Dim RegKey As String

        RegKey = Common.gl_BeamStarPathInRegStr
        AppKey = Registry.CurrentUser.OpenSubKey(RegKey, True)

        If (AppKey Is Nothing) Then AppKey = Registry.CurrentUser.CreateSubKey(RegKey)

        If (strPath <> "") Then
            AppKey.SetValue("ResultsPath", strPath)
        End If

        AppKey.Close()
    End Sub
#End Region

#Region "Set and get VideoFilesPath in the reg"
    ''' <summary>
    ''' Works like GetResultsPath, but falls back to the Samples folder beside the executable.
    ''' </summary>
    Public Function GetVideoFilesPath(ByVal classInstance As Object) As String
        Dim VideoFilesPath As String
        Dim bNeedToCreate As Boolean = False

        ' Get the path from the reg
        GetVideoFilesPathSettingsFromReg(VideoFilesPath)

        ' --- Check if the path retrived is valid - and if not cope with it :-)

        ' if the path is an empty string:
        If (VideoFilesPath = "") Then
            ' set the results dir to Application.StartupPath+"\Samples"
            VideoFilesPath = StartupPath & "\Samples"
            bNeedToCreate = True
            ' else: the dir may not exist
        ElseIf (Not System.IO.Directory.Exists(VideoFilesPath)) Then
            'set the results dir to Application.StartupPath+"\Samples"
            VideoFilesPath = StartupPath & "\Samples"
            bNeedToCreate = True
        End If

        If (bNeedToCreate) Then
            Try
                ' As with the results folder, a creation failure is only logged and the path is
                ' still returned.
                If (Not System.IO.Directory.Exists(VideoFilesPath)) Then System.IO.Directory.CreateDirectory(VideoFilesPath)
            Catch ex As Exception
                If ((LogErrors And LogExceptions)) Then LogExceptionToErrorLog(ex, classInstance, "GetVideoFilesPath 1")
            End Try
        End If

        Return VideoFilesPath
    End Function

    ''' <summary>
    ''' Leaves strPath empty when the key or the VideoFilesPath value is missing, which makes
    ''' GetVideoFilesPath use the Samples fallback.
    ''' </summary>
    Private Sub GetVideoFilesPathSettingsFromReg(ByRef strPath As String)
        Dim AppKey As Microsoft.Win32.RegistryKey
        Dim RegKey As String

        RegKey = Common.gl_BeamStarPathInRegStr
        AppKey = Registry.CurrentUser.OpenSubKey(RegKey, True)

        strPath = ""
        If (Not IsNothing(AppKey)) Then
            strPath = CStr(AppKey.GetValue("VideoFilesPath", ""))
            AppKey.Close()
        End If

    End Sub

    ''' <summary>
    ''' Creates the key if needed. An empty path is ignored, so an earlier VideoFilesPath stays in
    ''' place.
    ''' </summary>
    Public Sub SetVideoFilesPathSettingsToReg(ByVal strPath As String)
        Dim AppKey As Microsoft.Win32.RegistryKey
        Dim RegKey As String

        RegKey = Common.gl_BeamStarPathInRegStr
        AppKey = Registry.CurrentUser.OpenSubKey(RegKey, True)

        If (AppKey Is Nothing) Then AppKey = Registry.CurrentUser.CreateSubKey(RegKey)

        If (strPath <> "") Then
            AppKey.SetValue("VideoFilesPath", strPath)
        End If

        AppKey.Close()
    End Sub
#End Region

#End Region
End Module

''' <summary>
''' A width and height pair that sorts by area.
''' </summary>
Public Class CSize
    Implements IComparable
    Private mWidth As Double
    Private mHeight As Double

    Public Sub New(ByVal width As Double, ByVal height As Double)
        mWidth = width
        mHeight = height
    End Sub


    Public Property Width() As Double
        Get
            Return (mWidth)
        End Get
        Set(ByVal Value As Double)
            mWidth = Value
        End Set
    End Property

    Public Property Height() As Double
        Get
            Return (mHeight)
        End Get
        Set(ByVal Value As Double)
            mHeight = Value
        End Set
    End Property

    ''' <summary>
    ''' Identical dimensions give 0; otherwise the larger area wins. Equal areas with different
    ''' shapes are ordered by width: 2x3 against 3x2 both have area 6, width 2 &lt; 3 gives -1, and
    ''' the reverse gives 1. obj must be a non-null CSize, or the cast or field access throws.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Dim RefSize As CSize
        RefSize = CType(obj, CSize)

        If mHeight = RefSize.mHeight And mWidth = RefSize.mWidth Then
            Return (0)
        ElseIf (mHeight * mWidth > RefSize.mHeight * RefSize.mWidth) Then
            Return (1)
        ElseIf (mHeight * mWidth < RefSize.mHeight * RefSize.mWidth) Then
            Return (-1)
        Else
            If (mWidth > RefSize.mWidth) Then
                Return (1)
            Else
                Return (-1)
            End If
        End If

    End Function
End Class

''' <summary>
''' mType keeps its default value here. Subclasses such as XYCursor set it in their constructors,
''' and Type exposes it read-only.
''' </summary>
Public Class CursorBase
    ' Private members
    Protected mType As CursorType
    Protected mColor As System.Drawing.Color

    ' Constructor
    Public Sub New()
    End Sub

    ' Properties - Read/Write
    Public Property Color() As System.Drawing.Color
        Get
            Return (mColor)
        End Get
        Set(ByVal Value As System.Drawing.Color)
            mColor = Value
        End Set
    End Property

    ' Properties - read only
    Public ReadOnly Property Type() As CursorType
        Get
            Return (mType)
        End Get
    End Property
End Class

Public Class XYCursor
    Inherits CursorBase

    ' Private members
    Private mX As Double
    Private mY As Double
    ' Constructor
    Public Sub New()
        ' Marks this cursor as the XY kind so code holding a CursorBase can check Type.
        mType = CursorType.XY
    End Sub

    ' Properties - Read/Write
    Public Property X() As Double
        Get
            Return (mX)
        End Get
        Set(ByVal Value As Double)
            mX = Value
        End Set
    End Property

    Public Property Y() As Double
        Get
            Return (mY)
        End Get
        Set(ByVal Value As Double)
            mY = Value
        End Set
    End Property
End Class

' Error for closing form
Class FormToCloseException
    Inherits System.ApplicationException
    ''' <summary>
    ''' The form that whoever catches this exception is meant to close.
    ''' </summary>
    Friend FormToClose As System.Windows.Forms.Form
    Friend Sub New(ByVal targetForm As System.Windows.Forms.Form)
        FormToClose = targetForm
    End Sub
End Class

' Logging Port class
Class LoggingPort
    Implements IDisposable

    ''' <summary>
    ''' Everything below except disposed and mMessage is Shared. Every LoggingPort instance
    ''' therefore uses the same serial port, queue and writer thread, and only the message being
    ''' built belongs to one instance.
    ''' </summary>
    Private Shared mRS232 As New Rs232
    Private Shared mMessageQueue As New Queue
    ''' <summary>
    ''' All queue access goes through this synchronized wrapper. The mutex is added on top so that
    ''' checking the count and the following enqueue or dequeue happen together.
    ''' </summary>
    Private Shared mSMessageQueue As Queue = Queue.Synchronized(mMessageQueue)
    Private Shared mMessageQueueMutex As New System.Threading.Mutex
    Private Shared mCancelThread As New System.Threading.ManualResetEvent(False)
    Private Shared mThreadisCanceled As New System.Threading.ManualResetEvent(False)
    ''' <summary>
    ''' An AutoResetEvent, so each Set wakes the writer once. SendMessage sets it after queuing, and
    ''' StopLog sets it so a waiting writer notices the cancel.
    ''' </summary>
    Private Shared mPaused As New System.Threading.AutoResetEvent(False)
    Private disposed As Boolean = False
    Private mMessage As New System.Text.StringBuilder
    Public Sub New()
    End Sub

    Friend ReadOnly Property Count() As Integer
        Get
            Return (mSMessageQueue.Count)
        End Get
    End Property

    ''' <summary>
    ''' The setter appends instead of replacing, so a message can be built in pieces. SendMessage
    ''' sends the accumulated text and then clears it.
    ''' </summary>
    Friend Property Message() As String
        Get
            Return (mMessage.ToString)
        End Get
        Set(ByVal value As String)
            mMessage.Append(value)
        End Set
    End Property

    ''' <summary>
    ''' Configures the shared port and starts the writer thread, or returns False if the port is
    ''' already open. Writer opens the port on the new thread, not this method. Leftover queued
    ''' messages are discarded, and both cancel events are reset so an earlier StopLog does not end
    ''' the new thread at once.
    ''' </summary>
    Friend Function StartLog(ByVal Port As Integer, _
                             ByVal BaudRate As Integer, _
                             ByVal DataBit As Integer, _
                             ByVal Parity As Rs232.DataParity, _
                             ByVal StopBit As Rs232.DataStopBit) As Boolean
        Dim WriterThread As Object

        If (Not mRS232.IsOpen) Then
            mRS232.Port = Port
            mRS232.BaudRate = BaudRate
            mRS232.DataBit = DataBit
            mRS232.Parity = Parity
            mRS232.StopBit = StopBit

            Dim bMutexWasAcquired As Boolean
            ' Waits at most one second for the mutex. The queue is cleared even on timeout, and
            ' the mutex is released only if it was actually acquired.
            bMutexWasAcquired = mMessageQueueMutex.WaitOne(1000, False)
            mSMessageQueue.Clear()
            If bMutexWasAcquired Then mMessageQueueMutex.ReleaseMutex()

            mCancelThread.Reset()
            mThreadisCanceled.Reset()
            WriterThread = New Threading.Thread(AddressOf Writer)
            WriterThread.Name = "calvatraLoggingPortWriter"
            If ((LogErrors And LogThreadInfo)) Then LogEventToErrorLog("Next line starts thread ""calvatraLoggingPortWriter""", Me, "StartLog")
            WriterThread.Start()
            If ((LogErrors And LogThreadInfo)) Then LogEventToErrorLog("Previous line started thread ""calvatraLoggingPortWriter""", Me, "StartLog")
            Return (True)
        Else
            Return (False)
        End If

    End Function

    ''' <summary>
    ''' Signals cancel and wakes the writer in case it is waiting on mPaused, then waits up to two
    ''' seconds for it to close the port. Returns False if the port was not open or the writer did
    ''' not confirm in time.
    ''' </summary>
    Friend Function StopLog() As Boolean
        If (mRS232.IsOpen) Then
            If ((LogErrors And LogThreadInfo)) Then LogEventToErrorLog("Canceling thread ""calvatraLoggingPortWriter""", Me, "StopLog")
            mCancelThread.Set()
            mPaused.Set()
            If (mThreadisCanceled.WaitOne(2000, False)) Then
                If ((LogErrors And LogThreadInfo)) Then LogEventToErrorLog("Canceled thread ""calvatraLoggingPortWriter""", Me, "StopLog")
            Else
                If ((LogErrors And LogThreadInfo)) Then LogEventToErrorLog("Cancel thread failed ""calvatraLoggingPortWriter""", Me, "StopLog")
                Return (False)
            End If
            Return (True)
        Else
            Return (False)
        End If
    End Function

    ''' <summary>
    ''' Queues the accumulated text only when fewer than two messages are pending; otherwise the
    ''' text is dropped. The builder is cleared in both cases, so the next message starts empty.
    ''' Example: with two messages queued, a third call returns False and its text is lost.
    ''' </summary>
    Friend Function SendMessage() As Boolean
        Dim bMutexWasAcquired As Boolean
        Dim bPutMessageInTheQueue As Boolean

        bMutexWasAcquired = mMessageQueueMutex.WaitOne(1000, False)
        bPutMessageInTheQueue = (mSMessageQueue.Count < 2)
        If (bPutMessageInTheQueue) Then mSMessageQueue.Enqueue(Message)
        mMessage.Length = 0

        If bMutexWasAcquired Then mMessageQueueMutex.ReleaseMutex()
        ' The writer is woken only when a message was actually queued.
        If bPutMessageInTheQueue Then mPaused.Set()

        Return (bPutMessageInTheQueue)
    End Function

    ''' <summary>
    ''' Body of the writer thread: opens the port, then dequeues and writes one message per pass,
    ''' sleeping on mPaused whenever the queue is empty. If Open throws, IsOpen stays False and the
    ''' loop never runs.
    ''' </summary>
    Private Sub Writer()
        If ((LogErrors And LogThreadInfo)) Then LogEventToErrorLog("ThreadIsStarting", Me, "calvatraLoggingPortWriter")
        mRS232.WorkingMode = Rs232.Mode.NonOverlapped
        Try
            mRS232.Open()
        Catch ex As Exception
            If ((LogErrors And LogExceptions)) Then LogExceptionToErrorLog(ex, Me, "Writer")
        End Try
        Dim bMutexWasAcquired As Boolean
        Dim bGetMessageFromTheQueue As Boolean
        Dim strMessage As String
        ' The cancel check does not block. The loop also ends if the port is no longer open.
        While Not mCancelThread.WaitOne(0, False) And mRS232.IsOpen
            bMutexWasAcquired = mMessageQueueMutex.WaitOne(1000, False)
            bGetMessageFromTheQueue = (mSMessageQueue.Count > 0)
            ' The message is taken out under the mutex but written after the mutex is released, so
            ' SendMessage is not held up by a slow serial write.
            If (bGetMessageFromTheQueue) Then strMessage = CStr(mSMessageQueue.Dequeue)
            If bMutexWasAcquired Then mMessageQueueMutex.ReleaseMutex()
            If (bGetMessageFromTheQueue) Then
                Try
                    mRS232.Write(strMessage)
                Catch ex As Exception
                    If ((LogErrors And LogExceptions)) Then LogExceptionToErrorLog(ex, Me, "Writer")
                End Try
            Else
                mPaused.WaitOne()
            End If
        End While
        mRS232.Close()
        ' mThreadisCanceled is set only when the exit was a requested cancel, which is what
        ' StopLog waits for.
        If mCancelThread.WaitOne(0, False) Then
            mThreadisCanceled.Set()
            If ((LogErrors And LogThreadInfo)) Then LogEventToErrorLog("ThreadIsCanceled", Me, "calvatraLoggingPortWriter")
        Else
            If ((LogErrors And LogThreadInfo)) Then LogEventToErrorLog("ThreadIsExiting", Me, "calvatraLoggingPortWriter")
        End If
    End Sub

    ''' <summary>
    ''' Standard dispose pattern: does the real work once, then skips finalization.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' StopLog runs only on an explicit Dispose call. Because the port and thread are shared,
    ''' disposing any one instance stops logging for every instance.
    ''' </summary>
    Private Sub Dispose(ByVal disposing As Boolean)
        If Not (disposed) Then
            If disposing Then
                Call StopLog()
            End If
        End If
        disposed = True
    End Sub
End Class

'# Marker Classes
Public Class SingleMarker
    ''' <summary>
    ''' Display state for one overlay marker: whether the marker and its border are shown, its
    ''' position, and the border size.
    ''' </summary>
    Public bMarkerOn As Boolean
    Public bBorderOn As Boolean
    Friend Position As New Aperture.DPoint
    Public BorderHeight As Integer
    Public BorderWidth As Integer
End Class
''' <summary>
''' Holds one SingleMarker per overlay kind. MajorMinorAngle is the angle that goes with the
''' MajorMinor marker.
''' </summary>
Public Class Marker
    Public Peak As New SingleMarker
    Public Centroid As New SingleMarker
    Public MajorMinor As New SingleMarker
    Public MajorMinorAngle As Double
    Public Ellipse As New SingleMarker
    Public RegionOfInterest As New SingleMarker
End Class
