' Stands in for Rs232, the serial-port class that 005_CALVATRA/src/Common.vb (LoggingPort) writes
' the double-peak log through. It hands on to System.IO.Ports.SerialPort; port number n is COMn on
' Windows and /dev/ttyS(n-1) elsewhere.
Public Class Rs232

    Public Enum DataParity
        Parity_None = IO.Ports.Parity.None
        Parity_Odd = IO.Ports.Parity.Odd
        Parity_Even = IO.Ports.Parity.Even
        Parity_Mark = IO.Ports.Parity.Mark
    End Enum

    Public Enum DataStopBit
        StopBit_1 = IO.Ports.StopBits.One
        StopBit_2 = IO.Ports.StopBits.Two
    End Enum

    ' NonOverlapped: each Write returns once the text has been handed to the port.
    Public Enum Mode
        NonOverlapped
    End Enum

    Private mSerialPort As IO.Ports.SerialPort
    Private mPort As Integer = 1
    Private mBaudRate As Integer = 9600
    Private mDataBit As Integer = 8
    Private mParity As DataParity = DataParity.Parity_None
    Private mStopBit As DataStopBit = DataStopBit.StopBit_1
    Private mWorkingMode As Mode = Mode.NonOverlapped

    Public Property Port() As Integer
        Get
            Return mPort
        End Get
        Set(ByVal Value As Integer)
            mPort = Value
        End Set
    End Property

    Public Property BaudRate() As Integer
        Get
            Return mBaudRate
        End Get
        Set(ByVal Value As Integer)
            mBaudRate = Value
        End Set
    End Property

    Public Property DataBit() As Integer
        Get
            Return mDataBit
        End Get
        Set(ByVal Value As Integer)
            mDataBit = Value
        End Set
    End Property

    Public Property Parity() As DataParity
        Get
            Return mParity
        End Get
        Set(ByVal Value As DataParity)
            mParity = Value
        End Set
    End Property

    Public Property StopBit() As DataStopBit
        Get
            Return mStopBit
        End Get
        Set(ByVal Value As DataStopBit)
            mStopBit = Value
        End Set
    End Property

    Public Property WorkingMode() As Mode
        Get
            Return mWorkingMode
        End Get
        Set(ByVal Value As Mode)
            mWorkingMode = Value
        End Set
    End Property

    Public ReadOnly Property IsOpen() As Boolean
        Get
            Return mSerialPort IsNot Nothing AndAlso mSerialPort.IsOpen
        End Get
    End Property

    ''' <summary>
    ''' Opens the port with the settings given; throws as SerialPort does when the port is missing
    ''' or busy, and then IsOpen stays False.
    ''' </summary>
    Public Sub Open()
        Dim portName As String
        If Environment.OSVersion.Platform = PlatformID.Unix Or Environment.OSVersion.Platform = PlatformID.MacOSX Then
            portName = "/dev/ttyS" & (mPort - 1).ToString()
        Else
            portName = "COM" & mPort.ToString()
        End If
        Close()
        mSerialPort = New IO.Ports.SerialPort(portName, mBaudRate, CType(mParity, IO.Ports.Parity), mDataBit, CType(mStopBit, IO.Ports.StopBits))
        Try
            mSerialPort.Open()
        Catch
            mSerialPort.Dispose()
            mSerialPort = Nothing
            Throw
        End Try
    End Sub

    Public Sub Write(ByVal Buffer As String)
        mSerialPort.Write(Buffer)
    End Sub

    Public Sub Close()
        If mSerialPort IsNot Nothing Then
            mSerialPort.Close()
            mSerialPort.Dispose()
            mSerialPort = Nothing
        End If
    End Sub
End Class
