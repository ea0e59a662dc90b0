Imports CALVATRA.Video
Imports System.Runtime.InteropServices

Partial Friend Class ControlPanel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Raised last by both scaling-factor handlers, after the ROI boxes and both stored factors are
    ''' updated, so a handler that calls getScalingFactor reads the new values.
    ''' </summary>
    Friend Event RegionOfInterestChangedEvent As RegionOfInterestChangedEventEventHandler

    ' Cameras can have several display methods. This collection is used to manage them.

    Private Sub AddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButton.Click
        ' Shown modally with this form as owner; the tabs are added by the dialog's events handled
        ' below.
        mAddDlg.ShowDialog(Me)
    End Sub

    Private Sub HideButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HideButton.Click
        Hide()
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        ' Each time the exposure tab is selected its controls are reloaded from the newest raw
        ' frame, not from the values set at initialization.
        If TabControl1.SelectedTab Is CameraExposureTabPage Then
            RefreshControl(CameraProperty.Shutter)
            RefreshControl(CameraProperty.Gain)
            RefreshControl(CameraProperty.DarkLevel)
        End If
    End Sub


    ''' <summary>
    ''' Empty here; an overridable hook for the format tab.
    ''' </summary>
    Protected Overridable Sub InitializeCameraFormatTabPage()
    End Sub

#Region " Camera Exposure tab "

    Private Sub mAddDlg_AddCameraFormat() Handles mAddDlg.AddCameraFormat
        ' Layout is suspended so adding and selecting the page are laid out once; the page is
        ' added only if absent, so repeated events never add it twice.
        TabControl1.SuspendLayout()
        If Not TabControl1.Controls.Contains(CameraFormatTabPage) Then TabControl1.Controls.Add(CameraFormatTabPage)
        TabControl1.SelectedTab = CameraFormatTabPage
        TabControl1.ResumeLayout()
        ' Disabling the dialog button keeps the tab from being requested again while it is shown.
        mAddDlg.CameraFormatButton.Enabled = False
    End Sub

    ''' <summary>
    ''' Indices 0 and 1 set one factor for both axes; 2 and 3 set only X and switch to Full mode.
    ''' Enlarged shows the magnification and Reduced its reciprocal: with XMagnification 4, index 1
    ''' shows 0.25, which the X handler inverts back to 4.
    ''' </summary>
    Private Sub EnlargedReducedComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EnlargedReducedComboBox.SelectedIndexChanged
        mbOpticalYUpdate = False
        If EnlargedReducedComboBox.SelectedIndex = 0 Then
            ScalingFactorDoubleTextBox.Value = mVideoSource.XMagnification
            If mOpticalScalingFactorMode = OpticalScalingMode.Full Then
                ' Still in Full mode, the Y handler is fed the X magnification, in the form the Y
                ' list reads it, so the Y magnification, Y displays and Y ROI boxes move onto it
                ' before the Y controls are hidden.
                ScalingFactorYDoubleTextBox_ValueChanged(If(EnlargedReducedYComboBox.SelectedIndex = 0, mVideoSource.XMagnification, 1 / mVideoSource.XMagnification))
                DisplayOpticalScalingFactorControls(OpticalScalingMode.Simple)
                ' The mode is switched only after the Y catch-up, so the X handler at the end runs
                ' under Simple and sets both axes.
                mOpticalScalingFactorMode = OpticalScalingMode.Simple
            End If
        ElseIf EnlargedReducedComboBox.SelectedIndex = 1 Then
            ScalingFactorDoubleTextBox.Value = 1 / mVideoSource.XMagnification
            If mOpticalScalingFactorMode = OpticalScalingMode.Full Then
                ScalingFactorYDoubleTextBox_ValueChanged(If(EnlargedReducedYComboBox.SelectedIndex = 0, mVideoSource.XMagnification, 1 / mVideoSource.XMagnification))
                DisplayOpticalScalingFactorControls(OpticalScalingMode.Simple)
                mOpticalScalingFactorMode = OpticalScalingMode.Simple
            End If
        ElseIf EnlargedReducedComboBox.SelectedIndex = 2 Then
            ScalingFactorDoubleTextBox.Value = mVideoSource.XMagnification
            If mOpticalScalingFactorMode = OpticalScalingMode.Simple Then
                ' Entering Full mode, Y starts equal to X; both Value and Text are copied.
                ScalingFactorYDoubleTextBox.Value = ScalingFactorDoubleTextBox.Value
                ScalingFactorYDoubleTextBox.Text = ScalingFactorDoubleTextBox.Text
                DisplayOpticalScalingFactorControls(OpticalScalingMode.Full)
                ' Matching the Y list to Enlarged; with mbOpticalYUpdate False the Y handler, if
                ' the index change fires it, reprocesses the copied value instead of loading
                ' YMagnification.
                EnlargedReducedYComboBox.SelectedIndex = 0
                mOpticalScalingFactorMode = OpticalScalingMode.Full
            End If
        ElseIf EnlargedReducedComboBox.SelectedIndex = 3 Then
            ScalingFactorDoubleTextBox.Value = 1 / mVideoSource.XMagnification
            If mOpticalScalingFactorMode = OpticalScalingMode.Simple Then
                ScalingFactorYDoubleTextBox.Value = ScalingFactorDoubleTextBox.Value
                ScalingFactorYDoubleTextBox.Text = ScalingFactorDoubleTextBox.Text
                DisplayOpticalScalingFactorControls(OpticalScalingMode.Full)
                ' Reduced on X pairs with Reduced on Y, so the copied reciprocal is read the same
                ' way on both axes.
                EnlargedReducedYComboBox.SelectedIndex = 1
                mOpticalScalingFactorMode = OpticalScalingMode.Full
            End If
        End If
        ' The X handler is called directly so the chosen index is applied through the same path as
        ' a typed value.
        ScalingFactorDoubleTextBox_ValueChanged(ScalingFactorDoubleTextBox.Value)
        ' In Full mode Y is also reapplied, because a WinForms ComboBox raises no
        ' SelectedIndexChanged when the index it is given is already selected.
        If mOpticalScalingFactorMode = OpticalScalingMode.Full Then ScalingFactorYDoubleTextBox_ValueChanged(ScalingFactorYDoubleTextBox.Value)
        ' Restored so an index picked by the user in the Y list loads the Y text box from
        ' YMagnification.
        mbOpticalYUpdate = True
    End Sub

    Private Sub EnlargedReducedYComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EnlargedReducedYComboBox.SelectedIndexChanged
        ' Only for a user change: index 0 shows YMagnification, otherwise its reciprocal, e.g.
        ' YMagnification 5 gives 0.2.
        If mbOpticalYUpdate Then
            If EnlargedReducedYComboBox.SelectedIndex = 0 Then
                ScalingFactorYDoubleTextBox.Value = mVideoSource.YMagnification
            Else
                ScalingFactorYDoubleTextBox.Value = 1 / mVideoSource.YMagnification
            End If
        End If
        ' Runs whether or not the flag is set, so a change made from the X handler is still
        ' applied.
        ScalingFactorYDoubleTextBox_ValueChanged(ScalingFactorYDoubleTextBox.Value)

    End Sub

    ''' <summary>
    ''' Converts the displayed value to a magnification, pushes it to the displays and the video
    ''' source, rescales the cursor and the ROI minimum, format and values, then stores the factor
    ''' and raises the event. UpdateROITextValues needs the old mdScalingFactorX, so the assignment
    ''' to it comes after.
    ''' </summary>
    Private Sub ScalingFactorDoubleTextBox_ValueChanged(ByVal value As Double) Handles ScalingFactorDoubleTextBox.ValueChanged
        Dim dNew As Double
        Dim dOldMagnification As Double
        Dim dFactor As Double
        Dim dScale As Double

        ' A zero entry becomes 1, keeping the reciprocal below and the ROI divisions finite.
        If value = 0 Then
            ScalingFactorDoubleTextBox.Text = CStr(1)
            ScalingFactorDoubleTextBox.Value = 1
            value = 1
        End If

        ' Even indices take the value as a magnification, odd ones invert it: index 3 with 0.5
        ' gives dNew 2.
        If EnlargedReducedComboBox.SelectedIndex = 0 Then
            dNew = value
        ElseIf EnlargedReducedComboBox.SelectedIndex = 1 Then
            dNew = 1 / value
        ElseIf EnlargedReducedComboBox.SelectedIndex = 2 Then
            dNew = value
        ElseIf EnlargedReducedComboBox.SelectedIndex = 3 Then
            dNew = 1 / value
        End If

        'notify every single display window 
        If mOpticalScalingFactorMode = OpticalScalingMode.Simple Then
            ' In Simple mode the displays get the same factor for both axes.
            SetAllDisplaysNewScalingFactor(dNew, dNew)
            If Not IsNothing(mVideoSource) Then
                ' Work is done only on a real change. The cursor scales by old/new: magnification
                ' 2 to 4 gives dFactor 0.5, so cursor X 100 becomes 50.
                If dNew <> mVideoSource.XMagnification Then
                    dOldMagnification = mVideoSource.XMagnification
                    mVideoSource.XMagnification = dNew
                    mVideoSource.YMagnification = mVideoSource.XMagnification
                    dFactor = dOldMagnification / dNew
                    mDefaultCursor.X = mDefaultCursor.X * dFactor
                    mDefaultCursor.Y = mDefaultCursor.Y * dFactor
                End If
            End If
            ' update min
            ROISizeXDoubleTextBox.MinValue = (ROISizeXDoubleTextBox.MinValue * mdScalingFactorX) / dNew
            ' The smallest ROI size keeps its physical extent by scaling with old/new factor: a
            ' minimum of 0.01 at factor 1 becomes 0.001 at factor 10. Y uses its own stored
            ' factor, which may differ from X when leaving Full mode.
            ROISizeYDoubleTextBox.MinValue = (ROISizeYDoubleTextBox.MinValue * mdScalingFactorY) / dNew
        Else
            ' In Full mode only X changes; the displays keep the stored Y factor.
            SetAllDisplaysNewScalingFactor(dNew, mdScalingFactorY)
            If Not IsNothing(mVideoSource) Then
                If dNew <> mVideoSource.XMagnification Then
                    ' Same old/new ratio as in Simple mode, applied to cursor X only.
                    dScale = mVideoSource.XMagnification / dNew
                    mVideoSource.XMagnification = dNew
                    mDefaultCursor.X = mDefaultCursor.X * dScale
                End If
            End If
            ' update minimum size of ROISize
            ROISizeXDoubleTextBox.MinValue = (ROISizeXDoubleTextBox.MinValue * mdScalingFactorX) / dNew
        End If


        'Change the format string of the ROI controls to reflect scaling factor
        UpdateROIStringFormat()

        ' Update ROI textbox values
        If mOpticalScalingFactorMode = OpticalScalingMode.Simple Then
            ' Both ROI axes are converted from the still-stored old factors to the new one.
            UpdateROITextValues(dNew, dNew)
        Else
            UpdateROITextValues(dNew, mdScalingFactorY)
        End If

        ' update current scaling factor value
        mdScalingFactorX = dNew

        ' Simple mode keeps the two stored factors equal.
        If mOpticalScalingFactorMode = OpticalScalingMode.Simple Then mdScalingFactorY = dNew
        ' Raised after every value and format is updated.
        RaiseEvent RegionOfInterestChangedEvent()

    End Sub

    ''' <summary>
    ''' The Y counterpart of the X handler; it runs regardless of mode and passes the stored X
    ''' factor through unchanged.
    ''' </summary>
    Private Sub ScalingFactorYDoubleTextBox_ValueChanged(ByVal value As Double) Handles ScalingFactorYDoubleTextBox.ValueChanged
        Dim dNew As Double
        Dim dOldMagnification As Double
        Dim dFactor As Double

        ' A zero entry becomes 1, as on X, so the reciprocal and the ROI divisions stay finite.
        If value = 0 Then
            ScalingFactorYDoubleTextBox.Text = CStr(1)
            ScalingFactorYDoubleTextBox.Value = 1
            value = 1
        End If

        ' Index 0 takes the value as it stands; any other index inverts it, e.g. 0.2 shown as
        ' Reduced gives dNew 5.
        If EnlargedReducedYComboBox.SelectedIndex = 0 Then
            dNew = value
        Else
            dNew = 1 / value
        End If

        SetAllDisplaysNewScalingFactor(mdScalingFactorX, dNew)
        If Not IsNothing(mVideoSource) Then
            ' Cursor Y scales by old/new: magnification 3 to 6 gives dFactor 0.5, halving cursor
            ' Y.
            If dNew <> mVideoSource.YMagnification Then
                dOldMagnification = mVideoSource.YMagnification
                mVideoSource.YMagnification = dNew
                dFactor = dOldMagnification / dNew
                mDefaultCursor.Y = mDefaultCursor.Y * dFactor
            End If
        End If

        'update the possible minimum value of the ROI
        ROISizeYDoubleTextBox.MinValue = (ROISizeYDoubleTextBox.MinValue * mdScalingFactorY) / dNew

        'Change the format string of the ROI controls to reflect scaling factor
        UpdateROIStringFormat()

        ' Update ROI textbox values
        UpdateROITextValues(mdScalingFactorX, dNew)

        ' update current y scaling factor value
        mdScalingFactorY = dNew
        ' The stored Y factor is updated before this event, so listeners read it.
        RaiseEvent RegionOfInterestChangedEvent()
    End Sub

    ''' <summary>
    ''' Chooses decimal places from each axis's ROI minimum size so that the smallest allowed size
    ''' stays visible: below 0.000001 ten places, below 0.001 seven, otherwise three. A minimum of
    ''' 0.0005 gives "0.#######". Callers update the minimum first.
    ''' </summary>
    Private Sub UpdateROIStringFormat()

        If ROISizeXDoubleTextBox.MinValue < 0.000001 Then
            ROICenterXDoubleTextBox.FormatString = "0.##########"
            ROISizeXDoubleTextBox.FormatString = "0.##########"
        ElseIf ROISizeXDoubleTextBox.MinValue < 0.001 Then
            ROICenterXDoubleTextBox.FormatString = "0.#######"
            ROISizeXDoubleTextBox.FormatString = "0.#######"
        Else
            ROICenterXDoubleTextBox.FormatString = "0.###"
            ROISizeXDoubleTextBox.FormatString = "0.###"
        End If

        If ROISizeYDoubleTextBox.MinValue < 0.000001 Then
            ROICenterYDoubleTextBox.FormatString = "0.##########"
            ROISizeYDoubleTextBox.FormatString = "0.##########"
        ElseIf ROISizeYDoubleTextBox.MinValue < 0.001 Then
            ROICenterYDoubleTextBox.FormatString = "0.#######"
            ROISizeYDoubleTextBox.FormatString = "0.#######"
        Else
            ROICenterYDoubleTextBox.FormatString = "0.###"
            ROISizeYDoubleTextBox.FormatString = "0.###"
        End If

    End Sub

    ''' <summary>
    ''' Converts ROI center and size from the stored factor to the new one as value × old / new: a
    ''' center of 100 at factor 1 becomes 25 at factor 4. An axis whose factor has not changed is
    ''' left alone, and both Text and Value are set.
    ''' </summary>
    Private Sub UpdateROITextValues(ByVal dmX As Double, ByVal dmY As Double)

        'Update the center and size x value in Region Of Interest according to new scaling factor
        Dim dNewValue As Double
        If dmX <> mdScalingFactorX Then
            dNewValue = ROICenterXDoubleTextBox.Value * mdScalingFactorX / dmX
            ROICenterXDoubleTextBox.Text = dNewValue.ToString
            ROICenterXDoubleTextBox.Value = dNewValue
            dNewValue = ROISizeXDoubleTextBox.Value * mdScalingFactorX / dmX
            ROISizeXDoubleTextBox.Text = dNewValue.ToString
            ROISizeXDoubleTextBox.Value = dNewValue
        End If
        'Update the center and size y value in Region Of Interest according to new scaling factor
        If dmY <> mdScalingFactorY Then
            dNewValue = ROICenterYDoubleTextBox.Value * mdScalingFactorY / dmY
            ROICenterYDoubleTextBox.Text = dNewValue.ToString
            ROICenterYDoubleTextBox.Value = dNewValue
            dNewValue = ROISizeYDoubleTextBox.Value * mdScalingFactorY / dmY
            ROISizeYDoubleTextBox.Text = dNewValue.ToString
            ROISizeYDoubleTextBox.Value = dNewValue
        End If
    End Sub

    ''' <summary>
    ''' Returns the stored magnifications, which already have the Reduced reciprocal applied.
    ''' </summary>
    Friend Sub getScalingFactor(ByRef dValueX As Double, ByRef dValueY As Double)
        dValueX = mdScalingFactorX
        dValueY = mdScalingFactorY
    End Sub

    ''' <summary>
    ''' True only in Full mode, where Y has its own factor.
    ''' </summary>
    Friend ReadOnly Property IsDistinctOpticalScalingFactorMode() As Boolean
        Get
            If mOpticalScalingFactorMode = OpticalScalingMode.Full Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property


    ''' <summary>
    ''' Changes only visibility; callers set mOpticalScalingFactorMode themselves.
    ''' </summary>
    Protected Sub DisplayOpticalScalingFactorControls(ByVal value As OpticalScalingMode)
        If value = OpticalScalingMode.Simple Then
            EnlargedReducedYComboBox.Hide()
            ScalingFactorYDoubleTextBox.Hide()
            TimesYLabel.Hide()
        Else
            EnlargedReducedYComboBox.Show()
            ScalingFactorYDoubleTextBox.Show()
            TimesYLabel.Show()
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the X list, restoring the previous index. Enabling adds the X-only entries at
    ''' indices 2 and 3; disabling removes them and hides the Y controls.
    ''' </summary>
    Friend Sub EnableDisableDistinctOpticalScalingFactor(ByVal bEnable As Boolean)

        Dim iCurrentIndex As Integer = EnlargedReducedComboBox.SelectedIndex

        If bEnable Then
            EnlargedReducedComboBox.Items.Clear()

            EnlargedReducedComboBox.Items.Add("Beam Enlarged")
            EnlargedReducedComboBox.Items.Add("Beam Reduced")
            EnlargedReducedComboBox.Items.Add("Beam Enlarged - X")
            EnlargedReducedComboBox.Items.Add("Beam Reduced - X")

            EnlargedReducedComboBox.SelectedIndex = iCurrentIndex
        Else
            DisplayOpticalScalingFactorControls(OpticalScalingMode.Simple)

            EnlargedReducedComboBox.Items.Clear()

            EnlargedReducedComboBox.Items.Add("Beam Enlarged")
            EnlargedReducedComboBox.Items.Add("Beam Reduced")

            ' Indices 2 and 3 no longer exist after disabling, so they map to Beam Enlarged;
            ' assigning index 0 runs the X handler, which in Full mode copies X to Y and returns
            ' to Simple.
            If iCurrentIndex = 2 Or iCurrentIndex = 3 Then
                EnlargedReducedComboBox.SelectedIndex = 0
            Else
                EnlargedReducedComboBox.SelectedIndex = iCurrentIndex
            End If
        End If
    End Sub

    ''' <summary>
    ''' Walks mSControlObject, late-binding each entry's value, and forwards the factors only to
    ''' TwoDPicture and CWAX3DGraph displays. An error on one entry is logged and the loop
    ''' continues; the outer catch logs a failure of the enumeration itself.
    ''' </summary>
    Friend Sub SetAllDisplaysNewScalingFactor(ByVal dValueX As Double, ByVal dValueY As Double)
        Dim de As Object
        Dim dd As Display
        Try
            For Each de In mSControlObject
                Try
                    dd = de.value
                    If TypeOf dd Is TwoDPicture Or TypeOf dd Is CWAX3DGraph Then
                        dd.SetScalingFactorChanged(dValueX, dValueY)
                    End If
                Catch ex As Exception
                    If LogErrors And LogExceptions Then LogExceptionToErrorLog(ex, Me, "SetAllDisplaysNewScalingFactor 0")
                End Try
            Next
        Catch ex As Exception
            If LogErrors And LogExceptions Then LogExceptionToErrorLog(ex, Me, "SetAllDisplaysNewScalingFactor 1")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the width of the last TwoDPicture in sorted-list order, since each match overwrites
    ''' the earlier one; with none found, or a width of 0, the form's width is used. The return type
    ''' is undeclared, so the result comes back as Object.
    ''' </summary>
    Public Function GetPosForMsqr()
        Dim nVal As Integer
        Dim de As Object
        Dim dd As Display
        Try
            For Each de In mSControlObject
                Try
                    dd = de.value
                    If TypeOf dd Is TwoDPicture Then
                        nVal = CType(dd, TwoDPicture).Size.Width
                    End If
                Catch ex As Exception
                    If LogErrors And LogExceptions Then LogExceptionToErrorLog(ex, Me, "GetPosForMsqr 0")
                End Try
            Next
        Catch ex As Exception
            If LogErrors And LogExceptions Then LogExceptionToErrorLog(ex, Me, "GetPosForMsqr 1")
        End Try

        If nVal = 0 Then
            nVal = Me.Size.Width
        End If

        Return nVal
    End Function


    ''' <summary>
    ''' Overridable; the base version only initializes the shutter, gain and dark level controls.
    ''' </summary>
    Protected Overridable Sub InitializeCameraExposureTabPage()
        InitializeCameraPropertiesControl()
    End Sub

    ''' <summary>
    ''' Adds the exposure page only if absent, selects it and disables the dialog button so it
    ''' cannot be requested twice.
    ''' </summary>
    Private Sub mAddDlg_AddCameraExposure() Handles mAddDlg.AddCameraExposure
        TabControl1.SuspendLayout()
        If Not TabControl1.Controls.Contains(CameraExposureTabPage) Then TabControl1.Controls.Add(CameraExposureTabPage)
        TabControl1.SelectedTab = CameraExposureTabPage
        TabControl1.ResumeLayout()
        mAddDlg.CameraExposureButton.Enabled = False
    End Sub

    Protected Sub InitializeCameraPropertiesControl()
        InitializeControl(CameraProperty.Shutter)
        InitializeControl(CameraProperty.Gain)
        InitializeControl(CameraProperty.DarkLevel)
    End Sub

    ''' <summary>
    ''' Takes the setting from the last entry of RawFrame, the one with the highest key, so RawFrame
    ''' must hold at least one frame; nothing happens while mVideoSource is Nothing.
    ''' </summary>
    Protected Overridable Sub RefreshControl(ByVal camProperty As CameraProperty)

        If Not IsNothing(mVideoSource) Then
            Dim setting As SettingStruct
            Dim rawFrameSortedList As SortedList
            rawFrameSortedList = mVideoSource.RawFrame
            Dim listned As Integer = rawFrameSortedList.Count
            Dim rawFrame As VideoFrame
            rawFrame = CType(rawFrameSortedList.GetByIndex(listned - 1), VideoFrame)
            setting = CType(CType(rawFrame, Frame).Setting(camProperty), SettingStruct)
            RefreshControl(camProperty, setting)
        End If

    End Sub

    ''' <summary>
    ''' Copies a setting's raw value to the track bar and setting box and its physical value to the
    ''' physical box. A track bar raises ArgumentOutOfRangeException for a value outside
    ''' Minimum..Maximum; only the shutter case catches and logs this, so its text boxes still
    ''' update.
    ''' </summary>
    Protected Sub RefreshControl(ByVal camProperty As CameraProperty, ByVal setting As SettingStruct)

        If camProperty = CameraProperty.Shutter Then

            Try
                ShutterTrackBar.Value = setting.Value
            Catch ex As Exception
                If LogErrors And LogExceptions Then LogExceptionToErrorLog(ex, Me, "RefreshControl")
            End Try
            ShutterSettingIntegerTextBox.Value = setting.Value
            ShutterSpeedDoubleTextBox.Value = setting.Physical

        ElseIf camProperty = CameraProperty.Gain Then

            GainTrackBar.Value = setting.Value
            GainSettingIntegerTextBox.Value = setting.Value
            GainDoubleTextBox.Value = setting.Physical

        ElseIf camProperty = CameraProperty.DarkLevel Then

            DarkLevelTrackBar.Value = setting.Value
            DarkLevelSettingIntegerTextBox.Value = setting.Value

            If Not mVideoSource Is Nothing Then
                ' The dark level's physical value is divided by 64 at 10 bits and by 16 at 12
                ' bits: a physical 640 at 10 bits shows 10. Other bit depths leave the box
                ' unchanged.
                If mVideoSource.NumberOfBits = 8 Then
                    DarkLevelLevelDoubleTextBox.Value = setting.Physical
                ElseIf mVideoSource.NumberOfBits = 10 Then
                    DarkLevelLevelDoubleTextBox.Value = setting.Physical / 64
                ElseIf mVideoSource.NumberOfBits = 12 Then
                    DarkLevelLevelDoubleTextBox.Value = setting.Physical / 16
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reads the newest frame's setting, as in RefreshControl, and adds the grey-level count
    ''' 2^bits, e.g. 12 bits gives 4096, shown as "/4096".
    ''' </summary>
    Protected Overridable Sub InitializeControl(ByVal camProperty As CameraProperty)

        If Not IsNothing(mVideoSource) Then
            Dim numberOfBits As Integer
            Dim greyLevels As Integer
            Dim setting As SettingStruct
            Dim rawFrameSortedList As SortedList
            rawFrameSortedList = mVideoSource.RawFrame
            Dim listned As Integer = rawFrameSortedList.Count
            Dim rawFrame As VideoFrame
            rawFrame = CType(rawFrameSortedList.GetByIndex(listned - 1), VideoFrame)
            setting = CType(CType(rawFrame, Frame).Setting(camProperty), SettingStruct)
            numberOfBits = mVideoSource.NumberOfBits
            greyLevels = CInt(2 ^ numberOfBits)
            InitializeControl(camProperty, setting, greyLevels)

        End If

    End Sub

    ''' <summary>
    ''' Sets labels and ranges before SetAuto and RefreshControl, because RefreshControl assigns
    ''' track bar values that must lie inside the new Minimum..Maximum. Called without greyLevels,
    ''' the dark level label reads "/0".
    ''' </summary>
    Protected Overridable Sub InitializeControl(ByVal camProperty As CameraProperty, ByVal setting As SettingStruct, Optional ByVal greyLevels As Integer = 0)

        If camProperty = CameraProperty.Shutter Then

            ShutterMinLabel.Text = setting.Min.ToString
            ShutterMaxLabel.Text = setting.Max.ToString

            'set state of control
            ShutterTrackBar.Minimum = setting.Min
            ShutterTrackBar.Maximum = setting.Max

            ShutterSettingIntegerTextBox.MinValue = setting.Min
            ShutterSettingIntegerTextBox.MaxValue = setting.Max
            ' Only the lower bound of the physical shutter box is set; its upper bound is left as
            ' it is.
            ShutterSpeedDoubleTextBox.MinValue = 0

        ElseIf camProperty = CameraProperty.Gain Then

            GainMinLabel.Text = setting.Min.ToString
            GainMaxLabel.Text = setting.Max.ToString

            'set state of control
            GainTrackBar.Minimum = setting.Min
            GainTrackBar.Maximum = setting.Max

            GainSettingIntegerTextBox.MinValue = setting.Min
            GainSettingIntegerTextBox.MaxValue = setting.Max

        ElseIf camProperty = CameraProperty.DarkLevel Then

            DarkLevelMinLabel.Text = setting.Min.ToString
            DarkLevelMaxLabel.Text = setting.Max.ToString

            'set state of control
            DarkLevelTrackBar.Minimum = setting.Min
            DarkLevelTrackBar.Maximum = setting.Max

            DarkLevelSettingIntegerTextBox.MinValue = setting.Min
            DarkLevelSettingIntegerTextBox.MaxValue = setting.Max
            DarkLevelLevelDoubleTextBox.MinValue = 0
            DarkLevelFractionLabel.Text = "/" & greyLevels.ToString
            ' A dark level maximum of 0 hides the whole dark level group.
            If setting.Max = 0 Then DarkLevelGroupBox.Hide()

        End If

        SetAuto(camProperty, setting.Auto)
        RefreshControl(camProperty, setting)

    End Sub

    ''' <summary>
    ''' Ticks the auto box and disables the manual inputs while auto is on. Only the dark level
    ''' track bar is disabled; the shutter and gain track bars stay enabled.
    ''' </summary>
    Protected Overridable Sub SetAuto(ByVal camProperty As CameraProperty, ByVal b As Boolean)

        If camProperty = CameraProperty.Shutter Then
            ShutterAutoCheckBox.Checked = b
            ShutterSettingIntegerTextBox.Enabled = Not b
            ShutterSpeedDoubleTextBox.Enabled = Not b
        ElseIf camProperty = CameraProperty.Gain Then
            GainAutoCheckBox.Checked = b
            GainSettingIntegerTextBox.Enabled = Not b
            GainDoubleTextBox.Enabled = Not b
        ElseIf camProperty = CameraProperty.DarkLevel Then
            DarkLevelAutoCheckBox.Checked = b
            DarkLevelSettingIntegerTextBox.Enabled = Not b
            DarkLevelLevelDoubleTextBox.Enabled = Not b
            DarkLevelTrackBar.Enabled = Not b
        End If

    End Sub


#End Region

#Region " Noise tab "
    Protected Overridable Sub InitializeNoiseTabPage()
        FillAverageFramesComboBox()
        ' Selecting index 0 runs AverageFramesComboBox_SelectedIndexChanged, which writes to
        ' mVideoSource, so mVideoSource must be assigned before this runs.
        AverageFramesComboBox.SelectedIndex = 0
    End Sub

    Protected Overridable Sub UpdateWillTake()
        Dim willTakeTime As Double
        Dim message As String
        ' Frame count over frame rate, shown to two significant digits: 60 frames at 30 per second
        ' gives "Will take 2 sec.".
        willTakeTime = FramesIntegerTextBox.Value / mVideoSource.FrameRate
        message = "Will take " & willTakeTime.ToString("g2") & " sec."
        WillTakeLabel.Text = message
    End Sub

    ''' <summary>
    ''' Adds the noise page only if absent, selects it and disables the dialog button until the tab
    ''' is hidden again.
    ''' </summary>
    Private Sub AddDlg_AddNoiseControl() Handles mAddDlg.AddNoiseControl
        TabControl1.SuspendLayout()
        If Not TabControl1.Controls.Contains(NoiseTabPage) Then TabControl1.Controls.Add(NoiseTabPage)
        TabControl1.SelectedTab = NoiseTabPage
        TabControl1.ResumeLayout()
        mAddDlg.NoiseControlButton.Enabled = False
    End Sub

    Private Sub NoiseTabHideButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoiseTabHideButton.Click
        ' Removes the page and re-enables the dialog button so the tab can be added back.
        ' A removed selected page leaves the first one selected, as on Windows; Mono would keep the
        ' old index, past the last page, and fail on it.
        If TabControl1.SelectedTab Is NoiseTabPage Then TabControl1.SelectedIndex = 0
        If TabControl1.Controls.Contains(NoiseTabPage) Then TabControl1.Controls.Remove(NoiseTabPage)
        mAddDlg.NoiseControlButton.Enabled = True
    End Sub

    ''' <summary>
    ''' Fills the list with the AveragingMethods names, with a space before each inner capital, so a
    ''' name such as "AbCd" becomes "Ab Cd". The loop runs backwards so an insertion never shifts
    ''' the letters still to be checked, and it stops at index 1, so no leading space is added.
    ''' </summary>
    Protected Sub FillAverageFramesComboBox()
        Dim enumType As Type = GetType(AveragingMethods)
        Dim eachName, largerName As String
        Dim eachChar As Integer
        For Each eachName In [Enum].GetNames(enumType)
            largerName = eachName
            For eachChar = largerName.Length - 1 To 1 Step -1
                If Char.IsUpper(largerName, eachChar) Then
                    largerName = largerName.Insert(eachChar, " ")
                End If
            Next
            ' The handler casts the list index back to AveragingMethods, so list position must
            ' match the enum value; GetNames returns names in value order.
            AverageFramesComboBox.Items.Add(largerName)
        Next
    End Sub

    ''' <summary>
    ''' Sends the chosen method to the video source and enables the frame-count controls only for
    ''' Averaging, sending the count only in that case.
    ''' </summary>
    Private Sub AverageFramesComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AverageFramesComboBox.SelectedIndexChanged
        Dim aveMode As AveragingMethods
        aveMode = CType(AverageFramesComboBox.SelectedIndex, AveragingMethods)
        mVideoSource.AveragingMethod = aveMode
        AverageFramesNumericUpDown.Enabled = aveMode = AveragingMethods.Averaging
        FramesLabel1.Enabled = aveMode = AveragingMethods.Averaging
        If aveMode = AveragingMethods.Averaging Then mVideoSource.NumberOfFramesToAverage = CInt(AverageFramesNumericUpDown.Value)
    End Sub

    ''' <summary>
    ''' Both Validated and ValueChanged push the count; only a NullReferenceException, as when
    ''' mVideoSource is Nothing, is caught and logged, and other exceptions propagate.
    ''' </summary>
    Private Sub AverageFramesNumericUpDown_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AverageFramesNumericUpDown.Validated
        Try
            mVideoSource.NumberOfFramesToAverage = CInt(AverageFramesNumericUpDown.Value)
        Catch ex As NullReferenceException
            If LogErrors And LogExceptions Then LogExceptionToErrorLog(ex, Me, "AverageFramesNumericUpDown_Validated")
        End Try
    End Sub

    ''' <summary>
    ''' Pushes the count on every step of the spinner as well as on validation.
    ''' </summary>
    Private Sub AverageFramesNumericUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AverageFramesNumericUpDown.ValueChanged
        Try
            mVideoSource.NumberOfFramesToAverage = CInt(AverageFramesNumericUpDown.Value)
        Catch ex As NullReferenceException
            If LogErrors And LogExceptions Then LogExceptionToErrorLog(ex, Me, "AverageFramesNumericUpDown_ValueChanged")
        End Try
    End Sub

    Private Sub SubtractReferenceCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubtractReferenceCheckBox.CheckedChanged
        ' Turns background subtraction on the video source on or off to match the checkbox.
        mVideoSource.BackgroundSubtractionEnableState = SubtractReferenceCheckBox.Checked
    End Sub

    Private Sub mVideoSource_SNRCount(ByVal sender As Object, ByVal e As IntegerEventArgs) Handles mVideoSource.SNRCount
        ' Shows the measurement's running count while the SNR calculation proceeds.
        SNRCountingLabel.Text = e.Value.ToString
    End Sub

    ''' <summary>
    ''' Starts the measurement; the button stays disabled until HereIsFixedPatternNoise re-enables
    ''' it, so a second run cannot start meanwhile.
    ''' </summary>
    Private Sub SNRButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SNRButton.Click
        mVideoSource.CalculateSNR()
        SNRButton.Enabled = False
    End Sub

    Private Sub mVideoSource_HereIsSNR(ByVal sender As Object, ByVal e As DoubleEventArgs) Handles mVideoSource.HereIsSNR
        ' Rounded to one decimal and converted implicitly to text; the progress counter is
        ' cleared.
        TemporalSNRLabel.Text = Math.Round(e.Value, 1)
        SNRCountingLabel.Text = String.Empty
    End Sub

    Private Sub mVideoSource_HereIsFixedPatternNoise(ByVal sender As Object, ByVal e As DoubleEventArgs) Handles mVideoSource.HereIsFixedPatternNoise
        FixedPatternNoiseLabel.Text = Math.Round(e.Value, 1)
        ' The fixed-pattern result arrives after the SNR result, so only this handler re-enables
        ' the button.
        Me.SNRButton.Enabled = True
    End Sub
#End Region


End Class
