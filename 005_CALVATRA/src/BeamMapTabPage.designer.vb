Option Strict Off
Option Explicit On

Partial Friend Class BeamMapTabPage
    Inherits System.Windows.Forms.TabPage

    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        Me.New()

        'Required for Windows.Forms Class Composition Designer support
        Container.Add(Me)

    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'New Initialization made by programmer
        NewInitialization()

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ZoomComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents DecimationRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents InterpolationRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents FalseColorGroupBox As System.Windows.Forms.GroupBox
    Private WithEvents ColorMappingComboBox As System.Windows.Forms.ComboBox
    Private WithEvents ColorMappingLabel As System.Windows.Forms.Label
    Private WithEvents ShowColorBarCheckBox As System.Windows.Forms.CheckBox
    Private WithEvents VerticalRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents HorizontalRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents CalibratedCheckBox As System.Windows.Forms.CheckBox
    Private WithEvents ProfilesCaptionLabel As System.Windows.Forms.Label
    Private WithEvents ScaleCaptionLabel As System.Windows.Forms.Label
    Private WithEvents ProfilesLabel As System.Windows.Forms.LinkLabel
    Private WithEvents ScaleGridLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents FreezeButton As System.Windows.Forms.Button
    Friend WithEvents SaveButton As System.Windows.Forms.Button
    Friend WithEvents PrintButton As System.Windows.Forms.Button
    Private WithEvents CalibrateCheckBox As System.Windows.Forms.CheckBox
    Private WithEvents ZoomGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ResizeWindowButton As System.Windows.Forms.Button
    Private WithEvents CursorAlignmentGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents CursorAlignmentComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents MarkersGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents CursorsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents PeakCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents CentroidCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents EllipseCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents MajorMinorCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents HelpLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents AutoResizeWindowCheckBox As System.Windows.Forms.CheckBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ZoomComboBox = New System.Windows.Forms.ComboBox
        Me.ZoomGroupBox = New System.Windows.Forms.GroupBox
        Me.ResizeWindowButton = New System.Windows.Forms.Button
        Me.DecimationRadioButton = New System.Windows.Forms.RadioButton
        Me.InterpolationRadioButton = New System.Windows.Forms.RadioButton
        Me.AutoResizeWindowCheckBox = New System.Windows.Forms.CheckBox
        Me.FalseColorGroupBox = New System.Windows.Forms.GroupBox
        Me.CalibrateCheckBox = New System.Windows.Forms.CheckBox
        Me.ShowColorBarCheckBox = New System.Windows.Forms.CheckBox
        Me.ColorMappingLabel = New System.Windows.Forms.Label
        Me.ColorMappingComboBox = New System.Windows.Forms.ComboBox
        Me.VerticalRadioButton = New System.Windows.Forms.RadioButton
        Me.HorizontalRadioButton = New System.Windows.Forms.RadioButton
        Me.ProfilesCaptionLabel = New System.Windows.Forms.Label
        Me.ScaleCaptionLabel = New System.Windows.Forms.Label
        Me.ProfilesLabel = New System.Windows.Forms.LinkLabel
        Me.ScaleGridLabel = New System.Windows.Forms.LinkLabel
        Me.FreezeButton = New System.Windows.Forms.Button
        Me.SaveButton = New System.Windows.Forms.Button
        Me.PrintButton = New System.Windows.Forms.Button
        Me.CursorAlignmentGroupBox = New System.Windows.Forms.GroupBox
        Me.CursorAlignmentComboBox = New System.Windows.Forms.ComboBox
        Me.MarkersGroupBox = New System.Windows.Forms.GroupBox
        Me.EllipseCheckBox = New System.Windows.Forms.CheckBox
        Me.MajorMinorCheckBox = New System.Windows.Forms.CheckBox
        Me.CentroidCheckBox = New System.Windows.Forms.CheckBox
        Me.PeakCheckBox = New System.Windows.Forms.CheckBox
        Me.CursorsCheckBox = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.HelpLinkLabel = New System.Windows.Forms.LinkLabel
        Me.ZoomGroupBox.SuspendLayout()
        Me.FalseColorGroupBox.SuspendLayout()
        Me.CursorAlignmentGroupBox.SuspendLayout()
        Me.MarkersGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'ZoomComboBox
        '
        Me.ZoomComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ZoomComboBox.Location = New System.Drawing.Point(4, 12)
        Me.ZoomComboBox.Name = "ZoomComboBox"
        Me.ZoomComboBox.Size = New System.Drawing.Size(116, 21)
        Me.ZoomComboBox.TabIndex = 3
        '
        'ZoomGroupBox
        '
        Me.ZoomGroupBox.Controls.Add(Me.ResizeWindowButton)
        Me.ZoomGroupBox.Controls.Add(Me.DecimationRadioButton)
        Me.ZoomGroupBox.Controls.Add(Me.InterpolationRadioButton)
        Me.ZoomGroupBox.Controls.Add(Me.ZoomComboBox)
        Me.ZoomGroupBox.Controls.Add(Me.AutoResizeWindowCheckBox)
        Me.ZoomGroupBox.Location = New System.Drawing.Point(8, 4)
        Me.ZoomGroupBox.Name = "ZoomGroupBox"
        Me.ZoomGroupBox.Size = New System.Drawing.Size(123, 127)
        Me.ZoomGroupBox.TabIndex = 13
        Me.ZoomGroupBox.TabStop = False
        Me.ZoomGroupBox.Text = "Zoom"
        '
        'ResizeWindowButton
        '
        Me.ResizeWindowButton.Location = New System.Drawing.Point(18, 87)
        Me.ResizeWindowButton.Name = "ResizeWindowButton"
        Me.ResizeWindowButton.Size = New System.Drawing.Size(90, 20)
        Me.ResizeWindowButton.TabIndex = 4
        Me.ResizeWindowButton.Text = "Resize Window"
        '
        'DecimationRadioButton
        '
        Me.DecimationRadioButton.Location = New System.Drawing.Point(8, 60)
        Me.DecimationRadioButton.Name = "DecimationRadioButton"
        Me.DecimationRadioButton.Size = New System.Drawing.Size(100, 28)
        Me.DecimationRadioButton.TabIndex = 1
        Me.DecimationRadioButton.Text = "by Decimation or Blocking"
        '
        'InterpolationRadioButton
        '
        Me.InterpolationRadioButton.Location = New System.Drawing.Point(8, 34)
        Me.InterpolationRadioButton.Name = "InterpolationRadioButton"
        Me.InterpolationRadioButton.Size = New System.Drawing.Size(100, 28)
        Me.InterpolationRadioButton.TabIndex = 0
        Me.InterpolationRadioButton.Text = "by Interpolation or Averaging"
        '
        'AutoResizeWindowCheckBox
        '
        Me.AutoResizeWindowCheckBox.Location = New System.Drawing.Point(18, 109)
        Me.AutoResizeWindowCheckBox.Name = "AutoResizeWindowCheckBox"
        Me.AutoResizeWindowCheckBox.Size = New System.Drawing.Size(88, 15)
        Me.AutoResizeWindowCheckBox.TabIndex = 117
        Me.AutoResizeWindowCheckBox.Text = "Auto Resize"
        '
        'FalseColorGroupBox
        '
        Me.FalseColorGroupBox.Controls.Add(Me.CalibrateCheckBox)
        Me.FalseColorGroupBox.Controls.Add(Me.ShowColorBarCheckBox)
        Me.FalseColorGroupBox.Controls.Add(Me.ColorMappingLabel)
        Me.FalseColorGroupBox.Controls.Add(Me.ColorMappingComboBox)
        Me.FalseColorGroupBox.Controls.Add(Me.VerticalRadioButton)
        Me.FalseColorGroupBox.Controls.Add(Me.HorizontalRadioButton)
        Me.FalseColorGroupBox.Location = New System.Drawing.Point(140, 4)
        Me.FalseColorGroupBox.Name = "FalseColorGroupBox"
        Me.FalseColorGroupBox.Size = New System.Drawing.Size(123, 127)
        Me.FalseColorGroupBox.TabIndex = 14
        Me.FalseColorGroupBox.TabStop = False
        Me.FalseColorGroupBox.Text = "False Color"
        '
        'CalibrateCheckBox
        '
        Me.CalibrateCheckBox.Location = New System.Drawing.Point(24, 106)
        Me.CalibrateCheckBox.Name = "CalibrateCheckBox"
        Me.CalibrateCheckBox.Size = New System.Drawing.Size(75, 16)
        Me.CalibrateCheckBox.TabIndex = 0
        Me.CalibrateCheckBox.Text = "Calibrated"
        '
        'ShowColorBarCheckBox
        '
        Me.ShowColorBarCheckBox.Location = New System.Drawing.Point(8, 56)
        Me.ShowColorBarCheckBox.Name = "ShowColorBarCheckBox"
        Me.ShowColorBarCheckBox.Size = New System.Drawing.Size(113, 16)
        Me.ShowColorBarCheckBox.TabIndex = 10
        Me.ShowColorBarCheckBox.Text = "Show Color Bar"
        '
        'ColorMappingLabel
        '
        Me.ColorMappingLabel.Location = New System.Drawing.Point(8, 14)
        Me.ColorMappingLabel.Name = "ColorMappingLabel"
        Me.ColorMappingLabel.Size = New System.Drawing.Size(80, 14)
        Me.ColorMappingLabel.TabIndex = 3
        Me.ColorMappingLabel.Text = "Color Mapping"
        '
        'ColorMappingComboBox
        '
        Me.ColorMappingComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ColorMappingComboBox.Items.AddRange(New Object() {"Rainbow 1"})
        Me.ColorMappingComboBox.Location = New System.Drawing.Point(14, 30)
        Me.ColorMappingComboBox.Name = "ColorMappingComboBox"
        Me.ColorMappingComboBox.Size = New System.Drawing.Size(104, 21)
        Me.ColorMappingComboBox.TabIndex = 2
        '
        'VerticalRadioButton
        '
        Me.VerticalRadioButton.Location = New System.Drawing.Point(24, 90)
        Me.VerticalRadioButton.Name = "VerticalRadioButton"
        Me.VerticalRadioButton.Size = New System.Drawing.Size(97, 16)
        Me.VerticalRadioButton.TabIndex = 1
        Me.VerticalRadioButton.Text = "Vertical"
        '
        'HorizontalRadioButton
        '
        Me.HorizontalRadioButton.Location = New System.Drawing.Point(24, 74)
        Me.HorizontalRadioButton.Name = "HorizontalRadioButton"
        Me.HorizontalRadioButton.Size = New System.Drawing.Size(97, 16)
        Me.HorizontalRadioButton.TabIndex = 0
        Me.HorizontalRadioButton.Text = "Horizontal"
        '
        'ProfilesCaptionLabel
        '
        Me.ProfilesCaptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.ProfilesCaptionLabel.Location = New System.Drawing.Point(140, 192)
        Me.ProfilesCaptionLabel.Name = "ProfilesCaptionLabel"
        Me.ProfilesCaptionLabel.Size = New System.Drawing.Size(49, 14)
        Me.ProfilesCaptionLabel.TabIndex = 18
        Me.ProfilesCaptionLabel.Text = "Profiles -"
        '
        'ScaleCaptionLabel
        '
        Me.ScaleCaptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.ScaleCaptionLabel.Location = New System.Drawing.Point(140, 208)
        Me.ScaleCaptionLabel.Name = "ScaleCaptionLabel"
        Me.ScaleCaptionLabel.Size = New System.Drawing.Size(64, 14)
        Me.ScaleCaptionLabel.TabIndex = 19
        Me.ScaleCaptionLabel.Text = "Scale/Grid -"
        '
        'ProfilesLabel
        '
        Me.ProfilesLabel.ActiveLinkColor = System.Drawing.Color.Blue
        Me.ProfilesLabel.Location = New System.Drawing.Point(182, 192)
        Me.ProfilesLabel.Name = "ProfilesLabel"
        Me.ProfilesLabel.Size = New System.Drawing.Size(89, 14)
        Me.ProfilesLabel.TabIndex = 27
        Me.ProfilesLabel.TabStop = True
        Me.ProfilesLabel.Text = "None"
        '
        'ScaleGridLabel
        '
        Me.ScaleGridLabel.ActiveLinkColor = System.Drawing.Color.Blue
        Me.ScaleGridLabel.Location = New System.Drawing.Point(199, 208)
        Me.ScaleGridLabel.Name = "ScaleGridLabel"
        Me.ScaleGridLabel.Size = New System.Drawing.Size(33, 14)
        Me.ScaleGridLabel.TabIndex = 28
        Me.ScaleGridLabel.TabStop = True
        Me.ScaleGridLabel.Text = "None"
        '
        'FreezeButton
        '
        Me.FreezeButton.Location = New System.Drawing.Point(24, 244)
        Me.FreezeButton.Name = "FreezeButton"
        Me.FreezeButton.Size = New System.Drawing.Size(58, 20)
        Me.FreezeButton.TabIndex = 33
        Me.FreezeButton.Text = "Freeze"
        '
        'SaveButton
        '
        Me.SaveButton.Location = New System.Drawing.Point(108, 244)
        Me.SaveButton.Name = "SaveButton"
        Me.SaveButton.Size = New System.Drawing.Size(58, 20)
        Me.SaveButton.TabIndex = 34
        Me.SaveButton.Text = "Save"
        '
        'PrintButton
        '
        Me.PrintButton.Location = New System.Drawing.Point(192, 244)
        Me.PrintButton.Name = "PrintButton"
        Me.PrintButton.Size = New System.Drawing.Size(58, 20)
        Me.PrintButton.TabIndex = 35
        Me.PrintButton.Text = "Print"
        '
        'CursorAlignmentGroupBox
        '
        Me.CursorAlignmentGroupBox.Controls.Add(Me.CursorAlignmentComboBox)
        Me.CursorAlignmentGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.CursorAlignmentGroupBox.Location = New System.Drawing.Point(140, 131)
        Me.CursorAlignmentGroupBox.Name = "CursorAlignmentGroupBox"
        Me.CursorAlignmentGroupBox.Size = New System.Drawing.Size(123, 40)
        Me.CursorAlignmentGroupBox.TabIndex = 38
        Me.CursorAlignmentGroupBox.TabStop = False
        Me.CursorAlignmentGroupBox.Text = "Align XY Cursors:"
        '
        'CursorAlignmentComboBox
        '
        Me.CursorAlignmentComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CursorAlignmentComboBox.Items.AddRange(New Object() {"Manual", "Peak", "Centroid"})
        Me.CursorAlignmentComboBox.Location = New System.Drawing.Point(12, 14)
        Me.CursorAlignmentComboBox.Name = "CursorAlignmentComboBox"
        Me.CursorAlignmentComboBox.Size = New System.Drawing.Size(100, 21)
        Me.CursorAlignmentComboBox.TabIndex = 4
        '
        'MarkersGroupBox
        '
        Me.MarkersGroupBox.Controls.Add(Me.EllipseCheckBox)
        Me.MarkersGroupBox.Controls.Add(Me.MajorMinorCheckBox)
        Me.MarkersGroupBox.Controls.Add(Me.CentroidCheckBox)
        Me.MarkersGroupBox.Controls.Add(Me.PeakCheckBox)
        Me.MarkersGroupBox.Controls.Add(Me.CursorsCheckBox)
        Me.MarkersGroupBox.Controls.Add(Me.Label1)
        Me.MarkersGroupBox.Location = New System.Drawing.Point(8, 131)
        Me.MarkersGroupBox.Name = "MarkersGroupBox"
        Me.MarkersGroupBox.Size = New System.Drawing.Size(123, 96)
        Me.MarkersGroupBox.TabIndex = 39
        Me.MarkersGroupBox.TabStop = False
        Me.MarkersGroupBox.Text = "Markers"
        '
        'EllipseCheckBox
        '
        Me.EllipseCheckBox.Font = New System.Drawing.Font("Symbol", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.EllipseCheckBox.Location = New System.Drawing.Point(8, 78)
        Me.EllipseCheckBox.Name = "EllipseCheckBox"
        Me.EllipseCheckBox.Size = New System.Drawing.Size(38, 16)
        Me.EllipseCheckBox.TabIndex = 44
        Me.EllipseCheckBox.Text = "4 s"
        '
        'MajorMinorCheckBox
        '
        Me.MajorMinorCheckBox.Location = New System.Drawing.Point(8, 62)
        Me.MajorMinorCheckBox.Name = "MajorMinorCheckBox"
        Me.MajorMinorCheckBox.Size = New System.Drawing.Size(104, 16)
        Me.MajorMinorCheckBox.TabIndex = 43
        Me.MajorMinorCheckBox.Text = "Major / Minor"
        '
        'CentroidCheckBox
        '
        Me.CentroidCheckBox.Location = New System.Drawing.Point(8, 46)
        Me.CentroidCheckBox.Name = "CentroidCheckBox"
        Me.CentroidCheckBox.Size = New System.Drawing.Size(104, 16)
        Me.CentroidCheckBox.TabIndex = 42
        Me.CentroidCheckBox.Text = "Centroid (x)"
        '
        'PeakCheckBox
        '
        Me.PeakCheckBox.Location = New System.Drawing.Point(8, 30)
        Me.PeakCheckBox.Name = "PeakCheckBox"
        Me.PeakCheckBox.Size = New System.Drawing.Size(104, 16)
        Me.PeakCheckBox.TabIndex = 41
        Me.PeakCheckBox.Text = "Peak (+)"
        '
        'CursorsCheckBox
        '
        Me.CursorsCheckBox.Location = New System.Drawing.Point(8, 14)
        Me.CursorsCheckBox.Name = "CursorsCheckBox"
        Me.CursorsCheckBox.Size = New System.Drawing.Size(104, 14)
        Me.CursorsCheckBox.TabIndex = 40
        Me.CursorsCheckBox.Text = "XY Cursors"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(46, 80)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 12)
        Me.Label1.TabIndex = 40
        Me.Label1.Text = "Beam Width"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'HelpLinkLabel
        '
        Me.HelpLinkLabel.LinkColor = System.Drawing.Color.Red
        Me.HelpLinkLabel.Location = New System.Drawing.Point(240, 208)
        Me.HelpLinkLabel.Name = "HelpLinkLabel"
        Me.HelpLinkLabel.Size = New System.Drawing.Size(28, 14)
        Me.HelpLinkLabel.TabIndex = 116
        Me.HelpLinkLabel.TabStop = True
        Me.HelpLinkLabel.Text = "Help"
        '
        'BeamMapTabPage
        '
        Me.ClientSize = New System.Drawing.Size(272, 270)
        Me.Controls.Add(Me.HelpLinkLabel)
        Me.Controls.Add(Me.MarkersGroupBox)
        Me.Controls.Add(Me.CursorAlignmentGroupBox)
        Me.Controls.Add(Me.PrintButton)
        Me.Controls.Add(Me.SaveButton)
        Me.Controls.Add(Me.FreezeButton)
        Me.Controls.Add(Me.ScaleGridLabel)
        Me.Controls.Add(Me.ProfilesLabel)
        Me.Controls.Add(Me.ScaleCaptionLabel)
        Me.Controls.Add(Me.ProfilesCaptionLabel)
        Me.Controls.Add(Me.FalseColorGroupBox)
        Me.Controls.Add(Me.ZoomGroupBox)
        Me.Name = "BeamMapTabPage"
        Me.Text = "2D Display"
        Me.ZoomGroupBox.ResumeLayout(False)
        Me.FalseColorGroupBox.ResumeLayout(False)
        Me.CursorAlignmentGroupBox.ResumeLayout(False)
        Me.MarkersGroupBox.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
