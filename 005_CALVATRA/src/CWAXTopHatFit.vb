Option Explicit On

Imports CWUIControlsLib
Imports AxCWUIControlsLib

''' <summary>
''' Graph window that fits a flat-top shape to the current line profile between two cursors.
''' Update copies each frame's profile and clamps the cursors onto its x range. It then computes
''' the statistics over the samples between the cursors and writes them into the caption grid in
''' a fixed row order. Finally it appends the fitted top-hat, and optionally a slope line, as
''' extra plot rows. The readout and report methods read the grid's text and colours back, so
''' the grid is what everything reported is built from.
''' </summary>
Friend Class CWAXTopHatFit

    ''' <summary>
    ''' Runs only InitializeComponent. No tab page, cursors or caption grid are created here;
    ''' the rest of the class relies on state that only New(supervisor) builds.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' WithEvents lets mPp_SettingsChanged hook the page through Handles. It is the same object
    ''' as mPropertyPage, typed so that its checkboxes and radio buttons can be reached without
    ''' casts.
    ''' </summary>
    Private WithEvents mPp As TopHatFitTabPage

    ''' <summary>
    ''' Holds the global pass/fail switch, one Active flag per statistic and a Min/Max pair per
    ''' statistic. InitPack and InitUnpack persist every field, and PassFailColor reads them on
    ''' each Update.
    ''' </summary>
    Private mTopHatPFData As New PassFailData.TopHatPassFailData    'Pass/fail settings and current data.

    ''' <summary>
    ''' VB bounds are inclusive, so this is 10 rows by 4 columns. Column 0 holds the label, 1
    ''' the value and 2 the units. Update fills rows contiguously from row 0, and the clearing,
    ''' readout and report code stop at the first blank label, so that contiguity must be kept.
    ''' </summary>
    Private mGrid(9, 3) As CWCaption

    ''' <summary>
    ''' The two measuring cursors. Their order does not matter, because Update sorts their x
    ''' positions into a left and a right edge every frame.
    ''' </summary>
    Private mCursor0 As CWCursor
    Private mCursor1 As CWCursor
    ''' <summary>
    ''' Positions of the two cursors in the graph's cursor collection. CursorMouseMove compares
    ''' them with e.cursorIndex to tell which cursor was grabbed.
    ''' </summary>
    Private mnCursor0Index As Integer
    Private mnCursor1Index As Integer

    ''' <summary>
    ''' Caption colours in the UInt32 form the ComponentWorks captions take. The pass/fail
    ''' report decides Pass or Fail by comparing a value cell's colour with mPassCol and
    ''' mFailCol. These three colours therefore carry the test outcome and must stay distinct
    ''' from each other.
    ''' </summary>
    Private mDefContCol As UInt32 = ToUint(Color.FromKnownColor(KnownColor.ControlText))
    Private mPassCol As UInt32 = ToUint(Color.FromKnownColor(KnownColor.Green))
    Private mFailCol As UInt32 = ToUint(Color.FromKnownColor(KnownColor.Red))

    ''' <summary>
    ''' Drag state. CursorMouseMove sets a flag when the left button is pressed on a cursor, and
    ''' MouseUpEvent clears both on left button up. While a flag is set, plot-area mouse moves
    ''' keep moving that cursor even after the pointer has left it.
    ''' </summary>
    Private mbCursor0Tracking As Boolean = False
    Private mbCursor1Tracking As Boolean = False

    ''' <summary>
    ''' All setup happens in New(supervisor). This overload only attaches the settings table
    ''' once that call has returned.
    ''' </summary>
    Public Sub New(ByVal supervisor As ControlPanel, ByVal tbl As Hashtable)
        Me.New(supervisor)
        mInitTable = tbl
        'DO NOT ADD CODE HERE UNLESS IT HAS BEEN VERFIFIED THAT NEW(Supervisor) IS CALLED.

    End Sub

    ''' <summary>
    ''' Main constructor. It creates the tab page, adds it to the supervisor's tab control and
    ''' selects it, and picks up the video source, keeping a Camera reference only when the
    ''' source is one. It then creates the two cursors and the caption grid and hooks the graph
    ''' mouse events. mPp must be assigned before the radio buttons are set, because the axis
    ''' properties mirror into it only once it exists.
    ''' </summary>
    Friend Sub New(ByVal supervisor As ControlPanel)
        MyBase.New()

        mSupervisor = supervisor
        mPropertyPage = New TopHatFitTabPage(Me)

        ' Suspending layout around the Add means the tab control lays out once, after the page
        ' is in place.
        With mSupervisor.TabControl1
            .SuspendLayout()
            .Controls.Add(mPropertyPage)
            .ResumeLayout()
        End With
        mSupervisor.TabControl1.SelectedTab = mPropertyPage
        mVideoSource = mSupervisor.VideoSource
        If TypeOf mVideoSource Is Video.Camera Then
            mCamera = CType(mVideoSource, Video.Camera)
        End If

        ' This window always uses a line profile, and ReportBuildAlignTo adds alignment text
        ' only for this type.
        mProfileType = ProfileTypes.Line
        mContinuePlotting = False

        mPp = CType(mPropertyPage, TopHatFitTabPage)   'Used for accessing settings without type conversion.
        ' The base class gets the same page instance through mPpBase.
        mPpBase = mPp

        'Set initial checked states.
        mPp.XRadioButton.Checked = True 'Initial state checked (other control run from setting checked).
        mPp.AlignToCursorsRadioButton.Checked = True
        mPp.LineProfileRadioButton.Checked = True
        ' Repeated after the two other buttons have been set, so X is still checked once they
        ' are done.
        mPp.XRadioButton.Checked = True

        'Create Cursors.
        mCursor0 = AxCWGraph1.Cursors.Add()
        ' Each index is taken as Count - 1 straight after Add, which is the index of the
        ' cursor just added.
        mnCursor0Index = AxCWGraph1.Cursors.Count() - 1
        mCursor1 = AxCWGraph1.Cursors.Add()
        mnCursor1Index = AxCWGraph1.Cursors.Count() - 1

        ' Both cursors get the same crosshair and point styles, given as numbers cast to the
        ' ComponentWorks enums.
        mCursor0.CrosshairStyle = CType(2, CWCrosshairStyles)
        mCursor1.CrosshairStyle = CType(2, CWCrosshairStyles)
        mCursor0.PointStyle = CType(0, CWPointStyles)
        mCursor1.PointStyle = CType(0, CWPointStyles)

        'Create the grid
        Dim oCaption As CWCaption
        Dim oAnnotation As CWUIControlsLib.CWAnnotation
        Dim i, ii As Int32
        ' Each cell is its own annotation, and mGrid keeps that annotation's caption. Every
        ' cell starts disabled, with empty text, in the default colour.
        For i = 0 To mGrid.GetUpperBound(0)
            For ii = 0 To mGrid.GetUpperBound(1)
                oAnnotation = AxCWGraph1.Annotations.Add()
                oAnnotation.SetBuiltinStyle(CType(0, CWAnnotationStyles))
                oAnnotation.CoordinateType = CType(1, CWCoordinateTypes)
                oAnnotation.Enabled = False
                oCaption = oAnnotation.Caption
                oCaption.Text = ""
                oCaption.Color = mDefContCol
                ' The columns sit at x = 70, 140 and 190, and columns 2 and 3 share 190. Row y
                ' is 32 + 14 × row, so row 0 is at 32 and row 9 at 158.
                If ii = 0 Then
                    oCaption.XCoordinate = 70
                ElseIf ii = 1 Then
                    oCaption.XCoordinate = 140
                Else
                    oCaption.XCoordinate = 190
                End If
                oCaption.YCoordinate = 32 + 14 * i
                mGrid(i, ii) = oCaption
            Next
        Next
        mPp.AutoFitCheckBox.Enabled = False

        ' Cursor dragging is handled here: CursorMouseMove starts a drag, PlotAreaMouseMove
        ' follows the pointer, and MouseUpEvent ends it.
        AddHandler AxCWGraph1.PlotAreaMouseMove, AddressOf Me.PlotAreaMouseMove
        AddHandler AxCWGraph1.MouseUpEvent, AddressOf Me.MouseUpEvent
        AddHandler AxCWGraph1.CursorMouseMove, AddressOf Me.CursorMouseMove

    End Sub


    ''' <summary>
    ''' Setting this property replaces the instance that InitPack, PassFailColor,
    ''' CheckSomePassFailExist and the reports all read.
    ''' </summary>
    Friend Property TopHatPFData() As PassFailData.TopHatPassFailData
        Get
            Return mTopHatPFData
        End Get
        Set(ByVal Value As PassFailData.TopHatPassFailData)
            mTopHatPFData = Value
        End Set
    End Property


    ''' <summary>
    ''' Adds this window's settings after the base class's. The keys must match those read in
    ''' InitUnpack. The whole block is one Try, so if any Add throws, for example on a key
    ''' already in the table, which Hashtable.Add rejects, the remaining keys are skipped and
    ''' the error is only logged.
    ''' </summary>
    Friend Overrides Sub InitPack(ByVal tbl As Hashtable)
        Try
            MyBase.InitPack(tbl)

            ' Cursor positions are stored in graph x units. They are restored as they are, and
            ' the next Update clamps them if they fall outside that frame's x range.
            tbl.Add("Cursor0X", mCursor0.XPosition)
            tbl.Add("Cursor1X", mCursor1.XPosition)
            tbl.Add("FitPercent", mPp.FitPercentCheckBox.Checked)
            tbl.Add("WidthHeight", mPp.WidthHeightCheckBox.Checked)
            tbl.Add("Mean", mPp.MeanCheckBox.Checked)
            tbl.Add("Maximum", mPp.MaximumCheckBox.Checked)
            tbl.Add("Minimum", mPp.MinimumCheckBox.Checked)
            tbl.Add("MaxOverMin", mPp.MaxOverMinCheckBox.Checked)
            tbl.Add("StdDeviation", mPp.StdDeviationCheckBox.Checked)
            tbl.Add("StdDevOverMean", mPp.StdDevOverMeanCheckBox.Checked)
            tbl.Add("Inclination", mPp.InclinationCheckBox.Checked)

            ' The global pass/fail switch. The per-statistic Active flags only matter while it
            ' is on (see PassFailColor).
            tbl.Add("PassFailTestEnabled", mTopHatPFData.bEnabled)

            tbl.Add("PassFailTopHatFitPerActive", mTopHatPFData.bTopHatFitPerActive)
            tbl.Add("PassFailWidthHeightActive", mTopHatPFData.bWidthHeightActive)
            tbl.Add("PassFailMeanActive", mTopHatPFData.bMeanActive)
            tbl.Add("PassFailMaximumActive", mTopHatPFData.bMaximumActive)
            tbl.Add("PassFailMinimumActive", mTopHatPFData.bMinimumActive)
            tbl.Add("PassFailMaxOverMinActive", mTopHatPFData.bMaxOverMinActive)
            tbl.Add("PassFailStdDeviationActive", mTopHatPFData.bStdDeviationActive)
            tbl.Add("PassFailStdDevOverMeanActive", mTopHatPFData.bStdDevOverMeanActive)
            tbl.Add("PassFailInclinationActive", mTopHatPFData.bInclinationActive)

            ' Limits are stored as a Min and Max pair per statistic. PassFailColor treats both
            ' ends as inside the passing range.
            tbl.Add("PassFailMinTopHatFitPer", mTopHatPFData.dMinTopHatFitPer)
            tbl.Add("PassFailMaxTopHatFitPer", mTopHatPFData.dMaxTopHatFitPer)
            tbl.Add("PassFailMinWidthHeight", mTopHatPFData.dMinWidthHeight)
            tbl.Add("PassFailMaxWidthHeight", mTopHatPFData.dMaxWidthHeight)
            tbl.Add("PassFailMinMean", mTopHatPFData.dMinMean)
            tbl.Add("PassFailMaxMean", mTopHatPFData.dMaxMean)
            tbl.Add("PassFailMinMaximum", mTopHatPFData.dMinMaximum)
            tbl.Add("PassFailMaxMaximum", mTopHatPFData.dMaxMaximum)
            tbl.Add("PassFailMinMinimum", mTopHatPFData.dMinMinimum)
            tbl.Add("PassFailMaxMinimum", mTopHatPFData.dMaxMinimum)
            tbl.Add("PassFailMinMaxOverMin", mTopHatPFData.dMinMaxOverMin)
            tbl.Add("PassFailMaxMaxOverMin", mTopHatPFData.dMaxMaxOverMin)
            tbl.Add("PassFailMinStdDeviation", mTopHatPFData.dMinStdDeviation)
            tbl.Add("PassFailMaxStdDeviation", mTopHatPFData.dMaxStdDeviation)
            tbl.Add("PassFailMinStdDevOverMean", mTopHatPFData.dMinStdDevOverMean)
            tbl.Add("PassFailMaxStdDevOverMean", mTopHatPFData.dMaxStdDevOverMean)
            tbl.Add("PassFailMinInclination", mTopHatPFData.dMinInclination)
            tbl.Add("PassFailMaxInclination", mTopHatPFData.dMaxInclination)

        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitPack")
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Restores what InitPack wrote. Each key has its own Try, so one bad or unconvertible
    ''' value is logged while the rest still load. A missing key leaves the current value
    ''' untouched. Display flags go through CBool and limits through CDbl.
    ''' </summary>
    Protected Overrides Sub InitUnpack(ByVal tbl As Hashtable)

        ' Defaults to the current global alignment, so a table without an alignment key makes
        ' the comparison passed to ApplyMasterSettings True.
        Dim iaxisMasterAlignment As AxisAligned = gl_MasterAlignment

        Try
            MyBase.InitUnpack(tbl)
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 0")
            End If

        End Try

        Try
            ' A restored position may lie outside the next frame's x range; Update's clamping
            ' loop pulls it back inside.
            If tbl.Contains("Cursor0X") Then mCursor0.XPosition = ExtractSettingFromHashtable(tbl, "Cursor0X")
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 1")
            End If

        End Try

        Try
            If tbl.Contains("Cursor1X") Then mCursor1.XPosition = ExtractSettingFromHashtable(tbl, "Cursor1X")
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 2")
            End If

        End Try


        Try
            ' Display choices go straight onto the tab page checkboxes, which Update reads on
            ' every frame.
            If tbl.Contains("FitPercent") Then mPp.FitPercentCheckBox.Checked = CBool(ExtractSettingFromHashtable(tbl, "FitPercent"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 3")
            End If

        End Try

        Try
            If tbl.Contains("WidthHeight") Then mPp.WidthHeightCheckBox.Checked = CBool(ExtractSettingFromHashtable(tbl, "WidthHeight"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 4")
            End If

        End Try

        Try
            If tbl.Contains("Mean") Then mPp.MeanCheckBox.Checked = CBool(ExtractSettingFromHashtable(tbl, "Mean"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 5")
            End If

        End Try

        Try
            If tbl.Contains("Maximum") Then mPp.MaximumCheckBox.Checked = CBool(ExtractSettingFromHashtable(tbl, "Maximum"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 6")
            End If

        End Try

        Try
            If tbl.Contains("Minimum") Then mPp.MinimumCheckBox.Checked = CBool(ExtractSettingFromHashtable(tbl, "Minimum"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 7")
            End If

        End Try

        Try
            If tbl.Contains("MaxOverMin") Then mPp.MaxOverMinCheckBox.Checked = CBool(ExtractSettingFromHashtable(tbl, "MaxOverMin"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 8")
            End If

        End Try

        Try
            If tbl.Contains("StdDeviation") Then mPp.StdDeviationCheckBox.Checked = CBool(ExtractSettingFromHashtable(tbl, "StdDeviation"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 9")
            End If

        End Try

        Try
            If tbl.Contains("StdDevOverMean") Then mPp.StdDevOverMeanCheckBox.Checked = CBool(ExtractSettingFromHashtable(tbl, "StdDevOverMean"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 10")
            End If

        End Try

        Try
            If tbl.Contains("Inclination") Then mPp.InclinationCheckBox.Checked = CBool(ExtractSettingFromHashtable(tbl, "Inclination"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 11")
            End If

        End Try

        Try
            ' Pass/fail flags and limits go into mTopHatPFData rather than onto the page.
            If tbl.Contains("PassFailTestEnabled") Then mTopHatPFData.bEnabled = CBool(ExtractSettingFromHashtable(tbl, "PassFailTestEnabled"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 12")
            End If
        End Try


        Try
            If tbl.Contains("PassFailTopHatFitPerActive") Then mTopHatPFData.bTopHatFitPerActive = CBool(ExtractSettingFromHashtable(tbl, "PassFailTopHatFitPerActive"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 13")
            End If
        End Try

        Try
            If tbl.Contains("PassFailWidthHeightActive") Then mTopHatPFData.bWidthHeightActive = CBool(ExtractSettingFromHashtable(tbl, "PassFailWidthHeightActive"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 14")
            End If
        End Try

        Try
            If tbl.Contains("PassFailMeanActive") Then mTopHatPFData.bMeanActive = CBool(ExtractSettingFromHashtable(tbl, "PassFailMeanActive"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 15")
            End If
        End Try


        Try
            If tbl.Contains("PassFailMaximumActive") Then mTopHatPFData.bMaximumActive = CBool(ExtractSettingFromHashtable(tbl, "PassFailMaximumActive"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 16")
            End If
        End Try


        Try
            If tbl.Contains("PassFailMinimumActive") Then mTopHatPFData.bMinimumActive = CBool(ExtractSettingFromHashtable(tbl, "PassFailMinimumActive"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 17")
            End If
        End Try

        Try
            If tbl.Contains("PassFailMaxOverMinActive") Then mTopHatPFData.bMaxOverMinActive = CBool(ExtractSettingFromHashtable(tbl, "PassFailMaxOverMinActive"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 18")
            End If
        End Try

        Try
            If tbl.Contains("PassFailStdDeviationActive") Then mTopHatPFData.bStdDeviationActive = CBool(ExtractSettingFromHashtable(tbl, "PassFailStdDeviationActive"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 19")
            End If
        End Try

        Try
            If tbl.Contains("PassFailStdDevOverMeanActive") Then mTopHatPFData.bStdDevOverMeanActive = CBool(ExtractSettingFromHashtable(tbl, "PassFailStdDevOverMeanActive"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 20")
            End If
        End Try

        Try
            If tbl.Contains("PassFailInclinationActive") Then mTopHatPFData.bInclinationActive = CBool(ExtractSettingFromHashtable(tbl, "PassFailInclinationActive"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 21")
            End If
        End Try


        Try
            If tbl.Contains("PassFailMinTopHatFitPer") Then mTopHatPFData.dMinTopHatFitPer = CDbl(ExtractSettingFromHashtable(tbl, "PassFailMinTopHatFitPer"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 22")
            End If
        End Try


        Try
            If tbl.Contains("PassFailMaxTopHatFitPer") Then mTopHatPFData.dMaxTopHatFitPer = CDbl(ExtractSettingFromHashtable(tbl, "PassFailMaxTopHatFitPer"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 23")
            End If
        End Try

        Try
            If tbl.Contains("PassFailMinWidthHeight") Then mTopHatPFData.dMinWidthHeight = CDbl(ExtractSettingFromHashtable(tbl, "PassFailMinWidthHeight"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 24")
            End If
        End Try

        Try
            If tbl.Contains("PassFailMaxWidthHeight") Then mTopHatPFData.dMaxWidthHeight = CDbl(ExtractSettingFromHashtable(tbl, "PassFailMaxWidthHeight"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 25")
            End If
        End Try

        Try
            If tbl.Contains("PassFailMinMean") Then mTopHatPFData.dMinMean = CDbl(ExtractSettingFromHashtable(tbl, "PassFailMinMean"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 26")
            End If
        End Try

        Try
            If tbl.Contains("PassFailMaxMean") Then mTopHatPFData.dMaxMean = CDbl(ExtractSettingFromHashtable(tbl, "PassFailMaxMean"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 27")
            End If
        End Try

        Try
            If tbl.Contains("PassFailMinMaximum") Then mTopHatPFData.dMinMaximum = CDbl(ExtractSettingFromHashtable(tbl, "PassFailMinMaximum"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 28")
            End If
        End Try

        Try
            If tbl.Contains("PassFailMaxMaximum") Then mTopHatPFData.dMaxMaximum = CDbl(ExtractSettingFromHashtable(tbl, "PassFailMaxMaximum"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 29")
            End If
        End Try

        Try
            If tbl.Contains("PassFailMinMinimum") Then mTopHatPFData.dMinMinimum = CDbl(ExtractSettingFromHashtable(tbl, "PassFailMinMinimum"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 30")
            End If
        End Try

        Try
            If tbl.Contains("PassFailMaxMinimum") Then mTopHatPFData.dMaxMinimum = CDbl(ExtractSettingFromHashtable(tbl, "PassFailMaxMinimum"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 31")
            End If
        End Try

        Try
            If tbl.Contains("PassFailMinMaxOverMin") Then mTopHatPFData.dMinMaxOverMin = CDbl(ExtractSettingFromHashtable(tbl, "PassFailMinMaxOverMin"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 32")
            End If
        End Try

        Try
            If tbl.Contains("PassFailMaxMaxOverMin") Then mTopHatPFData.dMaxMaxOverMin = CDbl(ExtractSettingFromHashtable(tbl, "PassFailMaxMaxOverMin"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 33")
            End If
        End Try

        Try
            If tbl.Contains("PassFailMinStdDeviation") Then mTopHatPFData.dMinStdDeviation = CDbl(ExtractSettingFromHashtable(tbl, "PassFailMinStdDeviation"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 34")
            End If
        End Try

        Try
            If tbl.Contains("PassFailMaxStdDeviation") Then mTopHatPFData.dMaxStdDeviation = CDbl(ExtractSettingFromHashtable(tbl, "PassFailMaxStdDeviation"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 35")
            End If
        End Try

        Try
            If tbl.Contains("PassFailMinStdDevOverMean") Then mTopHatPFData.dMinStdDevOverMean = CDbl(ExtractSettingFromHashtable(tbl, "PassFailMinStdDevOverMean"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 36")
            End If
        End Try

        Try
            If tbl.Contains("PassFailMaxStdDevOverMean") Then mTopHatPFData.dMaxStdDevOverMean = CDbl(ExtractSettingFromHashtable(tbl, "PassFailMaxStdDevOverMean"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 37")
            End If
        End Try

        Try
            If tbl.Contains("PassFailMinInclination") Then mTopHatPFData.dMinInclination = CDbl(ExtractSettingFromHashtable(tbl, "PassFailMinInclination"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 38")
            End If
        End Try

        Try
            If tbl.Contains("PassFailMaxInclination") Then mTopHatPFData.dMaxInclination = CDbl(ExtractSettingFromHashtable(tbl, "PassFailMaxInclination"))
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 39")
            End If
        End Try

        ' Synced only after all the pass/fail data has loaded, so the checkbox shows the
        ' restored switch.
        mPp.CBPassFailEnable.Checked = mTopHatPFData.bEnabled

        Try
            ' The alignment is saved as the enum name and parsed back here. An unknown name
            ' throws, is logged, and leaves the default in place.
            If tbl.Contains("gl_MasterAlignment") Then iaxisMasterAlignment = CType([Enum].Parse(GetType(AxisAligned), CStr(ExtractSettingFromHashtable(tbl, "gl_MasterAlignment"))), AxisAligned)
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 1")
            End If
        End Try

        ' Passes True when the saved alignment equals the current global one. With master
        ' control on, ApplyMasterSettings then carries the axis choice across only when the
        ' two differ. For example, saved X_Axis_Aligned with a global Principle_Axis_Aligned
        ' passes False, so the X/Y choice moves onto Major/Minor.
        ApplyMasterSettings(iaxisMasterAlignment = gl_MasterAlignment)
    End Sub

    ''' <summary>
    ''' Each axis property forwards to the base class and mirrors the value onto the matching
    ''' radio button. The Nothing check skips the mirroring while mPp has not yet been assigned
    ''' in the constructor.
    ''' </summary>
    Friend Overrides Property AxisX() As Boolean
        Get
            Return MyBase.AxisX
        End Get
        Set(ByVal Value As Boolean)
            MyBase.AxisX = Value
            If Not IsNothing(mPp) Then
                mPp.XRadioButton.Checked = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as AxisX, for the Y radio button.
    ''' </summary>
    Friend Overrides Property AxisY() As Boolean
        Get
            Return MyBase.AxisY
        End Get
        Set(ByVal Value As Boolean)
            MyBase.AxisY = Value
            If Not IsNothing(mPp) Then
                mPp.YRadioButton.Checked = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern, for the principal-axis Major button.
    ''' </summary>
    Friend Overrides Property AxisMajor() As Boolean
        Get
            Return MyBase.AxisMajor
        End Get
        Set(ByVal Value As Boolean)
            MyBase.AxisMajor = Value
            If Not IsNothing(mPp) Then
                mPp.MajorRadioButton.Checked = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern, for the principal-axis Minor button.
    ''' </summary>
    Friend Overrides Property AxisMinor() As Boolean
        Get
            Return MyBase.AxisMinor
        End Get
        Set(ByVal Value As Boolean)
            MyBase.AxisMinor = Value
            If Not IsNothing(mPp) Then
                mPp.MinorRadioButton.Checked = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the pass colour when both the global switch and this statistic's flag are on and
    ''' dVal lies in [dMin, dMax], both ends included. It returns the fail colour when both
    ''' switches are on but dVal is outside. If either switch is off it returns the default text
    ''' colour. Example: with limits 0.9 and 1.0, a value of 1.0 passes and 1.02 fails. NaN
    ''' fails every comparison, so it gets the fail colour while testing is on.
    ''' </summary>
    Private Function PassFailColor(ByVal bActive As Boolean, ByVal dMin As Double, ByVal dMax As Double, ByVal dVal As Double) As UInt32
        If mTopHatPFData.bEnabled And bActive Then
            If dVal >= dMin And dVal <= dMax Then
                Return mPassCol
            Else
                Return mFailCol
            End If
        Else
            Return mDefContCol
        End If
    End Function

    ''' <summary>
    ''' Per-frame work: take the writer lock, then the close mutex without waiting, and fetch
    ''' the profile. Clamp the cursors, compute the statistics over the samples between them,
    ''' and fill the grid in fixed order. Blank any leftover rows, then build an expanded plot
    ''' array holding the fit rows before plotting.
    ''' </summary>
    Friend Overrides Sub Update(ByVal frame As Video.VideoFrame)
        Dim dSlope As Double
        Dim nLeftIndex As Int32
        Dim nRightIndex As Int32
        Dim nIndex As Int32
        Dim dYSum As Double
        Dim duY2 As Double
        Dim dDataY As Double
        Dim dMaxX As Double
        Dim dMinX As Double
        Dim dMaxY As Double
        Dim dMinY As Double
        Dim dMeanY As Double
        Dim dStdY As Double
        Dim strUnitsString As String
        Dim nArrayWidth As Int32
        Dim bUnsorted As Boolean
        Dim dCurPos0 As Double
        Dim dCurPos1 As Double
        Dim dRightPos As Double
        Dim dLeftPos As Double
        Dim duInterval As Double
        Dim bOutOfBounds As Boolean
        Dim nItems As Integer
        ' These two hold Double results typed as Object, so arithmetic on them is late-bound.
        Dim blkDenom As Object
        Dim dFitPercent As Double
        Dim dFitPercent_denom As Double
        Dim dFitPercent_numer As Double
        Dim blkTotal As Object
        Dim dMaxOverMin As Double
        Dim dStdMeanRatio As Double
        Dim dInclination As Double
        Dim dSumXY As Double
        Dim dMeanXTimesNumItems As Double
        Dim dSumX As Double
        Dim dSumXSquared As Double
        Dim i As Int32
        Dim nLastRow As Int32
        Dim bAddRow As Boolean
        Dim nExtraRows As Int32
        Dim nOldNoPlotPoints As Int32
        Dim nOldNoPlotLines As Int32
        Dim nNoRows As Int32
        Dim nNoColumns As Int32
        Dim dMinY2 As Double
        Dim dMeanX As Double
        Dim dDataX As Double

        Try
            If LogErrors And LogReaderWriterLockWaits Then
                LogWriterLockRequestToErrorLog("mRWLock", Me, "Update")
            End If
            ' Waits at most 30 ms. On timeout ReaderWriterLock throws ApplicationException.
            ' That skips the inner Try, so no release is attempted, and the outer handler
            ' catches it.
            mRWLock.AcquireWriterLock(30)
            If LogErrors And LogReaderWriterLockWaits Then
                LogGotWriterLockToErrorLog("mRWLock", True, Me, "Update")
            End If

            Try
                MyBase.Update(frame)

                ' WaitOne(0) does not block: if another thread holds the mutex this frame is
                ' dropped. The Finally below releases the mutex only on this path, where it
                ' was acquired.
                If mCloseMutex.WaitOne(0, False) Then
                    Try
                        ' Fills mPlotData, where row 0 holds x and row 1 holds y, one column
                        ' per sample, as the code below indexes it.
                        GetPlotData(frame)
                        mLastUpdated = Now

                        ' Exit Try still runs the Finally, so the mutex is released even when
                        ' there is no data.
                        If mPlotData Is Nothing Then
                            ClearGraphLines()
                            Exit Try
                        End If

                        'In the following snippet, new cursors are set only if they are out of the data range.
                        Do
                            ' Each pass reads both cursors, orders them into left and right,
                            ' and finds the index range of samples inside [left, right]. It
                            ' then clamps any cursor outside the data's x range. A clamp sets
                            ' bOutOfBounds, so the loop runs again and the indices follow the
                            ' moved cursors. Example: x runs 0 to 10 with cursors at -2 and 4.
                            ' Pass 1 moves cursor 0 to 0; pass 2 finds indices for [0, 4] and
                            ' exits.
                            dCurPos0 = mCursor0.XPosition
                            dCurPos1 = mCursor1.XPosition
                            If dCurPos1 >= dCurPos0 Then    'set dLeftPos = min position, dRightPos=max position.
                                dLeftPos = dCurPos0
                                dRightPos = dCurPos1
                            Else
                                dLeftPos = dCurPos1
                                dRightPos = dCurPos0
                            End If
                            ' The window width in x units. It is shown as Width and also
                            ' scales the inclination.
                            duInterval = dRightPos - dLeftPos
                            ' The last column index, not the count: 100 samples give 99.
                            nArrayWidth = mPlotData.GetUpperBound(1)
                            bUnsorted = False
                            If mPlotData(0, 0) > mPlotData(0, nArrayWidth) Then    'assume sorted in x position.
                                bUnsorted = True
                            End If
                            ' Descending x. The left index is the first sample with x ≤ right,
                            ' and the right index extends while x ≥ left. Because index order
                            ' runs against x, nLeftIndex is still the lower array index. If no
                            ' sample has x ≤ right, the For leaves nIndex at nArrayWidth + 1; the
                            ' clamp below then moves the cursors onto the data for the next pass.
                            If bUnsorted Then
                                dMaxX = mPlotData(0, 0)
                                dMinX = mPlotData(0, nArrayWidth)
                                For nIndex = 0 To nArrayWidth
                                    If mPlotData(0, nIndex) <= dRightPos Then
                                        Exit For
                                    End If
                                Next nIndex
                                nLeftIndex = nIndex
                                For nIndex = nLeftIndex To nArrayWidth
                                    If mPlotData(0, nIndex) < dLeftPos Then Exit For
                                    nRightIndex = nIndex
                                Next nIndex
                            Else    'Sorted case.
                                ' Ascending x: take the first sample with x ≥ left, then
                                ' extend while x ≤ right. Example: x = 0, 1, …, 10 with
                                ' cursors at 2.5 and 6 gives nLeftIndex 3 and nRightIndex 6.
                                dMaxX = mPlotData(0, nArrayWidth)
                                dMinX = mPlotData(0, 0)
                                For nIndex = 0 To nArrayWidth
                                    If mPlotData(0, nIndex) >= dLeftPos Then
                                        Exit For
                                    End If
                                Next nIndex
                                nLeftIndex = nIndex
                                For nIndex = nLeftIndex To nArrayWidth
                                    If mPlotData(0, nIndex) > dRightPos Then Exit For
                                    nRightIndex = nIndex
                                Next nIndex
                            End If

                            'Note the modification of cursor positions in the following lines can cause an
                            'update to RePack. The Do loop keeps checking for updates until all are stable.
                            bOutOfBounds = False
                            ' Clamping keeps both cursors within [dMinX, dMaxX], the first and
                            ' last x of the sorted profile.
                            If mCursor0.XPosition < dMinX Then
                                mCursor0.XPosition = dMinX
                                bOutOfBounds = True
                            End If
                            If mCursor0.XPosition > dMaxX Then
                                mCursor0.XPosition = dMaxX
                                bOutOfBounds = True
                            End If
                            If mCursor1.XPosition < dMinX Then
                                mCursor1.XPosition = dMinX
                                bOutOfBounds = True
                            End If
                            If mCursor1.XPosition > dMaxX Then
                                mCursor1.XPosition = dMaxX
                                bOutOfBounds = True
                            End If
                        Loop While bOutOfBounds

                        ' The count is inclusive, so indices 3 to 6 give 4 samples.
                        nItems = nRightIndex - nLeftIndex + 1
                        ' Average x spacing over the whole profile: (maxX - minX) / last
                        ' index. For example, x from 0 to 10 over 11 samples gives 1. The fit
                        ' percentage uses it to turn the window width into a sample count.
                        blkDenom = (dMaxX - dMinX) / nArrayWidth
                        ' Starting at opposite extremes lets the first sample set both the
                        ' maximum and the minimum.
                        dMaxY = Double.MinValue
                        dMinY = Double.MaxValue
                        dYSum = 0
                        duY2 = 0
                        For nIndex = nLeftIndex To nRightIndex
                            dDataY = mPlotData(1, nIndex)
                            If dDataY > dMaxY Then dMaxY = dDataY
                            If dDataY < dMinY Then dMinY = dDataY
                            dYSum += dDataY
                            duY2 += dDataY * dDataY
                        Next nIndex
                        ' Sample standard deviation from the sum of squares: sqrt((Σy² -
                        ' n·mean²) / (n - 1)). Example: y = 4 and 6 give Σy² = 52 and n·mean²
                        ' = 50, so sqrt(2 / 1) ≈ 1.414. With a single sample the divisor is
                        ' zero; Double division then yields NaN rather than throwing.
                        dMeanY = dYSum / nItems
                        dStdY = System.Math.Sqrt((duY2 - nItems * dMeanY ^ 2) / (nItems - 1))

                        If mPp.MeanCheckBox.Checked Or mPp.MaximumCheckBox.Checked Or mPp.MinimumCheckBox.Checked Or mPp.StdDeviationCheckBox.Checked Then  'Only calculated if needed.
                            ' Only the Mean, Maximum, Minimum and Std Deviation rows show
                            ' units, so the string is fetched only when one of them is
                            ' checked.
                            strUnitsString = mSupervisor.PowerUnitsString
                            ' TrimEnd with "^2" as a char array strips any run of trailing '^'
                            ' and '2' characters. For example, "W/cm^2" becomes "W/cm".
                            If mPp.SumProfileRadioButton.Checked Then strUnitsString = strUnitsString.TrimEnd("^2".ToCharArray()) 'If multiplied by row width above then volume is squared.
                        End If
                        ' Row counter. Each checked statistic takes the next row, so the order
                        ' is fixed and the rows stay contiguous from 0. ClearUnusedRows starts
                        ' from the final value of i.
                        i = 0
                        If mPp.FitPercentCheckBox.Checked Then
                            ' The label, and for unitless rows the units cell, is written only
                            ' when the row's label differs. That happens when the set of
                            ' checked statistics has shifted rows. Values and colours are
                            ' written every frame.
                            If mGrid(i, 0).Text <> "Top Hat Fit" Then
                                mGrid(i, 0).Text = "Top Hat Fit"
                                mGrid(i, 2).Text = ""
                            End If
                            ' The numerator sums y over indices 0 to nArrayWidth, that is, the
                            ' whole profile, not just the window.
                            dYSum = 0
                            For nIndex = 0 To nArrayWidth
                                dYSum += mPlotData(1, nIndex)
                            Next
                            dFitPercent_numer = dYSum
                            ' Area of an ideal flat top: mean height times the window width
                            ' expressed in samples (width / spacing). Example: mean 5, window
                            ' 4 mm and spacing 0.5 mm give 5 × 8 = 40.
                            dFitPercent_denom = dMeanY * (dRightPos - dLeftPos) / blkDenom
                            dYSum = 0
                            For nIndex = nLeftIndex To nRightIndex
                                dYSum += Math.Abs(mPlotData(1, nIndex) - dMeanY)
                            Next
                            ' (nRightIndex - nLeftIndex + 1) × mean equals the window's y sum.
                            ' So blkTotal is the numerator minus the window sum (signal
                            ' outside the cursors) plus Σ|y - mean| inside (ripple). The fit
                            ' is 1 minus blkTotal over the ideal area, a fraction where 1
                            ' means a perfect flat top. Example: outside 2, ripple 2, area 40
                            ' gives 1 - 4/40 = 0.9.
                            blkTotal = dFitPercent_numer - (nRightIndex - nLeftIndex + 1) * dMeanY + dYSum
                            dFitPercent = 1 - blkTotal / dFitPercent_denom

                            ' "g3" gives three significant digits, for example 0.91234 shown
                            ' as "0.912".
                            mGrid(i, 1).Text = dFitPercent.ToString("g3")
                            ' Label and units take the value's colour. The pass/fail report
                            ' later reads the value cell's colour to decide the row's result.
                            mGrid(i, 1).Color = PassFailColor(mTopHatPFData.bTopHatFitPerActive, mTopHatPFData.dMinTopHatFitPer, mTopHatPFData.dMaxTopHatFitPer, dFitPercent)
                            mGrid(i, 0).Color = mGrid(i, 1).Color
                            mGrid(i, 2).Color = mGrid(i, 1).Color
                            i += 1
                        End If
                        If mPp.WidthHeightCheckBox.Checked Then
                            If mGrid(i, 0).Text <> "Width" Then
                                mGrid(i, 0).Text = "Width"
                                mGrid(i, 2).Text = "mm"       'Note assumes spacing in mm.
                            End If
                            ' Width is the cursor separation, shown with three decimals
                            ' ("f3"), so 4 becomes "4.000". It is tested against the
                            ' WidthHeight limits.
                            mGrid(i, 1).Text = duInterval.ToString("f3")
                            mGrid(i, 1).Color = PassFailColor(mTopHatPFData.bWidthHeightActive, mTopHatPFData.dMinWidthHeight, mTopHatPFData.dMaxWidthHeight, duInterval)
                            mGrid(i, 0).Color = mGrid(i, 1).Color
                            mGrid(i, 2).Color = mGrid(i, 1).Color
                            i += 1
                        End If
                        If mPp.MeanCheckBox.Checked Then
                            If mGrid(i, 0).Text <> "Mean" Then
                                mGrid(i, 0).Text = "Mean"
                            End If
                            mGrid(i, 1).Text = dMeanY.ToString("g3")
                            mGrid(i, 1).Color = PassFailColor(mTopHatPFData.bMeanActive, mTopHatPFData.dMinMean, mTopHatPFData.dMaxMean, dMeanY)
                            mGrid(i, 0).Color = mGrid(i, 1).Color
                            mGrid(i, 2).Color = mGrid(i, 1).Color
                            ' The units text is rewritten every frame because it depends on
                            ' the supervisor's units and the sum-profile choice, not on the
                            ' label.
                            mGrid(i, 2).Text = strUnitsString
                            i += 1
                        End If
                        If mPp.MaximumCheckBox.Checked Then
                            If mGrid(i, 0).Text <> "Maximum" Then
                                mGrid(i, 0).Text = "Maximum"
                            End If
                            mGrid(i, 1).Text = dMaxY.ToString("g3")
                            mGrid(i, 1).Color = PassFailColor(mTopHatPFData.bMaximumActive, mTopHatPFData.dMinMaximum, mTopHatPFData.dMaxMaximum, dMaxY)
                            mGrid(i, 0).Color = mGrid(i, 1).Color
                            mGrid(i, 2).Color = mGrid(i, 1).Color
                            mGrid(i, 2).Text = strUnitsString
                            i += 1
                        End If

                        If mPp.MinimumCheckBox.Checked Then
                            If mGrid(i, 0).Text <> "Minimum" Then
                                mGrid(i, 0).Text = "Minimum"
                            End If
                            mGrid(i, 1).Text = dMinY.ToString("g3")
                            mGrid(i, 1).Color = PassFailColor(mTopHatPFData.bMinimumActive, mTopHatPFData.dMinMinimum, mTopHatPFData.dMaxMinimum, dMinY)
                            mGrid(i, 0).Color = mGrid(i, 1).Color
                            mGrid(i, 2).Color = mGrid(i, 1).Color
                            mGrid(i, 2).Text = strUnitsString
                            i += 1
                        End If
                        If mPp.MaxOverMinCheckBox.Checked Then
                            If mGrid(i, 0).Text <> "Max/Min" Then
                                mGrid(i, 0).Text = "Max/Min"
                                mGrid(i, 2).Text = ""       'None.
                            End If
                            ' Ratio of the window's maximum to its minimum. A zero minimum
                            ' gives Infinity or NaN, since Double division does not throw, and
                            ' that lies outside any finite limit pair.
                            dMaxOverMin = dMaxY / dMinY
                            mGrid(i, 1).Text = dMaxOverMin.ToString("g3")
                            mGrid(i, 1).Color = PassFailColor(mTopHatPFData.bMaxOverMinActive, mTopHatPFData.dMinMaxOverMin, mTopHatPFData.dMaxMaxOverMin, dMaxOverMin)
                            mGrid(i, 0).Color = mGrid(i, 1).Color
                            mGrid(i, 2).Color = mGrid(i, 1).Color
                            i += 1
                        End If
                        If mPp.StdDeviationCheckBox.Checked Then
                            If mGrid(i, 0).Text <> "Std Deviation" Then
                                mGrid(i, 0).Text = "Std Deviation"
                            End If
                            mGrid(i, 1).Text = dStdY.ToString("g3")
                            mGrid(i, 1).Color = PassFailColor(mTopHatPFData.bStdDeviationActive, mTopHatPFData.dMinStdDeviation, mTopHatPFData.dMaxStdDeviation, dStdY)
                            mGrid(i, 0).Color = mGrid(i, 1).Color
                            mGrid(i, 2).Color = mGrid(i, 1).Color
                            mGrid(i, 2).Text = strUnitsString
                            i += 1
                        End If
                        If mPp.StdDevOverMeanCheckBox.Checked Then
                            If mGrid(i, 0).Text <> "StdDev/Mean" Then
                                mGrid(i, 0).Text = "StdDev/Mean"
                                mGrid(i, 2).Text = ""       'None
                            End If
                            ' Standard deviation relative to the mean. For example, std 0.5
                            ' and mean 5 give 0.1.
                            dStdMeanRatio = dStdY / dMeanY
                            mGrid(i, 1).Text = dStdMeanRatio.ToString("g3")
                            mGrid(i, 1).Color = PassFailColor(mTopHatPFData.bStdDevOverMeanActive, mTopHatPFData.dMinStdDevOverMean, mTopHatPFData.dMaxStdDevOverMean, dStdMeanRatio)
                            mGrid(i, 0).Color = mGrid(i, 1).Color
                            mGrid(i, 2).Color = mGrid(i, 1).Color
                            i += 1
                        End If
                        If mPp.InclinationCheckBox.Checked Then
                            If mGrid(i, 0).Text <> "Inclination" Then
                                mGrid(i, 0).Text = "Inclination"
                                mGrid(i, 2).Text = ""   'None
                            End If
                            ' Three passes over the window collect ΣXY, ΣX and ΣX², with dYSum
                            ' reused as the accumulator each time.
                            dYSum = 0
                            For nIndex = nLeftIndex To nRightIndex
                                dYSum += mPlotData(0, nIndex) * mPlotData(1, nIndex)
                            Next
                            dSumXY = dYSum
                            dYSum = 0
                            For nIndex = nLeftIndex To nRightIndex
                                dYSum += mPlotData(0, nIndex)
                            Next
                            dSumX = dYSum
                            ' nItems × mean of y is ΣY over the window, the term the slope
                            ' formula needs.
                            dMeanXTimesNumItems = nItems * dMeanY
                            dYSum = 0
                            For nIndex = nLeftIndex To nRightIndex
                                dYSum += mPlotData(0, nIndex) ^ 2
                            Next
                            dSumXSquared = dYSum
                            ' Least-squares slope: (n·ΣXY - ΣX·ΣY) / (n·ΣX² - (ΣX)²). Example:
                            ' x = 0, 1, 2 and y = 1, 2, 3 give n = 3, ΣXY = 8, ΣX = 3, ΣY = 6,
                            ' ΣX² = 5, so (24 - 18) / (15 - 9) = 1.
                            dSlope = (nItems * dSumXY - dSumX * dMeanXTimesNumItems) / (nItems * dSumXSquared - dSumX ^ 2)    'Resolving Cramer's rule to Y=A*X+B form.
                            ' Rise of the fitted line over half the window, relative to the
                            ' mean. Example: slope 0.1 per mm, width 4 mm and mean 5 give 0.1
                            ' × 4 / 10 = 0.04.
                            dInclination = dSlope * duInterval / (2 * dMeanY)
                            mGrid(i, 1).Text = dInclination.ToString("g3")
                            mGrid(i, 1).Color = PassFailColor(mTopHatPFData.bInclinationActive, mTopHatPFData.dMinInclination, mTopHatPFData.dMaxInclination, dInclination)
                            mGrid(i, 0).Color = mGrid(i, 1).Color
                            mGrid(i, 2).Color = mGrid(i, 1).Color
                            i += 1
                        End If
