''' <summary>
''' Edits the user's part of the distance from the laser to the camera, which the beam wander
''' display uses to turn centroid movement into angles. The camera's internal part is shown beside
''' it, read-only, together with the total of both. The caller sets both distances before ShowDialog
''' and reads InputDistance back after OK; Cancel leaves the caller's values untouched.
''' </summary>
Friend Class DistanceDialog

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        InputDoubleTextBox.MinValue = 0
        InputDoubleTextBox.FormatString = "f2"
    End Sub

    Private mInternalDistance As Double

    ''' <summary>
    ''' Distance in mm from the camera face to the sensor; shown only, never edited here.
    ''' </summary>
    Friend Property InternalDistance() As Double
        Get
            Return mInternalDistance
        End Get
        Set(ByVal Value As Double)
            mInternalDistance = Value
            InternalValueLabel.Text = Value.ToString("f2") & " mm"
            ShowTotal()
        End Set
    End Property

    ''' <summary>
    ''' Distance in mm from the laser to the camera face, as typed by the user.
    ''' </summary>
    Friend Property InputDistance() As Double
        Get
            Return InputDoubleTextBox.Value
        End Get
        Set(ByVal Value As Double)
            InputDoubleTextBox.Value = Value
            ShowTotal()
        End Set
    End Property

    Private Sub ShowTotal()
        TotalValueLabel.Text = (mInternalDistance + InputDoubleTextBox.Value).ToString("f2") & " mm"
    End Sub

    Private Sub InputDoubleTextBox_ValueChanged(ByVal value As Double) Handles InputDoubleTextBox.ValueChanged
        ShowTotal()
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        ' The text box commits typed text when it loses focus to this button, so Value is current.
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
