Imports PassFailData

''' <summary>
''' Edits a set of Gaussian pass/fail limits held in a GaussianPassFailData object that the caller
''' hands in through GaussianPFData. OnLoad copies each row's active flag and minimum and maximum
''' into a checkbox and two spin boxes. Each checkbox's CheckedChanged handler keeps that row's spin
''' boxes enabled only while it is ticked. OK runs ValidateMinMax over the ticked rows and, only if
''' every one passes, writes all rows back and closes with DialogResult.OK. Cancel closes without
''' writing anything.
''' </summary>
Public Class GaussianPassFailDialog
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The limits being edited. OnLoad reads every field from it and only ok_Click writes to it, so
    ''' it is expected to be assigned before the form loads.
    ''' </summary>
    Private mGaussianPFData As GaussianPassFailData

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' The way in and out for the limits object: OnLoad reads it and ok_Click fills it.
    ''' </summary>
    Friend Property GaussianPFData() As GaussianPassFailData
        Get
            Return Me.mGaussianPFData
        End Get
        Set(ByVal Value As GaussianPassFailData)
            Me.mGaussianPFData = Value
        End Set
    End Property

    ''' <summary>
    ''' Enabled is set directly here, not left to the handlers, because CheckedChanged fires only
    ''' when Checked actually changes. A row whose stored flag is False matches the checkbox's
    ''' starting state, so no event would fire and its spin boxes would stay enabled.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)


        CBW.Checked = mGaussianPFData.bWActive
        MinW.Text = mGaussianPFData.dMinW
        MaxW.Text = mGaussianPFData.dMaxW
        MinW.Enabled = CBW.Checked
        MaxW.Enabled = CBW.Checked

        CB2W.Checked = mGaussianPFData.b2WActive
        Min2W.Text = mGaussianPFData.dMin2W
        Max2W.Text = mGaussianPFData.dMax2W
        Min2W.Enabled = CB2W.Checked
        Max2W.Enabled = CB2W.Checked

        CBFwhm.Checked = mGaussianPFData.bFWHMActive
        MinFwhm.Text = mGaussianPFData.dMinFWHM
        MaxFwhm.Text = mGaussianPFData.dMaxFWHM
        MinFwhm.Enabled = CBFwhm.Checked
        MaxFwhm.Enabled = CBFwhm.Checked

        CBCorrelation.Checked = mGaussianPFData.bCorrelationActive
        MinCorrelation.Text = mGaussianPFData.dMinCorrelation
        MaxCorrelation.Text = mGaussianPFData.dMaxCorrelation
        MinCorrelation.Enabled = CBCorrelation.Checked
        MaxCorrelation.Enabled = CBCorrelation.Checked

        CBPeakHeight.Checked = mGaussianPFData.bPeakHeightActive
        MinPeakHeight.Text = mGaussianPFData.dMinPeakHeight
        MaxPeakHeight.Text = mGaussianPFData.dMaxPeakHeight
        MinPeakHeight.Enabled = CBPeakHeight.Checked
        MaxPeakHeight.Enabled = CBPeakHeight.Checked

        CBPeakToAverage.Checked = mGaussianPFData.bPeakToAverageActive
        MinPeakToAverage.Text = mGaussianPFData.dMinPeakToAverage
        MaxPeakToAverage.Text = mGaussianPFData.dMaxPeakToAverage
        MinPeakToAverage.Enabled = CBPeakToAverage.Checked
        MaxPeakToAverage.Enabled = CBPeakToAverage.Checked

        CBModulation.Checked = mGaussianPFData.bModulationActive
        MinModulation.Text = mGaussianPFData.dMinModulation
        MaxModulation.Text = mGaussianPFData.dMaxModulation
        MinModulation.Enabled = CBModulation.Checked
        MaxModulation.Enabled = CBModulation.Checked


        ' Only the label changes with the profile type: True shows W/cm^2 and False shows W/cm.
        ' The peak height limits themselves are not rescaled.
        If mGaussianPFData.bProfileTypeIsLine = True Then
            PeakHeightUnits.Text = "W/cm^2"
        Else
            PeakHeightUnits.Text = "W/cm"
        End If

    End Sub


    ''' <summary>
    ''' Nothing is written back. The designer gives this button DialogResult.Cancel, so a ShowDialog
    ''' caller sees Cancel.
    ''' </summary>
    Private Sub cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancel.Click
        Close()
    End Sub

    ''' <summary>
    ''' Checks the rows in screen order from top to bottom and stops at the first ticked row whose
    ''' minimum is not strictly below its maximum. It returns that row's maximum box through cont.
    ''' Unticked rows are skipped whatever their values. Example: with w ticked and both boxes at
    ''' 1.234, 1.234 &gt;= 1.234 holds, so cont becomes MaxW and the result is False; with w
    ''' unticked the same values pass.
    ''' </summary>
    Private Function ValidateMinMax(ByRef cont As System.Windows.Forms.Control) As Boolean
        If (CBW.Checked And (MinW.Value >= MaxW.Value)) Then
            cont = MaxW
            Return False
        End If

        If (CB2W.Checked And (Min2W.Value >= Max2W.Value)) Then
            cont = Max2W
            Return False
        End If

        If (CBFwhm.Checked And (MinFwhm.Value >= MaxFwhm.Value)) Then
            cont = MaxFwhm
            Return False
        End If

        If (CBCorrelation.Checked And (MinCorrelation.Value >= MaxCorrelation.Value)) Then
            cont = MaxCorrelation
            Return False
        End If

        If (CBPeakHeight.Checked And (MinPeakHeight.Value >= MaxPeakHeight.Value)) Then
            cont = MaxPeakHeight
            Return False
        End If

        If (CBPeakToAverage.Checked And (MinPeakToAverage.Value >= MaxPeakToAverage.Value)) Then
            cont = MaxPeakToAverage
            Return False
        End If

        If (CBModulation.Checked And (MinModulation.Value >= MaxModulation.Value)) Then
            cont = MaxModulation
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Validation runs before anything is copied, so a rejected press leaves the data as it was
    ''' loaded.
    ''' </summary>
    Private Sub ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ok.Click
        Dim ctrl As System.Windows.Forms.NumericUpDown
        ' ValidateMinMax fills ctrl only on failure, with the offending maximum box, which is then
        ' focused and has its whole text selected for retyping.
        If (ValidateMinMax(ctrl) = False) Then
            MsgBox("Maximum must be greater than Minimum", MsgBoxStyle.OKOnly, Me.Text)
            ctrl.Focus()
            ctrl.Select(0, ctrl.Text.Length)
            Return
        End If

        ' Every row is written, including unticked ones, so the limits of an inactive row are kept
        ' in the data as well.
        mGaussianPFData.bWActive = CBW.Checked
        mGaussianPFData.dMinW = MinW.Text
        mGaussianPFData.dMaxW = MaxW.Text

        mGaussianPFData.b2WActive = CB2W.Checked
        mGaussianPFData.dMin2W = Min2W.Text
        mGaussianPFData.dMax2W = Max2W.Text

        mGaussianPFData.bFWHMActive = CBFwhm.Checked
        mGaussianPFData.dMinFWHM = MinFwhm.Text
        mGaussianPFData.dMaxFWHM = MaxFwhm.Text

        mGaussianPFData.bCorrelationActive = CBCorrelation.Checked
        mGaussianPFData.dMinCorrelation = MinCorrelation.Text
        mGaussianPFData.dMaxCorrelation = MaxCorrelation.Text

        mGaussianPFData.bPeakHeightActive = CBPeakHeight.Checked
        mGaussianPFData.dMinPeakHeight = MinPeakHeight.Text
        mGaussianPFData.dMaxPeakHeight = MaxPeakHeight.Text

        mGaussianPFData.bPeakToAverageActive = CBPeakToAverage.Checked
        mGaussianPFData.dMinPeakToAverage = MinPeakToAverage.Text
        mGaussianPFData.dMaxPeakToAverage = MaxPeakToAverage.Text

        mGaussianPFData.bModulationActive = CBModulation.Checked
        mGaussianPFData.dMinModulation = MinModulation.Text
        mGaussianPFData.dMaxModulation = MaxModulation.Text


        ' Set here because, unlike cancel, the ok button has no DialogResult in the designer.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        Close()
    End Sub

    ''' <summary>
    ''' All seven CheckedChanged handlers follow this pattern: ticking a row makes its two limits
    ''' editable, and unticking greys them out, matching ValidateMinMax, which ignores unticked
    ''' rows.
    ''' </summary>
    Private Sub CBW_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBW.CheckedChanged
        MinW.Enabled = CBW.Checked
        MaxW.Enabled = CBW.Checked
    End Sub

    Private Sub CB2W_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CB2W.CheckedChanged
        Min2W.Enabled = CB2W.Checked
        Max2W.Enabled = CB2W.Checked
    End Sub

    Private Sub CBFwhm_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBFwhm.CheckedChanged
        MinFwhm.Enabled = CBFwhm.Checked
        MaxFwhm.Enabled = CBFwhm.Checked
    End Sub

    Private Sub CBCorrelation_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBCorrelation.CheckedChanged
        MinCorrelation.Enabled = CBCorrelation.Checked
        MaxCorrelation.Enabled = CBCorrelation.Checked
    End Sub

    Private Sub CBPeakHeight_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBPeakHeight.CheckedChanged
        MinPeakHeight.Enabled = CBPeakHeight.Checked
        MaxPeakHeight.Enabled = CBPeakHeight.Checked
    End Sub

    Private Sub CBPeakToAverage_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBPeakToAverage.CheckedChanged
        MinPeakToAverage.Enabled = CBPeakToAverage.Checked
        MaxPeakToAverage.Enabled = CBPeakToAverage.Checked
    End Sub

    ''' <summary>
    ''' Modulation is the last row on screen and the last one ValidateMinMax checks.
    ''' </summary>
    Private Sub CBModulation_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBModulation.CheckedChanged
        MinModulation.Enabled = CBModulation.Checked
        MaxModulation.Enabled = CBModulation.Checked
    End Sub

End Class
