Namespace Global.oobscsharp.ColorPicker

    Partial Class ColorPaletteDialog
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
        Friend WithEvents PreviewLabel As System.Windows.Forms.Label
        Friend WithEvents OKButton As System.Windows.Forms.Button
        Friend WithEvents CancelButton As System.Windows.Forms.Button

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.PreviewLabel = New System.Windows.Forms.Label
            Me.OKButton = New System.Windows.Forms.Button
            Me.CancelButton = New System.Windows.Forms.Button
            Me.SuspendLayout()
            '
            'PreviewLabel
            '
            Me.PreviewLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.PreviewLabel.Location = New System.Drawing.Point(8, 124)
            Me.PreviewLabel.Name = "PreviewLabel"
            Me.PreviewLabel.Size = New System.Drawing.Size(56, 24)
            Me.PreviewLabel.TabIndex = 2
            '
            'OKButton
            '
            Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.OKButton.Location = New System.Drawing.Point(72, 124)
            Me.OKButton.Name = "OKButton"
            Me.OKButton.Size = New System.Drawing.Size(52, 24)
            Me.OKButton.TabIndex = 0
            Me.OKButton.Text = "OK"
            '
            'CancelButton
            '
            Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.CancelButton.Location = New System.Drawing.Point(128, 124)
            Me.CancelButton.Name = "CancelButton"
            Me.CancelButton.Size = New System.Drawing.Size(52, 24)
            Me.CancelButton.TabIndex = 1
            Me.CancelButton.Text = "Cancel"
            '
            'ColorPaletteDialog
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(188, 156)
            Me.Controls.Add(Me.PreviewLabel)
            Me.Controls.Add(Me.OKButton)
            Me.Controls.Add(Me.CancelButton)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "ColorPaletteDialog"
            Me.ShowInTaskbar = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
            Me.Text = "Color"
            Me.ResumeLayout(False)

        End Sub

    End Class

End Namespace
