Option Strict Off
Option Explicit On 
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports CW3DGRAPHLib.CW3DGraphConstants



Friend Class TwoDGraphTabPage

    ''' <summary>
    ''' Graph whose ProfileType and Freeze the handlers below write directly, so it must refer to a
    ''' graph before the profile or freeze controls are used.
    ''' </summary>
    Protected mBossBase As CWAX2DGraph

    ''' <summary>
    ''' Carries no data, so a handler must read the controls themselves for the new profile,
    ''' alignment and X/Y values.
    ''' </summary>
    Friend Event SettingsChanged()
    Friend Event UnzoomEvent()

    ''' <summary>
    ''' Adds the page to the given container, so it is disposed along with that container's other
    ''' components.
    ''' </summary>
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)

        MyClass.New()

        Container.Add(Me)

    End Sub

    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Code du constructeur
        Initialization()

    End Sub

    Private Sub Initialization()

    End Sub

    ''' <summary>
    ''' Raises nothing itself; checking Sum unchecks Line Profile in the same group box, and that
    ''' handler raises SettingsChanged.
    ''' </summary>
    Private Sub SumProfileRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SumProfileRadioButton.CheckedChanged
        If SumProfileRadioButton.Checked = True Then
            mBossBase.ProfileType = CWAX2DGraph.ProfileTypes.Sum
        End If
    End Sub

    Private Sub LineProfileRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LineProfileRadioButton.CheckedChanged

        If LineProfileRadioButton.Checked = True Then
            mBossBase.ProfileType = CWAX2DGraph.ProfileTypes.Line
        End If

        ' Runs on both check and uncheck, so every Line/Sum switch is reported once through this
        ' handler.
        RaiseEvent SettingsChanged()

    End Sub

    Private Sub ManualControlRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ManualControlRadioButton.CheckedChanged

        ' The X/Y boxes accept typing only while Manual Control is selected.
        XDoubleTextBox.ReadOnly = Not ManualControlRadioButton.Checked
        YDoubleTextBox.ReadOnly = Not ManualControlRadioButton.Checked

        ' Leaving manual mode is reported by the newly checked button's handler instead.
        If ManualControlRadioButton.Checked = True Then
            RaiseEvent SettingsChanged()
        End If

    End Sub

    Private Sub FreezeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FreezeButton.Click
        ' The caption is the only freeze state kept here, so changing its text elsewhere would
        ' invert this toggle.
        If FreezeButton.Text = "Freeze" Then
            FreezeButton.Text = "Unfreeze"
            mBossBase.Freeze = True
        Else
            FreezeButton.Text = "Freeze"
            mBossBase.Freeze = False
        End If
    End Sub


    Private Sub UnzoomButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UnzoomButton.Click
        RaiseEvent UnzoomEvent()
    End Sub

    ''' <summary>
    ''' Raised in every alignment mode, with SettingsChanged before UnzoomEvent.
    ''' </summary>
    Private Sub XDoubleTextBox_ValueChanged(ByVal value As Double) Handles XDoubleTextBox.ValueChanged

        RaiseEvent SettingsChanged()
        RaiseEvent UnzoomEvent()

    End Sub

    Private Sub YDoubleTextBox_ValueChanged(ByVal value As Double) Handles YDoubleTextBox.ValueChanged

        RaiseEvent SettingsChanged()
        RaiseEvent UnzoomEvent()

    End Sub

    ''' <summary>
    ''' UnzoomEvent fires on check and uncheck: going from Cursors to Peak raises it twice and
    ''' SettingsChanged once, while going to Manual Control raises one UnzoomEvent from the old
    ''' button.
    ''' </summary>
    Private Sub AlignToCursorsRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AlignToCursorsRadioButton.CheckedChanged

        If AlignToCursorsRadioButton.Checked = True Then
            RaiseEvent SettingsChanged()
        End If

        RaiseEvent UnzoomEvent()

    End Sub

    Private Sub AlignToCentroidRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AlignToCentroidRadioButton.CheckedChanged
        If AlignToCentroidRadioButton.Checked = True Then
            RaiseEvent SettingsChanged()
        End If

        RaiseEvent UnzoomEvent()

    End Sub

    Private Sub AlignToPeakRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AlignToPeakRadioButton.CheckedChanged
        If AlignToPeakRadioButton.Checked = True Then
            RaiseEvent SettingsChanged()
        End If

        RaiseEvent UnzoomEvent()

    End Sub

    ''' <summary>
    ''' Visual Basic allows RaiseEvent only in the declaring class, so derived pages call this to
    ''' raise UnzoomEvent.
    ''' </summary>
    Protected Overridable Sub OnUnzoom()
        RaiseEvent UnzoomEvent()
    End Sub


End Class
