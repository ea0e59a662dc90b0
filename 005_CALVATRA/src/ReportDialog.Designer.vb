<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class ReportDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents LabelNotes As System.Windows.Forms.Label
    Friend WithEvents NotesTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ReportTypeGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents FullRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents PassFailRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents FormatGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents TextOnlyRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents GraphicOnlyRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents MixedRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ViewGenReportCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents InclCameraSettingsCheckBox As System.Windows.Forms.CheckBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CancelButton = New System.Windows.Forms.Button
        Me.OKButton = New System.Windows.Forms.Button
        Me.LabelNotes = New System.Windows.Forms.Label
        Me.NotesTextBox = New System.Windows.Forms.TextBox
        Me.ReportTypeGroupBox = New System.Windows.Forms.GroupBox
        Me.PassFailRadioButton = New System.Windows.Forms.RadioButton
        Me.FullRadioButton = New System.Windows.Forms.RadioButton
        Me.FormatGroupBox = New System.Windows.Forms.GroupBox
        Me.MixedRadioButton = New System.Windows.Forms.RadioButton
        Me.GraphicOnlyRadioButton = New System.Windows.Forms.RadioButton
        Me.TextOnlyRadioButton = New System.Windows.Forms.RadioButton
        Me.ViewGenReportCheckBox = New System.Windows.Forms.CheckBox
        Me.InclCameraSettingsCheckBox = New System.Windows.Forms.CheckBox
        Me.ReportTypeGroupBox.SuspendLayout()
        Me.FormatGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'CancelButton
        '
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(223, 224)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(90, 24)
        Me.CancelButton.TabIndex = 8
        Me.CancelButton.Text = "Cancel"
        '
        'OKButton
        '
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKButton.Location = New System.Drawing.Point(87, 224)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(90, 24)
        Me.OKButton.TabIndex = 7
        Me.OKButton.Text = "OK"
        '
        'LabelNotes
        '
        Me.LabelNotes.Location = New System.Drawing.Point(8, 16)
        Me.LabelNotes.Name = "LabelNotes"
        Me.LabelNotes.Size = New System.Drawing.Size(40, 16)
        Me.LabelNotes.TabIndex = 1
        Me.LabelNotes.Text = "Notes:"
        '
        'NotesTextBox
        '
        Me.NotesTextBox.Location = New System.Drawing.Point(56, 16)
        Me.NotesTextBox.Name = "NotesTextBox"
        Me.NotesTextBox.Size = New System.Drawing.Size(320, 20)
        Me.NotesTextBox.TabIndex = 2
        Me.NotesTextBox.Text = ""
        '
        'ReportTypeGroupBox
        '
        Me.ReportTypeGroupBox.Controls.Add(Me.PassFailRadioButton)
        Me.ReportTypeGroupBox.Controls.Add(Me.FullRadioButton)
        Me.ReportTypeGroupBox.Location = New System.Drawing.Point(16, 56)
        Me.ReportTypeGroupBox.Name = "ReportTypeGroupBox"
        Me.ReportTypeGroupBox.Size = New System.Drawing.Size(160, 104)
        Me.ReportTypeGroupBox.TabIndex = 3
        Me.ReportTypeGroupBox.TabStop = False
        Me.ReportTypeGroupBox.Text = "Report Type"
        '
        'PassFailRadioButton
        '
        Me.PassFailRadioButton.Location = New System.Drawing.Point(16, 56)
        Me.PassFailRadioButton.Name = "PassFailRadioButton"
        Me.PassFailRadioButton.Size = New System.Drawing.Size(96, 16)
        Me.PassFailRadioButton.TabIndex = 1
        Me.PassFailRadioButton.Text = "Pass/Fail"
        '
        'FullRadioButton
        '
        Me.FullRadioButton.Location = New System.Drawing.Point(16, 24)
        Me.FullRadioButton.Name = "FullRadioButton"
        Me.FullRadioButton.Size = New System.Drawing.Size(96, 16)
        Me.FullRadioButton.TabIndex = 0
        Me.FullRadioButton.Text = "Full"
        '
        'FormatGroupBox
        '
        Me.FormatGroupBox.Controls.Add(Me.MixedRadioButton)
        Me.FormatGroupBox.Controls.Add(Me.GraphicOnlyRadioButton)
        Me.FormatGroupBox.Controls.Add(Me.TextOnlyRadioButton)
        Me.FormatGroupBox.Location = New System.Drawing.Point(192, 56)
        Me.FormatGroupBox.Name = "FormatGroupBox"
        Me.FormatGroupBox.Size = New System.Drawing.Size(184, 104)
        Me.FormatGroupBox.TabIndex = 4
        Me.FormatGroupBox.TabStop = False
        Me.FormatGroupBox.Text = "Format"
        '
        'MixedRadioButton
        '
        Me.MixedRadioButton.Location = New System.Drawing.Point(16, 72)
        Me.MixedRadioButton.Name = "MixedRadioButton"
        Me.MixedRadioButton.Size = New System.Drawing.Size(128, 16)
        Me.MixedRadioButton.TabIndex = 2
        Me.MixedRadioButton.Text = "Mixed (MHT format)"
        '
        'GraphicOnlyRadioButton
        '
        Me.GraphicOnlyRadioButton.Location = New System.Drawing.Point(16, 48)
        Me.GraphicOnlyRadioButton.Name = "GraphicOnlyRadioButton"
        Me.GraphicOnlyRadioButton.Size = New System.Drawing.Size(160, 16)
        Me.GraphicOnlyRadioButton.TabIndex = 1
        Me.GraphicOnlyRadioButton.Text = "Graphic only (MHT format)"
        '
        'TextOnlyRadioButton
        '
        Me.TextOnlyRadioButton.Location = New System.Drawing.Point(16, 24)
        Me.TextOnlyRadioButton.Name = "TextOnlyRadioButton"
        Me.TextOnlyRadioButton.Size = New System.Drawing.Size(128, 16)
        Me.TextOnlyRadioButton.TabIndex = 0
        Me.TextOnlyRadioButton.Text = "Text only"
        '
        'ViewGenReportCheckBox
        '
        Me.ViewGenReportCheckBox.Location = New System.Drawing.Point(16, 192)
        Me.ViewGenReportCheckBox.Name = "ViewGenReportCheckBox"
        Me.ViewGenReportCheckBox.Size = New System.Drawing.Size(376, 16)
        Me.ViewGenReportCheckBox.TabIndex = 6
        Me.ViewGenReportCheckBox.Text = "View Generated Report (will be opened with your PC's Web Browser)"
        '
        'InclCameraSettingsCheckBox
        '
        Me.InclCameraSettingsCheckBox.Location = New System.Drawing.Point(16, 168)
        Me.InclCameraSettingsCheckBox.Name = "InclCameraSettingsCheckBox"
        Me.InclCameraSettingsCheckBox.Size = New System.Drawing.Size(160, 16)
        Me.InclCameraSettingsCheckBox.TabIndex = 5
        Me.InclCameraSettingsCheckBox.Text = "Include Camera Settings"
        '
        'ReportDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(400, 269)
        Me.Controls.Add(Me.InclCameraSettingsCheckBox)
        Me.Controls.Add(Me.ViewGenReportCheckBox)
        Me.Controls.Add(Me.FormatGroupBox)
        Me.Controls.Add(Me.ReportTypeGroupBox)
        Me.Controls.Add(Me.NotesTextBox)
        Me.Controls.Add(Me.LabelNotes)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.OKButton)
        Me.Name = "ReportDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "BeamStar Report Generator"
        Me.ReportTypeGroupBox.ResumeLayout(False)
        Me.FormatGroupBox.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
