Friend Class BeamMapTabPage
    Inherits System.Windows.Forms.TabPage

    ''' <summary>
    ''' Runs from the constructor after InitializeComponent, so the controls exist; SelectedIndex 0
    ''' relies on the one colour-mapping item added there.
    ''' </summary>
    Private Sub NewInitialization()
        CursorAlignmentGroupBox.Enabled = True
        FalseColorGroupBox.Enabled = False
        ProfilesCaptionLabel.Enabled = False
        ProfilesLabel.Enabled = False
        ScaleCaptionLabel.Enabled = False
        ScaleGridLabel.Enabled = False
        DecimationRadioButton.Checked = True
        ShowColorBarCheckBox.Checked = True
        VerticalRadioButton.Checked = True
        ColorMappingComboBox.SelectedIndex = 0
        AutoResizeWindowCheckBox.Checked = True
    End Sub

    ''' <summary>
    ''' Rebuilds the list with nine zoom steps, 6.25% doubling up to 1600%, each showing the image
    ''' size that step gives.
    ''' </summary>
    Friend Sub FillZoomComboBox(ByVal width As Integer, ByVal height As Integer, _
                              ByVal zoomPercent As Double)

        Dim i As Integer
        Dim percent As Double = 6.25
        Dim h As Integer
        Dim w As Integer
        Dim zoomString As String
        Dim sizeString As String

        ZoomComboBox.Items.Clear()
        For i = 0 To 8
            ' Floor truncates; e.g. 640x480 at 6.25% gives 40x30.
            w = CInt(System.Math.Floor(percent * width / 100))
            h = CInt(System.Math.Floor(percent * height / 100))
            zoomString = String.Format("{0}%", percent)
            sizeString = String.Format("({0}x{1})", w, h)
            ' Left-padding aligns entries, e.g. "50%" becomes " 50%".
            While zoomString.Length < 4
                zoomString = " " + zoomString
            End While
            While sizeString.Length < 12
                sizeString = " " + sizeString
            End While
            ZoomComboBox.Items.Add(zoomString + sizeString)
            ' The ranges (0.7p, 1.4p] of neighbouring steps meet without overlapping, so at most
            ' one entry is selected; 90% selects 100% because 70 < 90 ≤ 140.
            If (zoomPercent <= 1.4 * percent) And (zoomPercent > 0.7 * percent) Then
                ZoomComboBox.SelectedIndex = i
            End If
            percent = 2 * percent
        Next

    End Sub

    Private Sub HelpLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles HelpLinkLabel.LinkClicked
        ' The help file is looked up in the Help folder under the application's startup directory.
        Help.ShowHelp(Me, System.Windows.Forms.Application.StartupPath + "\Help\2DDisplayMouse.chm")
    End Sub
End Class
