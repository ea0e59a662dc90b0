Option Strict Off
Option Explicit On 
Imports System

Partial Friend Class ResultsTable
    Inherits CALVATRA.Display
#Region " Windows Forms Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed resources are released only when disposing is True, which is the call from
        ' Dispose(); a finalizer call passes False and skips this branch.
        If disposing Then
            ' InitializeComponent here never assigns components, so it stays Nothing and this
            ' check skips the inner Dispose unless something else fills it.
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' The base class is disposed in every case, whether disposing is True or False.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents ZeroBackgroundLabel As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ZeroBackgroundLabel = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'mSupervisor
        '
        Me.mSupervisor.ClientSize = New System.Drawing.Size(296, 344)
        Me.mSupervisor.Location = New System.Drawing.Point(198, 198)
        Me.mSupervisor.Name = "mSupervisor"
        '
        'ZeroBackgroundLabel
        '
        Me.ZeroBackgroundLabel.ForeColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(0, Byte), CType(0, Byte))
        Me.ZeroBackgroundLabel.Location = New System.Drawing.Point(16, 16)
        Me.ZeroBackgroundLabel.Name = "ZeroBackgroundLabel"
        Me.ZeroBackgroundLabel.Size = New System.Drawing.Size(248, 16)
        Me.ZeroBackgroundLabel.TabIndex = 0
        Me.ZeroBackgroundLabel.Text = "Results are not accurate.  Zero the background."
        '
        'ResultsTable
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(300, 220)
        Me.Controls.Add(Me.ZeroBackgroundLabel)
        Me.Name = "ResultsTable"
        Me.Text = "ResultsTable"
        Me.ResumeLayout(False)

    End Sub

#End Region

#Region " Attributes "

#Region " Constants "
#End Region

#Region " Variables "

    ''' <summary>
    ''' Saved by InitPack under the key "AxisAligned" along with the rest of the panel state.
    ''' </summary>
    Public mAxisAligned As Global.AxisAligned

    ' Pass Fail Data
    ' Values stores the numeric value that the user has specified
    Private mNumericPFData As New PassFailData.NumericPassFailData

    Private mLastLoggedFrameNumber As Integer = -1

    ''' <summary>
    ''' Created together with the panel rather than on demand. WithEvents lets this class handle its
    ''' events with Handles clauses.
    ''' </summary>
    Private WithEvents mTotalPowerTB As New DoubleTextBox
    Private mnCheckboxChanged As Integer = 0

    ''' <summary>
    ''' Refers to the same object as the inherited mPropertyPage, typed as ResultsTableTabPage so
    ''' its check boxes and buttons can be reached directly.
    ''' </summary>
    Private WithEvents mPp As ResultsTableTabPage

    Private mbBeamWidthShown As Boolean = False

    Private mbLocationShown As Boolean = False

    Private mTotalPowerState As Boolean

    Private mGridHeight As Integer = 23
    Private mGridWidth As Integer = 11
    ''' <summary>
    ''' In Visual Basic the numbers in an array declaration are upper bounds, so this is 24 rows by
    ''' 12 columns, indexed 0 to mGridHeight and 0 to mGridWidth.
    ''' </summary>
    Private mGrid(23, 11) As Label

    ' Culture used for writing all locale-sensitive data (e.g., log files, XML files).
    Private mCsvCulture As Globalization.CultureInfo
    Private mCsvSep As String

    ' note: columns / rows are in zero based terms
    ' cell height is total height of status window / the number of cells in the table
    ' cell width is 65% of the the total width / the number of columns
    Private mCellWidth As Integer = 52
    Private m5CellWidth As Integer = 70
    Private mCellHeight As Integer = 16

    Private mColumn1Width As Integer = 106
    Private mTableLeft As Integer = 16
    ''' <summary>
    ''' ZeroBackgroundLabel sits at top 16 with height 16, so a table top of 32 starts just below
    ''' the warning text, and a left of 16 lines the table up with the label's left edge.
    ''' </summary>
    Private mTableTop As Integer = 32

    ''' <summary>
    ''' The constructor replaces this starting value with gl_dDefaultSettablePercentOfPeak.
    ''' </summary>
    Private mSettablePercentOfPeak As Double = 50

    ' Remote Logging
    Private mLogData As Boolean = False
    ''' <summary>
    ''' InitPack saves this value under "LogInterval" so it is restored with the panel.
    ''' </summary>
    Private mLogInterval As Double = -1
    Private mLogDataStream As System.IO.StreamWriter
    ''' <summary>
    ''' A New Mutex with no name is local to this process and starts unowned.
    ''' </summary>
    Private mLogDataMutex As New System.Threading.Mutex
    Private mNextLog As DateTime

    ' LogFullPath: String containing the Full Path to the LatestLogFile.
    Private mstrLogFileFullPathName As String

    Private mbLogPathInitialized As Boolean = False

