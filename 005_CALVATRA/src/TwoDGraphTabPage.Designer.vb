Partial Class TwoDGraphTabPage

    Inherits System.Windows.Forms.TabPage

    Friend WithEvents ProfileTypeGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents LineProfileRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents SumProfileRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents AlignToGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents AlignToCentroidRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents AlignToCursorsRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents AlignToPeakRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ManualControlRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents XLabel As System.Windows.Forms.Label
    Friend WithEvents XDoubleTextBox As DoubleTextBox
    Friend WithEvents MmLabel1 As System.Windows.Forms.Label
    Friend WithEvents MmLabel2 As System.Windows.Forms.Label
    Friend WithEvents YDoubleTextBox As DoubleTextBox
    Friend WithEvents YLabel As System.Windows.Forms.Label
    Friend WithEvents PrintButton As System.Windows.Forms.Button
    Friend WithEvents SaveButton As System.Windows.Forms.Button
    Friend WithEvents FreezeButton As System.Windows.Forms.Button
    Friend WithEvents UnzoomButton As System.Windows.Forms.Button
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ProfileTypeGroupBox = New System.Windows.Forms.GroupBox
        Me.SumProfileRadioButton = New System.Windows.Forms.RadioButton
        Me.LineProfileRadioButton = New System.Windows.Forms.RadioButton
        Me.AlignToGroupBox = New System.Windows.Forms.GroupBox
        Me.MmLabel2 = New System.Windows.Forms.Label
        Me.YDoubleTextBox = New DoubleTextBox
        Me.YLabel = New System.Windows.Forms.Label
        Me.MmLabel1 = New System.Windows.Forms.Label
        Me.XDoubleTextBox = New DoubleTextBox
        Me.XLabel = New System.Windows.Forms.Label
        Me.ManualControlRadioButton = New System.Windows.Forms.RadioButton
        Me.AlignToPeakRadioButton = New System.Windows.Forms.RadioButton
        Me.AlignToCentroidRadioButton = New System.Windows.Forms.RadioButton
        Me.AlignToCursorsRadioButton = New System.Windows.Forms.RadioButton
        Me.PrintButton = New System.Windows.Forms.Button
        Me.SaveButton = New System.Windows.Forms.Button
        Me.FreezeButton = New System.Windows.Forms.Button
        Me.UnzoomButton = New System.Windows.Forms.Button
        Me.ProfileTypeGroupBox.SuspendLayout()
        Me.AlignToGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'ProfileTypeGroupBox
        '
        Me.ProfileTypeGroupBox.Controls.AddRange(New System.Windows.Forms.Control() {Me.SumProfileRadioButton, Me.LineProfileRadioButton})
        Me.ProfileTypeGroupBox.Location = New System.Drawing.Point(8, 4)
        Me.ProfileTypeGroupBox.Name = "ProfileTypeGroupBox"
        Me.ProfileTypeGroupBox.Size = New System.Drawing.Size(123, 48)
        Me.ProfileTypeGroupBox.TabIndex = 11
        Me.ProfileTypeGroupBox.TabStop = False
        Me.ProfileTypeGroupBox.Text = "ProfileType"
        '
        'LineProfileRadioButton
        '
        Me.LineProfileRadioButton.Location = New System.Drawing.Point(8, 14)
        Me.LineProfileRadioButton.Name = "LineProfileRadioButton"
        Me.LineProfileRadioButton.Size = New System.Drawing.Size(113, 16)
        Me.LineProfileRadioButton.TabIndex = 0
        Me.LineProfileRadioButton.Text = "Line Profile"
        '
        'SumProfileRadioButton
        '
        Me.SumProfileRadioButton.Location = New System.Drawing.Point(8, 30)
        Me.SumProfileRadioButton.Name = "SumProfileRadioButton"
        Me.SumProfileRadioButton.Size = New System.Drawing.Size(113, 16)
        Me.SumProfileRadioButton.TabIndex = 1
        Me.SumProfileRadioButton.Text = "Sum Profile"
        '
        'AlignToGroupBox
        '
        Me.AlignToGroupBox.Controls.AddRange(New System.Windows.Forms.Control() {Me.MmLabel2, Me.YDoubleTextBox, Me.YLabel, Me.MmLabel1, Me.XDoubleTextBox, Me.XLabel, Me.ManualControlRadioButton, Me.AlignToPeakRadioButton, Me.AlignToCentroidRadioButton, Me.AlignToCursorsRadioButton})
        Me.AlignToGroupBox.Location = New System.Drawing.Point(8, 56)
        Me.AlignToGroupBox.Name = "AlignToGroupBox"
        Me.AlignToGroupBox.Size = New System.Drawing.Size(123, 126)
        Me.AlignToGroupBox.TabIndex = 13
        Me.AlignToGroupBox.TabStop = False
        Me.AlignToGroupBox.Text = "Align to"
        '
        'MmLabel2
        '
        Me.MmLabel2.Location = New System.Drawing.Point(92, 103)
        Me.MmLabel2.Name = "MmLabel2"
        Me.MmLabel2.Size = New System.Drawing.Size(24, 12)
        Me.MmLabel2.TabIndex = 12
        Me.MmLabel2.Text = "mm"
        '
        'YDoubleTextBox
        '
        Me.YDoubleTextBox.FormatString = "f3"
        Me.YDoubleTextBox.Location = New System.Drawing.Point(40, 100)
        Me.YDoubleTextBox.Name = "YDoubleTextBox"
        Me.YDoubleTextBox.Size = New System.Drawing.Size(48, 20)
        Me.YDoubleTextBox.TabIndex = 11
        Me.YDoubleTextBox.Text = "0.000"
        Me.YDoubleTextBox.Value = 0
        '
        'YLabel
        '
        Me.YLabel.Location = New System.Drawing.Point(22, 103)
        Me.YLabel.Name = "YLabel"
        Me.YLabel.Size = New System.Drawing.Size(10, 12)
        Me.YLabel.TabIndex = 10
        Me.YLabel.Text = "Y"
        '
        'MmLabel1
        '
        Me.MmLabel1.Location = New System.Drawing.Point(92, 81)
        Me.MmLabel1.Name = "MmLabel1"
        Me.MmLabel1.Size = New System.Drawing.Size(24, 12)
        Me.MmLabel1.TabIndex = 9
        Me.MmLabel1.Text = "mm"
        '
        'XDoubleTextBox
        '
        Me.XDoubleTextBox.FormatString = "f3"
        Me.XDoubleTextBox.Location = New System.Drawing.Point(40, 78)
        Me.XDoubleTextBox.Name = "XTextBoxDouble"
        Me.XDoubleTextBox.Size = New System.Drawing.Size(48, 20)
        Me.XDoubleTextBox.TabIndex = 13
        Me.XDoubleTextBox.Text = "0.000"
        Me.XDoubleTextBox.Value = 0
        '
        'XLabel
        '
        Me.XLabel.Location = New System.Drawing.Point(22, 81)
        Me.XLabel.Name = "XLabel"
        Me.XLabel.Size = New System.Drawing.Size(10, 12)
        Me.XLabel.TabIndex = 4
        Me.XLabel.Text = "X"
        '
        'ManualControlRadioButton
        '
        Me.ManualControlRadioButton.Location = New System.Drawing.Point(8, 62)
        Me.ManualControlRadioButton.Name = "ManualControlRadioButton"
        Me.ManualControlRadioButton.Size = New System.Drawing.Size(113, 16)
        Me.ManualControlRadioButton.TabIndex = 3
        Me.ManualControlRadioButton.Text = "Manual Control"
        '
        'AlignToPeakRadioButton
        '
        Me.AlignToPeakRadioButton.Location = New System.Drawing.Point(8, 46)
        Me.AlignToPeakRadioButton.Name = "AlignToPeakRadioButton"
        Me.AlignToPeakRadioButton.Size = New System.Drawing.Size(113, 16)
        Me.AlignToPeakRadioButton.TabIndex = 2
        Me.AlignToPeakRadioButton.Text = "Peak"
        '
        'AlignToCentroidRadioButton
        '
        Me.AlignToCentroidRadioButton.Location = New System.Drawing.Point(8, 30)
        Me.AlignToCentroidRadioButton.Name = "AlignToCentroidRadioButton"
        Me.AlignToCentroidRadioButton.Size = New System.Drawing.Size(113, 16)
        Me.AlignToCentroidRadioButton.TabIndex = 1
        Me.AlignToCentroidRadioButton.Text = "Centroid"
        '
        'AlignToCursorsRadioButton
        '
        Me.AlignToCursorsRadioButton.Location = New System.Drawing.Point(8, 14)
        Me.AlignToCursorsRadioButton.Name = "AlignToCursorsRadioButton"
        Me.AlignToCursorsRadioButton.Size = New System.Drawing.Size(113, 16)
        Me.AlignToCursorsRadioButton.TabIndex = 0
        Me.AlignToCursorsRadioButton.Text = "Cursors"
        '
        'PrintButton
        '
        Me.PrintButton.Location = New System.Drawing.Point(206, 244)
        Me.PrintButton.Name = "PrintButton"
        Me.PrintButton.Size = New System.Drawing.Size(58, 20)
        Me.PrintButton.TabIndex = 56
        Me.PrintButton.Text = "Print"
        '
        'SaveButton
        '
        Me.SaveButton.Location = New System.Drawing.Point(140, 244)
        Me.SaveButton.Name = "SaveButton"
        Me.SaveButton.Size = New System.Drawing.Size(58, 20)
        Me.SaveButton.TabIndex = 56
        Me.SaveButton.Text = "Save"
        '
        'FreezeButton
        '
        Me.FreezeButton.Location = New System.Drawing.Point(8, 244)
        Me.FreezeButton.Name = "FreezeButton"
        Me.FreezeButton.Size = New System.Drawing.Size(58, 20)
        Me.FreezeButton.TabIndex = 54
        Me.FreezeButton.Text = "Freeze"
        '
        'UnzoomButton
        '
        Me.UnzoomButton.Location = New System.Drawing.Point(74, 244)
        Me.UnzoomButton.Name = "UnzoomButton"
        Me.UnzoomButton.Size = New System.Drawing.Size(58, 20)
        Me.UnzoomButton.TabIndex = 55
        Me.UnzoomButton.Text = "Unzoom"
        '
        'TwoDGraphTabPage
        '
        Me.ClientSize = New System.Drawing.Size(272, 270)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.UnzoomButton, Me.PrintButton, Me.SaveButton, Me.FreezeButton, Me.AlignToGroupBox, Me.ProfileTypeGroupBox})
        Me.Name = "TwoDGraphTabPage"
        Me.Text = "2D Graph"
        Me.ProfileTypeGroupBox.ResumeLayout(False)
        Me.AlignToGroupBox.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
