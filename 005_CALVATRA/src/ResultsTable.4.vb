Option Explicit On
Imports System.Data.OleDb
Imports CALVATRA.Video
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Windows.Forms

Partial Friend Class ResultsTable
    Inherits Display

    ''' <summary>
    ''' Rebuilds the results grid from one frame and, when the logging schedule allows, appends one
    ''' CSV row. The row cursor i starts at 0 and moves down only for enabled sections, so enabled
    ''' rows pack upward and the only gaps are the separator rows. Column 0 holds labels, column 1
    ''' units, columns 2–4 values, columns 5–6 the Gaussian-fit comparison, and columns 7 and up the
    ''' top-hat block. Each measurement is also copied into an mAutom field so other code can read
    ''' the latest unrounded value.
    ''' </summary>
    Friend Overrides Sub Update( ByVal frame As VideoFrame )
        ' Only assigned when the Gaussian check box is on. Every later read of it sits behind the
        ' same check box test, so no row ever shows fit values from a fit that was not made this
        ' frame.
        Dim GaussianResults As TwoDGaussianResults
        Dim PowerAverage As Double
        ' Decides whether this frame writes a CSV row. Every Write below tests it together with a
        ' non-null stream, so a row is written in full, from timestamp to line end, or not at all.
        Dim LogHasData As Object
        ' DoUnlock and DoLayoutUnlock record which mutexes were actually acquired. Finally
        ' releases only those, because releasing a mutex this thread does not own throws.
        Dim DoUnlock As Boolean = False
        Dim DoLayoutUnlock As Boolean = False
        ' The check boxes on this tab page decide which rows appear and which values are logged.
        ' They are read live on every frame, so toggling a box takes effect on the next update.
        Dim PropPage As ResultsTableTabPage = CType( mPropertyPage, ResultsTableTabPage )
        Dim i As Integer
        Dim bLogData As Boolean = False           'false if this frame was already logged
        Dim dMin As Double
        Dim WritePending As Boolean = False
        Dim results As String = Nothing
        Try
            ' The log mutex is taken first, and the layout mutex is tried only after it succeeds.
            ' WaitOne(500, False) returns False after a 500 ms timeout, and then the whole frame
            ' is skipped instead of blocking the caller.
            DoUnlock = Me.mLogDataMutex.WaitOne( 500, False )
            If DoUnlock Then
                DoLayoutUnlock = Me.mLayoutTableMutex.WaitOne( 500, False )
            End If
            ' Both locks must be held. If only the first was obtained, nothing is drawn or logged,
            ' and Finally returns it.
            If DoUnlock And DoLayoutUnlock Then
                dMin = frame.Pixel( 0, 0 )
                ' The base class update runs before any grid cell is touched.
                MyBase.Update( frame )

                Dim nLogInterval As Integer
                ' The region of interest is resolved against this frame. Every measurement below
                ' comes from this one roi object, so all rows and CSV fields describe the same
                ' region.
                Dim roi As Aperture.ApertureBase = mSupervisor.RegionOfInterest.GetAperture( frame )
                ' The zero-background label appears only for the thermal imager model, and only
                ' while its frame is not background-subtracted. Every other source hides it.
                If mVideoSource.Model = CameraModel.Pryometrics_Thermal_Imager Then
                    ZeroBackgroundLabel.Visible = Not frame.BackgroundSubtracted
                Else
                    ZeroBackgroundLabel.Hide()
                End If

                'Do some logging, if necessary
                LogHasData = False

                If mLogData Then
                    ' An interval of -1 means log every frame. Any other value is a period in
                    ' seconds, and mNextLog holds the next due time.
                    If mLogInterval = -1 Then        'log every frame
                        LogHasData = True
                    Else
                        ' Due once mNextLog is now or already past.
                        If mNextLog.Subtract( Now ).TotalSeconds <= 0 Then
                            LogHasData = True
                            ' Increment the time, then see if we skipped intervals. If so, advance to next even interval.
                            mNextLog = mNextLog.AddSeconds( mLogInterval )
                            ' Catch-up for late frames, traced with a 10 s interval. mNextLog is
                            ' 12:00:00 and Now is 12:00:35, so the frame logs and mNextLog moves
                            ' to 12:00:10. That is still past, so Floor(25/10)=2 adds 20 s, giving
                            ' 12:00:30. The schedule stays on whole multiples of the interval from
                            ' its start instead of drifting to frame arrival times.
                            If mNextLog.Subtract( Now ).TotalSeconds <= 0 Then
                                nLogInterval = CInt( Math.Floor( Now.Subtract( mNextLog ).TotalSeconds / mLogInterval ) )
                                mNextLog = mNextLog.AddSeconds( nLogInterval * mLogInterval )
                            End If
                        End If
                    End If
                End If

                bLogData = True
                ' The same frame can reach Update more than once. A repeated serial number cancels
                ' logging, so the CSV never holds two rows for one frame, while the grid is still
                ' redrawn.
                If mLastLoggedFrameNumber = frame.SerialNumber Then
                    bLogData = False
                    LogHasData = False
                End If

                ' Updated on every call, logged or not, so the test above always compares against
                ' the previous call's frame.
                mLastLoggedFrameNumber = frame.SerialNumber

                If LogHasData And Not IsNothing( mLogDataStream ) Then
                    ' The timestamp is the first CSV field, in 24-hour form with hundredths, such
                    ' as 14:05:09.37. It is formatted with mCsvCulture so the log does not depend
                    ' on the user's locale settings.
                    mLogDataStream.Write( frame.TimeStamp.ToString( "HH:mm:ss.ff", mCsvCulture ) )
                End If

                ' Layout stays suspended while dozens of cells change. It resumes at the end of
                ' the locked block, so the grid lays out once per frame instead of once per cell.
                Me.SuspendLayout()

                '------------------------------------------------------------
                'These are row 0 column descriptions only
                '------------------------------------------------------------
                mGrid( 0, 0 ).Text = "Frame Number"
                ' Row 0 is fixed: its label goes in column 0 and the serial number in column 2.
                ' Column 5 of this row is used just below as the Gaussian heading.
                mGrid( 0, 2 ).Text = CStr( frame.SerialNumber )

                ' i is the current row. Each enabled section increments it before writing, so
                ' after the Gaussian heading on row 0 the first measurement lands on row 1.
                i = 0                               'for finding where data columns start

                ' mnCheckboxChanged counts pending layout changes. While it is above zero, each
                ' pass also resets every cell the pass does not fill, wiping text and colours left
                ' from an earlier arrangement of rows. The counter drops by one at the end of each
                ' such pass.
                WritePending = mnCheckboxChanged > 0     'are we in a grid update go round?

                If LogHasData And Not IsNothing( mLogDataStream ) Then
                    ' The second CSV field is the frame serial number. The measurement fields
                    ' follow in the same order as the grid sections.
                    mLogDataStream.Write( mCsvSep & frame.SerialNumber.ToString( mCsvCulture ) )
                End If
                '------------------------------------------------------------
                'GAUSSIAN must be enabled before the other parameters that use it 
                '------------------------------------------------------------
                If PropPage.GaussianCheckBox.Checked Then
                    ' The fit runs along the ellipse axes when axis alignment is on, and along the
                    ' X diameter otherwise. Later rows read PeakHeight, PeakToAverage, CenterX/Y,
                    ' Width/Height, Correlation and WorstModulation from this one result.
                    If Me.mAxisAligned = AxisAligned.MajorMinor Then
                        GaussianResults = roi.GetTwoDGaussian( Axis.BothMajorMinor, 0.007 )
                    Else
                        GaussianResults = roi.GetTwoDGaussian( Axis.X, 0.007 )
                    End If
                    ' i is still 0 here, so this heading lands on row 0 above the Gaussian column.
                    mGrid( i, 5 ).Text = "2D Gaussian"
                Else
                    mGrid( i, 5 ).Text = ""
                End If

                If PropPage.TotalPowerCheckBox.Checked Then
                    ' Total Power is always the first measurement row when enabled, landing on row
                    ' 1. That is why the click handler below is attached to the fixed cell (1, 2).
                    i += 1
                    ' Sleep(0) hands the rest of this thread's time slice to any other ready
                    ' thread before each costly roi computation, and the same call precedes every
                    ' measurement below.
                    Threading.Thread.Sleep( 0 )
                    mGrid( i, 0 ).Text = "Total Power"
                    mGrid( i, 1 ).Text = "mW"

                    ' Multiplied by 1000 to match the mW unit label. For example, 0.0123 from the
                    ' roi displays as 12.3 with the "g3" format.
                    PowerAverage = 1000 * roi.GetTotalPower( 0.007 )
                    ' The mAutom fields keep the full-precision value, while the grid shows only
                    ' three significant digits.
                    mAutomTotalPower = PowerAverage
                    mGrid( i, 2 ).Text = PowerAverage.ToString( "g3" )

                    ' The same colour is applied to the label and unit cells, so a failing
                    ' measurement colours its whole row, not just the number.
                    Dim tc As Color = PassFailColor( mNumericPFData.bTotalPowerActive, mNumericPFData.dMinTotalPower, mNumericPFData.dMaxTotalPower, PowerAverage )
                    mGrid( i, 0 ).ForeColor = tc
                    mGrid( i, 1 ).ForeColor = tc
                    ' For camera sources the value cell behaves as a link. A colour equal to the
                    ' default control colour, meaning a pass or no active limit, is swapped for
                    ' the link colour. Any other colour, such as a failure colour, is kept, and
                    ' the hand cursor is shown.
                    If TypeOf mVideoSource Is CALVATRA.Video.Camera Then
                        If tc.ToKnownColor = mDefContCol.ToKnownColor Then
                            tc = mLinkLabelCol
                        End If
                        mGrid( i, 2 ).Cursor = Cursors.Hand
                    End If
                    mGrid( i, 2 ).ForeColor = tc

                    ' Columns 3 and 4 are unused by a single-value row and are reset each pass so
                    ' nothing stale remains there.
                    RestoreToDefault( mGrid( i, 3 ) )
                    RestoreToDefault( mGrid( i, 4 ) )

                    If PropPage.GaussianCheckBox.Checked Then
                        ' "--" means the Gaussian fit has no counterpart for this measurement,
                        ' while an empty cell means the fit is not shown at all.
                        mGrid( i, 5 ).Text = "--"
                    Else
                        mGrid( i, 5 ).Text = ""
                    End If

                    If WritePending Then
                        ' Columns 6 and up belong to the wider top-hat block in other layouts, so
                        ' they are cleared on layout-change passes.
                        For j As Integer = 6 To mGridWidth
                            RestoreToDefault( mGrid( i, j ) )
                        Next
                    End If

                    ' mTotalPowerState records whether the handler is attached. AddHandler
                    ' therefore runs once per enable, and repeated frames do not stack duplicate
                    ' handlers that would fire several times per click.
                    If Not mTotalPowerState Then
                        If TypeOf mVideoSource Is CALVATRA.Video.Camera Then
                            AddHandler mGrid( 1, 2 ).Click, AddressOf TotalPowerClicked
                        End If
                        mTotalPowerState = True
                    End If

                    If LogHasData And Not IsNothing( mLogDataStream ) Then
                        mLogDataStream.Write( mCsvSep & PowerAverage.ToString( "g5", mCsvCulture ) )
                    End If
                Else
                    ' With total power off, cell (1, 2) belongs to whichever row now lands on row
                    ' 1. Its cursor is reset and the handler detached, once, through the state
                    ' flag.
                    mGrid( 1, 2 ).Cursor = Cursors.Default
                    If mTotalPowerState Then
                        If TypeOf mVideoSource Is CALVATRA.Video.Camera Then
                            ' Guarded by the same camera test as the AddHandler call, so detaching
                            ' mirrors attaching.
                            RemoveHandler mGrid( 1, 2 ).Click, AddressOf TotalPowerClicked
                        End If
                        mTotalPowerState = False
                    End If
                End If

                If PropPage.PeakPowerDensityCheckBox.Checked Then
                    i += 1
                    Threading.Thread.Sleep( 0 )
                    mGrid( i, 0 ).Text = "Peak Power Density"
                    mGrid( i, 1 ).Text = "W/cm^2"

                    ' Multiplied by 100 to match the W/cm^2 label; a roi value of 0.25 shows as
                    ' 25.
                    PowerAverage = 100.0 * roi.GetPeakPowerDensity
                    mAutomPeakPowerDensity = PowerAverage

                    mGrid( i, 2 ).Text = PowerAverage.ToString( "g3" )
                    ' PassFailColor receives the limit set's active flag, minimum, maximum and the
                    ' already scaled value, so the limits are compared in displayed units.
                    mGrid( i, 2 ).ForeColor = PassFailColor( mNumericPFData.bPeakPowerDensityActive,
                                                             mNumericPFData.dMinPeakPowerDensity,
                                                             mNumericPFData.dMaxPeakPowerDensity,
                                                             PowerAverage )
                    ' Label and unit cells copy the value colour, so the row is coloured as one.
                    mGrid( i, 0 ).ForeColor = mGrid( i, 2 ).ForeColor
                    mGrid( i, 1 ).ForeColor = mGrid( i, 2 ).ForeColor

                    If LogHasData And Not IsNothing( mLogDataStream ) Then
                        mLogDataStream.Write( mCsvSep & PowerAverage.ToString( "g5", mCsvCulture ) )
                    End If
                    RestoreToDefault( mGrid( i, 3 ) )
                    RestoreToDefault( mGrid( i, 4 ) )

                    If PropPage.GaussianCheckBox.Checked Then
                        ' The fitted peak height sits beside the measured density for comparison,
                        ' with three decimals instead of three significant digits.
                        mGrid( i, 5 ).Text = GaussianResults.PeakHeight.ToString( "f3" )
                    Else
                        mGrid( i, 5 ).Text = ""
                    End If

                    If WritePending Then
                        For j As Integer = 6 To mGridWidth
                            RestoreToDefault( mGrid( i, j ) )
                        Next
                    End If
                End If

                If PropPage.PeakToAverageCheckBox.Checked Then
                    ' PowerAverage is a shared scratch value reused by every row. Each section
                    ' overwrites it from its own roi call before using it.
                    PowerAverage = 0.0
                    i += 1
                    ' A ratio, so the unit cell is cleared rather than left holding text from a
                    ' previous layout.
                    mGrid( i, 0 ).Text = "Peak To Average"
                    mGrid( i, 1 ).Text = ""
                    Threading.Thread.Sleep( 0 )
                    PowerAverage = roi.Get2DPeakToAverage
                    mGrid( i, 2 ).Text = PowerAverage.ToString( "g3" )
                    mGrid( i, 2 ).ForeColor = PassFailColor( mNumericPFData.bPeakToAverageActive,
                                                             mNumericPFData.dMinPeakToAverage,
                                                             mNumericPFData.dMaxPeakToAverage,
                                                             PowerAverage )
                    ' As in the other single-value rows, the label and unit cells take the value's
                    ' pass/fail colour.
                    mGrid( i, 0 ).ForeColor = mGrid( i, 2 ).ForeColor
                    mGrid( i, 1 ).ForeColor = mGrid( i, 2 ).ForeColor
                    '------------------------------------------------------------
                    'Log data if we can
                    '------------------------------------------------------------
                    If LogHasData And Not IsNothing( mLogDataStream ) Then
                        mLogDataStream.Write( mCsvSep & PowerAverage.ToString( "g5", mCsvCulture ) )
                    End If

                    RestoreToDefault( mGrid( i, 3 ) )
                    RestoreToDefault( mGrid( i, 4 ) )
                    If PropPage.GaussianCheckBox.Checked Then
                        ' The fitted peak-to-average ratio is shown beside the measured one.
                        mGrid( i, 5 ).Text = GaussianResults.PeakToAverage.ToString( "f3" )
                    Else
                        mGrid( i, 5 ).Text = ""
                    End If
                    If WritePending Then
                        For j As Integer = 6 To mGridWidth
                            RestoreToDefault( mGrid( i, j ) )
                        Next
                    End If
                End If

                If PropPage.EllipticityCheckBox.Checked Then
                    PowerAverage = 0.0
                    i += 1
                    ' Ellipticity is also unitless, so the unit cell is blanked.
                    mGrid( i, 0 ).Text = "Ellipticity"
                    mGrid( i, 1 ).Text = ""
                    Threading.Thread.Sleep( 0 )
                    ' Takes the current axis-alignment mode, so it follows the same axes as the
                    ' beam-width rows.
                    PowerAverage = roi.GetEllipticity( mAxisAligned, 0.007 )
                    mGrid( i, 2 ).Text = PowerAverage.ToString( "g3" )
                    mGrid( i, 2 ).ForeColor = PassFailColor( mNumericPFData.bEllipticityActive,
                                                             mNumericPFData.dMinEllipticity,
                                                             mNumericPFData.dMaxEllipticity,
                                                             PowerAverage )
                    mGrid( i, 0 ).ForeColor = mGrid( i, 2 ).ForeColor
                    mGrid( i, 1 ).ForeColor = mGrid( i, 2 ).ForeColor

                    If LogHasData And Not IsNothing( mLogDataStream ) Then
                        mLogDataStream.Write( mCsvSep & PowerAverage.ToString( "g5", mCsvCulture ) )
                    End If

                    RestoreToDefault( mGrid( i, 3 ) )
                    RestoreToDefault( mGrid( i, 4 ) )

                    If PropPage.GaussianCheckBox.Checked Then
                        mGrid( i, 5 ).Text = "--"
                    Else
                        mGrid( i, 5 ).Text = ""
                    End If

                    If WritePending Then
                        For j As Integer = 6 To mGridWidth
                            RestoreToDefault( mGrid( i, j ) )
                        Next
                    End If
                End If

                'Added rotation information
                If PropPage.RotationCheckBox.Checked And (Me.mAxisAligned = AxisAligned.MajorMinor) Then   'Add the rotation information to the table.

                    ' The Azimuth row exists only when the rotation box is checked and the axes
                    ' are aligned. In the other mode no row is written and no CSV field is emitted
                    ' for it.
                    PowerAverage = 0.0
                    i += 1
                    mGrid( i, 0 ).Text = "Azimuth"
                    mGrid( i, 1 ).Text = "deg."
                    Threading.Thread.Sleep( 0 )
                    ' 57.29577951308232 equals 180/π and converts the returned angle to degrees
                    ' for the "deg." label; for example, 0.5236 gives 30.0.
                    PowerAverage = 57.29577951308232 * roi.GetAzimuthAngle( 0.007 )
                    mAutomAzimuth = PowerAverage
                    mGrid( i, 2 ).Text = PowerAverage.ToString( "g3" )
                    mGrid( i, 2 ).ForeColor = PassFailColor( mNumericPFData.bRotationActive,
                                                             mNumericPFData.dMinRotation,
                                                             mNumericPFData.dMaxRotation,
                                                             PowerAverage )
                    mGrid( i, 0 ).ForeColor = mGrid( i, 2 ).ForeColor
                    mGrid( i, 1 ).ForeColor = mGrid( i, 2 ).ForeColor

                    If LogHasData And Not IsNothing( mLogDataStream ) Then
                        mLogDataStream.Write( mCsvSep & PowerAverage.ToString( "g5", mCsvCulture ) )
                    End If

                    RestoreToDefault( mGrid( i, 3 ) )
                    RestoreToDefault( mGrid( i, 4 ) )
                    If PropPage.GaussianCheckBox.Checked Then
                        mGrid( i, 5 ).Text = "--"
                    Else
                        mGrid( i, 5 ).Text = ""
                    End If

                    If WritePending Then
                        For j As Integer = 6 To mGridWidth
                            RestoreToDefault( mGrid( i, j ) )
                        Next
                    End If
                End If

                ' Kept on the instance so other code can tell whether a location block is on
                ' screen. It is true when either the centroid or the peak row is enabled.
                mbLocationShown = PropPage.CentroidCheckBox.Checked Or PropPage.PeakCheckBox.Checked
                If mbLocationShown Then
                    'Extra line sets apart locational variables
                    i += 1

                    ' The row reached by the first increment is a blank separator. On
                    ' layout-change passes it is cleared across every column.
                    If WritePending Then
                        For j As Integer = 0 To mGridWidth
                            RestoreToDefault( mGrid( i, j ) )
                        Next
                    End If

                    i += 1
                    ' On a layout-change pass with pass/fail enabled, header cells 0–3 may still
                    ' carry a failure colour from a measurement row drawn here earlier, so they
                    ' are reset to the default colour.
                    If Me.mNumericPFData.bEnabled And WritePending Then
                        For j As Integer = 0 To 3
                            mGrid( i, j ).ForeColor = mDefContCol
                        Next
                    End If

                    ' column tracks the last value column written. X and Y take the next free
                    ' columns only when checked, so with only Y checked, "Y" lands in column 2,
                    ' matching where the centroid and peak rows put their Y value.
                    Dim column As Integer = 1       'table column index
                    mGrid( i, 0 ).Text = "Location"
                    mGrid( i, 1 ).Text = ""

                    If PropPage.LocationXCheckBox.Checked Then
                        column += 1
                        mGrid( i, column ).Text = "X"
                    End If
                    If PropPage.LocationYCheckBox.Checked Then
                        column += 1
                        mGrid( i, column ).Text = "Y"
                    End If

                    If WritePending Then
                        column += 1
                        ' Example: with only X checked, column becomes 3 here and cells 3 and 4
                        ' are cleared.
                        For j As Integer = column To 4
                            RestoreToDefault( mGrid( i, j ) )
                        Next
                    End If

                    ' The Gaussian X/Y headings appear only when the centroid row exists, because
                    ' only that row shows the fitted centre.
                    If PropPage.GaussianCheckBox.Checked And PropPage.CentroidCheckBox.Checked Then
                        mGrid( i, 5 ).Text = "X"
                        mGrid( i, 6 ).Text = "Y"
                    Else
                        mGrid( i, 5 ).Text = ""
                        mGrid( i, 6 ).Text = ""
                    End If

                    If WritePending Then
                        For j As Integer = 7 To mGridWidth
                            RestoreToDefault( mGrid( i, j ) )
                        Next
                    End If
                ElseIf WritePending Then
                    ' With no location block, row i+1 may still hold an old header and is cleared.
                    ' i is not advanced, so the next section writes on that same row.
                    For j As Integer = 0 To mGridWidth
                        RestoreToDefault( mGrid( i + 1, j ) )
                    Next
                End If

                'centroid location
                If PropPage.CentroidCheckBox.Checked Then
                    i += 1
                    mGrid( i, 0 ).Text = "  Centroid"
                    mGrid( i, 1 ).Text = "mm"

                    ' Records whether X failed. Y then recolours the label and unit cells only
                    ' when X did not fail, so a failure on either axis stays on the label: if X
                    ' fails and Y passes, the label keeps the failure colour.
                    Dim OutOfXSpec As Boolean = False

                    Threading.Thread.Sleep( 0 )

                    Dim column As Integer = 1       'table column index
                    If PropPage.LocationXCheckBox.Checked Then
                        column += 1

                        ' Horizontal centroid in mm, taken from the same roi as every other row.
                        PowerAverage = roi.GetCentroidLocation( Axis.X, 0.007 )
                        mAutomCentroidLocationX = PowerAverage

                        mGrid( i, column ).Text = PowerAverage.ToString( "f3" )
                        mGrid( i, column ).ForeColor = PassFailColor( mNumericPFData.bCentroidLocationActive,
                                                                      mNumericPFData.dMinCentroidLocationX,
                                                                      mNumericPFData.dMaxCentroidLocationX,
                                                                      PowerAverage )

                        ' Failure is detected by comparing the known colour of the cell with
                        ' mFailCol, not by repeating the limit test.
                        OutOfXSpec = (mGrid( i, column ).ForeColor.ToKnownColor = mFailCol.ToKnownColor)

                        mGrid( i, 0 ).ForeColor = mGrid( i, column ).ForeColor
                        mGrid( i, 1 ).ForeColor = mGrid( i, column ).ForeColor

                        If LogHasData And Not IsNothing( mLogDataStream ) Then
                            ' Magnitudes over one million are logged in "g5", so 2500000 becomes
                            ' 2.5E+06 and the field stays short. Smaller values use "f5" with five
                            ' decimals, so 1.234567 becomes 1.23457.
                            If Math.Abs( PowerAverage ) > (1000 * 1000) Then
                                mLogDataStream.Write( mCsvSep & PowerAverage.ToString( "g5", mCsvCulture ) )
                            Else
                                mLogDataStream.Write( mCsvSep & PowerAverage.ToString( "f5", mCsvCulture ) )
                            End If
                        End If

                    End If

                    If PropPage.LocationYCheckBox.Checked Then
                        column += 1
                        PowerAverage = roi.GetCentroidLocation( Axis.Y, 0.007 )
                        mAutomCentroidLocationY = PowerAverage

                        mGrid( i, column ).Text = PowerAverage.ToString( "f3" )
                        mGrid( i, column ).ForeColor = PassFailColor( mNumericPFData.bCentroidLocationActive,
                                                                      mNumericPFData.dMinCentroidLocationY,
                                                                      mNumericPFData.dMaxCentroidLocationY,
                                                                      PowerAverage )

                        ' Y overrides the row colour only when X did not already mark it as
                        ' failing.
                        If Not OutOfXSpec Then
                            mGrid( i, 0 ).ForeColor = mGrid( i, column ).ForeColor
                            mGrid( i, 1 ).ForeColor = mGrid( i, column ).ForeColor
                        End If
                        If LogHasData And Not IsNothing( mLogDataStream ) Then
                            If Math.Abs( PowerAverage ) > (1000 * 1000) Then
                                mLogDataStream.Write( mCsvSep & PowerAverage.ToString( "g5", mCsvCulture ) )
                            Else
                                mLogDataStream.Write( mCsvSep & PowerAverage.ToString( "f5", mCsvCulture ) )
                            End If
                        End If
                    End If

                    If WritePending Then
                        ' column+1 is the first value column left unused; it and everything up to
                        ' column 4 are cleared on layout-change passes.
                        column += 1
                        For j As Integer = column To 4
                            RestoreToDefault( mGrid( i, j ) )
                        Next
                    End If

                    If PropPage.GaussianCheckBox.Checked Then
                        ' The fitted centre X and Y sit beside the measured centroid in columns 5
                        ' and 6.
                        mGrid( i, 5 ).Text = GaussianResults.CenterX.ToString( "f3" )
                        mGrid( i, 6 ).Text = GaussianResults.CenterY.ToString( "f3" )
                    Else
                        mGrid( i, 5 ).Text = ""
                        mGrid( i, 6 ).Text = ""
                    End If

                    If WritePending Then
                        For j As Integer = 7 To mGridWidth
                            RestoreToDefault( mGrid( i, j ) )
                        Next
                    End If

                End If

                If PropPage.PeakCheckBox.Checked Then
                    i += 1
                    mGrid( i, 0 ).Text = "  Peak"
                    mGrid( i, 1 ).Text = "mm"

                    ' The same X-then-Y failure precedence as the centroid row applies to the peak
                    ' row.
                    Dim OutOfXSpec As Boolean = False

                    Threading.Thread.Sleep( 0 )

                    Dim column As Integer = 1       'table column index
                    If PropPage.LocationXCheckBox.Checked Then
                        column += 1

                        ' Unlike the centroid, the peak location call takes only an axis. Peak
                        ' values are always logged with "f5", without the large-magnitude switch.
                        PowerAverage = roi.GetPeakLocation( Axis.X )
                        mAutomPeakLocationX = PowerAverage

                        mGrid( i, column ).Text = PowerAverage.ToString( "f3" )
                        mGrid( i, column ).ForeColor = PassFailColor( mNumericPFData.bPeakLocationActive,
                                                                      mNumericPFData.dMinPeakLocationX,
                                                                      mNumericPFData.dMaxPeakLocationX,
                                                                      PowerAverage )

                        ' An X failure is remembered so the Y result below cannot turn the label
                        ' back to a pass colour.
                        OutOfXSpec = (mGrid( i, column ).ForeColor.ToKnownColor = mFailCol.ToKnownColor)
                        mGrid( i, 0 ).ForeColor = mGrid( i, column ).ForeColor
                        mGrid( i, 1 ).ForeColor = mGrid( i, column ).ForeColor

                        If LogHasData And Not IsNothing( mLogDataStream ) Then
                            mLogDataStream.Write( mCsvSep & PowerAverage.ToString( "f5", mCsvCulture ) )
                        End If
                    End If

                    If PropPage.LocationYCheckBox.Checked Then
                        column += 1
                        PowerAverage = roi.GetPeakLocation( Axis.Y )
                        mAutomPeakLocationY = PowerAverage
                        mGrid( i, column ).Text = PowerAverage.ToString( "f3" )
                        mGrid( i, column ).ForeColor = PassFailColor( mNumericPFData.bPeakLocationActive,
                                                                      mNumericPFData.dMinPeakLocationY,
                                                                      mNumericPFData.dMaxPeakLocationY,
                                                                      PowerAverage )

                        If Not OutOfXSpec Then
                            mGrid( i, 0 ).ForeColor = mGrid( i, column ).ForeColor
                            mGrid( i, 1 ).ForeColor = mGrid( i, column ).ForeColor
                        End If
                        If LogHasData And Not IsNothing( mLogDataStream ) Then
                            mLogDataStream.Write( mCsvSep & PowerAverage.ToString( "f5", mCsvCulture ) )
                        End If
                    End If

                    If WritePending Then
                        column += 1
                        For j As Integer = column To 4
                            RestoreToDefault( mGrid( i, j ) )
                        Next
                    End If

                    If PropPage.GaussianCheckBox.Checked Then
                        ' The fit has no separate peak location, so both Gaussian cells show "--".
                        mGrid( i, 5 ).Text = "--"
                        mGrid( i, 6 ).Text = "--"
                    Else
                        mGrid( i, 5 ).Text = ""
                        mGrid( i, 6 ).Text = ""
                    End If

                    If WritePending Then
                        For j As Integer = 7 To mGridWidth
                            RestoreToDefault( mGrid( i, j ) )
                        Next
                    End If

                End If

                ' Like mbLocationShown, this is kept on the instance and is true when any of the
                ' four width methods is enabled.
                mbBeamWidthShown = (PropPage.FourSigmaCheckBox.Checked Or
                                    PropPage.KnifeEdgeCheckBox.Checked Or
                                    PropPage.PercentOfPeakCheckBox.Checked Or
                                    PropPage.SettablePercentOfPeakCheckBox.Checked)
                If mbBeamWidthShown Then
                    'Extra line sets apart the beam width variables
                    i += 1

                    If WritePending Then
                        For j As Integer = 0 To mGridWidth
                            RestoreToDefault( mGrid( i, j ) )
                        Next
                    End If

                    i += 1
                    If Me.mNumericPFData.bEnabled And WritePending Then
                        For j As Integer = 0 To 3
                            mGrid( i, j ).ForeColor = mDefContCol
                        Next
                    End If

                    Dim column As Integer = 1       'table column index
                    mGrid( i, 0 ).Text = "Beam Width"
                    mGrid( i, 1 ).Text = ""

                    ' Headings follow the axis mode: X/Y when not aligned, Major/Minor when
                    ' aligned. Each width row below chooses its axes the same way, so headings and
                    ' values line up column for column.
                    If mAxisAligned = AxisAligned.DefaultXY Then
                        If PropPage.XCheckBox.Checked Then
                            column += 1
                            mGrid( i, column ).Text = "X"
                        End If
                        If PropPage.YCheckBox.Checked Then
                            column += 1
                            mGrid( i, column ).Text = "Y"
                        End If
                    Else
                        If PropPage.EllipseMajorCheckBox.Checked Then
                            column += 1
                            mGrid( i, column ).Text = "Major"
                        End If
                        If PropPage.EllipseMinorCheckBox.Checked Then
                            column += 1
                            mGrid( i, column ).Text = "Minor"
                        End If
                    End If

                    If WritePending Then
                        column += 1
                        For j As Integer = column To 4
                            RestoreToDefault( mGrid( i, j ) )
                        Next
                    End If

                    ' The Gaussian headings appear only with the 4-sigma row, because only that
                    ' row shows the fitted Width and Height.
                    If PropPage.GaussianCheckBox.Checked And PropPage.FourSigmaCheckBox.Checked Then
                        If mAxisAligned = AxisAligned.DefaultXY Then
                            mGrid( i, 5 ).Text = "X"
                            mGrid( i, 6 ).Text = "Y"
                        Else
                            mGrid( i, 5 ).Text = "Major"
                            mGrid( i, 6 ).Text = "Minor"
                        End If
                    Else
                        mGrid( i, 5 ).Text = ""
                        mGrid( i, 6 ).Text = ""
                    End If

                    If WritePending Then
                        For j As Integer = 7 To mGridWidth
                            RestoreToDefault( mGrid( i, j ) )
                        Next
                    End If
                ElseIf WritePending Then
                    ' With no beam-width block, the would-be separator row is cleared, and the
                    ' next section reuses it because i is unchanged.
                    For j As Integer = 0 To mGridWidth
                        RestoreToDefault( mGrid( i + 1, j ) )
                    Next
                End If

                'FourSigma
                If PropPage.FourSigmaCheckBox.Checked Then
                    Dim OutOfXSpec As Boolean = False

                    i += 1
                    ' The 4-sigma row always follows the Beam Width header when both are present,
                    ' since the header is written whenever this box is checked.
                    mGrid( i, 0 ).Text = "  4 Sigma"
                    mGrid( i, 1 ).Text = "mm"

                    Threading.Thread.Sleep( 0 )

                    Dim column As Integer = 1       'table column index
                    ' Non-aligned mode measures along horizontal and vertical with GetFourSigma.
                    ' Aligned mode uses GetBeamWidth along the ellipse major and minor diameters.
                    ' Both paths feed mAutom4SigmaX/Y and the X/Y limits, so Major is judged
                    ' against the X limits and Minor against the Y limits.
                    If mAxisAligned = AxisAligned.DefaultXY Then
                        If PropPage.XCheckBox.Checked Then
                            column += 1
                            PowerAverage = roi.GetFourSigma( Axis.X, 0.007 )
                            mAutom4SigmaX = PowerAverage

                            mGrid( i, column ).Text = PowerAverage.ToString( "f3" )
                            mGrid( i, column ).ForeColor = PassFailColor( mNumericPFData.b4SigmaActive,
                                                                          mNumericPFData.dMin4SigmaX,
                                                                          mNumericPFData.dMax4SigmaX,
                                                                          PowerAverage )

                            ' Same failure-memory rule as the location rows.
                            OutOfXSpec = (mGrid( i, column ).ForeColor.ToKnownColor = mFailCol.ToKnownColor)
                            mGrid( i, 0 ).ForeColor = mGrid( i, column ).ForeColor
                            mGrid( i, 1 ).ForeColor = mGrid( i, column ).ForeColor

                            If LogHasData And Not IsNothing( mLogDataStream ) Then
                                mLogDataStream.Write( mCsvSep & PowerAverage.ToString( "f5", mCsvCulture ) )
                            End If
                        End If
                        If PropPage.YCheckBox.Checked Then
                            column += 1
                            PowerAverage = roi.GetFourSigma( Axis.Y, 0.007 )
                            mAutom4SigmaY = PowerAverage

                            mGrid( i, column ).Text = PowerAverage.ToString( "f3" )
                            mGrid( i, column ).ForeColor = PassFailColor( mNumericPFData.b4SigmaActive,
                                                                          mNumericPFData.dMin4SigmaY,
                                                                          mNumericPFData.dMax4SigmaY,
                                                                          PowerAverage )

                            If Not OutOfXSpec Then
                                mGrid( i, 0 ).ForeColor = mGrid( i, column ).ForeColor
                                mGrid( i, 1 ).ForeColor = mGrid( i, column ).ForeColor
                            End If

                            If LogHasData And Not IsNothing( mLogDataStream ) Then
                                mLogDataStream.Write( mCsvSep & PowerAverage.ToString( "f5", mCsvCulture ) )
                            End If
                        End If
                    Else
                        If PropPage.EllipseMajorCheckBox.Checked Then
                            column += 1
                            PowerAverage = roi.GetBeamWidth( Axis.EllipseMajor, 0.007 )
                            ' The major-axis width is stored in the X automation field.
                            mAutom4SigmaX = PowerAverage

                            mGrid( i, column ).Text = PowerAverage.ToString( "f3" )
                            mGrid( i, column ).ForeColor = PassFailColor( mNumericPFData.b4SigmaActive,
                                                                          mNumericPFData.dMin4SigmaX,
                                                                          mNumericPFData.dMax4SigmaX,
                                                                          PowerAverage )

                            OutOfXSpec = (mGrid( i, column ).ForeColor.ToKnownColor = mFailCol.ToKnownColor)
                            mGrid( i, 0 ).ForeColor = mGrid( i, column ).ForeColor
                            mGrid( i, 1 ).ForeColor = mGrid( i, column ).ForeColor

                            If LogHasData And Not IsNothing( mLogDataStream ) Then
                                mLogDataStream.Write( mCsvSep & PowerAverage.ToString( "f5", mCsvCulture ) )
                            End If
                        End If


                        If PropPage.EllipseMinorCheckBox.Checked Then
                            column += 1
                            PowerAverage = roi.GetBeamWidth( Axis.EllipseMinor, 0.007 )
                            ' The minor-axis width is stored in the Y automation field.
                            mAutom4SigmaY = PowerAverage

                            mGrid( i, column ).Text = PowerAverage.ToString( "f3" )
                            mGrid( i, column ).ForeColor = PassFailColor( mNumericPFData.b4SigmaActive,
                                                                          mNumericPFData.dMin4SigmaY,
                                                                          mNumericPFData.dMax4SigmaY,
                                                                          PowerAverage )

                            If Not OutOfXSpec Then
                                mGrid( i, 0 ).ForeColor = mGrid( i, column ).ForeColor
                                mGrid( i, 1 ).ForeColor = mGrid( i, column ).ForeColor
                            End If

                            If LogHasData And Not IsNothing( mLogDataStream ) Then
                                mLogDataStream.Write( mCsvSep & PowerAverage.ToString( "f5", mCsvCulture ) )
                            End If
                        End If
                    End If

                    If WritePending Then
                        column += 1
                        For j As Integer = column To 4
                            RestoreToDefault( mGrid( i, j ) )
                        Next
                    End If

                    If PropPage.GaussianCheckBox.Checked Then
                        ' The fitted Width and Height fill columns 5 and 6 in either axis mode,
                        ' under the headings written with the Beam Width header.
                        mGrid( i, 5 ).Text = GaussianResults.Width.ToString( "f3" )
                        mGrid( i, 6 ).Text = GaussianResults.Height.ToString( "f3" )
                    Else
                        mGrid( i, 5 ).Text = ""
                        mGrid( i, 6 ).Text = ""
                    End If

                    If WritePending Then
                        For j As Integer = 7 To mGridWidth
                            RestoreToDefault( mGrid( i, j ) )
                        Next
                    End If

                End If

                'KnifeEdge
                If PropPage.KnifeEdgeCheckBox.Checked Then
                    Dim OutOfXSpec As Boolean = False
                    ' Holds the minor-axis knife edge between its computation and its display.
                    Dim lrd3 As Double

                    i += 1
                    mGrid( i, 0 ).Text = "  90/10 Knife Edge"
                    mGrid( i, 1 ).Text = "mm"

                    Threading.Thread.Sleep( 0 )

                    Dim column As Integer = 1       'table column index
                    ' In non-aligned mode X and Y are computed and shown in order, as in the other
                    ' width rows.
                    If Me.mAxisAligned = AxisAligned.DefaultXY Then
                        If PropPage.XCheckBox.Checked Then
                            column += 1
                            PowerAverage = roi.GetKnifeEdge( Axis.X, 0.007 )
                            mAutomKnifeEdgeX = PowerAverage

                            mGrid( i, column ).Text = PowerAverage.ToString( "f3" )
                            mGrid( i, column ).ForeColor = PassFailColor( mNumericPFData.bKnifeEdgeActive,
                                                                          mNumericPFData.dMinKnifeEdgeX,
                                                                          mNumericPFData.dMaxKnifeEdgeX,
                                                                          PowerAverage )

                            OutOfXSpec = (mGrid( i, column ).ForeColor.ToKnownColor = mFailCol.ToKnownColor)
                            mGrid( i, 0 ).ForeColor = mGrid( i, column ).ForeColor
                            mGrid( i, 1 ).ForeColor = mGrid( i, column ).ForeColor

                            If LogHasData And Not IsNothing( mLogDataStream ) Then
                                mLogDataStream.Write( mCsvSep & PowerAverage.ToString( "f5", mCsvCulture ) )
                            End If
                        End If

                        If PropPage.YCheckBox.Checked Then
                            column += 1
                            PowerAverage = roi.GetKnifeEdge( Axis.Y, 0.007 )
                            mAutomKnifeEdgeY = PowerAverage

                            mGrid( i, column ).Text = PowerAverage.ToString( "f3" )
                            mGrid( i, column ).ForeColor = PassFailColor( mNumericPFData.bKnifeEdgeActive,
                                                                          mNumericPFData.dMinKnifeEdgeY,
                                                                          mNumericPFData.dMaxKnifeEdgeY,
                                                                          PowerAverage )

                            If Not OutOfXSpec Then
                                mGrid( i, 0 ).ForeColor = mGrid( i, column ).ForeColor
                                mGrid( i, 1 ).ForeColor = mGrid( i, column ).ForeColor
                            End If
                            If LogHasData And Not IsNothing( mLogDataStream ) Then
                                mLogDataStream.Write( mCsvSep & PowerAverage.ToString( "f5", mCsvCulture ) )
                            End If
                        End If

                    Else
                        ' In aligned mode the minor-axis knife edge is computed before the major
                        ' one but shown and logged after it, so the column and CSV order stays
                        ' Major then Minor. lrd3 is read only under the same check box that
                        ' assigns it.
                        If PropPage.EllipseMinorCheckBox.Checked Then
                            lrd3 = roi.GetKnifeEdge( Axis.EllipseMinor, 0.007 )
                        End If
                        If PropPage.EllipseMajorCheckBox.Checked Then
                            column += 1

                            PowerAverage = roi.GetKnifeEdge( Axis.EllipseMajor, 0.007 )
                            mAutomKnifeEdgeX = PowerAverage

                            mGrid( i, column ).Text = PowerAverage.ToString( "f3" )
                            mGrid( i, column ).ForeColor = PassFailColor( mNumericPFData.bKnifeEdgeActive,
                                                                          mNumericPFData.dMinKnifeEdgeX,
                                                                          mNumericPFData.dMaxKnifeEdgeX,
                                                                          PowerAverage )

                            ' The failure flag comes from the Major column, so a Major failure
                            ' keeps the row label in the failure colour.
                            OutOfXSpec = (mGrid( i, column ).ForeColor.ToKnownColor = mFailCol.ToKnownColor)
                            mGrid( i, 0 ).ForeColor = mGrid( i, column ).ForeColor
                            mGrid( i, 1 ).ForeColor = mGrid( i, column ).ForeColor

                            If LogHasData And Not IsNothing( mLogDataStream ) Then
                                mLogDataStream.Write( mCsvSep & PowerAverage.ToString( "f5", mCsvCulture ) )
                            End If
                        End If

                        If PropPage.EllipseMinorCheckBox.Checked Then
                            column += 1

                            mGrid( i, column ).Text = lrd3.ToString( "f3" )
                            ' lrd3 feeds the grid, the Y automation field, the limit test and the
                            ' log, so all four report the same computed value.
                            mAutomKnifeEdgeY = lrd3
                            mGrid( i, column ).ForeColor = PassFailColor( mNumericPFData.bKnifeEdgeActive,
                                                                          mNumericPFData.dMinKnifeEdgeY,
                                                                          mNumericPFData.dMaxKnifeEdgeY,
                                                                          lrd3 )

                            If Not OutOfXSpec Then
                                mGrid( i, 0 ).ForeColor = mGrid( i, column ).ForeColor
                                mGrid( i, 1 ).ForeColor = mGrid( i, column ).ForeColor
                            End If

                            If LogHasData And Not IsNothing( mLogDataStream ) Then
                                mLogDataStream.Write( mCsvSep & lrd3.ToString( "f5", mCsvCulture ) )
                            End If
                        End If
                    End If

                    If WritePending Then
                        column += 1
                        For j As Integer = column To 4
                            RestoreToDefault( mGrid( i, j ) )
                        Next
                    End If

                    If PropPage.GaussianCheckBox.Checked Then
                        ' The fit has no knife-edge counterpart, so "--" marks both Gaussian
                        ' cells.
                        mGrid( i, 5 ).Text = "--"
                        mGrid( i, 6 ).Text = "--"
                    Else
                        mGrid( i, 5 ).Text = ""
                        mGrid( i, 6 ).Text = ""
                    End If

                    If WritePending Then
                        For j As Integer = 7 To mGridWidth
                            RestoreToDefault( mGrid( i, j ) )
                        Next
                    End If

                End If

                'PercentOfPeak
                If PropPage.PercentOfPeakCheckBox.Checked Then
                    Dim OutOfXSpec As Boolean = False

                    i += 1
                    ' The label reads 13.5% while the call below passes 13.5335, so the label is a
                    ' rounded form of the level actually measured.
                    mGrid( i, 0 ).Text = "  13.5% of Peak"
                    mGrid( i, 1 ).Text = "mm"

                    Threading.Thread.Sleep( 0 )

                    Dim column As Integer = 1       'table column index
                    If Me.mAxisAligned = AxisAligned.DefaultXY Then
                        If PropPage.XCheckBox.Checked Then
                            column += 1
                            ' The first argument is the percentage level and the second the axis;
                            ' X limits are the 13_5Per X set.
                            PowerAverage = roi.GetPercentOfPeak( 13.5335, Axis.X )
                            mAutomPercentOfPeakX = PowerAverage

                            mGrid( i, column ).Text = PowerAverage.ToString( "f3" )
                            mGrid( i, column ).ForeColor = PassFailColor( mNumericPFData.b13_5PerActive,
                                                                          mNumericPFData.dMin13_5PerX,
                                                                          mNumericPFData.dMax13_5PerX,
                                                                          PowerAverage )

                            OutOfXSpec = (mGrid( i, column ).ForeColor.ToKnownColor = mFailCol.ToKnownColor)
                            mGrid( i, 0 ).ForeColor = mGrid( i, column ).ForeColor
                            mGrid( i, 1 ).ForeColor = mGrid( i, column ).ForeColor

                            If LogHasData And Not IsNothing( mLogDataStream ) Then
                                mLogDataStream.Write( mCsvSep & PowerAverage.ToString( "f5", mCsvCulture ) )
                            End If
                        End If

                        If PropPage.YCheckBox.Checked Then
                            column += 1
                            PowerAverage = roi.GetPercentOfPeak( 13.5335, Axis.Y )
                            mAutomPercentOfPeakY = PowerAverage

                            mGrid( i, column ).Text = PowerAverage.ToString( "f3" )
                            mGrid( i, column ).ForeColor = PassFailColor( mNumericPFData.b13_5PerActive,
                                                                          mNumericPFData.dMin13_5PerY,
                                                                          mNumericPFData.dMax13_5PerY,
                                                                          PowerAverage )

                            If Not OutOfXSpec Then
                                mGrid( i, 0 ).ForeColor = mGrid( i, column ).ForeColor
                                mGrid( i, 1 ).ForeColor = mGrid( i, column ).ForeColor
                            End If

                            If LogHasData And Not IsNothing( mLogDataStream ) Then
                                mLogDataStream.Write( mCsvSep & PowerAverage.ToString( "f5", mCsvCulture ) )
                            End If
                        End If
                    Else
                        If PropPage.EllipseMajorCheckBox.Checked Then
                            column += 1
                            ' In aligned mode the same fixed level is measured along the ellipse
                            ' major diameter and checked against the X limits.
                            PowerAverage = roi.GetPercentOfPeak( 13.5335, Axis.EllipseMajor )
                            mAutomPercentOfPeakX = PowerAverage

                            mGrid( i, column ).Text = PowerAverage.ToString( "f3" )
                            mGrid( i, column ).ForeColor = PassFailColor( mNumericPFData.b13_5PerActive,
                                                                          mNumericPFData.dMin13_5PerX,
                                                                          mNumericPFData.dMax13_5PerX,
                                                                          PowerAverage )

                            OutOfXSpec = (mGrid( i, column ).ForeColor.ToKnownColor = mFailCol.ToKnownColor)

                            mGrid( i, 0 ).ForeColor = mGrid( i, column ).ForeColor
                            mGrid( i, 1 ).ForeColor = mGrid( i, column ).ForeColor

                            If LogHasData And Not IsNothing( mLogDataStream ) Then
                                mLogDataStream.Write( mCsvSep & PowerAverage.ToString( "f5", mCsvCulture ) )
                            End If
                        End If

                        If PropPage.EllipseMinorCheckBox.Checked Then
                            column += 1
                            ' The minor diameter is checked against the Y limits of the same set.
                            PowerAverage = roi.GetPercentOfPeak( 13.5335, Axis.EllipseMinor )
                            mAutomPercentOfPeakY = PowerAverage

                            mGrid( i, column ).Text = PowerAverage.ToString( "f3" )
                            mGrid( i, column ).ForeColor = PassFailColor( mNumericPFData.b13_5PerActive,
                                                                          mNumericPFData.dMin13_5PerY,
                                                                          mNumericPFData.dMax13_5PerY,
                                                                          PowerAverage )

                            If Not OutOfXSpec Then
                                mGrid( i, 0 ).ForeColor = mGrid( i, column ).ForeColor
                                mGrid( i, 1 ).ForeColor = mGrid( i, column ).ForeColor
                            End If

                            If LogHasData And Not IsNothing( mLogDataStream ) Then
                                mLogDataStream.Write( mCsvSep & PowerAverage.ToString( "f5", mCsvCulture ) )
                            End If
                        End If
                    End If

                    If WritePending Then
                        column += 1
                        For j As Integer = column To 4
                            RestoreToDefault( mGrid( i, j ) )
                        Next
                    End If

                    If PropPage.GaussianCheckBox.Checked Then
                        mGrid( i, 5 ).Text = "--"
                        mGrid( i, 6 ).Text = "--"
                    Else
                        mGrid( i, 5 ).Text = ""
                        mGrid( i, 6 ).Text = ""
                    End If

                    If WritePending Then
                        For j As Integer = 7 To mGridWidth
                            RestoreToDefault( mGrid( i, j ) )
                        Next
                    End If

                End If

                'Settable PercentOfPeak
                If PropPage.SettablePercentOfPeakCheckBox.Checked Then
                    Dim OutOfXSpec As Boolean = False

                    i += 1
                    ' The label uses the current setting with one decimal, so 50 shows as "  50.0%
                    ' of Peak". The same value goes to GetPercentOfPeak, so label and measurement
                    ' agree.
                    mGrid( i, 0 ).Text = String.Format( "  {0:f1}% of Peak", mSettablePercentOfPeak )
                    mGrid( i, 1 ).Text = "mm"

                    Threading.Thread.Sleep( 0 )

                    Dim column As Integer = 1       'table column index
                    If Me.mAxisAligned = AxisAligned.DefaultXY Then
                        If PropPage.XCheckBox.Checked Then
                            column += 1
                            ' The user-set level shares the axis rules of the fixed 13.5% row but
                            ' has its own limit set (UserPer) and automation fields.
                            PowerAverage = roi.GetPercentOfPeak( mSettablePercentOfPeak, Axis.X )
                            mAutomSettablePercentOfPeakX = PowerAverage

                            mGrid( i, column ).Text = PowerAverage.ToString( "f3" )
                            mGrid( i, column ).ForeColor = PassFailColor( mNumericPFData.bUserPerActive,
                                                                          mNumericPFData.dMinUserPerX,
                                                                          mNumericPFData.dMaxUserPerX,
                                                                          PowerAverage )

                            OutOfXSpec = (mGrid( i, column ).ForeColor.ToKnownColor = mFailCol.ToKnownColor)
                            mGrid( i, 0 ).ForeColor = mGrid( i, column ).ForeColor
                            mGrid( i, 1 ).ForeColor = mGrid( i, column ).ForeColor

                            If LogHasData And Not IsNothing( mLogDataStream ) Then
                                mLogDataStream.Write( mCsvSep & PowerAverage.ToString( "f5", mCsvCulture ) )
                            End If
                        End If

                        If PropPage.YCheckBox.Checked Then
                            column += 1
                            PowerAverage = roi.GetPercentOfPeak( mSettablePercentOfPeak, Axis.Y )
                            mAutomSettablePercentOfPeakY = PowerAverage

                            mGrid( i, column ).Text = PowerAverage.ToString( "f3" )
                            mGrid( i, column ).ForeColor = PassFailColor( mNumericPFData.bUserPerActive,
                                                                          mNumericPFData.dMinUserPerY,
                                                                          mNumericPFData.dMaxUserPerY,
                                                                          PowerAverage )

                            If Not OutOfXSpec Then
                                mGrid( i, 0 ).ForeColor = mGrid( i, column ).ForeColor
                                mGrid( i, 1 ).ForeColor = mGrid( i, column ).ForeColor
                            End If

                            If LogHasData And Not IsNothing( mLogDataStream ) Then
                                mLogDataStream.Write( mCsvSep & PowerAverage.ToString( "f5", mCsvCulture ) )
                            End If
                        End If
                    Else
                        If PropPage.EllipseMajorCheckBox.Checked Then
                            column += 1
                            ' The aligned-mode major axis is stored in the X field and checked
                            ' against the X limits.
                            PowerAverage = roi.GetPercentOfPeak( mSettablePercentOfPeak, Axis.EllipseMajor )
                            mAutomSettablePercentOfPeakX = PowerAverage

                            mGrid( i, column ).Text = PowerAverage.ToString( "f3" )
                            mGrid( i, column ).ForeColor = PassFailColor( mNumericPFData.bUserPerActive,
                                                                          mNumericPFData.dMinUserPerX,
                                                                          mNumericPFData.dMaxUserPerX,
                                                                          PowerAverage )

                            OutOfXSpec = (mGrid( i, column ).ForeColor.ToKnownColor = mFailCol.ToKnownColor)
                            mGrid( i, 0 ).ForeColor = mGrid( i, column ).ForeColor
                            mGrid( i, 1 ).ForeColor = mGrid( i, column ).ForeColor

                            If LogHasData And Not IsNothing( mLogDataStream ) Then
                                mLogDataStream.Write( mCsvSep & PowerAverage.ToString( "f5", mCsvCulture ) )
                            End If
                        End If

                        If PropPage.EllipseMinorCheckBox.Checked Then
                            column += 1
                            ' The aligned-mode minor axis is stored in the Y field and checked
                            ' against the Y limits.
                            PowerAverage = roi.GetPercentOfPeak( mSettablePercentOfPeak, Axis.EllipseMinor )
                            mAutomSettablePercentOfPeakY = PowerAverage

                            mGrid( i, column ).Text = PowerAverage.ToString( "f3" )
                            mGrid( i, column ).ForeColor = PassFailColor( mNumericPFData.bUserPerActive,
                                                                          mNumericPFData.dMinUserPerY,
                                                                          mNumericPFData.dMaxUserPerY,
                                                                          PowerAverage )

                            If Not OutOfXSpec Then
                                mGrid( i, 0 ).ForeColor = mGrid( i, column ).ForeColor
                                mGrid( i, 1 ).ForeColor = mGrid( i, column ).ForeColor
                            End If

                            If LogHasData And Not IsNothing( mLogDataStream ) Then
                                mLogDataStream.Write( mCsvSep & PowerAverage.ToString( "f5", mCsvCulture ) )
                            End If
                        End If
                    End If

                    If WritePending Then
                        column += 1
                        For j As Integer = column To 4
                            RestoreToDefault( mGrid( i, j ) )
                        Next
                    End If

                    If PropPage.GaussianCheckBox.Checked Then
                        mGrid( i, 5 ).Text = "--"
                        mGrid( i, 6 ).Text = "--"
                    Else
                        mGrid( i, 5 ).Text = ""
                        mGrid( i, 6 ).Text = ""
                    End If

                    If WritePending Then
                        For j As Integer = 7 To mGridWidth
                            RestoreToDefault( mGrid( i, j ) )
                        Next
                    End If

                End If

                '***************************************************************************************

                'begin correlation and a row of stuff
                i += 1
                ' A separator row is always reserved here, whether or not the Gaussian rows
                ' follow, and is cleared across all columns on layout-change passes.
                If WritePending Then
                    For j As Integer = 0 To mGridWidth
                        RestoreToDefault( mGrid( i, j ) )
                    Next
                End If

                If PropPage.GaussianCheckBox.Checked Then
                    ' Correlation and Modulation each take a row of their own, using only columns
                    ' 5 and 6; columns 0–4 and 7 and up of those rows are cleared on layout-change
                    ' passes.
                    i += 1

                    If WritePending Then
                        For j As Integer = 0 To 4
                            RestoreToDefault( mGrid( i, j ) )
                        Next
                    End If
                    mGrid( i, 5 ).Text = "Correlation"
                    ' The fit correlation is shown with three decimals.
                    mGrid( i, 6 ).Text = GaussianResults.Correlation.ToString( "f3" )

                    If WritePending Then
                        For j As Integer = 7 To mGridWidth
                            RestoreToDefault( mGrid( i, j ) )
                        Next
                    End If

                    i += 1
                    mGrid( i, 5 ).Text = "Modulation"
                    Dim sModulation As String

                    ' Values of 1000 or more in magnitude get no decimals, others three. The text
                    ' is then cut, not rounded, to six characters: 123.4567 becomes "123.457" and
                    ' then "123.45"; 1234567.8 becomes "1234568" and then "123456".
                    If Math.Abs( GaussianResults.WorstModulation ) >= 1000 Then
                        sModulation = GaussianResults.WorstModulation.ToString( "f0" )
                    Else
                        sModulation = GaussianResults.WorstModulation.ToString( "f3" )
                    End If

                    If sModulation.Length > 6 Then sModulation = sModulation.Remove( 6, sModulation.Length - 6 )
                    mGrid( i, 6 ).Text = sModulation

                    'The peak height and center might not appear in the table. But they need to be logged.
                    If LogHasData And Not IsNothing( mLogDataStream ) Then
                        ' All eight fit values are logged here in a fixed order whenever the fit
                        ' is on, whatever measurement rows are enabled. The fit cells shown in the
                        ' rows above are never logged themselves, so these are the only CSV fields
                        ' for the fit.
                        mLogDataStream.Write( mCsvSep & GaussianResults.PeakHeight.ToString( "f5", mCsvCulture ) )
                        mLogDataStream.Write( mCsvSep & GaussianResults.CenterX.ToString( "f5", mCsvCulture ) )
                        mLogDataStream.Write( mCsvSep & GaussianResults.CenterY.ToString( "f5", mCsvCulture ) )
                        mLogDataStream.Write( mCsvSep & GaussianResults.Width.ToString( "f5", mCsvCulture ) )
                        mLogDataStream.Write( mCsvSep & GaussianResults.Height.ToString( "f5", mCsvCulture ) )
                        mLogDataStream.Write( mCsvSep & GaussianResults.PeakToAverage.ToString( "f5", mCsvCulture ) )
                        mLogDataStream.Write( mCsvSep & GaussianResults.Correlation.ToString( "f5", mCsvCulture ) )
                        mLogDataStream.Write( mCsvSep & GaussianResults.WorstModulation.ToString( "f5", mCsvCulture ) )
                    End If

                End If
                '***********************************************************************************

                'An extra line sets off the top hat and subsequent results
                If WritePending Then
                    ' Clears columns 0–4 and 7 and up of the current row: the Modulation row when
                    ' the fit is on, otherwise the separator. Columns 5 and 6 keep what was just
                    ' written.
                    For j As Integer = 0 To 4
                        RestoreToDefault( mGrid( i, j ) )
                    Next
                End If

                If WritePending Then
                    For j As Integer = 7 To mGridWidth
                        RestoreToDefault( mGrid( i, j ) )
                    Next
                End If

                ' Another separator row comes before the top-hat block and is cleared across all
                ' columns on layout-change passes.
                i += 1

                If WritePending Then
                    For j As Integer = 0 To mGridWidth
                        RestoreToDefault( mGrid( i, j ) )
                    Next
                End If

                '2D TopHat*****************************************
                Dim res2DTopHat As TwoDTopHatResults

                If PropPage.TopHatCheckBox.Checked Then

                    i += 1
                    ' The same colour reset as the other block headers, so a failure colour left
                    ' from an earlier layout does not tint the top-hat header.
                    If Me.mNumericPFData.bEnabled And WritePending Then
                        For j As Integer = 0 To 3
                            mGrid( i, j ).ForeColor = mDefContCol
                        Next
                    End If

                    Threading.Thread.Sleep( 0 )

                    ' The top hat fills three consecutive rows (headings, units, values) and
                    ' writes columns 0 to 10 directly.
                    res2DTopHat = roi.GetTwoDTopHat( 0.007 )

                    mGrid( i, 0 ).Text = "2D Top Hat"
                    mGrid( i, 1 ).Text = "Width"
                    mGrid( i, 2 ).Text = "Height"
                    mGrid( i, 3 ).Text = "Mean"
                    mGrid( i, 4 ).Text = "StdDev"
                    ' Std/Mean is a ratio, so its column gets no unit on the next row.
                    mGrid( i, 5 ).Text = "Std/Mean"
                    mGrid( i, 6 ).Text = "Min"
                    mGrid( i, 7 ).Text = "Max"
                    mGrid( i, 8 ).Text = "TH Factr"
                    mGrid( i, 9 ).Text = "Eff Area"
                    mGrid( i, 10 ).Text = "Eff Dia"

                    ' Units row.
                    i += 1

                    mGrid( i, 0 ).Text = ""
                    mGrid( i, 1 ).Text = "mm"
                    mGrid( i, 2 ).Text = "mm"
                    mGrid( i, 3 ).Text = "W/cm^2"
                    mGrid( i, 4 ).Text = "W/cm^2"
                    mGrid( i, 6 ).Text = "W/cm^2"
                    mGrid( i, 7 ).Text = "W/cm^2"
                    mGrid( i, 8 ).Text = ""
                    mGrid( i, 9 ).Text = "mm^2"
                    mGrid( i, 10 ).Text = "mm"

                    ' Values row, formatted to match the headings above.
                    i += 1
                    mGrid( i, 0 ).Text = ""
                    mGrid( i, 1 ).Text = res2DTopHat.Width.ToString( "f3" )
                    mGrid( i, 2 ).Text = res2DTopHat.Height.ToString( "f3" )
                    ' Mean, StdDev, Min and Max are multiplied by 100 like the peak density,
                    ' matching the W/cm^2 unit row.
                    mGrid( i, 3 ).Text = (100 * res2DTopHat.Mean).ToString( "g3" )
                    mGrid( i, 4 ).Text = (100 * res2DTopHat.StdDev).ToString( "g3" )
                    ' Left unscaled because both terms share units. A zero Mean yields Infinity or
                    ' NaN under Double division rather than an exception.
                    mGrid( i, 5 ).Text = (res2DTopHat.StdDev / res2DTopHat.Mean).ToString( "f3" )
                    mGrid( i, 6 ).Text = (100 * res2DTopHat.Min).ToString( "g3" )
                    mGrid( i, 7 ).Text = (100 * res2DTopHat.Max).ToString( "g3" )
                    ' TH Factr is left blank on the values row.
                    mGrid( i, 8 ).Text = ""
                    mGrid( i, 9 ).Text = res2DTopHat.EffectiveArea.ToString( "g3" )
                    ' The diameter of a circle with the same area, 2·sqrt(A/π); an effective area
                    ' of 3.1416 mm² gives 2.000 mm.
                    mGrid( i, 10 ).Text = (2 * Math.Sqrt( res2DTopHat.EffectiveArea / Math.PI )).ToString( "f3" )

                    ' Nine top-hat values are logged, Width through Eff Dia, in the displayed
                    ' column order, skipping TH Factr. Std/Mean carries five decimals.
                    If LogHasData And Not IsNothing( mLogDataStream ) Then
                        mLogDataStream.Write( mCsvSep & res2DTopHat.Width.ToString( "f5", mCsvCulture ) )
                        mLogDataStream.Write( mCsvSep & res2DTopHat.Height.ToString( "f5", mCsvCulture ) )
                        mLogDataStream.Write( mCsvSep & (100 * res2DTopHat.Mean).ToString( "g5", mCsvCulture ) )
                        mLogDataStream.Write( mCsvSep & (100 * res2DTopHat.StdDev).ToString( "g5", mCsvCulture ) )
                        mLogDataStream.Write( mCsvSep & (res2DTopHat.StdDev / res2DTopHat.Mean).ToString( "f5", mCsvCulture ) )
                        mLogDataStream.Write( mCsvSep & (100 * res2DTopHat.Min).ToString( "g5", mCsvCulture ) )
                        mLogDataStream.Write( mCsvSep & (100 * res2DTopHat.Max).ToString( "g5", mCsvCulture ) )
                        mLogDataStream.Write( mCsvSep & res2DTopHat.EffectiveArea.ToString( "g5", mCsvCulture ) )
                        mLogDataStream.Write( mCsvSep & (2 * Math.Sqrt( res2DTopHat.EffectiveArea / Math.PI )).ToString( "f5", mCsvCulture ) )
                    End If
                End If

                If LogHasData And Not IsNothing( mLogDataStream ) Then
                    ' Ends the CSV row. It is the only line break per frame, so every field above
                    ' must be written under the same LogHasData and stream test, or fields would
                    ' run into the next row.
                    mLogDataStream.WriteLine()
                End If

                'clear the remaining rows before returning
                If WritePending Then
                    ' Clears every row below the last one used, down to the bottom of the grid.
                    ' This happens only on layout-change passes, so in ordinary frames those rows
                    ' are left as they are.
                    For i2 As Integer = (i + 1) To mGridHeight - 1
                        For j As Integer = 0 To mGridWidth
                            RestoreToDefault( mGrid( i2, j ) )
                        Next
                    Next
                    ' One decrement per pass: a count of 2 gives two consecutive passes of full
                    ' clearing.
                    If mnCheckboxChanged > 0 Then
                        mnCheckboxChanged -= 1
                    End If
                End If

                ' Paired with the SuspendLayout inside the same locked block.
                Me.ResumeLayout()

                ' The automation clients hear of each new frame once, with the rows the grid now
                ' shows: a line per row, its cells separated by tabs.
                If bLogData Then
                    Dim text As New System.Text.StringBuilder
                    For r As Integer = 0 To i
                        For j As Integer = 0 To mGridWidth
                            text.Append( mGrid( r, j ).Text ).Append( vbTab )
                        Next
                        text.AppendLine()
                    Next
                    results = text.ToString()
                End If
            End If
        Catch ex As Exception
            ' Exceptions are recorded only when both flags are on; otherwise they are swallowed
            ' and the frame simply ends. Finally still releases the locks.
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog( ex, Me, "Update" )
            End If
        Finally
            ' Released in reverse order of acquisition, layout first, and only the locks that were
            ' actually obtained.
            If DoLayoutUnlock Then Me.mLayoutTableMutex.ReleaseMutex()
            If DoUnlock Then Me.mLogDataMutex.ReleaseMutex()
        End Try
        ' Raised on a pool thread, since the subscribers are called across the network and may
        ' call back into this window.
        If Not IsNothing( results ) Then Threading.ThreadPool.QueueUserWorkItem( Sub() AutomationServer.OnRemotingEvent( results ) )

        ' Runs after the locks are released, whether or not this frame was drawn. The step moves
        ' from 2 to 3 once, so InitUnpackAfterUpdate is called only on the first Update after
        ' startup reaches step 2.
        If mStartupStep = 2 Then
            mStartupStep = 3
            InitUnpackAfterUpdate()
        End If
    End Sub

End Class
