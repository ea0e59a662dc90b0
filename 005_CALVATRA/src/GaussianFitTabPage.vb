Imports System.ComponentModel.Container
Imports System.ComponentModel


Partial Class GaussianFitTabPage
    Inherits CALVATRA.TwoDGraphTabPage
#Region "Code Added for Topic Data Settings"
    ''' <summary>
    ''' Raised after every setting change on this page, with no arguments, so a listener has to read
    ''' the new state back from the boss or the controls.
    ''' </summary>
    Friend Event SettingsChanged()
#End Region

    ''' <summary>
    ''' Chains to the parameterless constructor first, so the controls exist before the page is
    ''' added to the container; from then on the container's disposal also disposes this page.
    ''' </summary>
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        Container.Add(Me)

    End Sub

    ''' <summary>
    ''' InitializeComponent sets Checked on the X, Major and Minor buttons, and those CheckedChanged
    ''' handlers already run at that point. They find mBoss still Nothing, which is why the axis
    ''' handlers test for it.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows.Forms Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' The fit object that receives axis, pass/fail and modulation settings. It is set only by the
    ''' boss constructor and stays Nothing after the other two constructors.
    ''' </summary>
    Private mBoss As CALVATRA.CWAXGaussianFit

    '
    ' Class constructor
    '
    Friend Sub New(ByVal boss As CALVATRA.CWAXGaussianFit)
        ' Me.New runs InitializeComponent while mBoss is still Nothing, so none of the designer's
        ' initial checks reached the boss. Only AxisX and AxisY are copied across below; AxisMajor
        ' and AxisMinor reach the boss only when their buttons change later.
        Me.New()

        'set boss variable
        mBoss = boss
        ' The same object is also kept in the base page's mBossBase, while mBoss gives typed
        ' access to the Gaussian fit members used here.
        mBossBase = boss

        mBoss.AxisX = XRadioButton.Checked
        mBoss.AxisY = YRadioButton.Checked

        ' The Double is implicitly turned into text, and the next line appends the multiplier
        ' suffix. For example, a limit of 2.5 becomes "2.5", then "2.5 × s", in the same form as
        ' the designer's "3 × s".
        CalculationLimitLabel.Text = CDbl(mBoss.CalculationLimit)
        CalculationLimitLabel.Text += " " & "×" & " s"

        'Code Added for Topic Data Settings
        RaiseEvent SettingsChanged()

    End Sub

    ''' <summary>
    ''' All four axis buttons share one group box, so choosing one button unchecks another. A single
    ''' click therefore runs two of these handlers: one writes False for the old axis and one writes
    ''' True for the new axis, and each raises SettingsChanged and unzooms.
    ''' </summary>
    Private Sub XRadioButton_CheckedChanged(ByVal sender As System.Object, _
                                                  ByVal e As System.EventArgs) _
                                                  Handles XRadioButton.CheckedChanged
        If Not IsNothing(mBoss) Then
            Me.mBoss.AxisX = Me.XRadioButton.Checked
            RaiseEvent SettingsChanged()
            ' Runs after listeners are notified, so the base page resets its zoom for the newly
            ' chosen profile axis.
            OnUnzoom()
        End If
    End Sub


    Private Sub YRadioButton_CheckedChanged(ByVal sender As System.Object, _
                                                  ByVal e As System.EventArgs) _
                                                  Handles YRadioButton.CheckedChanged
        If Not IsNothing(mBoss) Then
            Me.mBoss.AxisY = Me.YRadioButton.Checked
            RaiseEvent SettingsChanged()
            OnUnzoom()
        End If
    End Sub

    Private Sub MajorRadioButton_CheckedChanged(ByVal sender As System.Object, _
                                                  ByVal e As System.EventArgs) _
                                                  Handles MajorRadioButton.CheckedChanged
        If Not IsNothing(mBoss) Then
            Me.mBoss.AxisMajor = Me.MajorRadioButton.Checked
            RaiseEvent SettingsChanged()
            OnUnzoom()
        End If
    End Sub

    Private Sub MinorRadioButton_CheckedChanged(ByVal sender As System.Object, _
                                                  ByVal e As System.EventArgs) _
                                                  Handles MinorRadioButton.CheckedChanged
        If Not IsNothing(mBoss) Then
            Me.mBoss.AxisMinor = Me.MinorRadioButton.Checked
            RaiseEvent SettingsChanged()
            OnUnzoom()
        End If
    End Sub

    ''' <summary>
    ''' The readout check boxes only notify. Nothing is written to mBoss, so each readout's on/off
    ''' state is held only in its control.
    ''' </summary>
    Private Sub WCheckBox_CheckedChanged(ByVal sender As System.Object, _
                                                  ByVal e As System.EventArgs) _
                                                  Handles WCheckBox.CheckedChanged
        RaiseEvent SettingsChanged()
    End Sub

    Private Sub W2CheckBox_CheckedChanged(ByVal sender As System.Object, _
                                                  ByVal e As System.EventArgs) _
                                                  Handles W2CheckBox.CheckedChanged
        RaiseEvent SettingsChanged()
    End Sub

    Private Sub FWHMCheckBox_CheckedChanged(ByVal sender As System.Object, _
                                                  ByVal e As System.EventArgs) _
                                                  Handles FWHMCheckBox.CheckedChanged
        RaiseEvent SettingsChanged()
    End Sub

    Private Sub CorrelationCheckBox_CheckedChanged(ByVal sender As System.Object, _
                                                  ByVal e As System.EventArgs) _
                                                  Handles CorrelationCheckBox.CheckedChanged
        RaiseEvent SettingsChanged()
    End Sub

    Private Sub PeakHeightCheckBox_CheckedChanged(ByVal sender As System.Object, _
                                                  ByVal e As System.EventArgs) _
                                                  Handles PeakHeightCheckBox.CheckedChanged
        RaiseEvent SettingsChanged()
    End Sub

    Private Sub PeakToAverageCheckBox_CheckedChanged(ByVal sender As System.Object, _
                                                  ByVal e As System.EventArgs) _
                                                  Handles PeakToAverageCheckBox.CheckedChanged
        RaiseEvent SettingsChanged()
    End Sub

    Private Sub ModulationCheckBox_CheckedChanged(ByVal sender As System.Object, _
                                                  ByVal e As System.EventArgs) _
                                                  Handles ModulationCheckBox.CheckedChanged
        RaiseEvent SettingsChanged()
    End Sub

    Private Sub PassFailSetupButton_Click(ByVal sender As System.Object, _
                                          ByVal e As System.EventArgs) _
                                          Handles PassFailSetupButton.Click

        'show the pass/fail set up form
        Dim passFailSetupForm As GaussianPassFailDialog = New GaussianPassFailDialog()

        ' Records whether the profile is a line on the boss's pass/fail data before the dialog
        ' gets that data, so the dialog sees the current profile type.
        mBoss.GaussianPFData.bProfileTypeIsLine = (mBoss.ProfileType = CWAX2DGraph.ProfileTypes.Line)

        passFailSetupForm.GaussianPFData = mBoss.GaussianPFData

        ' Only an OK result copies the dialog's data back to the boss and raises SettingsChanged.
        ' Cancel leaves the boss untouched and raises no event.
        If passFailSetupForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            mBoss.GaussianPFData = passFailSetupForm.GaussianPFData
            RaiseEvent SettingsChanged()
        End If
        passFailSetupForm.Dispose()

    End Sub

    ''' <summary>
    ''' Unlike the axis handlers, this one has no mBoss check. The designer never sets this box's
    ''' Checked, so the handler does not run during construction.
    ''' </summary>
    Private Sub CBPassFailEnable_CheckedChanged(ByVal sender As System.Object, _
                                                ByVal e As System.EventArgs) _
                                                Handles CBPassFailEnable.CheckedChanged

        ' set this information in the boss
        mBoss.GaussianPFData.bEnabled = (CBPassFailEnable.Checked)
        RaiseEvent SettingsChanged()

    End Sub

    Private Sub ModulationLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModulationLabel.Click

        ' Opens the Manual/Best/Worst menu at the label's top-left corner. The label has no text
        ' until one of those items is chosen.
        ModulationContextMenu.Show(ModulationLabel, New Point(0, 0))

    End Sub

    ''' <summary>
    ''' Each menu item sets the label text and the boss's tracking type together, keeping the two in
    ''' step.
    ''' </summary>
    Private Sub ManualMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManualMenu.Click

        ModulationLabel.Text = "Manual"
        mBoss.ModulationTrackingType = ModulationTypeEnum.Manual
        RaiseEvent SettingsChanged()

    End Sub

    Private Sub BestMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BestMenu.Click

        ModulationLabel.Text = "Best"
        mBoss.ModulationTrackingType = ModulationTypeEnum.Best
        RaiseEvent SettingsChanged()

    End Sub

    Private Sub WorstMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WorstMenu.Click

        ModulationLabel.Text = "Worst"
        mBoss.ModulationTrackingType = ModulationTypeEnum.Worst
        RaiseEvent SettingsChanged()

    End Sub

    ''' <summary>
    ''' Like the readouts, this box only notifies listeners and writes nothing to mBoss.
    ''' </summary>
    Private Sub AutoSubtractBaselineCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutoSubtractBaselineCheckBox.CheckedChanged
        RaiseEvent SettingsChanged()
    End Sub

    Private Sub HelpLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles HelpLinkLabel.LinkClicked

        ' The help file path is built from the application's startup folder, so the .chm file has
        ' to be in its Help subfolder.
        System.Windows.Forms.Help.ShowHelp(Me, System.Windows.Forms.Application.StartupPath + "\Help\1DGaussianFitMouse.chm")

    End Sub
End Class
