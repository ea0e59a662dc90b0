''' <summary>
''' Front end of the serial (RS232) result log. The user picks the port settings and starts or
''' stops logging; the owner builds each line in pieces through Message and sends it with
''' SendMessage. The lines go out through a LoggingPort, whose writer thread writes them to the port.
''' </summary>
Friend Class LoggingPortPanel
    Inherits System.Windows.Forms.UserControl

    Private mLoggingPort As New LoggingPort

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        PortComboBox.SelectedIndex = 0
        BaudComboBox.SelectedItem = "9600"
        DataBitsComboBox.SelectedItem = "8"
        ParityComboBox.SelectedIndex = 0
        StopBitsComboBox.SelectedItem = "1"
    End Sub

    ''' <summary>
    ''' Redirects the caption to the group box; the owner also uses it as the key of this panel's
    ''' saved settings.
    ''' </summary>
    Public Overrides Property Text() As String
        Get
            Text = LogGroupBox.Text
        End Get
        Set(ByVal NewValue As String)
            LogGroupBox.Text = NewValue
        End Set
    End Property

    ''' <summary>
    ''' Setting appends to the line being built, as LoggingPort.Message does; SendMessage sends the
    ''' whole line and starts the next one empty.
    ''' </summary>
    Friend Property Message() As String
        Get
            Return mLoggingPort.Message
        End Get
        Set(ByVal Value As String)
            mLoggingPort.Message = Value
        End Set
    End Property

    Friend Sub SendMessage()
        mLoggingPort.SendMessage()
    End Sub

    ''' <summary>
    ''' Port settings as StartLog takes them: port number, baud rate, data bits, parity index
    ''' (None, Odd, Even, Mark) and stop bits.
    ''' </summary>
    Friend Sub InitPack(ByVal tbl As Hashtable)
        Try
            tbl.Add("Port", PortComboBox.SelectedIndex + 1)
            tbl.Add("BaudRate", CInt(BaudComboBox.SelectedItem))
            tbl.Add("DataBit", CInt(DataBitsComboBox.SelectedItem))
            tbl.Add("Parity", ParityComboBox.SelectedIndex)
            tbl.Add("StopBit", CInt(StopBitsComboBox.SelectedItem))
        Catch ex As Exception
            If LogErrors And LogExceptions Then LogExceptionToErrorLog(ex, Me, "InitPack")
        End Try
    End Sub

    ''' <summary>
    ''' Each key has its own Try, so a missing or unlisted value keeps the current choice.
    ''' </summary>
    Friend Sub InitUnpack(ByVal tbl As Hashtable)
        Try
            If tbl.Contains("Port") Then PortComboBox.SelectedIndex = CInt(ExtractSettingFromHashtable(tbl, "Port")) - 1
        Catch ex As Exception
            If LogErrors And LogExceptions Then LogExceptionToErrorLog(ex, Me, "InitUnpack 0")
        End Try
        Try
            If tbl.Contains("BaudRate") Then BaudComboBox.SelectedItem = CStr(ExtractSettingFromHashtable(tbl, "BaudRate"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then LogExceptionToErrorLog(ex, Me, "InitUnpack 1")
        End Try
        Try
            If tbl.Contains("DataBit") Then DataBitsComboBox.SelectedItem = CStr(ExtractSettingFromHashtable(tbl, "DataBit"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then LogExceptionToErrorLog(ex, Me, "InitUnpack 2")
        End Try
        Try
            If tbl.Contains("Parity") Then ParityComboBox.SelectedIndex = CInt(ExtractSettingFromHashtable(tbl, "Parity"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then LogExceptionToErrorLog(ex, Me, "InitUnpack 3")
        End Try
        Try
            If tbl.Contains("StopBit") Then StopBitsComboBox.SelectedItem = CStr(ExtractSettingFromHashtable(tbl, "StopBit"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then LogExceptionToErrorLog(ex, Me, "InitUnpack 4")
        End Try
    End Sub

    ''' <summary>
    ''' Starts or stops the writer; the port settings are locked while logging runs.
    ''' </summary>
    Private Sub LogCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogCheckBox.CheckedChanged
        If LogCheckBox.Checked Then
            mLoggingPort.StartLog(PortComboBox.SelectedIndex + 1, CInt(BaudComboBox.SelectedItem), _
                                  CInt(DataBitsComboBox.SelectedItem), ParityComboBox.SelectedIndex, _
                                  CInt(StopBitsComboBox.SelectedItem))
            LogCheckBox.Text = "Stop Logging"
        Else
            mLoggingPort.StopLog()
            LogCheckBox.Text = "Start Logging"
        End If
        PortComboBox.Enabled = Not LogCheckBox.Checked
        BaudComboBox.Enabled = Not LogCheckBox.Checked
        DataBitsComboBox.Enabled = Not LogCheckBox.Checked
        ParityComboBox.Enabled = Not LogCheckBox.Checked
        StopBitsComboBox.Enabled = Not LogCheckBox.Checked
    End Sub

    ''' <summary>
    ''' The group box covers the whole panel, so its clicks are re-raised as the panel's own
    ''' MouseDown.
    ''' </summary>
    Private Sub LogGroupBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LogGroupBox.MouseDown
        OnMouseDown(e)
    End Sub
End Class
