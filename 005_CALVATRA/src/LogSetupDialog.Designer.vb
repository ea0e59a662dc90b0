Partial Class LogSetupDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents DisplayFileNameLabel As System.Windows.Forms.Label
    Friend WithEvents FileNameLabel As System.Windows.Forms.Label
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents WarningLabel As System.Windows.Forms.Label
    Friend WithEvents FreezeCheckBox As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.OKButton = New System.Windows.Forms.Button
        Me.CancelButton = New System.Windows.Forms.Button
        Me.DisplayFileNameLabel = New System.Windows.Forms.Label
        Me.FileNameLabel = New System.Windows.Forms.Label
        Me.BrowseButton = New System.Windows.Forms.Button
        Me.WarningLabel = New System.Windows.Forms.Label
        Me.FreezeCheckBox = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'OKButton
        '
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKButton.Location = New System.Drawing.Point(127, 104)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(90, 24)
        Me.OKButton.TabIndex = 1
        Me.OKButton.Text = "OK"
        '
        'CancelButton
        '
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(263, 104)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(90, 24)
        Me.CancelButton.TabIndex = 3
        Me.CancelButton.Text = "Cancel"
        '
        'DisplayFileNameLabel
        '
        Me.DisplayFileNameLabel.Location = New System.Drawing.Point(8, 24)
        Me.DisplayFileNameLabel.Name = "DisplayFileNameLabel"
        Me.DisplayFileNameLabel.Size = New System.Drawing.Size(392, 16)
        Me.DisplayFileNameLabel.TabIndex = 4
        Me.DisplayFileNameLabel.Text = "C:\Program Files\Mivelin Optronics\BeamStar\Logs\WL3450098_0006.csv"
        '
        'FileNameLabel
        '
        Me.FileNameLabel.Location = New System.Drawing.Point(8, 8)
        Me.FileNameLabel.Name = "FileNameLabel"
        Me.FileNameLabel.Size = New System.Drawing.Size(88, 16)
        Me.FileNameLabel.TabIndex = 5
        Me.FileNameLabel.Text = "Log File Name"
        '
        'BrowseButton
        '
        Me.BrowseButton.Location = New System.Drawing.Point(400, 8)
        Me.BrowseButton.Name = "BrowseButton"
        Me.BrowseButton.Size = New System.Drawing.Size(72, 32)
        Me.BrowseButton.TabIndex = 6
        Me.BrowseButton.Text = "Browse >>"
        '
        'WarningLabel
        '
        Me.WarningLabel.ForeColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(0, Byte), CType(0, Byte))
        Me.WarningLabel.Location = New System.Drawing.Point(8, 72)
        Me.WarningLabel.Name = "WarningLabel"
        Me.WarningLabel.Size = New System.Drawing.Size(392, 16)
        Me.WarningLabel.TabIndex = 7
        Me.WarningLabel.Text = "Cannot be changed while Logging in progress"
        Me.WarningLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.WarningLabel.Visible = False
        '
        'FreezeCheckBox
        '
        Me.FreezeCheckBox.Location = New System.Drawing.Point(8, 48)
        Me.FreezeCheckBox.Name = "FreezeCheckBox"
        Me.FreezeCheckBox.Size = New System.Drawing.Size(312, 16)
        Me.FreezeCheckBox.TabIndex = 8
        Me.FreezeCheckBox.Text = "Freeze Beam Wander display when log is finished"
        Me.FreezeCheckBox.Visible = False
        '
        'LogSetupDialog
        '
        Me.AcceptButton = Me.OKButton
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(480, 141)
        Me.Controls.Add(Me.FreezeCheckBox)
        Me.Controls.Add(Me.WarningLabel)
        Me.Controls.Add(Me.BrowseButton)
        Me.Controls.Add(Me.FileNameLabel)
        Me.Controls.Add(Me.DisplayFileNameLabel)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.OKButton)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LogSetupDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Log Settings Setup"
        Me.ResumeLayout(False)

    End Sub

End Class