#End Region

#Region " Constants "

    ' Constant string appendedat the beginning of every Latest Log file.

    ' Colors for formatting the results.  It is expected that these properties
    ' will be expanded to Ambers in the future.
    Private mDefContCol As System.Drawing.Color = _
        System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.ControlText)
    Private mPassCol As System.Drawing.Color = _
        System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Green)
    Private mFailCol As System.Drawing.Color = _
        System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Red)
    Private mLinkLabelCol As System.Drawing.Color = _
        System.Drawing.Color.Blue

    Private mDelayedUpdateActive As Boolean
    Private mDelayedUpdateThread As System.Threading.Thread

    ' Temp storage for the automated pass fail data
    Private mAutomPeakPowerDensity As Double
    Private mAutomPeakLocationX As Double
    Private mAutomPeakLocationY As Double
    Private mAutomCentroidLocationX As Double
    Private mAutomCentroidLocationY As Double
    Private mAutomTotalPower As Double
    Private mAutom4SigmaX As Double
    Private mAutom4SigmaY As Double
    Private mAutomKnifeEdgeX As Double
    Private mAutomKnifeEdgeY As Double
    Private mAutomPercentOfPeakX As Double
    Private mAutomPercentOfPeakY As Double
    Private mAutomSettablePercentOfPeakX As Double
    Private mAutomSettablePercentOfPeakY As Double
    Private mAutomAzimuth As Double
#End Region

#Region " Properties "

    ' Pass Fail Data
    ' Values stores the numeric value that the user has specified, updating the 
    ' automated pass/fail table is triggered when the data is set.

    Friend Property NumericPFData() As PassFailData.NumericPassFailData
        Get
            Return mNumericPFData
        End Get
        Set(ByVal Value As PassFailData.NumericPassFailData)
            ' Assigning here replaces the whole pass/fail object. Code that writes to
            ' mNumericPFData directly, as the constructor does, does not start the delayed update.
            mNumericPFData = Value
            ' Called after the new data is stored, so the delayed update runs once the new limits
            ' are already in place.
            StartDelayedUpdate()
        End Set
    End Property
#End Region

