Imports System.Threading
Imports System.Globalization

''' <summary>
''' Drives a staged M² measurement. Each video frame feeds running width averages. The Store, Skip
''' and Undo buttons move mMeasurementStage through the enum order, add samples to mM2Data and refit
''' them. Results then go to the label groups, the graph, the report matrix and the saved files.
''' </summary>
Friend Class MSquare

#Region "Class Variables"

    ''' <summary>
    ''' Update takes this mutex without waiting, and the Closing handler takes it with a timeout. A
    ''' frame that arrives while the form is closing is therefore dropped instead of touching
    ''' controls that are being torn down.
    ''' </summary>
    Private mCloseMutex As New System.Threading.Mutex()

    ''' <summary>
    ''' Only read in ReportGetInfoTextFull, where its flags are combined into a local value.
    ''' </summary>
    Private mLabelsToDisplay As New BWResults.BWLabelsToDisplay()

    ''' <summary>
    ''' Set only when a CSV file is written: the current culture or en-US, depending on
    ''' gl_bCsvLocalCulture.
    ''' </summary>
    Private mCsvCulture As System.Globalization.CultureInfo
    ''' <summary>
    ''' The field separator between CSV cells. It is the chosen culture's list separator, for
    ''' example "," for en-US, and it stays empty for fixed-width text so the same Write calls serve
    ''' both formats.
    ''' </summary>
    Private mCsvSep As String

    ''' <summary>
    ''' Gates every graph call. Startup sets it True. Closing or any exception thrown by the graph
    ''' control sets it False, after which plotting and clearing are skipped until the next Startup.
    ''' </summary>
    Private mContinuePlotting As Boolean

    ''' <summary>
    ''' True when the settings table was packed by InitPack, which lets Startup skip repositioning
    ''' the form. Startup resets it to False after one use.
    ''' </summary>
    Private mbFromOoi As Boolean = False

    ''' <summary>
    ''' Holds the stored samples and the fit. Everything shown in the result labels and on the graph
    ''' is read back from it after Calculate.
    ''' </summary>
    Private mM2Data As MSquareStats.MSquare

    ''' <summary>
    ''' Running averages of the live X and Y widths over recent frames. Store reads their Mean, so
    ''' both are cleared whenever a stage changes, keeping values from a different camera position
    ''' out of the stored sample.
    ''' </summary>
    Private mCurrentWidthX As MSquareStats.RunningAverage
    Private mCurrentWidthY As MSquareStats.RunningAverage
    ''' <summary>
    ''' Corrected camera position: the typed Z, minus one third per filter, plus the model's
    ''' laser-to-camera distance. Both ValueChanged handlers recompute it.
    ''' </summary>
    Private mCurrentZ As Double
    ''' <summary>
    ''' The Z of the last stored sample, kept so Undo can remove exactly that sample from mM2Data.
    ''' </summary>
    Private mPreviousZ As Double
    ''' <summary>
    ''' Nothing assigns 0 to a Double, so this starts at 0. It is set from a graph click in the
    ''' Gather stage, and Undo acts on it only when it is positive.
    ''' </summary>
    Private mClickedZ As Double = Nothing

    ''' <summary>
    ''' Whether the last stage transition came from Store, which added a sample, or from Skip, which
    ''' did not. Undo removes a sample only in the first case.
    ''' </summary>
    Private mStored As Boolean

    ''' <summary>
    ''' The azimuth in degrees, already formatted as text. It is shown as the angle of rotation when
    ''' the true straight-edge alignment is active.
    ''' </summary>
    Private mAzimuthAngle As String

    ''' <summary>
    ''' The path of the .chm file for the current stage, chosen by UpdateInstructions and opened by
    ''' the "More..." link.
    ''' </summary>
    Private mHelpTopic As String

    ''' <summary>
    ''' The Help folder under the application startup path, ending in a backslash so file names can
    ''' be appended directly.
    ''' </summary>
    Private strHelpPath As String

    ''' <summary>
    ''' Result texts captured from the current-measurement labels at each manual stage. They are
    ''' shown in the Curve Fitting Results box until the Gather stage, where fitted values replace
    ''' them.
    ''' </summary>
    Private mstrStoreResDivergenceX As String
    Private mstrStoreResDivergenceY As String
    Private mstrStoreResRayleighX As String
    Private mstrStoreResRayleighY As String
    Private mstrStoreResWaistWidthX As String
    Private mstrStoreResWaistWidthY As String
    Private mstrStoreResWaistLocationX As String
    Private mstrStoreResWaistLocationY As String


#End Region
#Region "Types"

    ''' <summary>
    ''' The numeric order is relied on: Store, Skip and Start advance the stage with += 1 or += 2.
    ''' Inserting or reordering members changes which stage follows which.
    ''' </summary>
    Private Enum MeasurementStage
        Stopped = 0
        DivergenceAngle
        BeamWaistx
        BeamWaisty
        RayLeighx
        RayLeighy
        Gather
    End Enum

    ''' <summary>
    ''' The manually measured waist for one axis. The Rayleigh stages need its Width to compute the
    ''' √2 target and its Location to compute the stored Rayleigh range.
    ''' </summary>
    Private Structure Waist
        Dim Measured As Boolean
        Dim Width As Double
        Dim Location As Double
    End Structure

#End Region
#Region "Class Variables, cont."

    ''' <summary>
    ''' The current wizard stage. It decides which labels update, which buttons are enabled, which
    ''' instructions are shown and what Store records.
    ''' </summary>
    Private mMeasurementStage As MeasurementStage
    ''' <summary>
    ''' The stage that was active before the last Store or Skip. Undo returns to it, and only one
    ''' level back is possible because Undo disables itself afterwards.
    ''' </summary>
    Private mPreviousStage As MeasurementStage
    Private mWaistX As Waist
    Private mWaistY As Waist

#End Region
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub
    ''' <summary>
    ''' Chains to New(supervisor) and from there to New(), so controls exist before the init table
    ''' is kept for later unpacking.
    ''' </summary>
    Public Sub New(ByVal supervisor As ControlPanel, ByVal tbl As Hashtable)
        Me.New(supervisor)
        mInitTable = tbl
    End Sub

    ''' <summary>
    ''' Fetches the video source from the supervisor. mCamera is set only when that source is a
    ''' Camera, and stays unset for other sources.
    ''' </summary>
    Friend Sub New(ByVal supervisor As ControlPanel)
        Me.New
        mSupervisor = supervisor
        mVideoSource = mSupervisor.VideoSource
        If TypeOf mVideoSource Is Video.Camera Then
            mCamera = CType(mVideoSource, Video.Camera)
        End If


        UnitsLabel.Text = "Units Microns"

        ' Both axes start in autoscale so the first plotted samples set the visible ranges.
        AxCWGraph1.Axes.Item("XAxis").AutoScale = True
        AxCWGraph1.Axes.Item("YAxis-1").AutoScale = True
        Call ClearResultsLabels()
        ' Axis items are 1-based here: item 1 is the Z axis and item 2 is the width axis.
        AxCWGraph1.Axes.Item(1).Caption = "Z-Position (mm)"
        AxCWGraph1.Axes.Item(2).Caption = "Beam Width (mm)"

        mM2Data = New MSquareStats.MSquare

        mMeasurementStage = MeasurementStage.Stopped
        ' Both averages are created with the same argument, 5, so X and Y are smoothed alike.
        mCurrentWidthX = New MSquareStats.RunningAverage(5)
        mCurrentWidthY = New MSquareStats.RunningAverage(5)

        ' Matching the instructions box to the form color makes the borderless box read as part of
        ' the form.
        InstructionsRichTextBox.BackColor = Me.BackColor
        strHelpPath = System.Windows.Forms.Application.StartupPath & "\Help\"
        ' Loads the setup instructions for the Stopped stage, which also sets mHelpTopic before
        ' any help link can be clicked.
        Call UpdateInstructions(mMeasurementStage)

        AddHandler PrintButton.Click, AddressOf Print
        AddHandler SaveButton.Click, AddressOf FileSave

    End Sub

    ''' <summary>
    ''' Adds the form's settings to the base class's table. Hashtable.Add throws on a key that
    ''' already exists; that is caught and logged, and any keys after the failing one are not
    ''' written.
    ''' </summary>
    Friend Overrides Sub InitPack(ByVal tbl As Hashtable)
        Try
            MyBase.InitPack(tbl)

            ' Marks the packed state so that the unpacked form later skips the supervisor-driven
            ' positioning in Startup.
            mbFromOoi = True
            tbl.Add("ComeFromOoi", mbFromOoi)

            tbl.Add("WaveLength", mM2Data.Wavelength)
            tbl.Add("FocalLength", mM2Data.Focallength)
            tbl.Add("LaserLocation", mM2Data.Laserlocation)

        Catch excp As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(excp, Me, "InitPack")
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Each setting is read in its own Try, so a missing or unconvertible value only loses that one
    ''' setting and does not stop the rest from being restored.
    ''' </summary>
    Protected Overrides Sub InitUnpack(ByVal tbl As Hashtable)

        Try
            MyBase.InitUnpack(tbl)
        Catch excp As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(excp, Me, "InitUnpack 0")
            End If
        End Try

        Try
            If tbl.Contains("ComeFromOoi") Then
                mbFromOoi = ExtractSettingFromHashtable(tbl, "ComeFromOoi")
            End If
        Catch excp As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(excp, Me, "InitUnpack 1")
            End If
        End Try
        Try
            If tbl.Contains("WaveLength") Then
                mM2Data.Wavelength = CDbl(ExtractSettingFromHashtable(tbl, "WaveLength"))
                ' Sets the text box as well as the model so the displayed value matches the
                ' restored one; the box's ValueChanged handler writes the same value back into
                ' mM2Data.
                WavelengthDoubleTextBox.Value = mM2Data.Wavelength
            End If
        Catch excp As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(excp, Me, "InitUnpack 2")
            End If
        End Try
        Try
            If tbl.Contains("FocalLength") Then
                mM2Data.Focallength = CDbl(ExtractSettingFromHashtable(tbl, "FocalLength"))
                FocalLengthDoubleTextBox.Value = mM2Data.Focallength
            End If
        Catch excp As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(excp, Me, "InitUnpack 3")
            End If
        End Try

        Try
            If tbl.Contains("LaserLocation") Then
                mM2Data.Laserlocation = CDbl(ExtractSettingFromHashtable(tbl, "LaserLocation"))
                LaserLocationDoubleTextBox.Value = mM2Data.Laserlocation
            End If
        Catch excp As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(excp, Me, "InitUnpack 4")
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Early and normal unpacking do the same work, so settings are applied whichever hook the base
    ''' class calls first.
    ''' </summary>
    Protected Overrides Sub InitUnpackEarly(ByVal tbl As Hashtable)
        Call InitUnpack(tbl)
    End Sub

    Friend Overrides Sub Update(ByVal frame As Video.VideoFrame)
        MyBase.Update(frame)

        ' The region of interest is resolved on every frame, before the mutex check, so the base
        ' update and the aperture lookup always run.
        Dim roi As Aperture.ApertureBase = mSupervisor.RegionOfInterest.GetAperture(frame)

        Dim bCloseMutexLocked As Boolean
        ' A timeout of 0 tries the mutex without blocking. If Closing already holds it, this frame
        ' is skipped entirely rather than waiting on the UI.
        bCloseMutexLocked = mCloseMutex.WaitOne(0, False)
        If bCloseMutexLocked = True Then
            Call GetCurrentMeasurement(roi)
            mLastUpdated = Now
            ' Live labels refresh only while "Show Current Measurement" is checked. Clicking a
            ' graph point unchecks it, so the clicked values are not overwritten by the next
            ' frame.
            If ShowCurrentMeasurementCheckBox.Checked Then Call UpdateCurrentLabels(mMeasurementStage)
            mCloseMutex.ReleaseMutex()
        End If
    End Sub

    Private Sub GetCurrentMeasurement(ByVal region As Aperture.ApertureBase)
        Dim dWidthX As Double
        Dim dWidthY As Double
        ' Under master control with the true straight-edge alignment the width comes from
        ' GetBeamWidth; in every other case it comes from the four-sigma width.
        If gl_bMasterControl And gl_MasterAlignment = AxisAligned.MajorMinor Then
            dWidthX = region.GetBeamWidth(Axis.x, 0.007)
            dWidthY = region.GetBeamWidth(Axis.y, 0.007)
        Else
            dWidthX = region.GetFourSigma(Axis.x, 0.007)
            dWidthY = region.GetFourSigma(Axis.y, 0.007)
        End If

        ' A frame where either width is NaN adds nothing to either average, so X and Y always
        ' receive the same number of values.
        If Double.IsNaN(dWidthX) Or Double.IsNaN(dWidthY) Then Exit Sub
        mCurrentWidthX.Add(dWidthX)
        mCurrentWidthY.Add(dWidthY)

        ' The azimuth is updated only once both averages have a valid mean.
        If Double.IsNaN(mCurrentWidthX.Mean) Or Double.IsNaN(mCurrentWidthY.Mean) Then Exit Sub

        ' Converts radians to degrees and keeps three significant digits, for example 0.5 rad
        ' gives 28.6.
        mAzimuthAngle = (180 / Math.PI * region.GetAzimuthAngle(0.007)).ToString("g3")

    End Sub

    ''' <summary>
    ''' Clears every M² label first, so fewer than 5 samples leaves them empty instead of showing a
    ''' stale fit.
    ''' </summary>
    Private Sub UpdateM2ResultsLabels()
        ISOWarningLabel.Visible = False

        WaistWidthXLabel.Text = ""
        WaistWidthYLabel.Text = ""
        DivergenceXLabel.Text = ""
        DivergenceYLabel.Text = ""
        WaistLocationXLabel.Text = ""
        WaistLocationYLabel.Text = ""
        M2XLabel.Text = ""
        M2YLabel.Text = ""
        RayleighXLabel.Text = ""
        RayleighYLabel.Text = ""

        If gl_MasterAlignment = AxisAligned.MajorMinor Then
            AngleofRotationXLabel.Visible = True
            AngleofRotationLabel.Visible = True
            AngleofRotationXLabel.Text = ""
        Else
            AngleofRotationXLabel.Visible = False
            AngleofRotationLabel.Visible = False
        End If

        ' At least 5 samples are required before any fitted result is shown. The ISO note appears
        ' when IsoCompliant fails.
        If mM2Data.SampleCount >= 5 Then
            ISOWarningLabel.Visible = Not IsoCompliant
            WaistWidthXLabel.Text = mM2Data.Beamwaist(Axis.x).ToString("f3")
            WaistWidthYLabel.Text = mM2Data.Beamwaist(Axis.y).ToString("f3")
            ' The factor 1000 matches the mrad caption of the divergence row.
            DivergenceXLabel.Text = (1000 * mM2Data.FullDivergenceAngle(Axis.x)).ToString("f3")
            DivergenceYLabel.Text = (1000 * mM2Data.FullDivergenceAngle(Axis.y)).ToString("f3")
            WaistLocationXLabel.Text = GetFormattedResult(mM2Data.Waistlocation(Axis.x))
            WaistLocationYLabel.Text = GetFormattedResult(mM2Data.Waistlocation(Axis.y))
            M2XLabel.Text = mM2Data.M2(Axis.x).ToString("f4")
            M2YLabel.Text = mM2Data.M2(Axis.y).ToString("f4")
            RayleighXLabel.Text = GetFormattedResult(mM2Data.RayleighRange(Axis.x))
            RayleighYLabel.Text = GetFormattedResult(mM2Data.RayleighRange(Axis.y))
            If gl_MasterAlignment = AxisAligned.MajorMinor Then
                AngleofRotationXLabel.Visible = True
                AngleofRotationLabel.Visible = True
                AngleofRotationXLabel.Text = mAzimuthAngle
            Else
                AngleofRotationXLabel.Visible = False
                AngleofRotationLabel.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Before Gather, this shows the texts captured by Store at each manual stage. In Gather it
    ''' shows values from the fit once there are 5 samples, and otherwise leaves the labels empty.
    ''' </summary>
    Private Sub UpdateMeasuredResultsLabels(ByVal stage As MeasurementStage)
        MeasuredWaistWidthXLabel.Text = ""
        MeasuredWaistWidthYLabel.Text = ""
        MeasuredWaistLocationXLabel.Text = ""
        MeasuredWaistLocationYLabel.Text = ""
        MeasuredDivergenceXLabel.Text = ""
        MeasuredDivergenceYLabel.Text = ""
        MeasuredRayleighXLabel.Text = ""
        MeasuredRayleighYLabel.Text = ""

        If stage <> MeasurementStage.Gather Then
            'updateResultVals
            MeasuredDivergenceXLabel.Text = mstrStoreResDivergenceX
            MeasuredDivergenceYLabel.Text = mstrStoreResDivergenceY
            MeasuredRayleighXLabel.Text = mstrStoreResRayleighX
            MeasuredRayleighYLabel.Text = mstrStoreResRayleighY
            MeasuredWaistWidthXLabel.Text = mstrStoreResWaistWidthX
            MeasuredWaistWidthYLabel.Text = mstrStoreResWaistWidthY
            MeasuredWaistLocationXLabel.Text = mstrStoreResWaistLocationX
            MeasuredWaistLocationYLabel.Text = mstrStoreResWaistLocationY

        ElseIf mM2Data.SampleCount >= 5 Then

            MeasuredWaistWidthXLabel.Text = mM2Data.ArtificialWaist(Axis.x).ToString("f3")
            MeasuredWaistWidthYLabel.Text = mM2Data.ArtificialWaist(Axis.y).ToString("f3")
            MeasuredWaistLocationXLabel.Text = GetFormattedResult(mM2Data.ArtificialWaistLoc(Axis.x))
            MeasuredWaistLocationYLabel.Text = GetFormattedResult(mM2Data.ArtificialWaistLoc(Axis.y))
            ' Divergence here is the fitted waist divided by the fitted Rayleigh range, times
            ' 1000. For example, a 0.5 mm waist with a 250 mm range gives 2.000.
            MeasuredDivergenceXLabel.Text = (1000 * mM2Data.ArtificialWaist(Axis.x) / mM2Data.ArtificialRayleigh(Axis.x)).ToString("f3")
            MeasuredDivergenceYLabel.Text = (1000 * mM2Data.ArtificialWaist(Axis.y) / mM2Data.ArtificialRayleigh(Axis.y)).ToString("f3")
            MeasuredRayleighXLabel.Text = GetFormattedResult(mM2Data.ArtificialRayleigh(Axis.x))
            MeasuredRayleighYLabel.Text = GetFormattedResult(mM2Data.ArtificialRayleigh(Axis.y))
        End If
    End Sub

    ''' <summary>
    ''' In the Rayleigh stages the matching width label turns bold while the live mean is within ±5%
    ''' of √2 times the stored waist. For a 1.0 mm waist that target is 1.414 mm and the bold band
    ''' runs from about 1.343 to 1.485.
    ''' </summary>
    Private Sub UpdateCurrentLabels(ByVal stage As MeasurementStage)
        Dim boldX As Boolean = False
        Dim boldY As Boolean = False

        CurrentZLabel.Text = mCurrentZ.ToString("f2")

        If stage = MeasurementStage.RayLeighx Then
            Dim center As Double = mWaistX.Width * Math.Sqrt(2)
            boldX = InRange(mCurrentWidthX.Mean, center, 0.05 * center)
        ElseIf stage = MeasurementStage.RayLeighy Then
            Dim center As Double = mWaistY.Width * Math.Sqrt(2)
            boldY = InRange(mCurrentWidthY.Mean, center, 0.05 * center)
        End If

        SetBold(CurrentWidthXLabel, boldX)
        SetBold(CurrentWidthYLabel, boldY)

        Call CalcAndDisplayCurrentLabels(stage)
    End Sub

    'To display results showing at least 5 characters
    '23, 0.2345, 2.345, 23.45, 234.5, 2345, 234567
    '23...2345, 0.1234...0.9999, 1.000... 9999.9, 10000... 999999
    Private Function GetFormattedResult(ByVal dValue As Double) As String
        Dim the_Result As String = ""
        Try
            If Math.Abs(dValue) > 9999 Then
                If dValue > 0 Then
                    the_Result = "9999.9"
                Else
                    the_Result = "-9999.9"
                End If
            Else
                If Math.Abs(dValue) > 999 Then
                    the_Result = dValue.ToString("f1")
                Else
                    the_Result = dValue.ToString("f2")
                End If
            End If
        Catch ex As Exception
            the_Result = ""
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "GetFormattedResult 0")
            End If
        End Try

        Return the_Result
    End Function

    ''' <summary>
    ''' In the divergence stage, widths are shown as angles: width over focal length times 1000. For
    ''' example, a 2 mm width with a 500 mm focal length shows 4.000. Every other stage shows the
    ''' raw mean width and its standard deviation.
    ''' </summary>
    Private Sub CalcAndDisplayCurrentLabels(ByVal stage As MeasurementStage)
        If stage = MeasurementStage.DivergenceAngle Then
            CurrentWidthXLabel.Text = (1000 * mCurrentWidthX.Mean / mM2Data.Focallength).ToString("f3")
            CurrentWidthYLabel.Text = (1000 * mCurrentWidthY.Mean / mM2Data.Focallength).ToString("f3")
            CurrentStdDevXLabel.Text = (1000 * mCurrentWidthX.StdDev / mM2Data.Focallength).ToString("f3")
            CurrentStdDevYLabel.Text = (1000 * mCurrentWidthY.StdDev / mM2Data.Focallength).ToString("f3")
            CurrentWidthLabel.Text = "Divergence Angle"
        Else
            CurrentWidthXLabel.Text = mCurrentWidthX.Mean.ToString("f3")
            CurrentWidthYLabel.Text = mCurrentWidthY.Mean.ToString("f3")
            CurrentStdDevXLabel.Text = mCurrentWidthX.StdDev.ToString("f3")
            CurrentStdDevYLabel.Text = mCurrentWidthY.StdDev.ToString("f3")
            CurrentWidthLabel.Text = "Beam Width (mm)"
        End If
    End Sub

    ''' <summary>
    ''' This overload shows the fitted widths at a Z clicked on the graph, not live values.
    ''' Unchecking the box stops Update from overwriting them, and through CheckedChanged it also
    ''' disables Store.
    ''' </summary>
    Private Sub UpdateCurrentLabels(ByVal z As Double)
        ShowCurrentMeasurementCheckBox.Checked = False

        SetBold(CurrentWidthXLabel, False)
        SetBold(CurrentWidthYLabel, False)

        ' Standard deviation is blank here because these are fitted values, not an average of
        ' frames.
        CurrentWidthXLabel.Text = mM2Data.Width(Axis.x, z).ToString("f3")
        CurrentWidthYLabel.Text = mM2Data.Width(Axis.y, z).ToString("f3")
        CurrentStdDevXLabel.Text = ""
        CurrentStdDevYLabel.Text = ""

        CurrentWidthLabel.Text = "Beam Width (mm)"
        CurrentZLabel.Text = z.ToString("f2")
    End Sub

    ''' <summary>
    ''' The check avoids building a new Font on every frame. XOR flips only the bold bit and keeps
    ''' any other style flags.
    ''' </summary>
    Private Sub SetBold(ByVal ctl As Control, ByVal bold As Boolean)
        If bold <> ctl.Font.Bold Then
            ctl.Font = New Font(ctl.Font, ctl.Font.Style Xor FontStyle.Bold)
        End If
    End Sub

    Private Function InRange(ByVal val As Double, ByVal center As Double, ByVal delta As Double) As Boolean
        ' Both ends are inclusive: val = center ± delta counts as in range.
        Return center - delta <= val And val <= center + delta
    End Function

    ''' <summary>
    ''' Counts samples within one fitted Rayleigh range of the fitted waist, and samples beyond two
    ''' ranges, for each axis. All four counts must reach 5, so at least 10 samples are needed.
    ''' Samples between one and two ranges count toward neither.
    ''' </summary>
    Private Function IsoCompliant() As Boolean
        Dim xInRange As Integer = 0
        Dim xBeyondTwoRayleigh As Integer = 0
        Dim yInRange As Integer = 0
        Dim yBeyondTwoRayleigh As Integer = 0
        For Each dZ As Double In mM2Data.SampleZ
            If InRange(dZ, mM2Data.ArtificialWaistLoc(Axis.x), mM2Data.ArtificialRayleigh(Axis.x)) Then
                xInRange += 1
            Else
                If Not InRange(dZ, mM2Data.ArtificialWaistLoc(Axis.x), 2 * mM2Data.ArtificialRayleigh(Axis.x)) Then
                    xBeyondTwoRayleigh += 1
                End If
            End If
            If InRange(dZ, mM2Data.ArtificialWaistLoc(Axis.y), mM2Data.ArtificialRayleigh(Axis.y)) Then
                yInRange += 1
            Else
                If Not InRange(dZ, mM2Data.ArtificialWaistLoc(Axis.y), 2 * mM2Data.ArtificialRayleigh(Axis.y)) Then
                    yBeyondTwoRayleigh += 1
                End If
            End If
        Next
        Return xInRange >= 5 And yInRange >= 5 And xBeyondTwoRayleigh >= 5 And yBeyondTwoRayleigh >= 5
    End Function

    ''' <summary>
    ''' Unlike UpdateM2ResultsLabels, this also clears the Curve Fitting Results and the rotation
    ''' angle. It is used once, in the constructor.
    ''' </summary>
    Private Sub ClearResultsLabels()
        ISOWarningLabel.Visible = False
        WaistWidthXLabel.Text = ""
        WaistWidthYLabel.Text = ""
        DivergenceXLabel.Text = ""
        DivergenceYLabel.Text = ""
        WaistLocationXLabel.Text = ""
        WaistLocationYLabel.Text = ""
        M2XLabel.Text = ""
        M2YLabel.Text = ""
        RayleighXLabel.Text = ""
        RayleighYLabel.Text = ""

        MeasuredDivergenceXLabel.Text = ""
        MeasuredDivergenceYLabel.Text = ""
        MeasuredRayleighXLabel.Text = ""
        MeasuredRayleighYLabel.Text = ""
        MeasuredWaistWidthXLabel.Text = ""
        MeasuredWaistLocationXLabel.Text = ""
        MeasuredWaistWidthYLabel.Text = ""
        MeasuredWaistLocationYLabel.Text = ""

        AngleofRotationXLabel.Text = ""
    End Sub

    Private Sub UpdateM2Graph()
        Dim x As Integer
        Dim y As Integer
        Dim dDataSource(,) As Double
        Dim dataString As String
        ' Four series share the sample Z axis: measured X, measured Y, fitted X and fitted Y. They
        ' become the rows of the matrix plotted below.
        Dim dWaistSources As Double()() = {mM2Data.SampleW(Axis.x), _
                                           mM2Data.SampleW(Axis.y), _
                                           mM2Data.FittedW(Axis.x), _
                                           mM2Data.FittedW(Axis.y)}

        ClearLSGraph()

        ' One row per series and one column per sample. With no samples the second bound is -1, so
        ' the copy loop does nothing.
        ReDim dDataSource(UBound(dWaistSources), _
                          mM2Data.SampleCount - 1)
        For x = dDataSource.GetLowerBound(0) To dDataSource.GetUpperBound(0)
            For y = dDataSource.GetLowerBound(1) To dDataSource.GetUpperBound(1)
                dDataSource(x, y) = dWaistSources(x)(y)
            Next
        Next
        dataString = AxCWGraph1.TrackMode.ToString()
        Try
            'get min and max not with other property calls to minimize reading the properties
            If mContinuePlotting Then
                ' PlotXvsY draws every row of dDataSource against SampleZ. It is skipped when
                ' empty so the cleared graph stays blank.
                If mM2Data.SampleCount > 0 Then
                    AxCWGraph1.PlotXvsY(mM2Data.SampleZ, dDataSource)
                End If
                If mM2Data.SampleCount >= 5 Then
                    Dim val As Double
                    ' The Y range is read after the samples are plotted, so the vertical marker
                    ' lines span the autoscaled range of the current data.
                    Dim maxY As Double = CDbl(AxCWGraph1.Axes.Item("YAxis-1").Maximum)
                    Dim minY As Double = CDbl(AxCWGraph1.Axes.Item("YAxis-1").Minimum)

                    ' Plots 5, 7, 9 and 11 mark X at waist ±1 and ±2 Rayleigh ranges; plots 6, 8,
                    ' 10 and 12 do the same for Y. These are the bands IsoCompliant counts
                    ' against.
                    val = mM2Data.ArtificialWaistLoc(Axis.x) + mM2Data.ArtificialRayleigh(Axis.x)
                    SetM2Line(5, val, minY, maxY)
                    val = mM2Data.ArtificialWaistLoc(Axis.x) - mM2Data.ArtificialRayleigh(Axis.x)
                    SetM2Line(7, val, minY, maxY)
                    val = mM2Data.ArtificialWaistLoc(Axis.x) + 2 * mM2Data.ArtificialRayleigh(Axis.x)
                    SetM2Line(9, val, minY, maxY)
                    val = mM2Data.ArtificialWaistLoc(Axis.x) - 2 * mM2Data.ArtificialRayleigh(Axis.x)
                    SetM2Line(11, val, minY, maxY)

                    val = mM2Data.ArtificialWaistLoc(Axis.y) + mM2Data.ArtificialRayleigh(Axis.y)
                    SetM2Line(6, val, minY, maxY)
                    val = mM2Data.ArtificialWaistLoc(Axis.y) - mM2Data.ArtificialRayleigh(Axis.y)
                    SetM2Line(8, val, minY, maxY)
                    val = mM2Data.ArtificialWaistLoc(Axis.y) + 2 * mM2Data.ArtificialRayleigh(Axis.y)
                    SetM2Line(10, val, minY, maxY)
                    val = mM2Data.ArtificialWaistLoc(Axis.y) - 2 * mM2Data.ArtificialRayleigh(Axis.y)
                    SetM2Line(12, val, minY, maxY)
                    ' Cursors 1 and 2 sit on the fitted X and Y waists. All cursors become visible
                    ' only once 5 samples exist, since ClearLSGraph hid them.
                    AxCWGraph1.Cursors.Item(1).SetPosition(mM2Data.ArtificialWaistLoc(Axis.x), mM2Data.ArtificialWaist(Axis.x))
                    AxCWGraph1.Cursors.Item(2).SetPosition(mM2Data.ArtificialWaistLoc(Axis.y), mM2Data.ArtificialWaist(Axis.y))
                    For x = 1 To AxCWGraph1.Cursors.Count
                        AxCWGraph1.Cursors.Item(x).Visible = True
                    Next
                End If
            End If
        Catch excpE As ExecutionEngineException
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(excpE, Me, "UpdateM2Graph  0")
            End If
            ' Any graph failure turns plotting off for the rest of this session instead of
            ' repeating the same error on every Store.
            mContinuePlotting = False
        Catch excp As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(excp, Me, "UpdateM2Graph 1")
            End If
            mContinuePlotting = False
        End Try
    End Sub

    ''' <summary>
    ''' PlotXY takes row 0 as X values and row 1 as Y values. The two columns give a vertical
    ''' segment at x running from yMax down to yMin.
    ''' </summary>
    Private Sub SetM2Line(ByVal plotIndex As Integer, ByVal x As Double, ByVal yMin As Double, ByVal yMax As Double)

        Dim xy(1, 1) As Double
        Try
            xy(0, 0) = x
            xy(1, 0) = yMax
            xy(0, 1) = x
            xy(1, 1) = yMin

            AxCWGraph1.Plots.Item(plotIndex).ClearData()
            AxCWGraph1.Plots.Item(plotIndex).PlotXY(xy)
        Catch excp As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(excp, Me, "SetM2Line 0")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Clears all plots, including the marker lines, and hides every cursor, so UpdateM2Graph
    ''' always redraws from an empty graph.
    ''' </summary>
    Private Sub ClearLSGraph()
        Dim i As Integer
        Try
            If mContinuePlotting Then
                AxCWGraph1.ClearData()
                For i = 1 To AxCWGraph1.Cursors.Count
                    AxCWGraph1.Cursors.Item(i).Visible = False
                Next
            End If
        Catch excpE As ExecutionEngineException
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(excpE, Me, "ClearGraphLines 0")
            End If
            mContinuePlotting = False
        Catch excp As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(excp, Me, "ClearGraphLines 1")
            End If
            mContinuePlotting = False
        End Try
    End Sub

    ''' <summary>
    ''' Called after every stage change. It reloads the instructions, zeroes the camera position and
    ''' empties both averages so the new stage measures only fresh frames.
    ''' </summary>
    Private Sub UpdateStage()
        Call UpdateInstructions(mMeasurementStage)

        ZLocationDoubleTextBox.Value = 0
        mCurrentWidthX.Clear()
        mCurrentWidthY.Clear()
        mClickedZ = 0

        ' Store stays disabled until the operator enters a nonzero position, which goes through
        ' EnableStoreButton.
        StoreButton.Enabled = False
        If mMeasurementStage = MeasurementStage.Gather Then
            SkipButton.Enabled = False
            UndoButton.Enabled = False
        ElseIf mMeasurementStage = MeasurementStage.Stopped Then
            StoreButton.Enabled = False
            SkipButton.Enabled = False
            UndoButton.Enabled = False
            FocalLengthDoubleTextBox.Enabled = True
            WavelengthDoubleTextBox.Enabled = True
            LaserLocationDoubleTextBox.Enabled = True
        Else
            SkipButton.Enabled = True
        End If

        If mMeasurementStage = MeasurementStage.DivergenceAngle Then
            FocalLengthDoubleTextBox.Enabled = False
            WavelengthDoubleTextBox.Enabled = False
            LaserLocationDoubleTextBox.Enabled = False
            ShowCurrentMeasurementCheckBox.Checked = True
        End If

        ' Entering a waist stage, including by Undo, marks that waist as not measured. Only a
        ' later Store sets it again, and Store and Skip check the flag when choosing the next
        ' stage.
        If mMeasurementStage = MeasurementStage.BeamWaistx Then
            mWaistX.Measured = False
        End If
        If mMeasurementStage = MeasurementStage.BeamWaisty Then
            mWaistY.Measured = False
        End If
    End Sub

    ''' <summary>
    ''' Picks the instruction RTF and help topic for the stage. The stage text is then filled in
    ''' with the focal length, the camera's internal distance, or √2 times the stored waist.
    ''' </summary>
    Private Sub UpdateInstructions(ByVal stage As MeasurementStage)
        Dim strFileName As String

        Select Case stage
            Case MeasurementStage.Stopped
                strFileName = strHelpPath & "M2InstrSetup.rtf"
                mHelpTopic = strHelpPath & "M2Setup.chm"

            Case MeasurementStage.DivergenceAngle
                strFileName = strHelpPath & "M2InstrDivergence.rtf"
                mHelpTopic = strHelpPath & "M2Divergence.chm"

            Case MeasurementStage.BeamWaistx
                strFileName = strHelpPath & "M2InstrBeamWaistx.rtf"
                mHelpTopic = strHelpPath & "M2BeamWaist.chm"

            Case MeasurementStage.RayLeighx
                strFileName = strHelpPath & "M2InstrRayLeighx.rtf"
                mHelpTopic = strHelpPath & "M2RayLeigh.chm"

            Case MeasurementStage.BeamWaisty
                strFileName = strHelpPath & "M2InstrBeamWaisty.rtf"
                mHelpTopic = strHelpPath & "M2BeamWaist.chm"

            Case MeasurementStage.RayLeighy
                strFileName = strHelpPath & "M2InstrRayLeighy.rtf"
                mHelpTopic = strHelpPath & "M2RayLeigh.chm"

            Case MeasurementStage.Gather
                strFileName = strHelpPath & "M2InstrGather.rtf"
                mHelpTopic = strHelpPath & "M2Gather.chm"

        End Select

        If System.IO.File.Exists(strFileName) Then
            Try
                InstructionsRichTextBox.LoadFile(strFileName)
                ' The control's own Font is applied to all of the loaded text, so font sizes
                ' inside the RTF file do not carry over.
                Dim fntSize As System.Drawing.Font = InstructionsRichTextBox.Font
                InstructionsRichTextBox.SelectAll()
                InstructionsRichTextBox.SelectionFont = fntSize
            Catch excp As Exception
                InstructionsRichTextBox.Text = "Instructions not found"
                If LogErrors And LogExceptions Then
                    LogExceptionToErrorLog(excp, Me, "UpdateInstructions 0")
                End If
            End Try
        Else
            InstructionsRichTextBox.Text = "Instructions not found"
        End If

        Dim strBufer As String
        Try
            Dim dRayLeighX As Double
            Dim dRayLeighY As Double

            strBufer = InstructionsRichTextBox.Text
            Select Case stage
                Case MeasurementStage.DivergenceAngle
                    strBufer = strBufer.Replace("<focal length>", FocalLengthDoubleTextBox.Text)

                    strBufer = strBufer.Replace("<xxx>", BWResults.LaserCameraInternalDistance(mVideoSource.Model).ToString("f2"))

                    InstructionsRichTextBox.Text = strBufer

                Case MeasurementStage.RayLeighx

                    ' Reads the waist back from the label text Store wrote. If that label is
                    ' empty, CDbl throws, the exception is logged and the placeholder stays
                    ' unreplaced.
                    dRayLeighX = Math.Sqrt(2) * CDbl(MeasuredWaistWidthXLabel.Text)

                    strBufer = strBufer.Replace("<sqrt(2) * Waist Size>", dRayLeighX.ToString("f3"))

                    InstructionsRichTextBox.Text = strBufer

                Case MeasurementStage.RayLeighy

                    dRayLeighY = Math.Sqrt(2) * CDbl(MeasuredWaistWidthYLabel.Text)

                    strBufer = strBufer.Replace("<sqrt(2) * Waist Size>", dRayLeighY.ToString("f3"))

                    InstructionsRichTextBox.Text = strBufer

            End Select
        Catch excp As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(excp, Me, "UpdateInstructions 1")
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Re-enables plotting, hooks focus-on-click for child controls, then starts the worker
    ''' threads.
    ''' </summary>
    Protected Overrides Sub Startup()
        mContinuePlotting = True

        Call AddMouseDownEventHandlerToControls()

        ' Only a form that was not restored from a packed table is positioned by the supervisor.
        ' The flag is cleared afterwards, so the next Startup positions the form again.
        If Not mbFromOoi Then
            ' to set the positions
            mSupervisor.SetMsquareTabPages()
            Dim x As Integer = CInt(mSupervisor.GetPosForMsqr)
            Me.Location = New Point(x, 0)
        End If
        mbFromOoi = False

        ' The Cycle thread runs only in independent-thread mode, at lowest priority and as a
        ' background thread so it cannot keep the process alive. The ActivateMe thread below
        ' starts in every mode.
        If mIndependentThread Then
            mContinueThread = True
            mStart = New ThreadStart(AddressOf Cycle)
            mThread = New Thread(mStart)
            mThread.Name = "calvatraMSquareActivate"
            mThread.IsBackground = True
            mThread.Priority = ThreadPriority.Lowest
            If LogErrors And LogThreadInfo Then
                LogEventToErrorLog("Next line starts thread ""calvatraMSquareActivate""", Me, "MSquare_Startup")
            End If
            mThread.Start()
            If LogErrors And LogThreadInfo Then
                LogEventToErrorLog("Previous line started thread ""calvatraMSquareActivate""", Me, "MSquare_Startup")
            End If
        End If

        mActivateMe = New Thread(AddressOf ActivateMe)
        mActivateMe.Name = "calvatraMSquareActivate"
        mActivateMe.IsBackground = True
        If LogErrors And LogThreadInfo Then
            LogEventToErrorLog("Next line starts thread ""calvatraMSquareActivate""", Me, "MSquare_Startup")
        End If
        mActivateMe.Start()
        If LogErrors And LogThreadInfo Then
            LogEventToErrorLog("Previous line started thread ""calvatraMSquareActivate""", Me, "MSquare_Startup")
        End If
    End Sub

    Private Sub ClearStoredResults()

        mstrStoreResDivergenceX = ""
        mstrStoreResDivergenceY = ""
        mstrStoreResRayleighX = ""
        mstrStoreResRayleighY = ""
        mstrStoreResWaistWidthX = ""
        mstrStoreResWaistWidthY = ""
        mstrStoreResWaistLocationX = ""
        mstrStoreResWaistLocationY = ""

    End Sub
    ''' <summary>
    ''' Resets the model and the stored texts, redraws everything from the now-empty model, then
    ''' resets the axes to -8..8 before turning autoscale back on.
    ''' </summary>
    Private Sub Clear()
        mM2Data.Reset()

        ClearStoredResults()

        UpdateM2Graph()
        UpdateM2ResultsLabels()
        UpdateMeasuredResultsLabels(mMeasurementStage)
        AxCWGraph1.Axes.Item("XAxis").SetMinMax(-8, 8)
        AxCWGraph1.Axes.Item("YAxis-1").SetMinMax(-8, 8)
        AxCWGraph1.Axes.Item("XAxis").AutoScale = True
        AxCWGraph1.Axes.Item("YAxis-1").AutoScale = True

    End Sub

    ''' <summary>
    ''' Without any valid frame yet both means are NaN, and nothing is stored.
    ''' </summary>
    Private Sub Store()
        If Double.IsNaN(mCurrentWidthX.Mean) Or Double.IsNaN(mCurrentWidthY.Mean) Then
            Exit Sub
        End If

        ' Remembered before adding the sample so Undo can remove exactly this Z.
        mPreviousZ = mCurrentZ

        If mMeasurementStage = MeasurementStage.BeamWaistx Then
            mWaistX.Measured = True
            mWaistX.Width = mCurrentWidthX.Mean
            mWaistX.Location = mCurrentZ
        ElseIf mMeasurementStage = MeasurementStage.BeamWaisty Then
            mWaistY.Measured = True
            mWaistY.Width = mCurrentWidthY.Mean
            mWaistY.Location = mCurrentZ
        End If

        ' The sample is added and the fit recalculated before the graph and labels redraw, so they
        ' all reflect this point.
        mM2Data.AddSample(mCurrentWidthX.Mean, mCurrentWidthY.Mean, mCurrentZ)
        mM2Data.Calculate()

        UpdateM2Graph()
        UpdateM2ResultsLabels()
        ' The current labels are refreshed from the averages first, because the stored result
        ' texts below are copied from those labels.
        CalcAndDisplayCurrentLabels(mMeasurementStage)

        'update store results values
        If mMeasurementStage = MeasurementStage.DivergenceAngle Then
            mstrStoreResDivergenceX = CurrentWidthXLabel.Text
            mstrStoreResDivergenceY = CurrentWidthYLabel.Text

        ElseIf mMeasurementStage = MeasurementStage.BeamWaistx Then
            mstrStoreResWaistWidthX = CurrentWidthXLabel.Text
            mstrStoreResWaistLocationX = CurrentZLabel.Text

        ElseIf mMeasurementStage = MeasurementStage.BeamWaisty Then
            mstrStoreResWaistWidthY = CurrentWidthYLabel.Text
            mstrStoreResWaistLocationY = CurrentZLabel.Text

        ElseIf mMeasurementStage = MeasurementStage.RayLeighx Then

            ' The Rayleigh range is the distance from the waist position. For example, a waist
            ' stored at 120 mm and a current Z of 150 mm gives "30.00".
            mstrStoreResRayleighX = GetFormattedResult(Math.Abs(mCurrentZ - mWaistX.Location))

        ElseIf mMeasurementStage = MeasurementStage.RayLeighy Then

            mstrStoreResRayleighY = GetFormattedResult(Math.Abs(mCurrentZ - mWaistY.Location))

        End If

        UpdateMeasuredResultsLabels(mMeasurementStage)

        ' Manual stages advance after a store; Gather stays in Gather so more samples can be
        ' added.
        If mMeasurementStage <> MeasurementStage.Gather Then
            mPreviousStage = mMeasurementStage
            mStored = True
            ' And binds tighter than Or. With no X waist, storing the Y waist jumps from
            ' BeamWaisty by 2 to RayLeighy, skipping RayLeighx. With no Y waist, storing RayLeighx
            ' jumps by 2 to Gather.
            If mMeasurementStage = MeasurementStage.BeamWaisty And Not mWaistX.Measured Or
               mMeasurementStage = MeasurementStage.RayLeighx And Not mWaistY.Measured Then
                mMeasurementStage += 2
            Else
                mMeasurementStage += 1
            End If
            UndoButton.Enabled = True
            UpdateStage()
        Else
            UndoButton.Enabled = False

            ' In Gather only the inputs and averages are reset; UpdateStage is not called, so Skip
            ' and Undo stay disabled.
            ZLocationDoubleTextBox.Value = 0
            mCurrentWidthX.Clear()
            mCurrentWidthY.Clear()

            StoreButton.Enabled = False

            'this is done for the instructions and the graphs to be displayed 
            InstructionsRichTextBox.Text = ""
            Thread.Sleep(70)
            UpdateInstructions(mMeasurementStage)
        End If
    End Sub

    ''' <summary>
    ''' Like Store but without a sample. mStored = False tells Undo not to remove anything.
    ''' </summary>
    Private Sub Skip()
        mPreviousStage = mMeasurementStage
        mStored = False
        ' When a waist is missing, its Rayleigh stage cannot compute a target. Skipping past
        ' BeamWaisty without an X waist, or past RayLeighx without a Y waist, goes straight to
        ' Gather.
        If mMeasurementStage = MeasurementStage.BeamWaisty And Not mWaistX.Measured Or
                mMeasurementStage = MeasurementStage.RayLeighx And Not mWaistY.Measured Then
            mMeasurementStage = MeasurementStage.Gather
        Else
            mMeasurementStage += 1
        End If
        UndoButton.Enabled = True
        UpdateStage()
    End Sub

    ''' <summary>
    ''' In Gather, Undo removes the sample the operator clicked on the graph. Before Gather, it
    ''' steps back one stage, removing the last stored sample if there was one and blanking that
    ''' stage's stored texts.
    ''' </summary>
    Private Sub Undo()
        If mMeasurementStage = MeasurementStage.Gather Then
            If mClickedZ > 0 Then
                mM2Data.RemoveSample(mClickedZ)
                mClickedZ = Nothing
                mM2Data.Calculate()
                UpdateM2Graph()
                UpdateM2ResultsLabels()
                UpdateMeasuredResultsLabels(mMeasurementStage)
                UndoButton.Enabled = False
            End If
        Else
            ' The stage is restored before UpdateStage, so the instructions, buttons and waist
            ' flag all match the stage being redone.
            If mStored Then mM2Data.RemoveSample(mPreviousZ)
            mMeasurementStage = mPreviousStage
            UpdateStage()
            mM2Data.Calculate()
            UpdateM2Graph()
            'update store results values
            If mMeasurementStage = MeasurementStage.DivergenceAngle Then
                mstrStoreResDivergenceX = ""
                mstrStoreResDivergenceY = ""
            ElseIf mMeasurementStage = MeasurementStage.BeamWaistx Then
                mstrStoreResWaistWidthX = ""
                mstrStoreResWaistLocationX = ""
            ElseIf mMeasurementStage = MeasurementStage.BeamWaisty Then
                mstrStoreResWaistWidthY = ""
                mstrStoreResWaistLocationY = ""
            ElseIf mMeasurementStage = MeasurementStage.RayLeighx Then
                mstrStoreResRayleighX = ""
            ElseIf mMeasurementStage = MeasurementStage.RayLeighy Then
                mstrStoreResRayleighY = ""
            End If

            UpdateM2ResultsLabels()
            UpdateMeasuredResultsLabels(mMeasurementStage)
            UndoButton.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Clicks select a sample only during Gather. The clicked Z becomes the Undo target, and the
    ''' fitted widths at that Z are shown.
    ''' </summary>
    Private Sub AxCWGraph1_PlotMouseDown(ByVal sender As Object, ByVal e As AxCWUIControlsLib._DCWGraphEvents_PlotMouseDownEvent) Handles AxCWGraph1.PlotMouseDown
        If mMeasurementStage = MeasurementStage.Gather Then
            mClickedZ = CDbl(e.xData)
            UpdateCurrentLabels(mClickedZ)
            UndoButton.Enabled = True
        End If
    End Sub

    Private Sub FocalLengthDoubleTextBox_ValueChanged(ByVal value As Double) Handles FocalLengthDoubleTextBox.ValueChanged
        mM2Data.Focallength = value
    End Sub
    Private Sub WavelengthDoubleTextBox_ValueChanged(ByVal value As Double) Handles WavelengthDoubleTextBox.ValueChanged
        mM2Data.Wavelength = value
    End Sub
    Private Sub LaserLocationDoubleTextBox_ValueChanged(ByVal value As Double) Handles LaserLocationDoubleTextBox.ValueChanged
        mM2Data.Laserlocation = value
    End Sub

    Private Sub ZLocationDoubleTextBox_ValueChanged(ByVal value As Double) Handles ZLocationDoubleTextBox.ValueChanged
        Call EnableStoreButton()
        ' VB's / is floating division, so 2 filters subtract 0.667 mm. For example, 100 mm with 3
        ' filters and a 10 mm internal distance gives 109.
        mCurrentZ = ZLocationDoubleTextBox.Value - FilterCountIntegerTextBox.Value / 3 + BWResults.LaserCameraInternalDistance(mVideoSource.Model)
    End Sub

    Private Sub FilterCountIntegerTextBox_ValueChanged(ByVal value As Integer) Handles FilterCountIntegerTextBox.ValueChanged
        Call EnableStoreButton()
        mCurrentZ = ZLocationDoubleTextBox.Value - FilterCountIntegerTextBox.Value / 3 + BWResults.LaserCameraInternalDistance(mVideoSource.Model)
    End Sub

    Private Sub ShowCurrentMeasurementCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowCurrentMeasurementCheckBox.CheckedChanged
        Call EnableStoreButton()
    End Sub

    ''' <summary>
    ''' Ignored while stopped. Otherwise Store needs the live display on and a nonzero typed
    ''' position, since 0 is the value UpdateStage resets to.
    ''' </summary>
    Private Sub EnableStoreButton()
        If mMeasurementStage = MeasurementStage.Stopped Then Exit Sub
        StoreButton.Enabled = ShowCurrentMeasurementCheckBox.Checked And ZLocationDoubleTextBox.Value <> 0
    End Sub

    Private Sub StoreButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StoreButton.Click
        Store()
    End Sub

    Private Sub SkipButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SkipButton.Click
        Skip()
    End Sub

    Private Sub UndoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UndoButton.Click
        Undo()
    End Sub

    ''' <summary>
    ''' From Stopped this advances to DivergenceAngle. From any other stage it asks for
    ''' confirmation, with Cancel as the default, before resetting. UpdateStage runs in both cases,
    ''' so even a cancelled reset zeroes the position and averages.
    ''' </summary>
    Private Sub StartButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartButton.Click
        If mMeasurementStage = MeasurementStage.Stopped Then
            mMeasurementStage += 1
            StartButton.Text = "Clear"
            ClearStoredResults()
        Else
            If MessageBox.Show(Me, "All measurements will be lost.", "Warning", MessageBoxButtons.OKCancel, _
                                MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.OK Then
                mMeasurementStage = MeasurementStage.Stopped
                StartButton.Text = "Start Process"
                Call Clear()
            End If
        End If
        UpdateStage()
    End Sub

    Private Sub DetailedLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles DetailedLinkLabel.LinkClicked
        ' Opens the topic UpdateInstructions chose for the current stage.
        System.Windows.Forms.Help.ShowHelp(Me, mHelpTopic)
    End Sub

    Private Sub TheoryLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles TheoryLinkLabel.LinkClicked
        System.Windows.Forms.Help.ShowHelp(Me, System.Windows.Forms.Application.StartupPath & "\Help\M2Theory.chm")

    End Sub

    Private Sub GlossaryLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles GlossaryLinkLabel.LinkClicked
        System.Windows.Forms.Help.ShowHelp(Me, System.Windows.Forms.Application.StartupPath & "\Help\M2Definitions.chm")
    End Sub
    Private Sub CurrentMeasHelpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CurrentMeasHelpButton.Click
        System.Windows.Forms.Help.ShowHelp(Me, System.Windows.Forms.Application.StartupPath & "\Help\M2CurrentMeas.chm")
    End Sub

    ''' <summary>
    ''' Stops both loops, then waits up to 500 ms on the mutex so an Update already running can
    ''' finish before shutdown continues. The worker thread gets up to 2 s to join.
    ''' </summary>
    Private Sub MSquare_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        mContinueThread = False
        mContinuePlotting = False
        mCloseMutex.WaitOne(500, False)

        If mIndependentThread Then
            If LogErrors And LogThreadInfo Then
                LogEventToErrorLog("Next line joins thread ""calvatraCWAX2DGraphUpdate""", Me, "TwoDGraph_Closing")
            End If
            mThread.Join(2000)
            If LogErrors And LogThreadInfo Then
                LogEventToErrorLog("Previous line joined thread ""calvatraCWAX2DGraphUpdate""", Me, "TwoDGraph_Closing")
            End If
        End If

    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        Me.Focus()
    End Sub

    Private Sub AxCWGraph1_MouseDownEvent(ByVal sender As Object, ByVal e As AxCWUIControlsLib._DCWGraphEvents_MouseDownEvent) Handles AxCWGraph1.MouseDownEvent
        Me.Focus()
    End Sub

    Private Sub MSquare_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Only direct children and their immediate children are hooked, so any deeper control does not
    ''' pass its mouse-downs on to focus the form.
    ''' </summary>
    Private Sub AddMouseDownEventHandlerToControls()
        Dim ctrl As Control
        Dim Subctrl As Control
        Dim i As Integer
        Dim j As Integer
        For i = 0 To Me.Controls.Count - 1
            ctrl = Me.Controls.Item(i)
            AddHandler ctrl.MouseDown, New MouseEventHandler(AddressOf MSquare_MouseDown)
            For j = 0 To ctrl.Controls.Count - 1
                Subctrl = ctrl.Controls.Item(j)
                AddHandler Subctrl.MouseDown, New MouseEventHandler(AddressOf MSquare_MouseDown)
            Next
        Next
    End Sub

    ''' <summary>
    ''' The selected filter decides both the format and the extension appended when it is missing.
    ''' FilterIndex 2 makes PNG the default. For JPEG and TIFF, the long extensions are accepted as
    ''' they are.
    ''' </summary>
    Protected Overrides Sub FileSave(ByVal sender As Object, ByVal e As EventArgs)
        Dim pathOnly As String
        Dim realFileName As String

        Try
            Dim fileDlgSave As New SaveFileDialog
            fileDlgSave.InitialDirectory = GetResultsPath(Me)
            fileDlgSave.Filter = "Image Only Windows Bitmap (*.bmp)|*.bmp|Image Only Portable Network Graphics (*.png)|*.png|Image Only Graphics Interchange Format (*.gif)|*.gif|Image Only JPEG File Format (*.jpg)|*.jpg|Image Only Tag Image File Format (*.tif)|*.tif|Text (Fixed Column Width) (*.txt)|*.txt|CSV(Comma delimited) (*.csv)|*.csv"
            fileDlgSave.FilterIndex = 2
            If fileDlgSave.ShowDialog = DialogResult.OK Then

                ' The chosen folder is remembered for next time only when the path splits
                ' successfully.
                If Util.GetPathAndFileName(fileDlgSave.FileName, pathOnly, realFileName) Then SetResultsPathSettingsToReg(pathOnly)

                Select Case fileDlgSave.FilterIndex
                    Case 1 ' bmp
                        If Not fileDlgSave.FileName.ToLower.EndsWith(".bmp") Then fileDlgSave.FileName = fileDlgSave.FileName & ".bmp"
                        SaveImageToFile(fileDlgSave.FileName, "bmp")
                    Case 2 'png
                        If Not fileDlgSave.FileName.ToLower.EndsWith(".png") Then fileDlgSave.FileName = fileDlgSave.FileName & ".png"
                        SaveImageToFile(fileDlgSave.FileName, "png")
                    Case 3 'gif
                        If Not fileDlgSave.FileName.ToLower.EndsWith(".gif") Then fileDlgSave.FileName = fileDlgSave.FileName & ".gif"
                        SaveImageToFile(fileDlgSave.FileName, "gif")
                    Case 4 'jpg
                        If Not fileDlgSave.FileName.ToLower.EndsWith(".jpg") And Not fileDlgSave.FileName.ToLower.EndsWith(".jpeg") Then fileDlgSave.FileName = fileDlgSave.FileName & ".jpg"
                        SaveImageToFile(fileDlgSave.FileName, "jpeg")
                    Case 5 'tif
                        If Not fileDlgSave.FileName.ToLower.EndsWith(".tif") And Not fileDlgSave.FileName.ToLower.EndsWith(".tiff") Then fileDlgSave.FileName = fileDlgSave.FileName & ".tif"
                        SaveImageToFile(fileDlgSave.FileName, "tiff")
                    Case 6 'txt (fixed column width)
                        If Not fileDlgSave.FileName.ToLower.EndsWith(".txt") Then fileDlgSave.FileName = fileDlgSave.FileName & ".txt"
                        SaveDataToTextFile(fileDlgSave.FileName, False)
                    Case 7 'csv (comma delimited)
                        If Not fileDlgSave.FileName.ToLower.EndsWith(".csv") Then fileDlgSave.FileName = fileDlgSave.FileName & ".csv"
                        SaveDataToTextFile(fileDlgSave.FileName, True)
                End Select
            End If
            fileDlgSave.Dispose()
        Catch excpIO As Global.System.IO.IOException
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(excpIO, Me, "FileSave 0")
            End If
            ' I/O errors are shown to the user; any other failure is only logged.
            MessageBox.Show(MdiParent, excpIO.Message, "File Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch excp As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(excp, Me, "FileSave 1")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Writes the results and parameters as 13 name/value/unit rows, then a header row, a units row
    ''' and one row per sample of Z and the X and Y widths. The fixed-width form pads each cell to
    ''' 20 characters.
    ''' </summary>
    Private Sub SaveDataToTextFile(ByVal filename As String, ByVal bSaveToCSV As Boolean)
        Dim ColumnLength() As Integer = {20, 20, 20, 20}

        Dim strRowHeader As String
        Dim values As Double()()
        Dim x As Integer
        Dim y As Integer

        Try
            values = New Double(2)() {mM2Data.SampleZ, _
                                      mM2Data.SampleW(Axis.x), _
                                      mM2Data.SampleW(Axis.y)}

            ' The file is overwritten, not appended, and written as ASCII.
            Dim textOut As New System.IO.StreamWriter(filename, False, System.Text.Encoding.ASCII)
            mCsvSep = ""
            If bSaveToCSV Then
                If gl_bCsvLocalCulture Then
                    mCsvCulture = System.Globalization.CultureInfo.CurrentCulture
                Else
                    mCsvCulture = New System.Globalization.CultureInfo("en-US")
                End If
                ' Every CSV cell, including the last one in a row, is followed by the separator.
                mCsvSep = mCsvCulture.TextInfo.ListSeparator
            End If

            Dim headers2DArray(12, 2) As String

            headers2DArray(0, 0) = "Waist Width X"
            headers2DArray(0, 1) = WaistWidthXLabel.Text
            headers2DArray(0, 2) = "mm"
            headers2DArray(1, 0) = "Waist Width Y"
            headers2DArray(1, 1) = WaistWidthYLabel.Text
            headers2DArray(1, 2) = "mm"
            headers2DArray(2, 0) = "Divergence X"
            headers2DArray(2, 1) = DivergenceXLabel.Text
            headers2DArray(2, 2) = "mrad"
            headers2DArray(3, 0) = "Divergence Y"
            headers2DArray(3, 1) = DivergenceYLabel.Text
            headers2DArray(3, 2) = "mrad"
            headers2DArray(4, 0) = "Waist Location X"
            headers2DArray(4, 1) = WaistLocationXLabel.Text
            headers2DArray(4, 2) = "mm"
            headers2DArray(5, 0) = "Waist Location Y"
            headers2DArray(5, 1) = WaistLocationYLabel.Text
            headers2DArray(5, 2) = "mm"
            headers2DArray(6, 0) = "M2 X"
            headers2DArray(6, 1) = M2XLabel.Text
            headers2DArray(6, 2) = ""
            headers2DArray(7, 0) = "M2 Y"
            headers2DArray(7, 1) = M2YLabel.Text
            headers2DArray(7, 2) = ""
            headers2DArray(8, 0) = "Rayleigh Range X"
            headers2DArray(8, 1) = RayleighXLabel.Text
            headers2DArray(8, 2) = "mm"
            headers2DArray(9, 0) = "Rayleigh Range Y"
            headers2DArray(9, 1) = RayleighYLabel.Text
            headers2DArray(9, 2) = "mm"

            headers2DArray(10, 0) = "Wavelength"
            headers2DArray(10, 1) = WavelengthDoubleTextBox.Text
            headers2DArray(10, 2) = "nm"
            headers2DArray(11, 0) = "Focal Length"
            headers2DArray(11, 1) = FocalLengthDoubleTextBox.Text
            headers2DArray(11, 2) = "mm"
            headers2DArray(12, 0) = "Laser Location"
            headers2DArray(12, 1) = LaserLocationDoubleTextBox.Text
            headers2DArray(12, 2) = "mm"

            For x = headers2DArray.GetLowerBound(0) To headers2DArray.GetUpperBound(0)
                For y = headers2DArray.GetLowerBound(1) To headers2DArray.GetUpperBound(1)
                    If bSaveToCSV Then
                        textOut.Write(headers2DArray(x, y) & mCsvSep)
                    Else
                        textOut.Write(Util.CompleteWithBlank(headers2DArray(x, y), ColumnLength(y), True))
                    End If
                Next
                textOut.WriteLine()
            Next

            ' Column header widths are indexed by column, which works because values has three
            ' columns and ColumnLength has four entries.
            For x = values.GetLowerBound(0) To values.GetUpperBound(0)
                If x = 0 Then
                    strRowHeader = "Z-Position"
                ElseIf x = 1 Then
                    strRowHeader = "X Width"
                Else
                    strRowHeader = "Y Width"
                End If
                If bSaveToCSV Then
                    textOut.Write(strRowHeader & mCsvSep)
                Else
                    textOut.Write(Util.CompleteWithBlank(strRowHeader, ColumnLength(x), True))
                End If
            Next
            textOut.WriteLine()

            For x = values.GetLowerBound(0) To values.GetUpperBound(0)
                strRowHeader = "mm"
                If bSaveToCSV Then
                    textOut.Write(strRowHeader & mCsvSep)
                Else
                    textOut.Write(Util.CompleteWithBlank(strRowHeader, ColumnLength(x), True))
                End If
            Next

            textOut.WriteLine()

            For y = 0 To mM2Data.SampleCount - 1
                For x = values.GetLowerBound(0) To values.GetUpperBound(0)
                    If bSaveToCSV Then
                        ' "g5" keeps five significant digits, for example 123.456 becomes
                        ' "123.46".
                        textOut.Write(values(x)(y).ToString("g5", mCsvCulture) & mCsvSep)
                    Else
                        textOut.Write(Util.CompleteWithBlank(values(x)(y).ToString("g5"), ColumnLength(x), True))
                    End If
                Next
                textOut.WriteLine()
            Next

            textOut.Flush()
            textOut.Close()

        Catch excpIO As Global.System.IO.IOException
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(excpIO, Me, "SaveDataToTextFile 0")
            End If
            MessageBox.Show(MdiParent, excpIO.Message, "File Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch excp As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(excp, Me, "SaveDataToTextFile 1")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Only Full reports get content. Any other type returns False with empty text and both flags
    ''' off.
    ''' </summary>
    Friend Overrides Function ReportGetInfoText(ByVal ReportSettings As Report.strcReportSettings, ByRef DisplayInfo As Report.strcReportGetInfoText) As Boolean
        Dim RetVal As Boolean

        If ReportSettings.ReportType = Report.ReportTypeEnum.Full Then
            RetVal = ReportGetInfoTextFull(ReportSettings, DisplayInfo)
        Else
            DisplayInfo.strDisplayText = ""
            DisplayInfo.strTitle = ""
            DisplayInfo.bDisplayInfoExist = False
            DisplayInfo.bWriteNoinfo = False
            RetVal = False
        End If

        Return RetVal
    End Function

    ''' <summary>
    ''' Fills a 10-row, 3-column matrix from the labels, then renders it either as padded text or as
    ''' an HTML table in Arial size 2.
    ''' </summary>
    Private Function ReportGetInfoTextFull(ByVal ReportSettings As Report.strcReportSettings, ByRef DisplayInfo As Report.strcReportGetInfoText) As Boolean
        Dim ColumnLength() As Integer

        Dim x As Integer
        Dim bCalcAndDisplay As Boolean = False
        Dim bTextDisplayed As Boolean = False
        Dim myMatrix(9, 2) As String
        Dim temp As String
        Dim q As String = Chr(34)
        Dim sp As String = "&nbsp;&nbsp;"

        ' One width per matrix column, filled by the utility from the matrix contents before
        ' padding.
        ReDim ColumnLength(myMatrix.GetUpperBound(1))

        DisplayInfo.strDisplayText = ""
        DisplayInfo.bDisplayInfoExist = False
        DisplayInfo.bWriteNoinfo = True

        Call StoreLabelsInMatrix(ReportSettings, myMatrix)
        DisplayInfo.strTitle = Me.Text
        bTextDisplayed = mLabelsToDisplay.bCentroid Or mLabelsToDisplay.bDistanceFromLast Or mLabelsToDisplay.bMeanCentroid Or mLabelsToDisplay.bStdDev _
                         Or mLabelsToDisplay.bDistanceFromMean Or mLabelsToDisplay.bLargestPtToPt

        Dim iRow As Integer
        If ReportSettings.ReportFormat = Report.ReportFormatEnum.Text Then
            Call Util.ReportFillArrayOfColumnLength(myMatrix, 2, ColumnLength)

            For x = 0 To myMatrix.GetUpperBound(0)
                DisplayInfo.strDisplayText = DisplayInfo.strDisplayText & Util.CompleteWithBlank(myMatrix(x, 0), ColumnLength(0), True)
                DisplayInfo.strDisplayText = DisplayInfo.strDisplayText & Util.CompleteWithBlank(myMatrix(x, 1), ColumnLength(1), True)
                DisplayInfo.strDisplayText = DisplayInfo.strDisplayText & Util.CompleteWithBlank(myMatrix(x, 2), ColumnLength(2), True) & vbCr
            Next
        Else
            temp = "<font face=" & q & "Arial" & q & " size=" & q & "2" & q & ">"
            DisplayInfo.strDisplayText = "<table border=" & q & "0" & q & ">" & vbCr

            For iRow = 0 To myMatrix.GetUpperBound(0)
                DisplayInfo.strDisplayText = DisplayInfo.strDisplayText & "  <tr>" & vbCr

                ' Two non-breaking spaces follow the first two cells to keep the columns apart in
                ' HTML.
                DisplayInfo.strDisplayText = DisplayInfo.strDisplayText & "    <td>" & temp & myMatrix(iRow, 0) & sp & "</td>" & vbCr
                DisplayInfo.strDisplayText = DisplayInfo.strDisplayText & "    <td>" & temp & myMatrix(iRow, 1) & sp & "</td>" & vbCr
                DisplayInfo.strDisplayText = DisplayInfo.strDisplayText & "    <td>" & temp & myMatrix(iRow, 2) & "</td>" & vbCr

                DisplayInfo.strDisplayText = DisplayInfo.strDisplayText & "  </tr>" & vbCr
            Next
            DisplayInfo.strDisplayText = DisplayInfo.strDisplayText & "</table>" & vbCr & vbLf
        End If
        DisplayInfo.bDisplayInfoExist = True

        Return True
    End Function

    ''' <summary>
    ''' Row 0 holds the X/Y headers. Rows 1–6 hold the results, and rows 7–9 hold the setup values
    ''' with an empty third column.
    ''' </summary>
    Private Sub StoreLabelsInMatrix(ByVal ReportSettings As Report.strcReportSettings, ByRef matrix(,) As String)

        matrix(0, 0) = ""
        matrix(0, 1) = XLabel.Text
        matrix(0, 2) = YLabel.Text

        matrix(1, 0) = WaistWidthLabel.Text
        matrix(1, 1) = WaistWidthXLabel.Text
        matrix(1, 2) = WaistWidthYLabel.Text

        matrix(2, 0) = DivergenceLabel.Text
        matrix(2, 1) = DivergenceXLabel.Text
        matrix(2, 2) = DivergenceYLabel.Text

        matrix(3, 0) = WaistLocationLabel.Text
        matrix(3, 1) = WaistLocationXLabel.Text
        matrix(3, 2) = WaistLocationYLabel.Text


        ' For HTML (Mht) reports the M² row name is written as the HTML entity text instead of the
        ' label's superscript character.
        If ReportSettings.FileType = Report.ReportFileEnum.Mht Then
            matrix(4, 0) = "M&sup2"
        Else
            matrix(4, 0) = M2Label.Text
        End If

        matrix(4, 1) = M2XLabel.Text
        matrix(4, 2) = M2YLabel.Text

        matrix(5, 0) = RayleighLabel.Text
        matrix(5, 1) = RayleighXLabel.Text
        matrix(5, 2) = RayleighYLabel.Text

        matrix(6, 0) = AngleofRotationLabel.Text
        matrix(6, 1) = AngleofRotationXLabel.Text
        matrix(6, 2) = AngleofRotationYLabel.Text


        matrix(7, 0) = WaveLengthLabel.Text
        matrix(7, 1) = WavelengthDoubleTextBox.Text
        matrix(7, 2) = ""

        matrix(8, 0) = FocalLengthLabel.Text
        matrix(8, 1) = FocalLengthDoubleTextBox.Text
        matrix(8, 2) = ""

        matrix(9, 0) = LaserLocationLabel.Text
        matrix(9, 1) = LaserLocationDoubleTextBox.Text
        matrix(9, 2) = ""

    End Sub

End Class
