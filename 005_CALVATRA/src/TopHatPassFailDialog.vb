''' <summary>
''' A modal editor for the top-hat pass/fail limits held in the TopHatPFData object, which the
''' caller must assign before the form is shown. OnLoad copies each criterion's on/off flag and its
''' min/max pair into a checkbox and two numeric boxes, and it sets the unit and axis captions.
''' While the dialog is open, each checkbox's CheckedChanged handler enables or disables its pair of
''' boxes. On OK, ValidateMinMax checks the pairs, and only if every active pair passes are all
''' values written back into mTopHatPFData before the dialog closes with OK. Cancel and Esc close
''' the dialog without writing anything.
''' </summary>
Public Class TopHatPassFailDialog
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The same instance is read by OnLoad and written by ok_Click, so the caller reads the edited
    ''' limits back here after the dialog returns OK.
    ''' </summary>
    Friend Property TopHatPFData() As PassFailData.TopHatPassFailData
        Get
            Return mTopHatPFData
        End Get
        Set(ByVal Value As PassFailData.TopHatPassFailData)
            mTopHatPFData = Value
        End Set
    End Property

    Private mTopHatPFData As PassFailData.TopHatPassFailData

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

        ''''' BeamGage Pass/Fail Setting
        CBTopHatFit.Checked = mTopHatPFData.bTopHatFitPerActive
        ' The stored Double is converted implicitly to the box's text, and the box parses it into
        ' Value when Value is next read.
        MinTopHatFit.Text = mTopHatPFData.dMinTopHatFitPer
        MaxTopHatFit.Text = mTopHatPFData.dMaxTopHatFitPer
        ' Enabled is set explicitly because the checkboxes start unchecked, so assigning False
        ' raises no CheckedChanged, and without these lines the boxes would stay enabled.
        MinTopHatFit.Enabled = CBTopHatFit.Checked
        MaxTopHatFit.Enabled = CBTopHatFit.Checked

        CBWidthHeight.Checked = mTopHatPFData.bWidthHeightActive
        MinWidthHeight.Text = mTopHatPFData.dMinWidthHeight
        MaxWidthHeight.Text = mTopHatPFData.dMaxWidthHeight
        MinWidthHeight.Enabled = CBWidthHeight.Checked
        MaxWidthHeight.Enabled = CBWidthHeight.Checked

        CBMean.Checked = mTopHatPFData.bMeanActive
        MinMean.Text = mTopHatPFData.dMinMean
        MaxMean.Text = mTopHatPFData.dMaxMean
        MinMean.Enabled = CBMean.Checked
        MaxMean.Enabled = CBMean.Checked

        CBMaximum.Checked = mTopHatPFData.bMaximumActive
        MinMaximum.Text = mTopHatPFData.dMinMaximum
        MaxMaximum.Text = mTopHatPFData.dMaxMaximum
        MinMaximum.Enabled = CBMaximum.Checked
        MaxMaximum.Enabled = CBMaximum.Checked

        CBMinimum.Checked = mTopHatPFData.bMinimumActive
        MinMinimum.Text = mTopHatPFData.dMinMinimum
        MaxMinimum.Text = mTopHatPFData.dMaxMinimum
        MinMinimum.Enabled = CBMinimum.Checked
        MaxMinimum.Enabled = CBMinimum.Checked

        CBMaxOverMin.Checked = mTopHatPFData.bMaxOverMinActive
        MinMaxOverMin.Text = mTopHatPFData.dMinMaxOverMin
        MaxMaxOverMin.Text = mTopHatPFData.dMaxMaxOverMin
        MinMaxOverMin.Enabled = CBMaxOverMin.Checked
        MaxMaxOverMin.Enabled = CBMaxOverMin.Checked

        CBStdDev.Checked = mTopHatPFData.bStdDeviationActive
        MinStdDev.Text = mTopHatPFData.dMinStdDeviation
        MaxStdDev.Text = mTopHatPFData.dMaxStdDeviation
        MinStdDev.Enabled = CBStdDev.Checked
        MaxStdDev.Enabled = CBStdDev.Checked

        CBStdDevOverMean.Checked = mTopHatPFData.bStdDevOverMeanActive
        MinStdDevOverMean.Text = mTopHatPFData.dMinStdDevOverMean
        MaxStdDevOverMean.Text = mTopHatPFData.dMaxStdDevOverMean
        MinStdDevOverMean.Enabled = CBStdDevOverMean.Checked
        MaxStdDevOverMean.Enabled = CBStdDevOverMean.Checked

        CBInclination.Checked = mTopHatPFData.bInclinationActive
        MinInclination.Text = mTopHatPFData.dMinInclination
        MaxInclination.Text = mTopHatPFData.dMaxInclination
        MinInclination.Enabled = CBInclination.Checked
        MaxInclination.Enabled = CBInclination.Checked


        ' Only the four intensity rows change units, and the percent, length and ratio captions
        ' stay fixed. A line profile shows W/cm^2 here, and any other profile shows W/cm.
        If (mTopHatPFData.bProfileTypeIsLine) Then
            MaximumUnits.Text = "W/cm^2"
            MinimumUnits.Text = "W/cm^2"
            MeanUnits.Text = "W/cm^2"
            StdDevUnits.Text = "W/cm^2"
        Else
            MaximumUnits.Text = "W/cm"
            MinimumUnits.Text = "W/cm"
            MeanUnits.Text = "W/cm"
            StdDevUnits.Text = "W/cm"
        End If


        ' The single W/H checkbox is relabelled for the axis being measured, while the stored
        ' fields keep the WidthHeight names either way.
        If mTopHatPFData.bAxisIsX Then
            CBWidthHeight.Text = "Width"
        Else
            CBWidthHeight.Text = "Height"
        End If

    End Sub

    ''' <summary>
    ''' Pairs are checked in on-screen order, top to bottom, and the first failure sets cont to that
    ''' pair's Max box and returns False. An unchecked criterion is skipped even if its limits are
    ''' inverted. Equal limits fail, so Min 1.000 with Max 1.000 is rejected. When it returns True,
    ''' cont is left unchanged.
    ''' </summary>
    Private Function ValidateMinMax(ByRef cont As System.Windows.Forms.Control) As Boolean

        If CBTopHatFit.Checked And MinTopHatFit.Value >= MaxTopHatFit.Value Then
            cont = MaxTopHatFit
            Return False
        End If

        If CBWidthHeight.Checked And MinWidthHeight.Value >= MaxWidthHeight.Value Then
            cont = MaxWidthHeight
            Return False
        End If

        If CBMean.Checked And MinMean.Value >= MaxMean.Value Then
            cont = MaxMean
            Return False
        End If

        If CBMaximum.Checked And MinMaximum.Value >= MaxMaximum.Value Then
            cont = MaxMaximum
            Return False
        End If

        If CBMinimum.Checked And MinMinimum.Value >= MaxMinimum.Value Then
            cont = MaxMinimum
            Return False
        End If

        If CBMaxOverMin.Checked And MinMaxOverMin.Value >= MaxMaxOverMin.Value Then
            cont = MaxMaxOverMin
            Return False
        End If

        If CBStdDev.Checked And MinStdDev.Value >= MaxStdDev.Value Then
            cont = MaxStdDev
            Return False
        End If

        If CBStdDevOverMean.Checked And MinStdDevOverMean.Value >= MaxStdDevOverMean.Value Then
            cont = MaxStdDevOverMean
            Return False
        End If

        ' Inclination is the last pair, so reaching the final Return means every active pair has
        ' Min strictly below Max.
        If CBInclination.Checked And MinInclination.Value >= MaxInclination.Value Then
            cont = MaxInclination
            Return False
        End If

        Return True

    End Function


    ''' <summary>
    ''' The OK button has no DialogResult in the designer, so the form closes only through the two
    ''' lines at the end. An early Exit Sub therefore leaves the dialog open for correction.
    ''' </summary>
    Private Sub ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ok.Click

        ' It is declared as NumericUpDown but passed to a ByRef Control parameter. VB copies the
        ' value back on return, which works because ValidateMinMax only ever assigns NumericUpDown
        ' boxes.
        Dim cont As System.Windows.Forms.NumericUpDown

        If ValidateMinMax(cont) = False Then
            MsgBox("Maximum must be greater than Minimum", vbOKOnly, Me.Text)
            ' The offending Max box gets focus, and its whole text is selected so that typing
            ' replaces it.
            cont.Focus()
            cont.Select(0, cont.Text.Length)
            Exit Sub
        End If

        ''''' BeamGage Pass/Fail Setting
        mTopHatPFData.bTopHatFitPerActive = CBTopHatFit.Checked
        ' CDbl parses the displayed text with the current culture, so the saved number is what the
        ' box shows.
        mTopHatPFData.dMinTopHatFitPer = CDbl(MinTopHatFit.Text)
        mTopHatPFData.dMaxTopHatFitPer = CDbl(MaxTopHatFit.Text)

        mTopHatPFData.bWidthHeightActive = CBWidthHeight.Checked
        mTopHatPFData.dMinWidthHeight = CDbl(MinWidthHeight.Text)
        mTopHatPFData.dMaxWidthHeight = CDbl(MaxWidthHeight.Text)

        mTopHatPFData.bMeanActive = CBMean.Checked
        mTopHatPFData.dMinMean = CDbl(MinMean.Text)
        mTopHatPFData.dMaxMean = CDbl(MaxMean.Text)

        mTopHatPFData.bMaximumActive = CBMaximum.Checked
        mTopHatPFData.dMinMaximum = CDbl(MinMaximum.Text)
        mTopHatPFData.dMaxMaximum = CDbl(MaxMaximum.Text)

        mTopHatPFData.bMinimumActive = CBMinimum.Checked
        mTopHatPFData.dMinMinimum = CDbl(MinMinimum.Text)
        mTopHatPFData.dMaxMinimum = CDbl(MaxMinimum.Text)

        mTopHatPFData.bMaxOverMinActive = CBMaxOverMin.Checked
        mTopHatPFData.dMinMaxOverMin = CDbl(MinMaxOverMin.Text)
        mTopHatPFData.dMaxMaxOverMin = CDbl(MaxMaxOverMin.Text)

        mTopHatPFData.bStdDeviationActive = CBStdDev.Checked
        mTopHatPFData.dMinStdDeviation = CDbl(MinStdDev.Text)
        mTopHatPFData.dMaxStdDeviation = CDbl(MaxStdDev.Text)

        mTopHatPFData.bStdDevOverMeanActive = CBStdDevOverMean.Checked
        mTopHatPFData.dMinStdDevOverMean = CDbl(MinStdDevOverMean.Text)
        mTopHatPFData.dMaxStdDevOverMean = CDbl(MaxStdDevOverMean.Text)

        mTopHatPFData.bInclinationActive = CBInclination.Checked
        mTopHatPFData.dMinInclination = CDbl(MinInclination.Text)
        mTopHatPFData.dMaxInclination = CDbl(MaxInclination.Text)

        ' Setting DialogResult before Close makes ShowDialog return OK, which tells the caller
        ' that mTopHatPFData was updated.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub


    ''' <summary>
    ''' The cancel button's DialogResult is Cancel, and it is also the form's CancelButton, so both
    ''' a click and Esc return Cancel with mTopHatPFData untouched.
    ''' </summary>
    Private Sub cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancel.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' The nine CheckedChanged handlers keep each Min/Max pair enabled only while its checkbox is
    ''' ticked, matching the state OnLoad set up.
    ''' </summary>
    Private Sub CBTopHatFit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBTopHatFit.CheckedChanged

        MinTopHatFit.Enabled = CBTopHatFit.Checked
        MaxTopHatFit.Enabled = CBTopHatFit.Checked

    End Sub

    Private Sub CBWidthHeight_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBWidthHeight.CheckedChanged

        MinWidthHeight.Enabled = CBWidthHeight.Checked
        MaxWidthHeight.Enabled = CBWidthHeight.Checked

    End Sub

    Private Sub CBMean_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBMean.CheckedChanged

        MinMean.Enabled = CBMean.Checked
        MaxMean.Enabled = CBMean.Checked

    End Sub

    Private Sub CBMaximum_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBMaximum.CheckedChanged

        MinMaximum.Enabled = CBMaximum.Checked
        MaxMaximum.Enabled = CBMaximum.Checked

    End Sub

    Private Sub CBMinimum_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBMinimum.CheckedChanged

        MinMinimum.Enabled = CBMinimum.Checked
        MaxMinimum.Enabled = CBMinimum.Checked

    End Sub

    Private Sub CBMaxOverMin_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBMaxOverMin.CheckedChanged

        MinMaxOverMin.Enabled = CBMaxOverMin.Checked
        MaxMaxOverMin.Enabled = CBMaxOverMin.Checked

    End Sub

    Private Sub CBStdDev_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBStdDev.CheckedChanged

        MinStdDev.Enabled = CBStdDev.Checked
        MaxStdDev.Enabled = CBStdDev.Checked

    End Sub

    Private Sub CBStdDevOverMean_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBStdDevOverMean.CheckedChanged

        MinStdDevOverMean.Enabled = CBStdDevOverMean.Checked
        MaxStdDevOverMean.Enabled = CBStdDevOverMean.Checked

    End Sub

    ''' <summary>
    ''' This is the last handler, and it follows the same pattern as the others for the Inclination
    ''' row.
    ''' </summary>
    Private Sub CBInclination_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBInclination.CheckedChanged

        MinInclination.Enabled = CBInclination.Checked
        MaxInclination.Enabled = CBInclination.Checked

    End Sub

End Class
