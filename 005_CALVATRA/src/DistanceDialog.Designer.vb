Partial Class DistanceDialog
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
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents InternalCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents InternalValueLabel As System.Windows.Forms.Label
    Friend WithEvents InputCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents InputDoubleTextBox As CALVATRA.DoubleTextBox
    Friend WithEvents TotalCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents TotalValueLabel As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.CancelButton = New System.Windows.Forms.Button
        Me.OKButton = New System.Windows.Forms.Button
        Me.InternalCaptionLabel = New System.Windows.Forms.Label
        Me.InternalValueLabel = New System.Windows.Forms.Label
        Me.InputCaptionLabel = New System.Windows.Forms.Label
        Me.InputDoubleTextBox = New CALVATRA.DoubleTextBox
        Me.TotalCaptionLabel = New System.Windows.Forms.Label
        Me.TotalValueLabel = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'CancelButton
        '
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(152, 96)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(72, 24)
        Me.CancelButton.TabIndex = 3
        Me.CancelButton.Text = "Cancel"
        '
        'OKButton
        '
        Me.OKButton.Location = New System.Drawing.Point(72, 96)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(72, 24)
        Me.OKButton.TabIndex = 2
        Me.OKButton.Text = "OK"
        '
        'InternalCaptionLabel
        '
        Me.InternalCaptionLabel.Location = New System.Drawing.Point(16, 16)
        Me.InternalCaptionLabel.Name = "InternalCaptionLabel"
        Me.InternalCaptionLabel.Size = New System.Drawing.Size(152, 16)
        Me.InternalCaptionLabel.TabIndex = 4
        Me.InternalCaptionLabel.Text = "Camera internal distance:"
        '
        'InternalValueLabel
        '
        Me.InternalValueLabel.Location = New System.Drawing.Point(176, 16)
        Me.InternalValueLabel.Name = "InternalValueLabel"
        Me.InternalValueLabel.Size = New System.Drawing.Size(88, 16)
        Me.InternalValueLabel.TabIndex = 5
        Me.InternalValueLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'InputCaptionLabel
        '
        Me.InputCaptionLabel.Location = New System.Drawing.Point(16, 42)
        Me.InputCaptionLabel.Name = "InputCaptionLabel"
        Me.InputCaptionLabel.Size = New System.Drawing.Size(152, 16)
        Me.InputCaptionLabel.TabIndex = 0
        Me.InputCaptionLabel.Text = "Laser to camera face (mm):"
        '
        'InputDoubleTextBox
        '
        Me.InputDoubleTextBox.Location = New System.Drawing.Point(176, 40)
        Me.InputDoubleTextBox.Name = "InputDoubleTextBox"
        Me.InputDoubleTextBox.Size = New System.Drawing.Size(88, 20)
        Me.InputDoubleTextBox.TabIndex = 1
        Me.InputDoubleTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TotalCaptionLabel
        '
        Me.TotalCaptionLabel.Location = New System.Drawing.Point(16, 68)
        Me.TotalCaptionLabel.Name = "TotalCaptionLabel"
        Me.TotalCaptionLabel.Size = New System.Drawing.Size(152, 16)
        Me.TotalCaptionLabel.TabIndex = 6
        Me.TotalCaptionLabel.Text = "Distance to laser:"
        '
        'TotalValueLabel
        '
        Me.TotalValueLabel.Location = New System.Drawing.Point(176, 68)
        Me.TotalValueLabel.Name = "TotalValueLabel"
        Me.TotalValueLabel.Size = New System.Drawing.Size(88, 16)
        Me.TotalValueLabel.TabIndex = 7
        Me.TotalValueLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'DistanceDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(280, 133)
        Me.Controls.Add(Me.TotalValueLabel)
        Me.Controls.Add(Me.TotalCaptionLabel)
        Me.Controls.Add(Me.InputDoubleTextBox)
        Me.Controls.Add(Me.InputCaptionLabel)
        Me.Controls.Add(Me.InternalValueLabel)
        Me.Controls.Add(Me.InternalCaptionLabel)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.OKButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DistanceDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Distance to Laser"
        Me.ResumeLayout(False)

    End Sub

End Class
