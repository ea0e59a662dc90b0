Partial Friend Class ControlPanel
    Inherits System.Windows.Forms.Form

    Protected WithEvents mVideoSource As CALVATRA.Video.VideoSource

    ''' <summary>
    ''' Both the integer exposure settings and their double counterparts start at zero, and the X
    ''' scaling factor at one.
    ''' </summary>
    Protected Overridable Sub NewInitialization()
        mSCursor.Add("0", mDefaultCursor)

        'disable controls which are not implemented yet
        Me.AverageFramesNumericUpDown.Enabled = False
        Me.FramesLabel1.Enabled = False
        Me.SpatialFilteringCaptionLabel.Enabled = False
        Me.SpatialFilteringLabel.Enabled = False
        Me.AutomaticZeroCaptionLabel.Enabled = False
        Me.AutomaticZeroLabel.Enabled = False

        'set control properities
        Me.FramesIntegerTextBox.MinValue = 1
        ' The floor of 1 keeps the frame count positive; the default of 32 lies above it.
        Me.FramesIntegerTextBox.Value = 32

        Me.BufferSizeIntegerTextBox.MinValue = 1

        'set default values of controls
        Me.DarkLevelSettingIntegerTextBox.Value = 0
        Me.GainSettingIntegerTextBox.Value = 0
        Me.ShutterSettingIntegerTextBox.Value = 0
        ' Buffer size starts at 10, within the floor of 1 set above.
        Me.BufferSizeIntegerTextBox.Value = 10

        Me.DarkLevelLevelDoubleTextBox.Value = 0
        Me.GainDoubleTextBox.Value = 0
        Me.ShutterSpeedDoubleTextBox.Value = 0
        ' A scaling factor of 1 leaves a multiplied size unchanged.
        Me.ScalingFactorDoubleTextBox.Value = 1
    End Sub


    ''' <summary>
    ''' Fills tbl with the panel layout in three independent Try blocks. Hashtable.Add throws if a
    ''' key is already present, so tbl should arrive without these keys. A throw ends only the block
    ''' it occurs in and drops that block's remaining entries, while the later blocks still run.
    ''' </summary>
    Protected Overridable Sub InitPack(ByVal tbl As Hashtable)
        Try
            tbl.Add("Left", Me.Left)
            tbl.Add("Top", Me.Top)
            tbl.Add("DefaultCursorX", Me.mDefaultCursor.X)
            tbl.Add("DefaultCursorY", Me.mDefaultCursor.Y)
            ' Contains reports whether the page is currently in the tab control, so a removed tab
            ' is saved as False.
            tbl.Add("CameraFormatTab", TabControl1.Controls.Contains(CameraFormatTabPage))
            tbl.Add("CameraExposureTab", TabControl1.Controls.Contains(CameraExposureTabPage))
            tbl.Add("NoiseTab", TabControl1.Controls.Contains(NoiseTabPage))
            tbl.Add("VideoTab", TabControl1.Controls.Contains(VideoTabPage))
            tbl.Add("RegionOfInterestTab", TabControl1.Controls.Contains(RegionOfInterestTabPage))
            Dim I As Integer = mOpticalScalingFactorMode
            tbl.Add("OpticalScalingFactorMode", I)

            ' SelectedIndex is -1 when nothing is selected, and that -1 is stored unchanged.
            tbl.Add("EnlargedReduced", Me.EnlargedReducedComboBox.SelectedIndex)
            tbl.Add("ScalingFactorX", Me.ScalingFactorDoubleTextBox.Value)
            tbl.Add("EnlargedReducedY", Me.EnlargedReducedYComboBox.SelectedIndex)
            tbl.Add("ScalingFactorY", Me.ScalingFactorYDoubleTextBox.Value)
            tbl.Add("RegionOfInterestCenter", Me.ROICenterComboBox.SelectedIndex)
            tbl.Add("RegionOfInterestEnable", Me.ROIEnableCheckBox.Checked)
            tbl.Add("RegionOfInterestCenterX", Me.ROICenterXDoubleTextBox.Value)
            tbl.Add("RegionOfInterestCenterY", Me.ROICenterYDoubleTextBox.Value)
            tbl.Add("RegionOfInterestSizeX", Me.ROISizeXDoubleTextBox.Value)
            tbl.Add("RegionOfInterestSizeY", Me.ROISizeYDoubleTextBox.Value)
        Catch ex As Exception
            ' The exception is logged only when both LogErrors and LogExceptions are set; either
            ' way it is swallowed, and the tag names the block that failed.
            If LogErrors And LogExceptions Then LogExceptionToErrorLog(ex, Me, "InitPack 0")
        End Try

        Try
            Dim I As Integer = 0
            ' Each Display gets its own nested Hashtable holding Type, Key and whatever D.InitPack
            ' adds, kept apart from the panel's own keys.
            For Each dict As DictionaryEntry In mSControlObject
                If TypeOf dict.Value Is Display Then
                    Dim D As Display = dict.Value
                    Dim T As New Hashtable
                    ' Split with a limit of 2 cuts only at the first comma, and s(0) is the text
                    ' before it: "A,B,C" gives "A", while a string without a comma is kept whole.
                    Dim s() As String = D.ToString.Split(",".ToCharArray, 2)
                    T.Add("Type", s(0))
                    T.Add("Key", dict.Key)
                    D.InitPack(T)
                    ' The counter rises only for Display entries, so numbering has no gaps: a
                    ' Display, a non-Display and a Display in key order give Object0 and Object1.
                    tbl.Add("Object" & CStr(I), T)
                    I += 1
                End If
            Next
        Catch ex As Exception
            If LogErrors And LogExceptions Then LogExceptionToErrorLog(ex, Me, "InitPack 1")
        End Try

        Try
            tbl.Add("AverageFrames", Me.AverageFramesComboBox.SelectedIndex)
            ' NumericUpDown.Value is a Decimal and is stored as one, even though this control is
            ' disabled at startup.
            tbl.Add("AverageFramesNumeric", Me.AverageFramesNumericUpDown.Value)

            tbl.Add("ContinuousPlay", Me.ContinuousPlayCheckBox.Checked)
            tbl.Add("PlaybackSpeed", PlaybackSpeed)
        Catch ex As Exception
            If LogErrors And LogExceptions Then LogExceptionToErrorLog(ex, Me, "InitPack 2")
        End Try
    End Sub
End Class
