''' <summary>
''' Edits a set of pass/fail limits in place. OnLoad copies the stored values into the controls, the
''' CheckedChanged handlers keep each row's boxes enabled to match its checkbox, and ok_Click checks
''' the ranges through ValidateMinMax before writing the controls back into the stored values.
''' </summary>
Public Class NumericPassFailDialog
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Holds the limits this dialog shows and edits. It must be assigned through NumericPFData
    ''' before the form loads, because OnLoad reads its members directly, and ok_Click overwrites
    ''' them when OK succeeds.
    ''' </summary>
    Private mNumericPFData As PassFailData.NumericPassFailData
    Friend Property NumericPFData() As PassFailData.NumericPassFailData
        Get
            Return mNumericPFData
        End Get
        Set(ByVal Value As PassFailData.NumericPassFailData)
            mNumericPFData = Value
        End Set
    End Property

    ''' <summary>
    ''' Fills every checkbox and up-down box from mNumericPFData. Each limit is assigned through
    ''' Text, not Value, so the stored number is converted to a string and then parsed by the
    ''' control.
    ''' </summary>
    Protected Overloads Overrides Sub OnLoad(ByVal e As System.EventArgs)
        With Me
            ' Setting Checked raises CBTotalPower_CheckedChanged only when the state actually
            ' changes. The explicit Enabled lines below cover the case where it doesn't change,
            ' for example data that is off while the checkbox is already unchecked.
            CBTotalPower.Checked = .mNumericPFData.bTotalPowerActive
            MinTotalPower.Text = .mNumericPFData.dMinTotalPower
            MaxTotalPower.Text = .mNumericPFData.dMaxTotalPower
            MinTotalPower.Enabled = CBTotalPower.Checked
            MaxTotalPower.Enabled = CBTotalPower.Checked

            CBPeakPowerDensity.Checked = .mNumericPFData.bPeakPowerDensityActive
            MinPeakPowerDensity.Text = .mNumericPFData.dMinPeakPowerDensity
            MaxPeakPowerDensity.Text = .mNumericPFData.dMaxPeakPowerDensity
            MinPeakPowerDensity.Enabled = CBPeakPowerDensity.Checked
            MaxPeakPowerDensity.Enabled = CBPeakPowerDensity.Checked

            CBPeakToAverage.Checked = .mNumericPFData.bPeakToAverageActive
            MinPeakToAverage.Text = .mNumericPFData.dMinPeakToAverage
            MaxPeakToAverage.Text = .mNumericPFData.dMaxPeakToAverage
            MinPeakToAverage.Enabled = CBPeakToAverage.Checked
            MaxPeakToAverage.Enabled = CBPeakToAverage.Checked

            CBEllipticity.Checked = .mNumericPFData.bEllipticityActive
            MinEllipticity.Text = .mNumericPFData.dMinEllipticity
            MaxEllipticity.Text = .mNumericPFData.dMaxEllipticity
            MinEllipticity.Enabled = CBEllipticity.Checked
            MaxEllipticity.Enabled = CBEllipticity.Checked

            CBRotation.Checked = .mNumericPFData.bRotationActive
            MinRotation.Text = .mNumericPFData.dMinRotation
            MaxRotation.Text = .mNumericPFData.dMaxRotation
            ' Only the MajorMinor alignment allows an azimuth check. In that mode the
            ' beam-width groups are relabelled Major and Minor instead of X and Y.
            If .mNumericPFData.Aligned = AxisAligned.MajorMinor Then
                GPBeamWidthX.Text = "Major"
                GPBeamWidthY.Text = "Minor"
                MinRotation.Enabled = CBRotation.Checked
                MaxRotation.Enabled = CBRotation.Checked
            Else
                GPBeamWidthX.Text = "X"
                GPBeamWidthY.Text = "Y"
                ' These lines run after CBRotation.Checked has been set, so they override anything
                ' CBRotation_CheckedChanged enabled a moment earlier. CBRotation can stay checked
                ' while disabled, and ValidateMinMax still tests its limits.
                MinRotation.Enabled = False
                MaxRotation.Enabled = False
                CBRotation.Enabled = False
            End If

            CBCentroidLocation.Checked = .mNumericPFData.bCentroidLocationActive
            MinXCentroidLocation.Text = .mNumericPFData.dMinCentroidLocationX
            MaxXCentroidLocation.Text = .mNumericPFData.dMaxCentroidLocationX
            MinYCentroidLocation.Text = .mNumericPFData.dMinCentroidLocationY
            MaxYCentroidLocation.Text = .mNumericPFData.dMaxCentroidLocationY
            MinXCentroidLocation.Enabled = CBCentroidLocation.Checked
            MaxXCentroidLocation.Enabled = CBCentroidLocation.Checked
            MinYCentroidLocation.Enabled = CBCentroidLocation.Checked
            MaxYCentroidLocation.Enabled = CBCentroidLocation.Checked

            CBPeakLocation.Checked = .mNumericPFData.bPeakLocationActive
            MinXPeakLocation.Text = .mNumericPFData.dMinPeakLocationX
            MaxXPeakLocation.Text = .mNumericPFData.dMaxPeakLocationX
            MinYPeakLocation.Text = .mNumericPFData.dMinPeakLocationY
            MaxYPeakLocation.Text = .mNumericPFData.dMaxPeakLocationY
            MinXPeakLocation.Enabled = CBPeakLocation.Checked
            MaxXPeakLocation.Enabled = CBPeakLocation.Checked
            MinYPeakLocation.Enabled = CBPeakLocation.Checked
            MaxYPeakLocation.Enabled = CBPeakLocation.Checked

            CB4Sigma.Checked = .mNumericPFData.b4SigmaActive
            MinX4Sigma.Text = .mNumericPFData.dMin4SigmaX
            MaxX4Sigma.Text = .mNumericPFData.dMax4SigmaX
            MinY4Sigma.Text = .mNumericPFData.dMin4SigmaY
            MaxY4Sigma.Text = .mNumericPFData.dMax4SigmaY
            MinX4Sigma.Enabled = CB4Sigma.Checked
            MaxX4Sigma.Enabled = CB4Sigma.Checked
            MinY4Sigma.Enabled = CB4Sigma.Checked
            MaxY4Sigma.Enabled = CB4Sigma.Checked

            CBKnifeEdge.Checked = .mNumericPFData.bKnifeEdgeActive
            MinXKnifeEdge.Text = .mNumericPFData.dMinKnifeEdgeX
            MaxXKnifeEdge.Text = .mNumericPFData.dMaxKnifeEdgeX
            MinYKnifeEdge.Text = .mNumericPFData.dMinKnifeEdgeY
            MaxYKnifeEdge.Text = .mNumericPFData.dMaxKnifeEdgeY
            MinXKnifeEdge.Enabled = CBKnifeEdge.Checked
            MaxXKnifeEdge.Enabled = CBKnifeEdge.Checked
            MinYKnifeEdge.Enabled = CBKnifeEdge.Checked
            MaxYKnifeEdge.Enabled = CBKnifeEdge.Checked

            CB13_5Per.Checked = .mNumericPFData.b13_5PerActive
            MinX13_5Per.Text = .mNumericPFData.dMin13_5PerX
            MaxX13_5Per.Text = .mNumericPFData.dMax13_5PerX
            MinY13_5Per.Text = .mNumericPFData.dMin13_5PerY
            MaxY13_5Per.Text = .mNumericPFData.dMax13_5PerY
            MinX13_5Per.Enabled = CB13_5Per.Checked
            MaxX13_5Per.Enabled = CB13_5Per.Checked
            MinY13_5Per.Enabled = CB13_5Per.Checked
            MaxY13_5Per.Enabled = CB13_5Per.Checked

            CBUserPer.Checked = .mNumericPFData.bUserPerActive
            ' The user-percent row has no fixed label, so the checkbox caption is built from the
            ' stored percentage. A dUserPercent of 50 shows as "50%".
            CBUserPer.Text = .mNumericPFData.dUserPercent.ToString & "%"
            MinXUserPer.Text = .mNumericPFData.dMinUserPerX
            MaxXUserPer.Text = .mNumericPFData.dMaxUserPerX
            MinYUserPer.Text = .mNumericPFData.dMinUserPerY
            MaxYUserPer.Text = .mNumericPFData.dMaxUserPerY
            MinXUserPer.Enabled = CBUserPer.Checked
            MaxXUserPer.Enabled = CBUserPer.Checked
            MinYUserPer.Enabled = CBUserPer.Checked
            MaxYUserPer.Enabled = CBUserPer.Checked

        End With

    End Sub

    ''' <summary>
    ''' The Cancel button's DialogResult is Cancel, so the dialog reports Cancel. Nothing is copied
    ''' back into mNumericPFData on this path.
    ''' </summary>
    Private Sub cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Walks the measurements in a fixed order, from power at the top of the form down to the
    ''' user-percent widths. It stops at the first enabled range whose minimum is not strictly below
    ''' its maximum. On failure it returns False and puts the offending Max control into cont. On
    ''' success it returns True and leaves cont untouched.
    ''' </summary>
    Private Function ValidateMinMax(ByRef cont As Control) As Boolean ' Returns False if fails
        ' Unchecked rows are skipped entirely, so their limits may be in any order. Equal limits
        ' fail because the test is >=; Min 1.000 with Max 1.000 rejects the row.
        If (CBTotalPower.Checked = True) AndAlso (MinTotalPower.Value >= MaxTotalPower.Value) Then
            cont = MaxTotalPower
            Return False
        ElseIf (CBPeakPowerDensity.Checked = True) AndAlso (MinPeakPowerDensity.Value >= MaxPeakPowerDensity.Value) Then
            cont = MaxPeakPowerDensity
            Return False
        ElseIf (CBPeakToAverage.Checked = True) AndAlso (MinPeakToAverage.Value >= MaxPeakToAverage.Value) Then
            cont = MaxPeakToAverage
            Return False
        ElseIf (CBEllipticity.Checked = True) AndAlso (MinEllipticity.Value >= MaxEllipticity.Value) Then
            cont = MaxEllipticity
            Return False
        ElseIf (CBRotation.Checked = True) AndAlso (MinRotation.Value >= MaxRotation.Value) Then
            cont = MaxRotation
            Return False
        ElseIf (CBCentroidLocation.Checked = True) AndAlso (MinXCentroidLocation.Value >= MaxXCentroidLocation.Value) Then
            cont = MaxXCentroidLocation
            Return False
        ElseIf (CBCentroidLocation.Checked = True) AndAlso (MinYCentroidLocation.Value >= MaxYCentroidLocation.Value) Then
            cont = MaxYCentroidLocation
            Return False
        ElseIf (CBPeakLocation.Checked = True) AndAlso (MinXPeakLocation.Value >= MaxXPeakLocation.Value) Then
            cont = MaxXPeakLocation
            Return False
        ElseIf (CBPeakLocation.Checked = True) AndAlso (MinYPeakLocation.Value >= MaxYPeakLocation.Value) Then
            cont = MaxYPeakLocation
            Return False
        ElseIf (CB4Sigma.Checked = True) AndAlso (MinX4Sigma.Value >= MaxX4Sigma.Value) Then
            cont = MaxX4Sigma
            Return False
        ElseIf (CB4Sigma.Checked = True) AndAlso (MinY4Sigma.Value >= MaxY4Sigma.Value) Then
            cont = MaxY4Sigma
            Return False
        ElseIf (CBKnifeEdge.Checked = True) AndAlso (MinXKnifeEdge.Value >= MaxXKnifeEdge.Value) Then
            cont = MaxXKnifeEdge
            Return False
        ElseIf (CBKnifeEdge.Checked = True) AndAlso (MinYKnifeEdge.Value >= MaxYKnifeEdge.Value) Then
            cont = MaxYKnifeEdge
            Return False
        ElseIf (CB13_5Per.Checked = True) AndAlso (MinX13_5Per.Value >= MaxX13_5Per.Value) Then
            cont = MaxX13_5Per
            Return False
        ElseIf (CB13_5Per.Checked = True) AndAlso (MinY13_5Per.Value >= MaxY13_5Per.Value) Then
            cont = MaxY13_5Per
            Return False
        ElseIf (CBUserPer.Checked = True) AndAlso (MinXUserPer.Value >= MaxXUserPer.Value) Then
            cont = MaxXUserPer
            Return False
        ElseIf (CBUserPer.Checked = True) AndAlso (MinYUserPer.Value >= MaxYUserPer.Value) Then
            cont = MaxYUserPer
            Return False
        Else
            ' Reached only when every checked row has Min < Max.
            Return True
        End If
    End Function

    ''' <summary>
    ''' Validates, copies every control back into mNumericPFData, and closes with DialogResult.OK.
    ''' The OK button has no DialogResult of its own, so a failed check can keep the dialog open
    ''' simply by returning.
    ''' </summary>
    Private Sub ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ok.Click

        Dim cont As Control
        ' cont starts as Nothing and is set only when validation fails.
        If Not Me.ValidateMinMax(cont) Then
            ' Every control ValidateMinMax can return is a NumericUpDown, so this cast holds for
            ' all of its branches.
            Dim nm As NumericUpDown = CType(cont, NumericUpDown)
            MsgBox("Maximum must be greater than Minimum", MsgBoxStyle.ApplicationModal, Me.Text)
            nm.Focus()
            ' Focuses the failing maximum and selects its whole text, so the next keystroke
            ' replaces the value.
            nm.Select(0, nm.Text.Length)
            Return
        End If

        ' All limits are written, including those of unchecked rows. This keeps the operator's
        ' numbers for the next time a check is switched on.
        With mNumericPFData

            .bTotalPowerActive = CBTotalPower.Checked
            ' Values are copied from Text, so each string is converted back to the stored field's
            ' type by implicit conversion.
            .dMinTotalPower = MinTotalPower.Text
            .dMaxTotalPower = MaxTotalPower.Text

            .bPeakPowerDensityActive = CBPeakPowerDensity.Checked
            .dMinPeakPowerDensity = MinPeakPowerDensity.Text
            .dMaxPeakPowerDensity = MaxPeakPowerDensity.Text

            .bPeakToAverageActive = CBPeakToAverage.Checked
            .dMinPeakToAverage = MinPeakToAverage.Text
            .dMaxPeakToAverage = MaxPeakToAverage.Text

            .bEllipticityActive = CBEllipticity.Checked
            .dMinEllipticity = MinEllipticity.Text
            .dMaxEllipticity = MaxEllipticity.Text

            .bRotationActive = CBRotation.Checked
            .dMinRotation = MinRotation.Text
            .dMaxRotation = MaxRotation.Text

            .bCentroidLocationActive = CBCentroidLocation.Checked
            .dMinCentroidLocationX = MinXCentroidLocation.Text
            .dMaxCentroidLocationX = MaxXCentroidLocation.Text
            .dMinCentroidLocationY = MinYCentroidLocation.Text
            .dMaxCentroidLocationY = MaxYCentroidLocation.Text

            .bPeakLocationActive = CBPeakLocation.Checked
            .dMinPeakLocationX = MinXPeakLocation.Text
            .dMaxPeakLocationX = MaxXPeakLocation.Text
            .dMinPeakLocationY = MinYPeakLocation.Text
            .dMaxPeakLocationY = MaxYPeakLocation.Text

            .b4SigmaActive = CB4Sigma.Checked
            .dMin4SigmaX = MinX4Sigma.Text
            .dMax4SigmaX = MaxX4Sigma.Text
            .dMin4SigmaY = MinY4Sigma.Text
            .dMax4SigmaY = MaxY4Sigma.Text

            .bKnifeEdgeActive = CBKnifeEdge.Checked
            .dMinKnifeEdgeX = MinXKnifeEdge.Text
            .dMaxKnifeEdgeX = MaxXKnifeEdge.Text
            .dMinKnifeEdgeY = MinYKnifeEdge.Text
            .dMaxKnifeEdgeY = MaxYKnifeEdge.Text

            .b13_5PerActive = CB13_5Per.Checked
            .dMin13_5PerX = MinX13_5Per.Text
            .dMax13_5PerX = MaxX13_5Per.Text
            .dMin13_5PerY = MinY13_5Per.Text
            .dMax13_5PerY = MaxY13_5Per.Text

            ' dUserPercent is not written here. This dialog only displays the percentage in the
            ' checkbox caption.
            .bUserPerActive = CBUserPer.Checked

            .dMinUserPerX = MinXUserPer.Text
            .dMaxUserPerX = MaxXUserPer.Text
            .dMinUserPerY = MinYUserPer.Text
            .dMaxUserPerY = MaxYUserPer.Text

        End With

        ' Setting DialogResult before Close makes ShowDialog return OK. The caller can use that to
        ' tell a saved edit from a cancel.
        Me.DialogResult = Windows.Forms.DialogResult.OK

        Me.Close()
    End Sub

    ''' <summary>
    ''' Only enables or disables the pair of limit boxes. Their values stay as they are and are
    ''' still saved by ok_Click.
    ''' </summary>
    Private Sub CBTotalPower_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBTotalPower.CheckedChanged
        MinTotalPower.Enabled = CBTotalPower.Checked
        MaxTotalPower.Enabled = CBTotalPower.Checked
    End Sub

    Private Sub CBPeakPowerDensity_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBPeakPowerDensity.CheckedChanged
        MinPeakPowerDensity.Enabled = CBPeakPowerDensity.Checked
        MaxPeakPowerDensity.Enabled = CBPeakPowerDensity.Checked
    End Sub

    Private Sub CBPeakToAverage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBPeakToAverage.CheckedChanged
        MinPeakToAverage.Enabled = CBPeakToAverage.Checked
        MaxPeakToAverage.Enabled = CBPeakToAverage.Checked
    End Sub

    Private Sub CBEllipticity_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBEllipticity.CheckedChanged
        MinEllipticity.Enabled = CBEllipticity.Checked
        MaxEllipticity.Enabled = CBEllipticity.Checked
    End Sub

    ''' <summary>
    ''' Only ever raised by user clicks when the alignment is MajorMinor, because the checkbox is
    ''' disabled otherwise. A change made during OnLoad is overridden in the non-MajorMinor
    ''' branch.
    ''' </summary>
    Private Sub CBRotation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBRotation.CheckedChanged
        MinRotation.Enabled = CBRotation.Checked
        MaxRotation.Enabled = CBRotation.Checked
    End Sub

    ''' <summary>
    ''' Location and width rows have four boxes each: X and Y, each with a minimum and a maximum.
    ''' All four follow the single checkbox.
    ''' </summary>
    Private Sub CBCentroidLocation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBCentroidLocation.CheckedChanged
        MinXCentroidLocation.Enabled = CBCentroidLocation.Checked
        MaxXCentroidLocation.Enabled = CBCentroidLocation.Checked
        MinYCentroidLocation.Enabled = CBCentroidLocation.Checked
        MaxYCentroidLocation.Enabled = CBCentroidLocation.Checked
    End Sub

    Private Sub CBPeakLocation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBPeakLocation.CheckedChanged
        MinXPeakLocation.Enabled = CBPeakLocation.Checked
        MaxXPeakLocation.Enabled = CBPeakLocation.Checked
        MinYPeakLocation.Enabled = CBPeakLocation.Checked
        MaxYPeakLocation.Enabled = CBPeakLocation.Checked
    End Sub

    Private Sub CB4Sigma_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB4Sigma.CheckedChanged
        MinX4Sigma.Enabled = CB4Sigma.Checked
        MaxX4Sigma.Enabled = CB4Sigma.Checked
        MinY4Sigma.Enabled = CB4Sigma.Checked
        MaxY4Sigma.Enabled = CB4Sigma.Checked
    End Sub

    Private Sub CBKnifeEdge_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBKnifeEdge.CheckedChanged
        MinXKnifeEdge.Enabled = CBKnifeEdge.Checked
        MaxXKnifeEdge.Enabled = CBKnifeEdge.Checked
        MinYKnifeEdge.Enabled = CBKnifeEdge.Checked
        MaxYKnifeEdge.Enabled = CBKnifeEdge.Checked
    End Sub

    Private Sub CB13_5Per_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB13_5Per.CheckedChanged
        MinX13_5Per.Enabled = CB13_5Per.Checked
        MaxX13_5Per.Enabled = CB13_5Per.Checked
        MinY13_5Per.Enabled = CB13_5Per.Checked
        MaxY13_5Per.Enabled = CB13_5Per.Checked
    End Sub


    ''' <summary>
    ''' Unlike OnLoad, this leaves the checkbox caption alone, so the displayed percentage stays as
    ''' loaded.
    ''' </summary>
    Private Sub CBUserPer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBUserPer.CheckedChanged
        MinXUserPer.Enabled = CBUserPer.Checked
        MaxXUserPer.Enabled = CBUserPer.Checked
        MinYUserPer.Enabled = CBUserPer.Checked
        MaxYUserPer.Enabled = CBUserPer.Checked
    End Sub
End Class
