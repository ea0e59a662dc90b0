''' <summary>
''' A menu form with no result value of its own: each button raises one parameterless event and then
''' ends the dialog through its result, so the owner must subscribe to the events it wants and do the actual adding.
''' Ending a modal dialog hides it without disposing it, so the same dialog can be shown
''' again.
''' </summary>
Friend Class AddControlObjectDialog
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The events carry no arguments, so which event fires is the whole message. A button whose
    ''' event has no subscriber still ends the dialog but adds nothing.
    ''' </summary>
    Friend Event AddProfileGraph()
    Friend Event AddCameraFormat()
    Friend Event AddCameraExposure()
    ''' <summary>
    ''' Raised by the "3D Display" button.
    ''' </summary>
    Friend Event AddCWAX3DGraph()
    Friend Event AddNoiseControl()
    Friend Event AddRegionOfInterest()
    Friend Event AddResultsTable()
    Friend Event AddVideoDataControl()
    Friend Event AddDoublepeak()
    Friend Event AddBeamWander()
    Friend Event AddMSquare()
    Friend Event AddTopHatFit()
    Friend Event AddGaussianFit()
    Friend Event AddBeamMap()
    Friend Event AddBackgroundSubtraction()

    ''' <summary>
    ''' InitializeComponent creates the buttons behind the WithEvents fields, and the Handles
    ''' clauses below only receive clicks once those fields are assigned.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The event is raised before hiding, and handlers run synchronously. Any panel the owner
    ''' creates therefore exists by the time the dialog disappears.
    ''' </summary>
    Private Sub BeamMapButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BeamMapButton.Click
        RaiseEvent AddBeamMap()
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Display3DButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Display3DButton.Click
        RaiseEvent AddCWAX3DGraph()
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub ProfileGraphButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileGraphButton.Click
        RaiseEvent AddProfileGraph()
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub ResultsTableButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResultsTableButton.Click
        RaiseEvent AddResultsTable()
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub GaussianFitButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GaussianFitButton.Click
        RaiseEvent AddGaussianFit()
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub TopHatFitButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopHatFitButton.Click
        RaiseEvent AddTopHatFit()
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub VideoDataControlButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VideoDataControlButton.Click
        RaiseEvent AddVideoDataControl()
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub NoiseControlButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoiseControlButton.Click
        RaiseEvent AddNoiseControl()
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub CameraFormatButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CameraFormatButton.Click
        RaiseEvent AddCameraFormat()
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub CameraExposureButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CameraExposureButton.Click
        RaiseEvent AddCameraExposure()
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub BeamWanderButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BeamWanderButton.Click
        RaiseEvent AddBeamWander()
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub MSquareButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MSquareButton.Click
        RaiseEvent AddMSquare()
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub DoublepeakButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DoublepeakButton.Click
        RaiseEvent AddDoublepeak()
        Me.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Load fires before the form is first displayed. Reshowing the same hidden instance does not
    ''' rerun it, so a later change to the flag is not picked up.
    ''' </summary>
    Private Sub AddControlObjectDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Common.gl_bDoubleBeam232 Then
            DoublepeakButton.Visible = True
        Else
            DoublepeakButton.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' This handler follows the same raise-then-hide order as the other buttons.
    ''' </summary>
    Private Sub RegionOfInterestButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RegionOfInterestButton.Click
        RaiseEvent AddRegionOfInterest()
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
