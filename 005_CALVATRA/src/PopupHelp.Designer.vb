Option Strict On

Partial Public Class PopupHelp
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents HelpLabel As System.Windows.Forms.Label
    Friend WithEvents EscButton As System.Windows.Forms.Button
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.HelpLabel = New System.Windows.Forms.Label()
        Me.EscButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'HelpLabel
        '
        Me.HelpLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.HelpLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.HelpLabel.Location = New System.Drawing.Point(0, 0)
        Me.HelpLabel.Name = "HelpLabel"
        Me.HelpLabel.Size = New System.Drawing.Size(192, 176)
        Me.HelpLabel.TabIndex = 0
        Me.HelpLabel.Text = "help text goes here"
        '
        'EscButton
        '
        Me.EscButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.EscButton.Location = New System.Drawing.Point(112, 152)
        Me.EscButton.Name = "EscButton"
        Me.EscButton.TabIndex = 1
        Me.EscButton.Text = "Button1"
        '
        'PopupHelp
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.EscButton
        Me.ClientSize = New System.Drawing.Size(192, 176)
        Me.Controls.Add(Me.HelpLabel)
        Me.Controls.Add(Me.EscButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "PopupHelp"
        Me.Text = "IsoHelp"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

End Class
