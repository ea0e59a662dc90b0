Partial Class LoggingPortPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' Stops the writer and closes the port when the owning window goes away.
            mLoggingPort.Dispose()
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents LogGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents PortLabel As System.Windows.Forms.Label
    Friend WithEvents PortComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents BaudLabel As System.Windows.Forms.Label
    Friend WithEvents BaudComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents DataBitsLabel As System.Windows.Forms.Label
    Friend WithEvents DataBitsComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ParityLabel As System.Windows.Forms.Label
    Friend WithEvents ParityComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents StopBitsLabel As System.Windows.Forms.Label
    Friend WithEvents StopBitsComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents LogCheckBox As System.Windows.Forms.CheckBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LogGroupBox = New System.Windows.Forms.GroupBox()
        Me.PortLabel = New System.Windows.Forms.Label()
        Me.PortComboBox = New System.Windows.Forms.ComboBox()
        Me.BaudLabel = New System.Windows.Forms.Label()
        Me.BaudComboBox = New System.Windows.Forms.ComboBox()
        Me.DataBitsLabel = New System.Windows.Forms.Label()
        Me.DataBitsComboBox = New System.Windows.Forms.ComboBox()
        Me.ParityLabel = New System.Windows.Forms.Label()
        Me.ParityComboBox = New System.Windows.Forms.ComboBox()
        Me.StopBitsLabel = New System.Windows.Forms.Label()
        Me.StopBitsComboBox = New System.Windows.Forms.ComboBox()
        Me.LogCheckBox = New System.Windows.Forms.CheckBox()
        Me.LogGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'LogGroupBox
        '
        Me.LogGroupBox.Controls.Add(Me.PortLabel)
        Me.LogGroupBox.Controls.Add(Me.PortComboBox)
        Me.LogGroupBox.Controls.Add(Me.BaudLabel)
        Me.LogGroupBox.Controls.Add(Me.BaudComboBox)
        Me.LogGroupBox.Controls.Add(Me.DataBitsLabel)
        Me.LogGroupBox.Controls.Add(Me.DataBitsComboBox)
        Me.LogGroupBox.Controls.Add(Me.ParityLabel)
        Me.LogGroupBox.Controls.Add(Me.ParityComboBox)
        Me.LogGroupBox.Controls.Add(Me.StopBitsLabel)
        Me.LogGroupBox.Controls.Add(Me.StopBitsComboBox)
        Me.LogGroupBox.Controls.Add(Me.LogCheckBox)
        Me.LogGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.LogGroupBox.Name = "LogGroupBox"
        Me.LogGroupBox.Size = New System.Drawing.Size(160, 160)
        Me.LogGroupBox.TabIndex = 0
        Me.LogGroupBox.TabStop = False
        Me.LogGroupBox.Text = "RS232 Log"
        '
        'PortLabel
        '
        Me.PortLabel.Location = New System.Drawing.Point(8, 21)
        Me.PortLabel.Name = "PortLabel"
        Me.PortLabel.Size = New System.Drawing.Size(64, 16)
        Me.PortLabel.TabIndex = 0
        Me.PortLabel.Text = "Port"
        '
        'PortComboBox
        '
        Me.PortComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PortComboBox.Items.AddRange(New Object() {"COM1", "COM2", "COM3", "COM4", "COM5", "COM6", "COM7", "COM8", "COM9", "COM10", "COM11", "COM12", "COM13", "COM14", "COM15", "COM16"})
        Me.PortComboBox.Location = New System.Drawing.Point(76, 18)
        Me.PortComboBox.Name = "PortComboBox"
        Me.PortComboBox.Size = New System.Drawing.Size(76, 21)
        Me.PortComboBox.TabIndex = 1
        '
        'BaudLabel
        '
        Me.BaudLabel.Location = New System.Drawing.Point(8, 43)
        Me.BaudLabel.Name = "BaudLabel"
        Me.BaudLabel.Size = New System.Drawing.Size(64, 16)
        Me.BaudLabel.TabIndex = 2
        Me.BaudLabel.Text = "Baud rate"
        '
        'BaudComboBox
        '
        Me.BaudComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BaudComboBox.Items.AddRange(New Object() {"1200", "2400", "4800", "9600", "19200", "38400", "57600", "115200"})
        Me.BaudComboBox.Location = New System.Drawing.Point(76, 40)
        Me.BaudComboBox.Name = "BaudComboBox"
        Me.BaudComboBox.Size = New System.Drawing.Size(76, 21)
        Me.BaudComboBox.TabIndex = 3
        '
        'DataBitsLabel
        '
        Me.DataBitsLabel.Location = New System.Drawing.Point(8, 65)
        Me.DataBitsLabel.Name = "DataBitsLabel"
        Me.DataBitsLabel.Size = New System.Drawing.Size(64, 16)
        Me.DataBitsLabel.TabIndex = 4
        Me.DataBitsLabel.Text = "Data bits"
        '
        'DataBitsComboBox
        '
        Me.DataBitsComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DataBitsComboBox.Items.AddRange(New Object() {"7", "8"})
        Me.DataBitsComboBox.Location = New System.Drawing.Point(76, 62)
        Me.DataBitsComboBox.Name = "DataBitsComboBox"
        Me.DataBitsComboBox.Size = New System.Drawing.Size(76, 21)
        Me.DataBitsComboBox.TabIndex = 5
        '
        'ParityLabel
        '
        Me.ParityLabel.Location = New System.Drawing.Point(8, 87)
        Me.ParityLabel.Name = "ParityLabel"
        Me.ParityLabel.Size = New System.Drawing.Size(64, 16)
        Me.ParityLabel.TabIndex = 6
        Me.ParityLabel.Text = "Parity"
        '
        'ParityComboBox
        '
        Me.ParityComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ParityComboBox.Items.AddRange(New Object() {"None", "Odd", "Even", "Mark"})
        Me.ParityComboBox.Location = New System.Drawing.Point(76, 84)
        Me.ParityComboBox.Name = "ParityComboBox"
        Me.ParityComboBox.Size = New System.Drawing.Size(76, 21)
        Me.ParityComboBox.TabIndex = 7
        '
        'StopBitsLabel
        '
        Me.StopBitsLabel.Location = New System.Drawing.Point(8, 109)
        Me.StopBitsLabel.Name = "StopBitsLabel"
        Me.StopBitsLabel.Size = New System.Drawing.Size(64, 16)
        Me.StopBitsLabel.TabIndex = 8
        Me.StopBitsLabel.Text = "Stop bits"
        '
        'StopBitsComboBox
        '
        Me.StopBitsComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.StopBitsComboBox.Items.AddRange(New Object() {"1", "2"})
        Me.StopBitsComboBox.Location = New System.Drawing.Point(76, 106)
        Me.StopBitsComboBox.Name = "StopBitsComboBox"
        Me.StopBitsComboBox.Size = New System.Drawing.Size(76, 21)
        Me.StopBitsComboBox.TabIndex = 9
        '
        'LogCheckBox
        '
        Me.LogCheckBox.Appearance = System.Windows.Forms.Appearance.Button
        Me.LogCheckBox.Location = New System.Drawing.Point(8, 132)
        Me.LogCheckBox.Name = "LogCheckBox"
        Me.LogCheckBox.Size = New System.Drawing.Size(144, 24)
        Me.LogCheckBox.TabIndex = 10
        Me.LogCheckBox.Text = "Start Logging"
        Me.LogCheckBox.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LoggingPortPanel
        '
        Me.Controls.Add(Me.LogGroupBox)
        Me.Name = "LoggingPortPanel"
        Me.Size = New System.Drawing.Size(160, 160)
        Me.LogGroupBox.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
