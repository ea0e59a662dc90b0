Partial Class TwoDDistanceDialog
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.CloseButton = New System.Windows.Forms.Button
        Me.DeleteButton = New System.Windows.Forms.Button
        Me.DistancesListView = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
        Me.LabelAllCoordinate = New System.Windows.Forms.Label
        Me.LabelToRemove = New System.Windows.Forms.Label
        Me.SelectColorButton = New System.Windows.Forms.Button
        Me.ColorPictureBox = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(360, 312)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(72, 32)
        Me.CloseButton.TabIndex = 3
        Me.CloseButton.Text = "Close"
        '
        'DeleteButton
        '
        Me.DeleteButton.Location = New System.Drawing.Point(152, 312)
        Me.DeleteButton.Name = "DeleteButton"
        Me.DeleteButton.Size = New System.Drawing.Size(72, 32)
        Me.DeleteButton.TabIndex = 2
        Me.DeleteButton.Text = "Delete"
        '
        'DistancesListView
        '
        Me.DistancesListView.CheckBoxes = True
        Me.DistancesListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6})
        Me.DistancesListView.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.DistancesListView.FullRowSelect = True
        Me.DistancesListView.Location = New System.Drawing.Point(8, 8)
        Me.DistancesListView.Name = "DistancesListView"
        Me.DistancesListView.Size = New System.Drawing.Size(568, 208)
        Me.DistancesListView.TabIndex = 4
        Me.DistancesListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Line"
        Me.ColumnHeader1.Width = 45
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Total Distance"
        Me.ColumnHeader2.Width = 100
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Endpoint1"
        Me.ColumnHeader3.Width = 120
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Endpoint2"
        Me.ColumnHeader4.Width = 120
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "DistanceX"
        Me.ColumnHeader5.Width = 86
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "DistanceY"
        Me.ColumnHeader6.Width = 86
        '
        'LabelAllCoordinate
        '
        Me.LabelAllCoordinate.Location = New System.Drawing.Point(16, 264)
        Me.LabelAllCoordinate.Name = "LabelAllCoordinate"
        Me.LabelAllCoordinate.Size = New System.Drawing.Size(456, 16)
        Me.LabelAllCoordinate.TabIndex = 5
        Me.LabelAllCoordinate.Text = "All coordinate and distance readings are displayed in millimeters"
        '
        'LabelToRemove
        '
        Me.LabelToRemove.Location = New System.Drawing.Point(16, 288)
        Me.LabelToRemove.Name = "LabelToRemove"
        Me.LabelToRemove.Size = New System.Drawing.Size(456, 16)
        Me.LabelToRemove.TabIndex = 6
        Me.LabelToRemove.Text = "To remove a line, select it and then press ""Delete"""
        '
        'SelectColorButton
        '
        Me.SelectColorButton.Location = New System.Drawing.Point(16, 224)
        Me.SelectColorButton.Name = "SelectColorButton"
        Me.SelectColorButton.Size = New System.Drawing.Size(112, 22)
        Me.SelectColorButton.TabIndex = 9
        Me.SelectColorButton.Text = "Select line color"
        '
        'ColorPictureBox
        '
        Me.ColorPictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ColorPictureBox.Location = New System.Drawing.Point(144, 228)
        Me.ColorPictureBox.Name = "ColorPictureBox"
        Me.ColorPictureBox.Size = New System.Drawing.Size(64, 16)
        Me.ColorPictureBox.TabIndex = 10
        Me.ColorPictureBox.TabStop = False
        '
        'TwoDDistanceDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(584, 349)
        Me.Controls.Add(Me.ColorPictureBox)
        Me.Controls.Add(Me.SelectColorButton)
        Me.Controls.Add(Me.LabelToRemove)
        Me.Controls.Add(Me.LabelAllCoordinate)
        Me.Controls.Add(Me.DistancesListView)
        Me.Controls.Add(Me.DeleteButton)
        Me.Controls.Add(Me.CloseButton)
        Me.MaximizeBox = False
        Me.Name = "TwoDDistanceDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TwoDDistanceDialog"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents DeleteButton As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents DistancesListView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents SelectColorButton As System.Windows.Forms.Button
    Friend WithEvents ColorPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents LabelAllCoordinate As System.Windows.Forms.Label
    Friend WithEvents LabelToRemove As System.Windows.Forms.Label
End Class
