Partial Class TopHatFitTabPage
    Inherits CALVATRA.TwoDGraphTabPage

    ''' <summary>
    ''' Raised whenever an axis, readout, pass/fail setting or pass/fail data changes, so the
    ''' listener can refresh; the tab itself does not redraw anything in response.
    ''' </summary>
    Friend Event SettingsChanged()

    ''' <summary>
    ''' Owning fit object. It stays Nothing when the tab is built with a parameterless or container
    ''' constructor, and the radio-button handlers check for that.
    ''' </summary>
    Private mBoss As CWAXTopHatFit

    Public Sub New(ByVal Container As ComponentModel.IContainer)
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        Container.Add(Me)
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Only this constructor links the tab to a fit object. The designer defaults (X checked) are
    ''' copied to the boss after InitializeComponent, because mBoss was still Nothing while the
    ''' designer was setting those values.
    ''' </summary>
    Friend Sub New(ByVal boss As CWAXTopHatFit)
        MyClass.New() ' Call Form Contructor
        Me.mBoss = boss
        ' mBossBase must be set so the base tab page's own logic works on the same object.
        mBossBase = boss ' Set the TwoDGraphTabPage root class parent reference.
        Me.mBoss.AxisX = XRadioButton.Checked
        Me.mBoss.AxisY = YRadioButton.Checked
        RaiseEvent SettingsChanged() ' It doe not work
    End Sub
    ''' <summary>
    ''' Radio buttons in one container fire CheckedChanged on both the button that became checked
    ''' and the one that became unchecked. One click can therefore run two of these handlers, each
    ''' storing its own flag and raising SettingsChanged, and each also calls OnUnzoom.
    ''' </summary>
    Private Sub XRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XRadioButton.CheckedChanged
        If Not IsNothing(Me.mBoss) Then
            Me.mBoss.AxisX = Me.XRadioButton.Checked
            RaiseEvent SettingsChanged()
            OnUnzoom()
        End If
    End Sub

    Private Sub YRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YRadioButton.CheckedChanged
        If Not IsNothing(Me.mBoss) Then
            Me.mBoss.AxisY = Me.YRadioButton.Checked
            RaiseEvent SettingsChanged()
            OnUnzoom()
        End If
    End Sub
    Private Sub MajorRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MajorRadioButton.CheckedChanged
        If Not IsNothing(Me.mBoss) Then
            Me.mBoss.AxisMajor = Me.MajorRadioButton.Checked
            RaiseEvent SettingsChanged()
            OnUnzoom()
        End If
    End Sub


    Private Sub MinorRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MinorRadioButton.CheckedChanged
        If Not IsNothing(Me.mBoss) Then
            Me.mBoss.AxisMinor = Me.MinorRadioButton.Checked
            RaiseEvent SettingsChanged()
            OnUnzoom()
        End If
    End Sub

    ''' <summary>
    ''' The readout check boxes only raise the event. None of them writes a value into mBoss here.
    ''' </summary>
    Private Sub FitPercentCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FitPercentCheckBox.CheckedChanged
        RaiseEvent SettingsChanged()
    End Sub

    Private Sub WidthHeightCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WidthHeightCheckBox.CheckedChanged
        RaiseEvent SettingsChanged()
    End Sub

    Private Sub MeanCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MeanCheckBox.CheckedChanged
        RaiseEvent SettingsChanged()
    End Sub

    Private Sub MaximumCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaximumCheckBox.CheckedChanged
        RaiseEvent SettingsChanged()
    End Sub

    Private Sub MinimumCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MinimumCheckBox.CheckedChanged
        RaiseEvent SettingsChanged()
    End Sub

    Private Sub MaxOverMinCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaxOverMinCheckBox.CheckedChanged
        RaiseEvent SettingsChanged()
    End Sub

    Private Sub StdDeviationCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StdDeviationCheckBox.CheckedChanged
        RaiseEvent SettingsChanged()
    End Sub

    Private Sub StdDevOverMeanCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StdDevOverMeanCheckBox.CheckedChanged
        RaiseEvent SettingsChanged()
    End Sub

    Private Sub InclinationCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InclinationCheckBox.CheckedChanged
        RaiseEvent SettingsChanged()
    End Sub

    ''' <summary>
    ''' A new dialog is created on every click and receives the boss's current pass/fail data.
    ''' </summary>
    Private Sub PassFailSetupButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PassFailSetupButton.Click
        Dim TopHatPFDialog As New TopHatPassFailDialog

        ' The profile-type and axis flags are refreshed in the shared data before the dialog reads
        ' it. For a line profile with X selected, both flags are True.
        Me.mBoss.TopHatPFData.bProfileTypeIsLine = (Me.mBoss.ProfileType = CWAX2DGraph.ProfileTypes.Line)
        Me.mBoss.TopHatPFData.bAxisIsX = Me.mBoss.AxisX
        TopHatPFDialog.TopHatPFData = Me.mBoss.TopHatPFData

        ' The dialog's data is written back and SettingsChanged is raised only on OK. On any other
        ' result neither happens.
        If TopHatPFDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.mBoss.TopHatPFData = TopHatPFDialog.TopHatPFData
            RaiseEvent SettingsChanged()
        End If
        TopHatPFDialog.Dispose()
    End Sub

    ''' <summary>
    ''' Unlike the axis handlers, this one has no Nothing check before it writes the enabled flag
    ''' into mBoss's pass/fail data.
    ''' </summary>
    Private Sub CBPassFailEnable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBPassFailEnable.CheckedChanged
        Me.mBoss.TopHatPFData.bEnabled = Me.CBPassFailEnable.Checked
        RaiseEvent SettingsChanged()
    End Sub

    Private Sub HelpLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles HelpLinkLabel.LinkClicked
        ' The help file path is built from the application's startup folder, so it depends on the
        ' Help subfolder being installed next to the executable.
        Help.ShowHelp(Me, System.Windows.Forms.Application.StartupPath & "\Help\1DTopHatFitMouse.chm")
    End Sub


End Class
