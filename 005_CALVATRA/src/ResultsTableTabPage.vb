Option Strict On
Option Explicit On

Imports System
Imports System.IO
Partial Friend Class ResultsTableTabPage
    Inherits System.Windows.Forms.TabPage

    ''' <summary>
    ''' Constructor used when the page is hosted in a component container: it builds the page
    ''' through the parameterless constructor, then registers it with the container.
    ''' </summary>
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)

        ' MyClass.New calls this class's own parameterless constructor, so InitializeComponent
        ' runs before the page is added to Container.
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        Container.Add(Me)

    End Sub

    ''' <summary>
    ''' Builds only the designer layout. mBoss stays Nothing here, so any handler that touches mBoss
    ''' needs the ResultsTable constructor to have run.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows.Forms Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Editor for the settable percent-of-peak value. It is created with the page but is placed and
    ''' hidden only in the ResultsTable constructor, and it takes the label's place while a value is
    ''' being typed.
    ''' </summary>
    Private WithEvents mSettablePercentOfPeakTB As DoubleTextBox = New DoubleTextBox

    ''' <summary>
    ''' The ResultsTable that owns this page. It holds the settings the controls read and write:
    ''' LogData, Freeze, SettablePercentOfPeak, LogFileFullPathName, NumericPFData and mAxisAligned.
    ''' </summary>
    Private mBoss As ResultsTable
    ''' <summary>
    ''' Menu items built at run time for the log-rate context menu, one per rate offered.
    ''' </summary>
    Private mLogIntervalUpdateMenuItem As MenuItem
    Private mLogIntervalSecondMenuItem As MenuItem
    Private mLogInterval2SecondsMenuItem As MenuItem
    Private mLogInterval5SecondsMenuItem As MenuItem
    Private mLogInterval10SecondsMenuItem As MenuItem
    Private mLogInterval30SecondsMenuItem As MenuItem
    Private mLogIntervalMinuteMenuItem As MenuItem
    ''' <summary>
    ''' Reports a new log rate in seconds. -1 means log on every update.
    ''' </summary>
    Friend Event LogIntervalClicked(ByVal interval As Double)
    ''' <summary>
    ''' Raised whenever the chosen results or the axis alignment change, so the owner can rebuild
    ''' what it shows.
    ''' </summary>
    Friend Event CheckboxChecked()
    ''' <summary>
    ''' Main constructor. It builds the layout, fills the log-rate menu, adds the hidden
    ''' percent-of-peak editor and shows the current log file name.
    ''' </summary>
    Friend Sub New(ByVal boss As ResultsTable)
        Me.New()
        mBoss = boss
        ' Each item is added with its own handler, and that handler both raises LogIntervalClicked
        ' and copies its caption into LogIntervalLabel.
        mLogIntervalUpdateMenuItem = LogIntevalContextMenu.MenuItems.Add("Every update", AddressOf LogIntervalUpdate)
        mLogIntervalSecondMenuItem = LogIntevalContextMenu.MenuItems.Add("Every second", AddressOf LogIntervalSecond)
        mLogInterval2SecondsMenuItem = LogIntevalContextMenu.MenuItems.Add("Every 2 seconds", AddressOf LogInterval2Seconds)
        mLogInterval5SecondsMenuItem = LogIntevalContextMenu.MenuItems.Add("Every 5 seconds", AddressOf LogInterval5Seconds)
        mLogInterval10SecondsMenuItem = LogIntevalContextMenu.MenuItems.Add("Every 10 seconds", AddressOf LogInterval10Seconds)
        mLogInterval30SecondsMenuItem = LogIntevalContextMenu.MenuItems.Add("Every 30 seconds", AddressOf LogInterval30Seconds)
        mLogIntervalMinuteMenuItem = LogIntevalContextMenu.MenuItems.Add("Every minute", AddressOf LogIntervalMinute)

        ' The editor is given a 0.1 to 99.9 range and one decimal place, matching the "f1" text
        ' that the label shows.
        mSettablePercentOfPeakTB.MinValue = 0.1
        mSettablePercentOfPeakTB.MaxValue = 99.9
        mSettablePercentOfPeakTB.FormatString = "f1"
        ' These coordinates put the editor almost exactly over SettablePercentOfPeakLabel at (25,
        ' 60), so showing one and hiding the other swaps them in place.
        mSettablePercentOfPeakTB.Location = New System.Drawing.Point(24, 58)
        mSettablePercentOfPeakTB.Width = 27
        mSettablePercentOfPeakTB.TabIndex = 5
        BeamWidthGroupBox.Controls.AddRange(New System.Windows.Forms.Control() {mSettablePercentOfPeakTB})
        ' Hidden until the label is clicked.
        mSettablePercentOfPeakTB.Hide()


        ' Cleared first, so the label stays empty when the owner's path cannot be split into a
        ' file name.
        LogDisplayNameLabel.Text = ""
        Dim path As String = mBoss.LogFileFullPathName
        Dim fileName As String = Nothing
        ' Only the file name part is shown. The directory argument is passed as Nothing because it
        ' is not needed here.
        If GetPathAndFileName(path, Nothing, fileName) Then

            LogDisplayNameLabel.Text = fileName
        End If
    End Sub
    Private Sub LogIntervalUpdate(ByVal sender As Object, ByVal e As System.EventArgs)
        ' -1 stands for "every update" rather than a number of seconds.
        RaiseEvent LogIntervalClicked(-1)
        LogIntervalLabel.Text = "Every update"
    End Sub
    Private Sub LogIntervalSecond(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent LogIntervalClicked(1)
        LogIntervalLabel.Text = "Every second"
    End Sub
    Private Sub LogInterval2Seconds(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent LogIntervalClicked(2)
        LogIntervalLabel.Text = "Every 2 seconds"
    End Sub
    Private Sub LogInterval5Seconds(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent LogIntervalClicked(5)
        LogIntervalLabel.Text = "Every 5 seconds"
    End Sub

    Private Sub LogInterval10Seconds(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent LogIntervalClicked(10)
        LogIntervalLabel.Text = "Every 10 seconds"
    End Sub

    Private Sub LogInterval30Seconds(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent LogIntervalClicked(30)
        LogIntervalLabel.Text = "Every 30 seconds"
    End Sub

    Private Sub LogIntervalMinute(ByVal sender As Object, ByVal e As System.EventArgs)
        ' One minute, passed as 60 seconds.
        RaiseEvent LogIntervalClicked(1 * 60)
        LogIntervalLabel.Text = "Every minute"
    End Sub

    ''' <summary>
    ''' Every result checkbox handler does the same two things: it ends any running log through
    ''' StopLog, then raises CheckboxChecked.
    ''' </summary>
    Private Sub TopHatCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopHatCheckBox.CheckedChanged
        StopLog()
        RaiseEvent CheckboxChecked()
    End Sub

    ''' <summary>
    ''' Handles the unlabelled checkbox next to the editable percent value.
    ''' </summary>
    Private Sub FiftyPercentOfPeakCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SettablePercentOfPeakCheckBox.CheckedChanged
        StopLog()
        RaiseEvent CheckboxChecked()
    End Sub

    Private Sub PercentOfPeakCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PercentOfPeakCheckBox.CheckedChanged
        StopLog()
        RaiseEvent CheckboxChecked()
    End Sub

    Private Sub KnifeEdgeCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KnifeEdgeCheckBox.CheckedChanged
        StopLog()
        RaiseEvent CheckboxChecked()
    End Sub

    Private Sub FourSigmaCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FourSigmaCheckBox.CheckedChanged
        StopLog()
        RaiseEvent CheckboxChecked()
    End Sub

    Private Sub PeakCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PeakCheckBox.CheckedChanged
        StopLog()
        RaiseEvent CheckboxChecked()
    End Sub

    Private Sub CentroidCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CentroidCheckBox.CheckedChanged
        StopLog()
        RaiseEvent CheckboxChecked()
    End Sub

    Private Sub PeakPowerDensityCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PeakPowerDensityCheckBox.CheckedChanged
        StopLog()
        RaiseEvent CheckboxChecked()
    End Sub

    Private Sub TotalPowerCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TotalPowerCheckBox.CheckedChanged
        StopLog()
        RaiseEvent CheckboxChecked()
    End Sub

    Private Sub PeakToAverageCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PeakToAverageCheckBox.CheckedChanged
        StopLog()
        RaiseEvent CheckboxChecked()
    End Sub

    Private Sub YCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YCheckBox.CheckedChanged
        StopLog()
        RaiseEvent CheckboxChecked()
    End Sub


    Private Sub XCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XCheckBox.CheckedChanged
        StopLog()
        RaiseEvent CheckboxChecked()
    End Sub

    ''' <summary>
    ''' Swaps the label for the editor, loaded with the owner's current value, and focuses it for
    ''' typing.
    ''' </summary>
    Private Sub SettablePercentOfPeakLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SettablePercentOfPeakLabel.Click
        mSettablePercentOfPeakTB.Value = mBoss.SettablePercentOfPeak
        SettablePercentOfPeakLabel.Hide()
        mSettablePercentOfPeakTB.Show()
        mSettablePercentOfPeakTB.Focus()
    End Sub

    ''' <summary>
    ''' Runs when the editor commits a value. A new value stops logging, is stored on the owner, and
    ''' is shown in the label with one decimal place (for example 37.25 shows as "37.3" or "37.2"
    ''' depending on rounding).
    ''' </summary>
    Private Sub mSettablePercentOfPeakTB_ValueChanged(ByVal value As Double) Handles mSettablePercentOfPeakTB.ValueChanged
        ' If the value is unchanged, logging keeps running and only the editor is put away.
        If mBoss.SettablePercentOfPeak <> value Then
            mBoss.LogData = False
            StopLog()
            mBoss.SettablePercentOfPeak = value
            SettablePercentOfPeakLabel.Text = value.ToString("f1")
        End If

        ' The editor is hidden whether or not the value changed.
        mSettablePercentOfPeakTB.Hide()
        SettablePercentOfPeakLabel.Show()
    End Sub

    ''' <summary>
    ''' Leaving the editor without committing puts the label back and leaves the owner's value as it
    ''' was.
    ''' </summary>
    Private Sub mSettablePercentOfPeakTB_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles mSettablePercentOfPeakTB.LostFocus
        mSettablePercentOfPeakTB.Hide()
        SettablePercentOfPeakLabel.Show()
    End Sub

    ''' <summary>
    ''' The owner's LogData flag decides which way this toggles, and the button caption is set to
    ''' match it.
    ''' </summary>
    Private Sub LogDataButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogDataButton.Click
        If mBoss.LogData Then
            LogDataButton.Text = "Start Log"
            mBoss.LogData = False
        Else
            LogDataButton.Text = "Stop and Save"
            mBoss.LogData = True
        End If
    End Sub

    ''' <summary>
    ''' Opens the rate menu at the label's top-left corner.
    ''' </summary>
    Private Sub LogIntervalLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogIntervalLabel.Click
        LogIntevalContextMenu.Show(Me.LogIntervalLabel, New Point(0, 0))
    End Sub

    ''' <summary>
    ''' The freeze state is read from the button caption, so changing the "Freeze" text here without
    ''' changing the comparison would break the toggle.
    ''' </summary>
    Private Sub FreezeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FreezeButton.Click
        If FreezeButton.Text = "Freeze" Then
            FreezeButton.Text = "Unfreeze"
            mBoss.Freeze = True
        Else
            FreezeButton.Text = "Freeze"
            mBoss.Freeze = False
        End If
    End Sub

    ''' <summary>
    ''' Sets the button back to "Start Log" and clears the owner's LogData flag. It is called before
    ''' every change to the chosen results.
    ''' </summary>
    Private Sub StopLog()
        LogDataButton.Text = "Start Log"
        mBoss.LogData = False
    End Sub

    ''' <summary>
    ''' Lets the user pick the CSV log file. The dialog starts at the owner's current path.
    ''' </summary>
    Private Sub LogSetupButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogSetupButton.Click
        Dim dialog As LogSetupDialog = New LogSetupDialog
        Dim path As String = mBoss.LogFileFullPathName
        dialog.SelectedFile = path
        dialog.StrFilter = "CSV(Comma delimited) (*.csv)|*.csv"

        ' DisableSelect is set only while logging is on.
        If mBoss.LogData Then
            dialog.DisableSelect = True
        End If

        If dialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            path = dialog.SelectedFile
            Dim fileName As String = Nothing
            ' On a usable path, the owner takes the new path and any existing file there is
            ' deleted, so the next log does not find an earlier file at that path.
            If GetPathAndFileName(path, Nothing, fileName) Then

                LogDisplayNameLabel.Text = fileName
                mBoss.LogFileFullPathName = path
                If IO.File.Exists(path) Then
                    File.Delete(path)
                End If
            Else

                ' A path that cannot be split is not stored, and only the label is cleared.
                LogDisplayNameLabel.Text = ""
            End If
        End If
        dialog.Dispose()
    End Sub

    ''' <summary>
    ''' Edits pass/fail limits. The owner's data is changed only when the dialog returns OK.
    ''' </summary>
    Private Sub PassFailSetupButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PassFailSetupButton.Click
        Dim dialog As NumericPassFailDialog = New NumericPassFailDialog
        ' The current axis alignment is copied into the data first, so the dialog sees which axes
        ' are in use.
        mBoss.NumericPFData.Aligned = mBoss.mAxisAligned
        dialog.NumericPFData = mBoss.NumericPFData
        If dialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            mBoss.NumericPFData = dialog.NumericPFData
        End If
        dialog.Dispose()
    End Sub

    ''' <summary>
    ''' The data is read, changed and assigned back, so the new enabled flag goes through the
    ''' owner's NumericPFData setter.
    ''' </summary>
    Private Sub CBPassFailEnable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBPassFailEnable.CheckedChanged
        Dim pfdata As PassFailData.NumericPassFailData = mBoss.NumericPFData
        pfdata.bEnabled = CBPassFailEnable.Checked
        mBoss.NumericPFData = pfdata
    End Sub

    ''' <summary>
    ''' Shows the X and Y checkboxes and hides Major and Minor, which sit at the same places in the
    ''' group box. Azimuth is disabled, and logging is not stopped here.
    ''' </summary>
    Public Sub DefaultXYMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DefaultXYMenuItem.Click
        AxisAlignedLabel.Text = "Default XY"
        mBoss.mAxisAligned = AxisAligned.DefaultXY
        XCheckBox.Visible = True
        YCheckBox.Visible = True
        EllipseMajorCheckBox.Visible = False
        EllipseMinorCheckBox.Visible = False
        RotationCheckBox.Enabled = False

        RaiseEvent CheckboxChecked()
    End Sub

    ''' <summary>
    ''' The reverse of Default XY: Major and Minor replace X and Y in the same spots, and Azimuth
    ''' becomes available.
    ''' </summary>
    Public Sub BeamAxisMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BeamAxisMenuItem.Click
        AxisAlignedLabel.Text = "Beam Axis"
        mBoss.mAxisAligned = AxisAligned.MajorMinor
        XCheckBox.Visible = False
        YCheckBox.Visible = False
        EllipseMajorCheckBox.Visible = True
        EllipseMinorCheckBox.Visible = True
        RotationCheckBox.Enabled = True

        RaiseEvent CheckboxChecked()
    End Sub

    ''' <summary>
    ''' Opens the alignment menu at the label's top-left corner.
    ''' </summary>
    Private Sub AxisAlignedLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles AxisAlignedLabel.LinkClicked
        AxisAlignedContextMenu.Show(AxisAlignedLabel, New Point(0, 0))
    End Sub

    Private Sub EllipseMajorCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EllipseMajorCheckBox.CheckedChanged
        StopLog()
        RaiseEvent CheckboxChecked()
    End Sub

    Private Sub EllipseMinorCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EllipseMinorCheckBox.CheckedChanged
        StopLog()
        RaiseEvent CheckboxChecked()
    End Sub

    Private Sub EllipticityCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EllipticityCheckBox.CheckedChanged
        StopLog()
        RaiseEvent CheckboxChecked()
    End Sub

    Private Sub RotationCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RotationCheckBox.CheckedChanged
        StopLog()
        RaiseEvent CheckboxChecked()
    End Sub

    Private Sub LocationXCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LocationXCheckBox.CheckedChanged
        StopLog()
        RaiseEvent CheckboxChecked()
    End Sub

    Private Sub LocationYCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LocationYCheckBox.CheckedChanged
        StopLog()
        RaiseEvent CheckboxChecked()
    End Sub


    ''' <summary>
    ''' Checking 2D Gaussian forces and locks the results it needs. Each forced change fires that
    ''' checkbox's own handler, so StopLog and CheckboxChecked may run several times before the
    ''' final raise.
    ''' </summary>
    Private Sub GaussianCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GaussianCheckBox.CheckedChanged
        StopLog()
        If GaussianCheckBox.Checked Then                ' When 2D Gaussian is checked...
            PeakPowerDensityCheckBox.Checked = True
            PeakPowerDensityCheckBox.Enabled = False
            PeakToAverageCheckBox.Checked = True
            PeakToAverageCheckBox.Enabled = False           ' check the required checkboxes
            CentroidCheckBox.Checked = True                 ' and disable them.
            CentroidCheckBox.Enabled = False
            LocationXCheckBox.Checked = True
            LocationXCheckBox.Enabled = False
            LocationYCheckBox.Checked = True
            LocationYCheckBox.Enabled = False
            FourSigmaCheckBox.Checked = True
            FourSigmaCheckBox.Enabled = False
            XCheckBox.Checked = True
            XCheckBox.Enabled = False
            YCheckBox.Checked = True
            YCheckBox.Enabled = False
            EllipseMajorCheckBox.Checked = True
            EllipseMajorCheckBox.Enabled = False
            EllipseMinorCheckBox.Checked = True
            EllipseMinorCheckBox.Enabled = False

            ' Widens the owner to 480 if it is narrower. If the widened window runs past the
            ' parent's display area, it is shifted left.
            If mBoss.Width < 480 Then           ' If the Results Table window is too narrow or too short,
                mBoss.Width = 480               ' make it large enough to fit all the beam parameters.
                If Me.mBoss.MdiParent.DisplayRectangle.Right < (mBoss.Left + mBoss.Width) Then
                    Dim tmpX As Integer
                    tmpX = mBoss.MdiParent.DisplayRectangle.Right

                    ' Moves the window left by how far its new right edge overshoots tmpX. For
                    ' example, with Left 700, tmpX 1000: 700 + 480 − 1000 = 180, so Left becomes
                    ' 520 and the right edge lands at 1000.
                    mBoss.Left -= (mBoss.Left + 480 - tmpX)
                End If
            End If
            ' Grows the owner to a height of 350 and shifts it up if its bottom would pass the
            ' parent's display area.
            If mBoss.Height < 350 Then
                mBoss.Height = 350
                Dim tmpY As Integer

                If mBoss.MdiParent.DisplayRectangle.Bottom < (mBoss.Top + mBoss.Height) Then

                    ' The parent is cast to Form1 so its toolbar height can be subtracted from the
                    ' usable bottom edge.
                    tmpY = mBoss.MdiParent.DisplayRectangle.Bottom + mBoss.MdiParent.Top - CType(mBoss.MdiParent, Form1).GetToolbarHeight()

                    ' For example, with Top 400, Height 350 and tmpY 670: 400 + 350 − 670 = 80, so
                    ' Top becomes 320 and the bottom lands at 670.
                    mBoss.Top -= (mBoss.Top + mBoss.Height - tmpY)
                End If
            End If

        Else                                            ' When 2D Gaussian is unchecked...
            ' Unchecking only re-enables the locked checkboxes. They stay checked until the user
            ' clears them.
            PeakPowerDensityCheckBox.Enabled = True
            PeakToAverageCheckBox.Enabled = True
            CentroidCheckBox.Enabled = True
            LocationXCheckBox.Enabled = True
            LocationYCheckBox.Enabled = True
            FourSigmaCheckBox.Enabled = True
            XCheckBox.Enabled = True
            YCheckBox.Enabled = True
            EllipseMajorCheckBox.Enabled = True
            EllipseMinorCheckBox.Enabled = True
        End If
        ' Raised in both branches, so the owner rebuilds its results after the Gaussian choice
        ' changes.
        RaiseEvent CheckboxChecked()

    End Sub


End Class
