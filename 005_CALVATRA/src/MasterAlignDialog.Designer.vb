Partial Class MasterAlignDialog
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
    Friend WithEvents BeamAxisRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents DefaultXYRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents AxisAlignmentCheckBox As System.Windows.Forms.CheckBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.CancelButton = New System.Windows.Forms.Button
        Me.OKButton = New System.Windows.Forms.Button
        Me.BeamAxisRadioButton = New System.Windows.Forms.RadioButton
        Me.DefaultXYRadioButton = New System.Windows.Forms.RadioButton
        Me.AxisAlignmentCheckBox = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'CancelButton
        '
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(120, 80)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(72, 24)
        Me.CancelButton.TabIndex = 6
        Me.CancelButton.Text = "Cancel"
        '
        'OKButton
        '
        Me.OKButton.Location = New System.Drawing.Point(40, 80)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(72, 24)
        Me.OKButton.TabIndex = 5
        Me.OKButton.Text = "OK"
        '
        'BeamAxisRadioButton
        '
        Me.BeamAxisRadioButton.Location = New System.Drawing.Point(128, 40)
        Me.BeamAxisRadioButton.Name = "BeamAxisRadioButton"
        Me.BeamAxisRadioButton.Size = New System.Drawing.Size(80, 16)
        Me.BeamAxisRadioButton.TabIndex = 9
        Me.BeamAxisRadioButton.Text = "Beam Axis"
        '
        'DefaultXYRadioButton
        '
        Me.DefaultXYRadioButton.Location = New System.Drawing.Point(32, 40)
        Me.DefaultXYRadioButton.Name = "DefaultXYRadioButton"
        Me.DefaultXYRadioButton.Size = New System.Drawing.Size(80, 16)
        Me.DefaultXYRadioButton.TabIndex = 8
        Me.DefaultXYRadioButton.Text = "Default XY"
        '
        'AxisAlignmentCheckBox
        '
        Me.AxisAlignmentCheckBox.Location = New System.Drawing.Point(16, 16)
        Me.AxisAlignmentCheckBox.Name = "AxisAlignmentCheckBox"
        Me.AxisAlignmentCheckBox.Size = New System.Drawing.Size(192, 16)
        Me.AxisAlignmentCheckBox.TabIndex = 7
        Me.AxisAlignmentCheckBox.Text = "Align all Displays to :"
        '
        'MasterAlignDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(240, 117)
        Me.Controls.Add(Me.BeamAxisRadioButton)
        Me.Controls.Add(Me.DefaultXYRadioButton)
        Me.Controls.Add(Me.AxisAlignmentCheckBox)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.OKButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(130, 110)
        Me.Name = "MasterAlignDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Axis Alignment Control"
        Me.ResumeLayout(False)

    End Sub

End Class