#End Region

    ''' <summary>
    ''' Used when a panel is rebuilt from a saved state table such as the one filled by InitPack.
    ''' </summary>
    Public Sub New(ByVal supervisor As CALVATRA.ControlPanel, ByVal tbl As Hashtable)
        Me.New(supervisor)
        ' mInitTable is set only after the chained constructor has finished, so nothing that runs
        ' inside New(supervisor) can see the table yet.
        mInitTable = tbl
    End Sub

    Friend Sub New(ByVal supervisor As CALVATRA.ControlPanel)
        ' Runs the parameterless constructor first, so the designer controls exist before the tab
        ' page is built.
        Me.New()
        mSupervisor = supervisor
        mPropertyPage = New ResultsTableTabPage(Me)
        ' Adding the page between SuspendLayout and ResumeLayout makes the tab control lay itself
        ' out once instead of on each change.
        mSupervisor.TabControl1.SuspendLayout()
        mSupervisor.TabControl1.Controls.Add(mPropertyPage)
        mSupervisor.TabControl1.ResumeLayout()
        ' Selecting the new page brings this panel's settings to the front as soon as the panel is
        ' created.
        mSupervisor.TabControl1.SelectedTab = mPropertyPage
        mVideoSource = mSupervisor.VideoSource

        ' mCamera is set only when the video source is a Camera. For any other source it keeps the
        ' value it already had.
        If TypeOf mVideoSource Is CALVATRA.Video.Camera Then
            mCamera = CType(mVideoSource, CALVATRA.Video.Camera)
        End If

        mSettablePercentOfPeak = gl_dDefaultSettablePercentOfPeak

        ' Copies the same starting percentage into the pass/fail data, so the displayed percent
        ' and the pass/fail percent begin equal. This writes the field directly and starts no
        ' delayed update.
        mNumericPFData.dUserPercent = mSettablePercentOfPeak

        ' The cast always succeeds here, because mPropertyPage was created as a
        ' ResultsTableTabPage a few lines above.
        mPp = CType(mPropertyPage, CALVATRA.ResultsTableTabPage)

        ' Until Supported, display nothing for Aperture and Frame Averaging
        With mPp
            .PercentOfEnergyCheckBox.Enabled = False
            .ApertureCaptionLabel.Enabled = False
            .ApertureLabel.Enabled = False
            .FrameAveragingCaptionLabel.Enabled = False
            .FrameAveragingLabel.Enabled = False

            ' Until Supported, display nothing for Statistics and Update Behavior
            ' of Static data box.
            .StatisticsCaptionLabel.Enabled = False
            .StatisticsLabel.Enabled = False
            .UpdateBehaviorCaptionLabel.Enabled = False
            .UpdateBehaviorLabel.Enabled = False

            ' Until Supported, display nothing for Output delay.
            .DelayCaptionLabel.Enabled = False
            .DelayLabel.Enabled = False

            ' Initialize the check boxes 
            .TotalPowerCheckBox.Checked = True
            ' EllipticityCheckBox, RotationCheckBox, GaussianCheckBox and TopHatCheckBox are not
            ' set in this list, although InitPack saves them, so they keep the state the tab page
            ' gives them.
            .PeakPowerDensityCheckBox.Checked = True
            .PeakToAverageCheckBox.Checked = True

            .CentroidCheckBox.Checked = True
            .PeakCheckBox.Checked = True
            .LocationXCheckBox.Checked = True
            .LocationYCheckBox.Checked = True
            .FourSigmaCheckBox.Checked = True
            .KnifeEdgeCheckBox.Checked = True
            .PercentOfPeakCheckBox.Checked = True
            .SettablePercentOfPeakCheckBox.Checked = True
            .XCheckBox.Checked = True
            .YCheckBox.Checked = True
            .EllipseMajorCheckBox.Checked = True
            .EllipseMinorCheckBox.Checked = True


            ' Initialize ungrouped settings.
            .ApertureCaptionLabel.Hide()
            .ApertureLabel.Hide()


            ' Initialize ungrouped settings.
            .FrameAveragingCaptionLabel.Hide()
            .FrameAveragingLabel.Hide()

            ' Initialize ungrouped settings.
            .StatisticsCaptionLabel.Hide()
            .StatisticsLabel.Hide()


            ' Initialize ungrouped settings.
            .UpdateBehaviorCaptionLabel.Hide()
            .UpdateBehaviorLabel.Hide()

            ' Initialize ungrouped settings.
            .DelayCaptionLabel.Hide()
            .DelayLabel.Hide()

        End With

        ' The default log file name is the LogNumericFilePrefixStr text followed by a four-digit
        ' number and a .csv extension, placed in Globals.LogPath. InitPack saves it under
        ' "LogFileFullPathName".
        mstrLogFileFullPathName = Globals.LogPath & "\DataLog0001.csv"


        ' Adding delegates to the ResultsTableTabPage module to Click Events due to the 
        '   ResultsTable class directly referencing the print and save procedures which
        '   must no longer be called externally to the tabpage module.
        AddHandler mPp.PrintButton.Click, AddressOf Print
        ' The buttons belong to the tab page, but their Click events run Print and FileSave on
        ' this panel.
        AddHandler mPp.SaveButton.Click, AddressOf FileSave
    End Sub

    ' pack the object into a hashtable so that it can be used for saving the control panel's state
    ' to a file or restoring if from a file.
    Friend Overrides Sub InitPack(ByVal tbl As System.Collections.Hashtable)
        ' Hashtable.Add throws on a duplicate key. If the table already holds one of these keys,
        ' for example from an earlier call or from the base class, the Catch below stops the
        ' packing and every later key is left out.
        Try
            ' The base Display state is packed first, before the results table's own entries.
            MyBase.InitPack(tbl)
            ' All of the Display objects
            tbl.Add("AxisAligned", mAxisAligned)
            ' All of the ResultTableTabPages
            tbl.Add("X", mPp.XCheckBox.Checked)
            ' These key strings are what restore code looks up, so renaming one leaves that
            ' setting unrestored from files saved earlier.
            tbl.Add("Y", mPp.YCheckBox.Checked)
            tbl.Add("Major", mPp.EllipseMajorCheckBox.Checked)
            tbl.Add("Minor", mPp.EllipseMinorCheckBox.Checked)
            tbl.Add("Ellipticity", mPp.EllipticityCheckBox.Checked)
            tbl.Add("Azimuth", mPp.RotationCheckBox.Checked)
            tbl.Add("TotalPower", mPp.TotalPowerCheckBox.Checked)
            tbl.Add("PeakPowerDensity", mPp.PeakPowerDensityCheckBox.Checked)
            tbl.Add("PeakToAverage", mPp.PeakToAverageCheckBox.Checked)
            tbl.Add("Centroid", mPp.CentroidCheckBox.Checked)
            tbl.Add("Peak", mPp.PeakCheckBox.Checked)
            tbl.Add("LocationX", mPp.LocationXCheckBox.Checked)
            tbl.Add("LocationY", mPp.LocationYCheckBox.Checked)
            tbl.Add("4Sigma", mPp.FourSigmaCheckBox.Checked)
            tbl.Add("KnifeEdge", mPp.KnifeEdgeCheckBox.Checked)
            tbl.Add("PercentOfPeak", mPp.PercentOfPeakCheckBox.Checked)
            tbl.Add("SettablePercentOfPeak", mPp.SettablePercentOfPeakCheckBox.Checked)
            tbl.Add("Gaussian", mPp.GaussianCheckBox.Checked)
            tbl.Add("2DGaussian", mPp.TopHatCheckBox.Checked)
            tbl.Add("2DTopHat", mPp.TopHatCheckBox.Checked)
            tbl.Add("SettablePercentOfPeakValue", Me.SettablePercentOfPeak)
            ' remote logging
            tbl.Add("LogInterval", mLogInterval)
            tbl.Add("LogFileFullPathName", mstrLogFileFullPathName)
            ' results display scroll position
            tbl.Add("AutoScrollX", -Me.AutoScrollPosition.X)
            tbl.Add("AutoScrollY", -Me.AutoScrollPosition.Y)
            'pass fail
            tbl.Add("PassFailTestEnabled", mNumericPFData.bEnabled)
            ' Each measurement has its own active flag, and the test as a whole is switched by
            ' bEnabled above it.
            tbl.Add("PassFailTotalPowerActive", mNumericPFData.bTotalPowerActive)
            tbl.Add("PassFailPeakPowerDensityActive", mNumericPFData.bPeakPowerDensityActive)
            tbl.Add("PassFailPeakToAverageActive", mNumericPFData.bPeakToAverageActive)
            tbl.Add("PassFailEllipticity", mNumericPFData.bEllipticityActive)
            tbl.Add("PassFailRotation", mNumericPFData.bRotationActive)
            tbl.Add("PassFailCentroidLocationActive", mNumericPFData.bCentroidLocationActive)
            tbl.Add("PassFailPeakLocationActive", mNumericPFData.bPeakLocationActive)
            tbl.Add("PassFail4SigmaActive", mNumericPFData.b4SigmaActive)
            tbl.Add("PassFailKnifeEdgeActive", mNumericPFData.bKnifeEdgeActive)
            tbl.Add("PassFail13_5PerActive", mNumericPFData.b13_5PerActive)
            tbl.Add("PassFailUserPerActive", mNumericPFData.bUserPerActive)
            ' Saved apart from SettablePercentOfPeakValue. The constructor starts both from the
            ' same default.
            tbl.Add("PassFailUserPercent", mNumericPFData.dUserPercent)
            ' Limits are stored as min/max pairs. Location and width measurements keep separate
            ' pairs for X and Y.
            tbl.Add("PassFailMinTotalPower", mNumericPFData.dMinTotalPower)
            tbl.Add("PassFailMaxTotalPower", mNumericPFData.dMaxTotalPower)
            tbl.Add("PassFailMinPeakPowerDensity", mNumericPFData.dMinPeakPowerDensity)
            tbl.Add("PassFailMaxPeakPowerDensity", mNumericPFData.dMaxPeakPowerDensity)
            tbl.Add("PassFailMinPeakToAverage", mNumericPFData.dMinPeakToAverage)
            tbl.Add("PassFailMaxPeakToAverage", mNumericPFData.dMaxPeakToAverage)
            tbl.Add("PassFailMinEllipticity", mNumericPFData.dMinEllipticity)
            tbl.Add("PassFailMaxEllipticity", mNumericPFData.dMaxEllipticity)
            tbl.Add("PassFailMinRotation", mNumericPFData.dMinRotation)
            tbl.Add("PassFailMaxRotation", mNumericPFData.dMaxRotation)
            tbl.Add("PassFailMinCentroidLocationX", mNumericPFData.dMinCentroidLocationX)
            tbl.Add("PassFailMaxCentroidLocationX", mNumericPFData.dMaxCentroidLocationX)
            tbl.Add("PassFailMinCentroidLocationY", mNumericPFData.dMinCentroidLocationY)
            tbl.Add("PassFailMaxCentroidLocationY", mNumericPFData.dMaxCentroidLocationY)
            tbl.Add("PassFailMinPeakLocationX", mNumericPFData.dMinPeakLocationX)
            tbl.Add("PassFailMaxPeakLocationX", mNumericPFData.dMaxPeakLocationX)
            tbl.Add("PassFailMinPeakLocationY", mNumericPFData.dMinPeakLocationY)
            tbl.Add("PassFailMaxPeakLocationY", mNumericPFData.dMaxPeakLocationY)
            tbl.Add("PassFailMin4SigmaX", mNumericPFData.dMin4SigmaX)
            tbl.Add("PassFailMax4SigmaX", mNumericPFData.dMax4SigmaX)
            tbl.Add("PassFailMin4SigmaY", mNumericPFData.dMin4SigmaY)
            tbl.Add("PassFailMax4SigmaY", mNumericPFData.dMax4SigmaY)
            tbl.Add("PassFailMinKnifeEdgeX", mNumericPFData.dMinKnifeEdgeX)
            tbl.Add("PassFailMaxKnifeEdgeX", mNumericPFData.dMaxKnifeEdgeX)
            tbl.Add("PassFailMinKnifeEdgeY", mNumericPFData.dMinKnifeEdgeY)
            tbl.Add("PassFailMaxKnifeEdgeY", mNumericPFData.dMaxKnifeEdgeY)
            tbl.Add("PassFailMin13_5PerX", mNumericPFData.dMin13_5PerX)
            tbl.Add("PassFailMax13_5PerX", mNumericPFData.dMax13_5PerX)
            tbl.Add("PassFailMin13_5PerY", mNumericPFData.dMin13_5PerY)
            tbl.Add("PassFailMax13_5PerY", mNumericPFData.dMax13_5PerY)
            tbl.Add("PassFailMinUserPerX", mNumericPFData.dMinUserPerX)
            tbl.Add("PassFailMaxUserPerX", mNumericPFData.dMaxUserPerX)
            tbl.Add("PassFailMinUserPerY", mNumericPFData.dMinUserPerY)
            tbl.Add("PassFailMaxUserPerY", mNumericPFData.dMaxUserPerY)
        Catch ex As Exception
            ' The exception is written to the error log only when both LogErrors and LogExceptions
            ' are set. Otherwise it is dropped, and the table keeps only the entries added before
            ' the failure.
            If (Globals.LogErrors And Globals.LogExceptions) Then
                Globals.LogExceptionToErrorLog(ex, Me, "InitPack")
            End If
        End Try
    End Sub

End Class