ClearUnusedRows:
                        ' Blanks rows from i onward until it meets a row whose label is
                        ' already empty. This relies on filled rows being contiguous. Example:
                        ' the last frame used 5 rows and this one uses 3, so rows 3 and 4 are
                        ' cleared and the loop stops at row 5.
                        nLastRow = i
                        For i = nLastRow To mGrid.GetUpperBound(0)
                            If mGrid(i, 0).Text = "" Then Exit For
                            For nIndex = 0 To mGrid.GetUpperBound(1)
                                mGrid(i, nIndex).Text = ""
                            Next nIndex
                        Next i
                        ' One extra plot row carries the top-hat fit and a second carries the
                        ' inclination line.
                        nExtraRows = 1
                        If mPp.InclinationCheckBox.Checked Then nExtraRows = 2   'Requires x and y data for line.
                        bAddRow = False
                        ' nNoRows is the upper row bound of the source data (1 for x and y),
                        ' and nNoColumns the last column index.
                        nNoRows = mPlotData.GetUpperBound(0)
                        nNoColumns = nArrayWidth
                        ' The expanded buffer is reallocated only when its shape changes: on
                        ' the first frame, when the profile length changes, or when
                        ' inclination is toggled. Otherwise it is reused.
                        If mExpandedPlotData Is Nothing Then
                            bAddRow = True
                        Else
                            nOldNoPlotLines = mExpandedPlotData.GetUpperBound(0)
                            nOldNoPlotPoints = mExpandedPlotData.GetUpperBound(1)
                            ' Compares upper bounds: the rows needed are nNoRows + nExtraRows.
                            If (nOldNoPlotPoints <> nNoColumns) Or (nOldNoPlotLines <> nNoRows + nExtraRows) Then
                                bAddRow = True
                            End If
                        End If
                        If bAddRow Then
                            ReDim mExpandedPlotData(nNoRows + nExtraRows, nArrayWidth)
                        End If
                        ' Copies the source rows into the expanded buffer, reusing nNoRows and
                        ' nNoColumns as loop counters.
                        For nNoRows = 0 To mPlotData.GetUpperBound(0)
                            For nNoColumns = 0 To nArrayWidth
                                mExpandedPlotData(nNoRows, nNoColumns) = mPlotData(nNoRows, nNoColumns)
                            Next
                        Next
                        ' Row 2, the first row after x and y, draws the fit: zero outside the
                        ' window and the mean inside it, which plots as a flat top.
                        For nNoRows = 0 To nLeftIndex - 1
                            mExpandedPlotData(2, nNoRows) = 0
                        Next
                        For nNoRows = nLeftIndex To nRightIndex
                            mExpandedPlotData(2, nNoRows) = dMeanY
                        Next
                        For nNoRows = nRightIndex + 1 To nArrayWidth
                            mExpandedPlotData(2, nNoRows) = 0
                        Next
                        If mPp.InclinationCheckBox.Checked Then
                            ' The lowest y of the whole profile. Line values that fall below
                            ' it are set to 0, so the drawn line does not run below the data.
                            dMinY2 = System.Double.MaxValue
                            For nNoColumns = 0 To nArrayWidth
                                If mExpandedPlotData(1, nNoColumns) < dMinY2 Then dMinY2 = mExpandedPlotData(1, nNoColumns)
                            Next
                            ' The line pivots on the window centre at mean height: y = mean +
                            ' slope × (x - centre). Example: centre 5, mean 5 and slope 0.1
                            ' give 5.2 at x = 7.
                            dMeanX = (dRightPos + dLeftPos) / 2
                            For nNoRows = 0 To nLeftIndex - 1
                                mExpandedPlotData(3, nNoRows) = 0
                            Next
                            For nNoRows = nLeftIndex To nRightIndex
                                dDataX = mExpandedPlotData(0, nNoRows)
                                mExpandedPlotData(3, nNoRows) = dMeanY + dSlope * (dDataX - dMeanX)
                                If mExpandedPlotData(3, nNoRows) < dMinY2 Then mExpandedPlotData(3, nNoRows) = 0
                            Next
                            For nNoRows = nRightIndex + 1 To nArrayWidth
                                mExpandedPlotData(3, nNoRows) = 0
                            Next
                        End If
                        ' mPlotData now refers to the expanded buffer, so PlotGraphLines draws
                        ' the fit rows along with the profile.
                        mPlotData = mExpandedPlotData
                        Call PlotGraphLines()

                    Catch ex As Exception
                        If LogErrors And LogExceptions Then
                            LogExceptionToErrorLog(ex, Me, "Update 0")
                        End If
                    Finally
                        mCloseMutex.ReleaseMutex()
                    End Try

                End If
            Catch ex As Exception
                If LogErrors And LogExceptions Then
                    LogExceptionToErrorLog(ex, Me, "Update 1")
                End If
            Finally
                mRWLock.ReleaseWriterLock()
                If LogErrors And LogReaderWriterLockWaits Then
                    LogReleaseWriterLockToErrorLog("mRWLock", Me, "Update")
                End If
            End Try
        Catch ex As InvalidOperationException
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "Update 2")
            End If
        Catch ex As ApplicationException
            ' AcquireWriterLock's timeout arrives as this exception type, so it is logged as a
            ' failed lock wait before the exception itself.
            If LogErrors And LogReaderWriterLockWaits Then
                LogGotReaderLockToErrorLog("mRWLock", False, Me, "Update")
            End If
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "Update 3")
            End If
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "Update 4")
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Any change on the tab page is handed to StartDelayedUpdate rather than recomputed inside
    ''' the event.
    ''' </summary>
    Private Sub mPp_SettingsChanged() Handles mPp.SettingsChanged
        StartDelayedUpdate()
    End Sub

    ''' <summary>
    ''' Finds the row of the first checked statistic in Update's fixed order, then emits rows
    ''' until it reaches a blank label. Each row is the label padded to 20, csvSep, the value
    ''' padded to 10, csvSep, then the units and CRLF. Since Update puts the first checked
    ''' statistic in row 0, the search normally stops there. Each search stops at the last
    ''' grid row if its label is not in the grid.
    ''' </summary>
    Protected Overrides Function GetReadoutsString(Optional ByRef csvSep As String = "") As String

        Dim s As String
        Dim i As Int32

        i = 0
        s = ""

        If mPp.FitPercentCheckBox.Checked Then
            Do While i < mGrid.GetUpperBound(0) And mGrid(i, 0).Text <> "Top Hat Fit"
                i += 1
            Loop
        ElseIf mPp.WidthHeightCheckBox.Checked Then
            Do While i < mGrid.GetUpperBound(0) And mGrid(i, 0).Text <> "Width" And mGrid(i, 0).Text <> "Height"
                i += 1
            Loop
        ElseIf mPp.MeanCheckBox.Checked Then
            Do While i < mGrid.GetUpperBound(0) And mGrid(i, 0).Text <> "Mean"
                i += 1
            Loop
        ElseIf mPp.MaximumCheckBox.Checked Then
            Do While i < mGrid.GetUpperBound(0) And mGrid(i, 0).Text <> "Maximum"
                i += 1
            Loop
        ElseIf mPp.MinimumCheckBox.Checked Then
            Do While i < mGrid.GetUpperBound(0) And mGrid(i, 0).Text <> "Minimum"
                i += 1
            Loop
        ElseIf mPp.MaxOverMinCheckBox.Checked Then
            Do While i < mGrid.GetUpperBound(0) And mGrid(i, 0).Text <> "Max/Min"
                i += 1
            Loop
        ElseIf mPp.StdDeviationCheckBox.Checked Then
            Do While i < mGrid.GetUpperBound(0) And mGrid(i, 0).Text <> "Std Deviation"
                i += 1
            Loop
        ElseIf mPp.StdDevOverMeanCheckBox.Checked Then
            Do While i < mGrid.GetUpperBound(0) And mGrid(i, 0).Text <> "StdDev/Mean"
                i += 1
            Loop
        ElseIf mPp.InclinationCheckBox.Checked Then
            Do While i < mGrid.GetUpperBound(0) And mGrid(i, 0).Text <> "Inclination"
                i += 1
            Loop
        End If

        ' With nothing checked, i stays 0; if row 0 is blank the loop stops at once and the
        ' result is "".
        Do While mGrid(i, 0).Text <> ""
            s &= Util.CompleteWithBlank(mGrid(i, 0).Text, 20, True) & csvSep
            s &= Util.CompleteWithBlank(mGrid(i, 1).Text, 10, True) & csvSep
            s &= mGrid(i, 2).Text & vbCrLf
            i += 1
        Loop

        GetReadoutsString = s

    End Function

    ''' <summary>
    ''' Follows the pointer's x while a drag is active. Cursor 0 takes precedence if both flags
    ''' are set.
    ''' </summary>
    Private Sub PlotAreaMouseMove(ByVal sender As Object, ByVal e As _DCWGraphEvents_PlotAreaMouseMoveEvent)
        If mbCursor0Tracking Then
            mCursor0.XPosition = e.xPos
        ElseIf mbCursor1Tracking Then
            mCursor1.XPosition = e.xPos
        End If
    End Sub

    ''' <summary>
    ''' Both flags are cleared together, because a left button release ends whichever drag is in
    ''' progress.
    ''' </summary>
    Private Sub MouseUpEvent(ByVal sender As Object, ByVal e As _DCWGraphEvents_MouseUpEvent)
        If e.button = 1 Then            'Left Mouse Button.
            mbCursor0Tracking = False
            mbCursor1Tracking = False
        End If
    End Sub

    ''' <summary>
    ''' Starts a drag only for the left button and only for one of this window's two cursors;
    ''' any other cursor index is ignored.
    ''' </summary>
    Private Sub CursorMouseMove(ByVal sender As Object, ByVal e As _DCWGraphEvents_CursorMouseMoveEvent)
        If e.button = 1 Then    'Left Mouse Button
            If e.cursorIndex = mnCursor0Index Then
                mCursor0.XPosition = e.xPos
                mbCursor0Tracking = True
            ElseIf e.cursorIndex = mnCursor1Index Then
                mCursor1.XPosition = e.xPos
                mbCursor1Tracking = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The full report lists every shown row. All other report types get only the rows that
    ''' carry a pass/fail outcome.
    ''' </summary>
    Friend Overrides Function ReportGetInfoText(ByVal ReportSettings As Report.strcReportSettings, ByRef DisplayInfo As Report.strcReportGetInfoText) As Boolean

        If ReportSettings.ReportType = Report.ReportTypeEnum.Full Then
            Return ReportGetInfoTextFull(ReportSettings, DisplayInfo)
        Else
            Return ReportGetInfoTextPassFail(ReportSettings, DisplayInfo)
        End If

    End Function


    ''' <summary>
    ''' The title is the window text, the graph caption and the alignment suffix, with the last
    ''' two in parentheses. Fixed font writes each non-blank row padded to per-column widths and
    ''' ended with CR; otherwise the rows go into an HTML table. bDisplayInfoExist records
    ''' whether any cell had text, and the function always returns True.
    ''' </summary>
    Private Function ReportGetInfoTextFull(ByVal ReportSettings As Report.strcReportSettings, ByRef DisplayInfo As Report.strcReportGetInfoText) As Boolean

        Dim bRow As Boolean = False
        Dim bFound As Boolean = False
        ' One width per grid column, filled from the grid before the rows are padded.
        Dim nMaxColWidth(mGrid.GetUpperBound(1)) As Int32
        Dim i, ii As Int32
        Dim s, sRow As String
        ' dbl is a single double quote for HTML attribute values; blc is two non-breaking
        ' spaces used as cell padding.
        Dim dbl As String = """"
        Dim blc As String = "&nbsp;&nbsp;"
        Dim pp As TopHatFitTabPage

        DisplayInfo.strDisplayText = ""
        DisplayInfo.bDisplayInfoExist = False
        DisplayInfo.bWriteNoinfo = True

        pp = CType(mPropertyPage, TopHatFitTabPage)

        'Fill header, part 1, ie Title.
        DisplayInfo.strTitle = Me.Text
        DisplayInfo.strTitle = DisplayInfo.strTitle & " " & "(" & AxCWGraph1.Caption
        s = ReportBuildAlignTo()
        DisplayInfo.strTitle = DisplayInfo.strTitle & s & ")"

        If ReportSettings.ReportFormat = Report.ReportFormatEnum.Text Then
            'Fill Table, Fixed Font
            Util.ReportFillArrayOfColumnLength(mGrid, 2, nMaxColWidth)      'Add Report Formatting function to pack table.
            For i = mGrid.GetLowerBound(0) To mGrid.GetUpperBound(0)
                bRow = False
                sRow = ""
                For ii = mGrid.GetLowerBound(1) To mGrid.GetUpperBound(1)
                    ' The trimmed text only decides whether the row counts as non-blank; the
                    ' untrimmed text is what gets padded into the row.
                    If Not mGrid(i, ii) Is Nothing Then
                        s = mGrid(i, ii).Text
                        s = s.Trim(" "c)

                        If s <> "" Then
                            bFound = True
                            bRow = True
                        End If
                        sRow = sRow & Util.CompleteWithBlank(mGrid(i, ii).Text, nMaxColWidth(ii), True)
                    End If

                    ' The row is written once its last column is reached, and only if some
                    ' cell had non-blank text.
                    If ii = mGrid.GetUpperBound(1) And bRow = True Then
                        DisplayInfo.strDisplayText &= sRow & vbCr
                    End If

                Next ii
            Next i
        Else
            'Fill Table, Proportional
            DisplayInfo.strDisplayText &= "<table border=" & dbl & "0" & dbl & ">" & vbCr

            For i = mGrid.GetLowerBound(0) To mGrid.GetUpperBound(0)
                bRow = False

                For ii = mGrid.GetLowerBound(1) To mGrid.GetUpperBound(1)
                    ' Each row's HTML is started at column 0 and closed with the tr tag only
                    ' when the row had text.
                    If ii = mGrid.GetLowerBound(1) Then sRow = "  <tr>" & vbCr
                    If Not mGrid(i, ii) Is Nothing Then

                        s = mGrid(i, ii).Text
                        s = s.Trim(" "c)

                        If s <> "" Then
                            bFound = True
                            bRow = True
                        End If
                        sRow = sRow & "    <td>" & "<font face=" & dbl & "Arial" & dbl & " size=" & dbl & "2" & dbl & ">" & mGrid(i, ii).Text & blc & blc & "</td>" & vbCr  'Note - blnk$ not blc$ - trailing white space.
                    End If

                    If ii = mGrid.GetUpperBound(1) And bRow = True Then
                        DisplayInfo.strDisplayText = DisplayInfo.strDisplayText & sRow & "  </tr>" & vbCr
                    End If

                Next ii
                ' An extra CR after each written row keeps the HTML source one row per block.
                If bRow Then
                    DisplayInfo.strDisplayText &= vbCr
                End If
            Next i

            DisplayInfo.strDisplayText &= "</table>" & vbCr & vbLf
        End If

        DisplayInfo.bDisplayInfoExist = bFound

        Return True

    End Function

    ''' <summary>
    ''' Returns False with no text when no statistic is both tested and shown. Otherwise only
    ''' rows whose value colour equals the pass or fail colour are written, each followed by a
    ''' Pass or Fail result. Rows in the default colour were not tested and are dropped.
    ''' bDisplayInfoExist is True only if at least one such row was found.
    ''' </summary>
    Private Function ReportGetInfoTextPassFail(ByVal ReportSettings As Report.strcReportSettings, ByRef DisplayInfo As Report.strcReportGetInfoText) As Boolean

        Dim bRow As Boolean = False
        Dim nMaxColWidth(mGrid.GetUpperBound(1)) As Int32
        Dim i, ii As Int32
        Dim s, sRow, sRowResult As String
        Dim sTableRows As String
        Dim sHeaderRow As String
        Dim dbl As String = """"
        Dim blc As String = "&nbsp;&nbsp;"
        Dim pp As TopHatFitTabPage
        Dim bHasDataInfo As Boolean = False
        Dim bFound2 As Boolean = False
        ' The gap between the table and the Results column in fixed-font output.
        Dim PassFailSpace As String = "      "

        DisplayInfo.strDisplayText = ""
        DisplayInfo.bDisplayInfoExist = False
        DisplayInfo.bWriteNoinfo = False

        ' An early False leaves the text empty and bWriteNoinfo False.
        If Not CheckSomePassFailExist() Then Return False

        pp = CType(mPropertyPage, TopHatFitTabPage)

        'Fill header, part 1, ie Title.
        DisplayInfo.strTitle = Me.Text
        DisplayInfo.strTitle = DisplayInfo.strTitle & " " & "(" & AxCWGraph1.Caption
        s = ReportBuildAlignTo()
        DisplayInfo.strTitle = DisplayInfo.strTitle & s & ")"

        If ReportSettings.ReportFormat = Report.ReportFormatEnum.Text Then
            'Fill Table, Fixed Font
            Util.ReportFillArrayOfColumnLength(mGrid, 2, nMaxColWidth)      'Add Report Formatting function to pack table.
            For i = mGrid.GetLowerBound(0) To mGrid.GetUpperBound(0)
                bRow = False
                sRow = ""
                sRowResult = ""
                For ii = mGrid.GetLowerBound(1) To mGrid.GetUpperBound(1)
                    If Not mGrid(i, ii) Is Nothing Then
                        s = mGrid(i, ii).Text
                        s = s.Trim(" "c)

                        If s <> "" Then
                            bRow = True

                            If ii = 1 Then
                                ' The outcome comes from the colour PassFailColor set on the
                                ' last Update, not from a fresh comparison against the limits.
                                If Convert.ToInt32(mGrid(i, ii).Color) = Convert.ToInt32(mPassCol) Then
                                    sRowResult = "Pass"
                                    bHasDataInfo = True
                                    bFound2 = True
                                ElseIf Convert.ToInt32(mGrid(i, ii).Color) = Convert.ToInt32(mFailCol) Then
                                    sRowResult = "Fail"
                                    bHasDataInfo = True
                                    bFound2 = True
                                End If
                            End If

                        End If
                        sRow = sRow & Util.CompleteWithBlank(mGrid(i, ii).Text, nMaxColWidth(ii), True)
                    End If

                    If ii = mGrid.GetUpperBound(1) And bRow = True Then
                        If sRowResult <> "" Then
                            sRow = sRow & PassFailSpace & Util.CompleteWithBlank(sRowResult, 10, True)
                            ' sTableRows starts as Nothing, which & treats as an empty string.
                            sTableRows = sTableRows & sRow & vbCr
                        End If
                    End If

                Next ii
            Next i

            'Insert Header Row.
            sHeaderRow = ""
            ' Blank cells padded to the column widths put "Results" over the result column.
            For ii = mGrid.GetLowerBound(1) To mGrid.GetUpperBound(1)
                sHeaderRow = sHeaderRow & Util.CompleteWithBlank("", nMaxColWidth(ii), True)
            Next ii
            sHeaderRow = sHeaderRow & PassFailSpace & "Results" & vbCr
            DisplayInfo.strDisplayText = DisplayInfo.strDisplayText & sHeaderRow
            DisplayInfo.strDisplayText = DisplayInfo.strDisplayText & sTableRows
        Else
            'Fill Table, Proportional
            DisplayInfo.strDisplayText &= "<table border=" & dbl & "0" & dbl & ">" & vbCr

            For i = mGrid.GetLowerBound(0) To mGrid.GetUpperBound(0)
                bRow = False
                sRow = ""
                sRowResult = ""
                For ii = mGrid.GetLowerBound(1) To mGrid.GetUpperBound(1)
                    ' A row is kept only if it has text and a Pass or Fail outcome; untested
                    ' rows are built and then discarded.
                    If ii = mGrid.GetLowerBound(1) Then sRow = "  <tr>" & vbCr
                    If Not mGrid(i, ii) Is Nothing Then

                        s = mGrid(i, ii).Text
                        s = s.Trim(" "c)

                        If s <> "" Then
                            bRow = True

                            If ii = 1 Then
                                If Convert.ToInt32(mGrid(i, ii).Color) = Convert.ToInt32(mPassCol) Then
                                    sRowResult = "Pass"
                                    bHasDataInfo = True
                                    bFound2 = True
                                ElseIf Convert.ToInt32(mGrid(i, ii).Color) = Convert.ToInt32(mFailCol) Then
                                    sRowResult = "Fail"
                                    bHasDataInfo = True
                                    bFound2 = True
                                End If
                            End If

                        End If
                        sRow = sRow & "    <td>" & "<font face=" & dbl & "Arial" & dbl & " size=" & dbl & "2" & dbl & ">" & mGrid(i, ii).Text & blc & blc & "</td>" & vbCr  'Note - blnk$ not blc$ - trailing white space.
                    End If

                    If ii = mGrid.GetUpperBound(1) And bRow = True Then
                        If sRowResult <> "" Then
                            sRow = sRow & "    <td>" & "<font face=" & dbl & "Arial" & dbl & " size=" & dbl & "2" & dbl & ">" & sRowResult & blc & "</td>" & vbCr
                            sTableRows = sTableRows & sRow & "  </tr>" & vbCr
                        End If
                    End If

                Next ii
                If bRow Then
                    sTableRows &= vbCr
                End If
            Next i

            'Insert Header row.
            If bFound2 Then
                ' The HTML header is built only when some outcome row exists. Otherwise
                ' sHeaderRow stays Nothing and adds nothing below.
                sHeaderRow = "  <tr>" & vbCr
                For ii = mGrid.GetLowerBound(1) To mGrid.GetUpperBound(1)
                    sHeaderRow = sHeaderRow & "    <td>" & "<font face=" & dbl & "Arial" & dbl & " size=" & dbl & "2" & dbl & ">" & "" & blc & "</td>" & vbCr  'Note - blnk$ not blc$ - trailing white space.
                Next ii
                sHeaderRow = sHeaderRow & "    <td>" & "<font face=" & dbl & "Arial" & dbl & " size=" & dbl & "2" & dbl & ">" & "Results" & blc & "</td>" & vbCr
                sHeaderRow = sHeaderRow & "  </tr>" & vbCr
            End If

            DisplayInfo.strDisplayText = DisplayInfo.strDisplayText & sHeaderRow
            DisplayInfo.strDisplayText = DisplayInfo.strDisplayText & sTableRows

            DisplayInfo.strDisplayText &= "</table>" & vbCr & vbLf
        End If

        DisplayInfo.bDisplayInfoExist = bHasDataInfo

        Return True
    End Function

    ''' <summary>
    ''' Returns True only when the global switch is on and at least one statistic is both active
    ''' for testing and checked for display.
    ''' </summary>
    Private Function CheckSomePassFailExist() As Boolean
        If Not mTopHatPFData.bEnabled Then Return False
        If mTopHatPFData.bTopHatFitPerActive And mPp.FitPercentCheckBox.Checked Then Return True
        If mTopHatPFData.bWidthHeightActive And mPp.WidthHeightCheckBox.Checked Then Return True
        If mTopHatPFData.bMeanActive And mPp.MeanCheckBox.Checked Then Return True
        If mTopHatPFData.bMaximumActive And mPp.MaximumCheckBox.Checked Then Return True
        If mTopHatPFData.bMinimumActive And mPp.MinimumCheckBox.Checked Then Return True
        If mTopHatPFData.bMaxOverMinActive And mPp.MaxOverMinCheckBox.Checked Then Return True
        If mTopHatPFData.bStdDeviationActive And mPp.StdDeviationCheckBox.Checked Then Return True
        If mTopHatPFData.bStdDevOverMeanActive And mPp.StdDevOverMeanCheckBox.Checked Then Return True
        If mTopHatPFData.bInclinationActive And mPp.InclinationCheckBox.Checked Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Builds the title suffix, for line profiles only; the first checked alignment option
    ''' wins. With manual control the text-box contents go in verbatim, for example " ; Align to
    ''' Manual Control X=1.5mm Y=-2mm".
    ''' </summary>
    Private Function ReportBuildAlignTo() As String
        Dim s As String

        s = ""
        If ProfileType = ProfileTypes.Line Then
            s = " ; Align to "
            If mPp.AlignToCursorsRadioButton.Checked Then
                s = s & "Cursors"
            ElseIf mPp.AlignToCentroidRadioButton.Checked Then
                s = s & "Centroid"
            ElseIf mPp.AlignToPeakRadioButton.Checked Then
                s = s & "Peak"
            ElseIf mPp.ManualControlRadioButton.Checked Then
                s = s & "Manual Control"
                s = s & " X=" & mPp.XDoubleTextBox.Text & "mm"
                s = s & " Y=" & mPp.YDoubleTextBox.Text & "mm"
            End If
        End If
        ReportBuildAlignTo = s

    End Function

    ''' <summary>
    ''' Syncs the axis radio buttons with the global master alignment while master control is
    ''' on. When bStartup is True the current choice is not carried across; the other pair is
    ''' only unchecked and disabled. With master control off, all four buttons are enabled and
    ''' none is checked or unchecked.
    ''' </summary>
    Public Overrides Function ApplyMasterSettings(Optional ByVal bStartup As Boolean = False) As Object

        If gl_bMasterControl Then
            If gl_MasterAlignment = AxisAligned.DefaultXY Then
                If Not bStartup Then
                    ' Carries Major onto X and Minor onto Y. If neither ends up checked, X is
                    ' checked so that one axis stays selected.
                    mPp.XRadioButton.Checked = mPp.MajorRadioButton.Checked
                    mPp.YRadioButton.Checked = mPp.MinorRadioButton.Checked
                    If Not mPp.XRadioButton.Checked And Not mPp.YRadioButton.Checked Then mPp.XRadioButton.Checked = True
                End If

                mPp.MinorRadioButton.Checked = False
                mPp.MajorRadioButton.Checked = False

            ElseIf gl_MasterAlignment = AxisAligned.MajorMinor Then
                If Not bStartup Then
                    ' The reverse mapping: X onto Major and Y onto Minor, defaulting to Major
                    ' when neither ends up checked.
                    mPp.MajorRadioButton.Checked = mPp.XRadioButton.Checked
                    mPp.MinorRadioButton.Checked = mPp.YRadioButton.Checked
                    If Not mPp.MajorRadioButton.Checked And Not mPp.MinorRadioButton.Checked Then mPp.MajorRadioButton.Checked = True
                End If

                mPp.XRadioButton.Checked = False
                mPp.YRadioButton.Checked = False

            End If
            ' Only the pair matching the master alignment stays enabled.
            mPp.MinorRadioButton.Enabled = (gl_MasterAlignment = AxisAligned.MajorMinor)
            mPp.MajorRadioButton.Enabled = (gl_MasterAlignment = AxisAligned.MajorMinor)
            mPp.XRadioButton.Enabled = (gl_MasterAlignment = AxisAligned.DefaultXY)
            mPp.YRadioButton.Enabled = (gl_MasterAlignment = AxisAligned.DefaultXY)
        Else
            mPp.MinorRadioButton.Enabled = True
            mPp.MajorRadioButton.Enabled = True
            mPp.XRadioButton.Enabled = True
            mPp.YRadioButton.Enabled = True
        End If

    End Function

End Class
