''' <summary>
''' Shows and edits the global display alignment setting. The constructor copies gl_bMasterControl
''' and gl_MasterAlignment into the checkbox and radio buttons. Alignment then merges the checkbox
''' and the chosen radio button into one of four values. The globals are never written here, so the
''' caller reads Alignment after OK.
''' </summary>
Public Class MasterAlignDialog

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        NewInitialization()
    End Sub

    Private Sub NewInitialization()
        Me.AxisAlignmentCheckBox.Checked = gl_bMasterControl
        Me.BeamAxisRadioButton.Checked = (gl_MasterAlignment = AxisAligned.MajorMinor)
        ' If gl_MasterAlignment matches neither value, both radio buttons start unchecked.
        Me.DefaultXYRadioButton.Checked = (gl_MasterAlignment = AxisAligned.DefaultXY)
    End Sub

    Public ReadOnly Property Alignment() As AlignmentType
        Get
            ' Checked with Beam Axis gives BeamAxis, and unchecked with Default XY gives LocalXY.
            ' With no radio button checked, Return Nothing yields the default value of
            ' AlignmentType.
            If Me.AxisAlignmentCheckBox.Checked Then
                If Me.BeamAxisRadioButton.Checked Then
                    Return AlignmentType.BeamAxis
                ElseIf Me.DefaultXYRadioButton.Checked Then
                    Return AlignmentType.DefaultXY
                End If
            Else
                If Me.BeamAxisRadioButton.Checked Then
                    Return AlignmentType.LocalBeamAxis
                ElseIf Me.DefaultXYRadioButton.Checked Then
                    Return AlignmentType.LocalXY
                End If
            End If
            Return Nothing
        End Get
    End Property

    Public WriteOnly Property DisplayDistinctMessage() As Boolean
        Set(ByVal Value As Boolean)
            ' Only True has an effect: one tooltip on all three controls appears after 10 ms and
            ' stays for 10 seconds.
            If (Value = True) Then
                Dim ctlToolTip As New System.Windows.Forms.ToolTip
                Dim strToolTip As String

                ctlToolTip.AutoPopDelay = 10000
                ctlToolTip.InitialDelay = 10
                ctlToolTip.ReshowDelay = 500
                ctlToolTip.ShowAlways = True

                strToolTip = "Switching out of Align all Displays to DefaultXY" + vbCr + _
                        "will cause the distinct Optical Scale factors" + vbCr + _
                        "to revert back to one scale factor only"
                ctlToolTip.SetToolTip(Me.BeamAxisRadioButton, strToolTip)
                ctlToolTip.SetToolTip(Me.DefaultXYRadioButton, strToolTip)
                ctlToolTip.SetToolTip(Me.AxisAlignmentCheckBox, strToolTip)
            End If
        End Set
    End Property

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        ' Unlike CancelButton, OKButton has no DialogResult set in the designer, so this
        ' assignment closes the modal dialog with OK.
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
