Namespace Global.oobscsharp.ColorPicker

    ''' <summary>
    ''' A palette of colour swatches that opens at a given screen position. Clicking a swatch selects
    ''' it and shows it in the preview; a double click also closes with OK. After OK, Color holds the
    ''' selected colour.
    ''' </summary>
    Public Class ColorPaletteDialog

        ''' <summary>
        ''' Shown eight to a row, dark to light and then by hue.
        ''' </summary>
        Private Shared ReadOnly mPalette() As Drawing.Color = { _
            Drawing.Color.Black, Drawing.Color.DimGray, Drawing.Color.Gray, Drawing.Color.DarkGray, _
            Drawing.Color.Silver, Drawing.Color.LightGray, Drawing.Color.Gainsboro, Drawing.Color.White, _
            Drawing.Color.Maroon, Drawing.Color.Red, Drawing.Color.OrangeRed, Drawing.Color.Orange, _
            Drawing.Color.Gold, Drawing.Color.Yellow, Drawing.Color.YellowGreen, Drawing.Color.Olive, _
            Drawing.Color.DarkGreen, Drawing.Color.Green, Drawing.Color.Lime, Drawing.Color.SpringGreen, _
            Drawing.Color.Teal, Drawing.Color.Cyan, Drawing.Color.Turquoise, Drawing.Color.Aquamarine, _
            Drawing.Color.Navy, Drawing.Color.Blue, Drawing.Color.RoyalBlue, Drawing.Color.DodgerBlue, _
            Drawing.Color.SkyBlue, Drawing.Color.SteelBlue, Drawing.Color.SlateBlue, Drawing.Color.CadetBlue, _
            Drawing.Color.Purple, Drawing.Color.Magenta, Drawing.Color.Violet, Drawing.Color.Orchid, _
            Drawing.Color.DeepPink, Drawing.Color.HotPink, Drawing.Color.Pink, Drawing.Color.Brown}

        ''' <summary>
        ''' x and y are the screen position of the dialog's top left corner.
        ''' </summary>
        Public Sub New(ByVal x As Integer, ByVal y As Integer)
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call
            Me.Location = New Point(x, y)
            Dim i As Integer
            For i = 0 To mPalette.Length - 1
                Dim swatch As New Label
                swatch.BackColor = mPalette(i)
                swatch.BorderStyle = BorderStyle.FixedSingle
                swatch.Location = New Point(8 + (i Mod 8) * 22, 8 + (i \ 8) * 22)
                swatch.Size = New Size(18, 18)
                AddHandler swatch.Click, AddressOf Swatch_Click
                AddHandler swatch.DoubleClick, AddressOf Swatch_DoubleClick
                Me.Controls.Add(swatch)
            Next
            PreviewLabel.BackColor = mPalette(0)
        End Sub

        ''' <summary>
        ''' The selected colour, kept as the preview's background.
        ''' </summary>
        Public ReadOnly Property Color() As Drawing.Color
            Get
                Return PreviewLabel.BackColor
            End Get
        End Property

        Private Sub Swatch_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            PreviewLabel.BackColor = CType(sender, Label).BackColor
        End Sub

        Private Sub Swatch_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
            PreviewLabel.BackColor = CType(sender, Label).BackColor
            Me.DialogResult = DialogResult.OK
        End Sub

    End Class

End Namespace
