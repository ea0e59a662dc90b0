''' <summary>
''' Beam-profile plot that fits a Gaussian to each camera frame and shows up to ten labelled readout
''' rows (label, value, unit) as graph captions. Each row is coloured green or red against pass/fail
''' limits when those limits are active. The same caption grid is the single source for CSV readouts
''' and for the full and pass/fail report text, so those methods read back whatever Update last
''' wrote. Settings go out through InitPack and come back through InitUnpack under the same
''' hashtable keys.
''' </summary>
Friend Class CWAXGaussianFit
    Inherits CALVATRA.CWAX2DGraph

    ''' <summary>
    ''' Parameterless path only runs InitializeComponent; mSupervisor, mPp and the modulation cursor
    ''' stay unset, so the axis property overrides below must tolerate a missing mPp.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Chains to the supervisor constructor first, so the property page, caption grid and cursor
    ''' all exist before the saved settings table is stored in mInitTable.
    ''' </summary>
    Public Sub New(ByVal supervisor As ControlPanel, ByVal tbl As Hashtable)
        MyClass.New(supervisor)
        Me.mInitTable = tbl
    End Sub

    ''' <summary>
    ''' Builds everything the rest of the class depends on, in order: property page tab, video
    ''' source, caption grid, default checkboxes, modulation cursor, then mouse handlers. The
    ''' handlers and ModulationTrackingType both dereference mModulationCursor, so the cursor must
    ''' be created before either is used.
    ''' </summary>
    Friend Sub New(ByVal supervisor As ControlPanel)
        MyBase.New()
        Me.mSupervisor = supervisor

        ' The page is given this plot so its SettingsChanged event can reach mPp_SettingsChanged;
        ' it is then added to the supervisor's tab control and made the visible tab.
        Me.mPropertyPage = New GaussianFitTabPage(Me)
        Me.mSupervisor.TabControl1.SuspendLayout()
        Me.mSupervisor.TabControl1.Controls.Add(Me.mPropertyPage)
        Me.mSupervisor.TabControl1.ResumeLayout()
        Me.mSupervisor.TabControl1.SelectedTab = Me.mPropertyPage
        ' setup to aquire camera data
        Me.mVideoSource = Me.mSupervisor.VideoSource
        ' mCamera is set only when the supervisor's source really is a camera; for any other
        ' source it keeps its previous value.
        If TypeOf (Me.mVideoSource) Is Video.Camera Then
            Me.mCamera = CType(Me.mVideoSource, Video.Camera)
        End If

        ' setup plot variables
        Me.mProfileType = ProfileTypes.Line
        Me.mContinuePlotting = False

        ' get a handle to the propertypage objects
        Me.mPp = CType(Me.mPropertyPage, GaussianFitTabPage)
        ' The same page object under its base type, which Update uses to read the alignment radio
        ' buttons shared with other profile plots.
        Me.mPpBase = Me.mPp
        Me.mPp.AlignToCursorsRadioButton.Checked = True
        Me.mPp.LineProfileRadioButton.Checked = True
        Me.mPp.XRadioButton.Checked = True

        Dim row As Integer
        Dim col As Integer
        Dim Ann As CWUIControlsLib.CWAnnotation
        Dim ann_Cap As CWUIControlsLib.CWCaption
        ' Creates one graph annotation per grid cell and keeps only its caption; later code
        ' changes the text and colour of these captions and never adds or removes annotations.
        ' mGrid(9, 3) gives rows 0 to 9 and columns 0 to 3.
        For row = 0 To mGrid.GetUpperBound(0)
            For col = 0 To mGrid.GetUpperBound(1)
                Ann = Me.AxCWGraph1.Annotations.Add
                Ann.SetBuiltinStyle(CType(0, CWUIControlsLib.CWAnnotationStyles))
                Ann.CoordinateType = CType(1, CWUIControlsLib.CWCoordinateTypes)
                Ann.Enabled = False
                ann_Cap = Ann.Caption
                ann_Cap.Text = ""
                ann_Cap.Color = mDefContCol
                ' Column 0 holds the label at x=70, column 1 the value at x=170, and columns 2 and
                ' 3 both sit at x=230. Update writes the unit into column 2 and never writes
                ' column 3, so column 3 only ever receives blanks.
                If col = 0 Then
                    ann_Cap.XCoordinate = 70
                ElseIf col = 1 Then
                    ann_Cap.XCoordinate = 170
                Else
                    ann_Cap.XCoordinate = 230
                End If
                ' Rows are spaced 14 apart starting at 32, so row 0 is at y=32 and row 9 is at
                ' y=158.
                ann_Cap.YCoordinate = 32 + 14 * row
                Me.mGrid(row, col) = ann_Cap
            Next col
        Next row

        ' default settings
        Me.mPp.XRadioButton.Checked = True
        ' Default readouts are w and Correlation with baseline subtraction on; a later InitUnpack
        ' overwrites these only for keys present in its table.
        Me.mPp.WCheckBox.Checked = True
        Me.mPp.CorrelationCheckBox.Checked = True
        Me.mPp.AutoSubtractBaselineCheckBox.Checked = True
        ' The calculation-limit display is disabled because CalculationLimit ignores writes.
        Me.mPp.CalculationLimitCaptionLabel.Enabled = False
        Me.mPp.CalculationLimitLabel.Enabled = False

        ' initialize modulation cursor
        Me.mModulationCursor = Me.AxCWGraph1.Cursors.Add
        Me.mModulationCursor.CrosshairStyle = CType(2, CWUIControlsLib.CWCrosshairStyles)
        Me.mModulationCursor.PointStyle = CType(0, CWUIControlsLib.CWPointStyles)
        Me.mModulationCursor.Visible = False
        Me.mModulationCursor.XPosition = 0
        ' Writes the field directly, not the property, so the cursor's Enabled state is left as
        ' the graph created it until ModulationTrackingType is set.
        Me.mModulationType = ModulationTypeEnum.Manual
        Me.mModulationMinLimit = 0
        Me.mModulationMaxLimit = 0

        ' attach to the graph events to track the modulation cursor
        AddHandler Me.AxCWGraph1.PlotAreaMouseMove, AddressOf Me.PlotAreaMouseMove
        ' A left-button release ends dragging started in CursorMouseMove; PlotAreaMouseMove
        ' follows the mouse only while mbCursorTracking is set.
        AddHandler Me.AxCWGraph1.MouseUpEvent, AddressOf Me.MouseUpEvent
        AddHandler Me.AxCWGraph1.CursorMouseMove, AddressOf Me.CursorMouseMove
    End Sub

#Region "Member Variables"
    ' main property page
    Private WithEvents mPp As GaussianFitTabPage

    'pass fail test
    Private mGaussianPFData As New PassFailData.GaussianPassFailData

    ' table of graph annotations
    Private mGrid(9, 3) As CWUIControlsLib.CWCaption
    Private mRandom As New System.Random
    ''' <summary>
    ''' Returned by CalculationLimit; nothing in this class changes it after construction.
    ''' </summary>
    Private mCalculationLimit As Double = 3
    Private mWidthAdjustment As Double = 1.048
    ''' <summary>
    ''' Vertical cursor marking where modulation is measured; its XPosition goes to GetOneDGaussian
    ''' every frame and is saved under ModulationCursorXPosition.
    ''' </summary>
    Private mModulationCursor As CWUIControlsLib.CWCursor
    ''' <summary>
    ''' False until the first frame with Modulation shown, so that frame places the cursor at the
    ''' fitted CursorPos even in Manual mode; afterwards Manual mode keeps the user's position.
    ''' </summary>
    Private mbModulationCursorInit As Boolean = False
    ''' <summary>
    ''' Manual lets the user drag the cursor, while Best and Worst let Update reposition it on every
    ''' frame.
    ''' </summary>
    Private mModulationType As ModulationTypeEnum
    ''' <summary>
    ''' Recomputed each frame as the fitted centroid minus or plus half the FWHM; both are 0 until
    ''' the first modulation result, which also bounds mouse tracking.
    ''' </summary>
    Private mModulationMinLimit As Double
    Private mModulationMaxLimit As Double

    ' the graph annotation colors
    Private mDefContCol As UInt32 = ToUint(System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.ControlText))
    ''' <summary>
    ''' Pass and fail colours, converted with ToUint into the caption colour form; the pass/fail
    ''' report recognises results by comparing caption colours against these exact values.
    ''' </summary>
    Private mPassCol As UInt32 = ToUint(System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Green))
    Private mFailCol As UInt32 = ToUint(System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Red))

    ' support for moving mouse to defin graph limits
    ' if we have cursor tracking, then clicking anywhere on the data will
    ' cause the modulation cursor to be moved to that location.  clicking
    ' anywhere on the cursor will cause that cursor to track the mouse movement
    Private mbCursorTracking As Boolean = False
#End Region

#Region "Properties"
    ''' <summary>
    ''' Setting the type also enables the cursor only for Manual. InitUnpack goes through this
    ''' property, so restoring a saved type also restores the cursor's enabled state.
    ''' </summary>
    Friend Property ModulationTrackingType() As ModulationTypeEnum
        Get
            Return Me.mModulationType
        End Get
        Set(ByVal Value As ModulationTypeEnum)
            Me.mModulationType = Value

            ' Any type other than Manual (Best, Worst and any others) disables user interaction
            ' with the cursor.
            If (Me.mModulationType <> ModulationTypeEnum.Manual) Then
                ' cursor is moved programatically, leave disabled
                Me.mModulationCursor.Enabled = False
            Else
                ' moved by user, so allow this
                Me.mModulationCursor.Enabled = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read-only in effect: the setter accepts a value and discards it, so the getter always
    ''' returns 3.
    ''' </summary>
    Friend Property CalculationLimit() As Double
        Get
            Return Me.mCalculationLimit
        End Get
        Set(ByVal pIndex As Double)
            'do nothing, value is fixed
        End Set
    End Property

    ''' <summary>
    ''' Holds the master enable flag, one active flag per metric and min/max limits. PassFailColor,
    ''' CheckSomePassFailExist, InitPack and InitUnpack read it, so a replacement object takes
    ''' effect from the next frame.
    ''' </summary>
    Friend Property GaussianPFData() As PassFailData.GaussianPassFailData
        Get
            Return Me.mGaussianPFData
        End Get
        Set(ByVal Value As PassFailData.GaussianPassFailData)
            Me.mGaussianPFData = Value
        End Set
    End Property
#End Region

#Region "Overrides"

    ' intitialization
    Friend Overrides Sub InitPack(ByVal tbl As Hashtable)
        ' Writes every setting in a single Try. Hashtable.Add throws on a key that already exists
        ' (for example one the base pack also wrote), and then every later key in this method is
        ' left out of the table.
        Try
            ' The base class writes its own settings first; this method then adds the Gaussian
            ' readout choices, the cursor state and the pass/fail limits.
            MyBase.InitPack(tbl)

            ' gaussian info
            tbl.Add("W", mPp.WCheckBox.Checked)
            tbl.Add("2W", mPp.W2CheckBox.Checked)
            tbl.Add("FWHM", mPp.FWHMCheckBox.Checked)
            tbl.Add("Correlation", mPp.CorrelationCheckBox.Checked)
            tbl.Add("PeakHeight", mPp.PeakHeightCheckBox.Checked)
            tbl.Add("PeakToAverage", mPp.PeakToAverageCheckBox.Checked)
            tbl.Add("Modulation", mPp.ModulationCheckBox.Checked)
            tbl.Add("AutoSubtractBaseline", Me.mPp.AutoSubtractBaselineCheckBox.Checked)

            ' modulation cursor info
            tbl.Add("ModulationCursorXPosition", mModulationCursor.XPosition)
            ' Stored as the enum value; InitUnpack reads it back through CStr and Enum.Parse,
            ' which accept either the member name or its numeric text.
            tbl.Add("ModulationCursorType", mModulationType)

            'pass fail test
            tbl.Add("PassFailTestEnabled", mGaussianPFData.bEnabled)

            tbl.Add("PassFailWActive", mGaussianPFData.bWActive)
            tbl.Add("PassFail2WActive", mGaussianPFData.b2WActive)
            tbl.Add("PassFailFWHMActive", mGaussianPFData.bFWHMActive)
            tbl.Add("PassFailCorrelationActive", mGaussianPFData.bCorrelationActive)
            tbl.Add("PassFailPeakHeightActive", mGaussianPFData.bPeakHeightActive)
            tbl.Add("PassFailPeakToAverageActive", mGaussianPFData.bPeakToAverageActive)
            tbl.Add("PassFailModulationActive", mGaussianPFData.bModulationActive)

            tbl.Add("PassFailMinW", mGaussianPFData.dMinW)
            tbl.Add("PassFailMaxW", mGaussianPFData.dMaxW)
            tbl.Add("PassFailMin2W", mGaussianPFData.dMin2W)
            tbl.Add("PassFailMax2W", mGaussianPFData.dMax2W)
            tbl.Add("PassFailMinFWHM", mGaussianPFData.dMinFWHM)
            tbl.Add("PassFailMaxFWHM", mGaussianPFData.dMaxFWHM)
            tbl.Add("PassFailMinCorrelation", mGaussianPFData.dMinCorrelation)
            tbl.Add("PassFailMaxCorrelation", mGaussianPFData.dMaxCorrelation)
            tbl.Add("PassFailMinPeakHeight", mGaussianPFData.dMinPeakHeight)
            tbl.Add("PassFailMaxPeakHeight", mGaussianPFData.dMaxPeakHeight)
            tbl.Add("PassFailMinPeakToAverage", mGaussianPFData.dMinPeakToAverage)
            tbl.Add("PassFailMaxPeakToAverage", mGaussianPFData.dMaxPeakToAverage)
            tbl.Add("PassFailMinModulation", mGaussianPFData.dMinModulation)
            tbl.Add("PassFailMaxModulation", mGaussianPFData.dMaxModulation)
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitPack")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Each key gets its own Try, so a missing or unconvertible entry loses only that one setting
    ''' and the rest still load. Keys absent from the table leave the constructor defaults in place.
    ''' </summary>
    Protected Overrides Sub InitUnpack(ByVal tbl As Hashtable)
        ' Starts as the current global alignment, so if the table has no saved alignment the
        ' comparison at the end is true and ApplyMasterSettings runs in startup mode.
        Dim masterAxis As AxisAligned = gl_MasterAlignment

        ' The base settings are restored first; a failure there is logged and unpacking continues.
        Try
            MyBase.InitUnpack(tbl)
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 0")
            End If
        End Try

        ' this table was added in revision 1.4.0.1
        Try
            ' Setting a checkbox raises the page's change events, so each restored value can
            ' trigger a delayed refresh through mPp_SettingsChanged.
            If tbl.Contains("W") Then '
                Me.mPp.WCheckBox.Checked = CBool(ExtractSettingFromHashtable(tbl, "W"))
            End If
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 1")
            End If
        End Try
        Try
            If tbl.Contains("2W") Then '
                Me.mPp.W2CheckBox.Checked = CBool(ExtractSettingFromHashtable(tbl, "2W"))
            End If
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 2")
            End If
        End Try
        Try
            If tbl.Contains("FWHM") Then '
                Me.mPp.FWHMCheckBox.Checked = CBool(ExtractSettingFromHashtable(tbl, "FWHM"))
            End If
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 3")
            End If
        End Try
        Try
            If tbl.Contains("Correlation") Then '
                Me.mPp.CorrelationCheckBox.Checked = CBool(ExtractSettingFromHashtable(tbl, "Correlation"))
            End If
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 4")
            End If
        End Try
        Try
            If tbl.Contains("PeakHeight") Then '
                Me.mPp.PeakHeightCheckBox.Checked = CBool(ExtractSettingFromHashtable(tbl, "PeakHeight"))
            End If
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 5")
            End If
        End Try
        Try
            If tbl.Contains("PeakToAverage") Then '
                Me.mPp.PeakToAverageCheckBox.Checked = CBool(ExtractSettingFromHashtable(tbl, "PeakToAverage"))
            End If
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 5")
            End If
        End Try
        Try
            If tbl.Contains("Modulation") Then '
                Me.mPp.ModulationCheckBox.Checked = CBool(ExtractSettingFromHashtable(tbl, "Modulation"))
            End If
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 5")
            End If
        End Try
        Try
            If tbl.Contains("AutoSubtractBaseline") Then '
                Me.mPp.AutoSubtractBaselineCheckBox.Checked = CBool(ExtractSettingFromHashtable(tbl, "AutoSubtractBaseline"))
            End If
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 6")
            End If
        End Try

        ' modulation cursor
        Try
            If tbl.Contains("ModulationCursorXPosition") Then
                ' The value goes to the cursor without CDbl, leaving the conversion to the cursor
                ' property; a failure is logged and the cursor keeps its position.
                Me.mModulationCursor.XPosition = ExtractSettingFromHashtable(tbl, "ModulationCursorXPosition")
            End If
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 5")
            End If
        End Try
        Try
            If tbl.Contains("ModulationCursorType") Then
                ' Assigned through the property, not the field, so the cursor's Enabled state
                ' matches the restored tracking type.
                Me.ModulationTrackingType = CType([Enum].Parse(GetType(ModulationTypeEnum), CStr(ExtractSettingFromHashtable(tbl, "ModulationCursorType"))), ModulationTypeEnum)
            End If
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 6")
            End If
        End Try

        ' pass fail test
        Try
            ' Only the pass/fail data object is restored here; the page's enable checkbox is
            ' synced from it after all keys are read.
            If tbl.Contains("PassFailTestEnabled") Then
                mGaussianPFData.bEnabled = CBool(ExtractSettingFromHashtable(tbl, "PassFailTestEnabled"))
            End If
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 7")
            End If
        End Try

        Try
            If tbl.Contains("PassFailWActive") Then
                mGaussianPFData.bWActive = CBool(ExtractSettingFromHashtable(tbl, "PassFailWActive"))
            End If
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 8")
            End If
        End Try
        Try
            If tbl.Contains("PassFail2WActive") Then
                mGaussianPFData.b2WActive = CBool(ExtractSettingFromHashtable(tbl, "PassFail2WActive"))
            End If
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 9")
            End If
        End Try
        Try
            If tbl.Contains("PassFailFWHMActive") Then
                mGaussianPFData.bFWHMActive = CBool(ExtractSettingFromHashtable(tbl, "PassFailFWHMActive"))
            End If
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 10")
            End If
        End Try
        Try
            If tbl.Contains("PassFailCorrelationActive") Then
                mGaussianPFData.bCorrelationActive = CBool(ExtractSettingFromHashtable(tbl, "PassFailCorrelationActive"))
            End If
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 11")
            End If
        End Try
        Try
            If tbl.Contains("PassFailPeakHeightActive") Then
                mGaussianPFData.bPeakHeightActive = CBool(ExtractSettingFromHashtable(tbl, "PassFailPeakHeightActive"))
            End If
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 12")
            End If
        End Try
        Try
            If tbl.Contains("PassFailPeakToAverageActive") Then
                mGaussianPFData.bPeakToAverageActive = CBool(ExtractSettingFromHashtable(tbl, "PassFailPeakToAverageActive"))
            End If
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 12")
            End If
        End Try
        Try
            If tbl.Contains("PassFailModulationActive") Then
                mGaussianPFData.bModulationActive = CBool(ExtractSettingFromHashtable(tbl, "PassFailModulationActive"))
            End If
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 12")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMinW") Then
                mGaussianPFData.dMinW = CDbl(ExtractSettingFromHashtable(tbl, "PassFailMinW"))
            End If
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 13")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMaxW") Then
                mGaussianPFData.dMaxW = CDbl(ExtractSettingFromHashtable(tbl, "PassFailMaxW"))
            End If
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 14")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMin2W") Then
                mGaussianPFData.dMin2W = CDbl(ExtractSettingFromHashtable(tbl, "PassFailMin2W"))
            End If
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 15")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMax2W") Then
                mGaussianPFData.dMax2W = CDbl(ExtractSettingFromHashtable(tbl, "PassFailMax2W"))
            End If
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 16")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMinFWHM") Then
                mGaussianPFData.dMinFWHM = CDbl(ExtractSettingFromHashtable(tbl, "PassFailMinFWHM"))
            End If
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 17")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMaxFWHM") Then
                mGaussianPFData.dMaxFWHM = CDbl(ExtractSettingFromHashtable(tbl, "PassFailMaxFWHM"))
            End If
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 18")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMinCorrelation") Then
                mGaussianPFData.dMinCorrelation = CDbl(ExtractSettingFromHashtable(tbl, "PassFailMinCorrelation"))
            End If
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 19")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMaxCorrelation") Then
                mGaussianPFData.dMaxCorrelation = CDbl(ExtractSettingFromHashtable(tbl, "PassFailMaxCorrelation"))
            End If
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 20")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMinPeakHeight") Then
                mGaussianPFData.dMinPeakHeight = CDbl(ExtractSettingFromHashtable(tbl, "PassFailMinPeakHeight"))
            End If
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 21")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMaxPeakHeight") Then
                mGaussianPFData.dMaxPeakHeight = CDbl(ExtractSettingFromHashtable(tbl, "PassFailMaxPeakHeight"))
            End If
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 22")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMinPeakToAverage") Then
                mGaussianPFData.dMinPeakToAverage = CDbl(ExtractSettingFromHashtable(tbl, "PassFailMinPeakToAverage"))
            End If
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 22")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMaxPeakToAverage") Then
                mGaussianPFData.dMaxPeakToAverage = CDbl(ExtractSettingFromHashtable(tbl, "PassFailMaxPeakToAverage"))
            End If
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 22")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMinModulation") Then
                mGaussianPFData.dMinModulation = CDbl(ExtractSettingFromHashtable(tbl, "PassFailMinModulation"))
            End If
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 22")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMaxModulation") Then
                mGaussianPFData.dMaxModulation = CDbl(ExtractSettingFromHashtable(tbl, "PassFailMaxModulation"))
            End If
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 22")
            End If
        End Try

        ' handle those amcillary actions resulting from package being unpacked
        ' show modulation cursor if requried
        Me.mModulationCursor.Visible = Me.mPp.ModulationCheckBox.Checked
        ' Visibility and the mode label are synced once here, after all keys are read, so they
        ' reflect the final restored values whatever order the keys arrived in.
        Me.mPp.ModulationLabel.Text = Me.mModulationType.ToString
        'update pass fail box
        Me.mPp.CBPassFailEnable.Checked = mGaussianPFData.bEnabled

        ' Reads the alignment that was global when the settings were saved, to tell whether the
        ' axis radio buttons need converting to the current alignment.
        Try
            If tbl.Contains("gl_MasterAlignment") Then '
                masterAxis = CType([Enum].Parse(GetType(AxisAligned), CStr(ExtractSettingFromHashtable(tbl, "gl_MasterAlignment"))), AxisAligned)
            End If
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 1")
            End If
        End Try

        ' Passes True when the saved alignment equals the current one; for example, saved
        ' CWLineChartMajor with the current alignment also CWLineChartMajor gives True, so
        ' ApplyMasterSettings copies no axis choices between the button pairs.
        Me.ApplyMasterSettings(masterAxis = gl_MasterAlignment)
    End Sub

    ''' <summary>
    ''' Each axis override stores the value in the base class and mirrors it onto the matching radio
    ''' button; mPp is Nothing under the parameterless constructor, hence the check.
    ''' </summary>
    Friend Overrides Property AxisX() As Boolean
        Get
            Return MyBase.AxisX
        End Get
        Set(ByVal Value As Boolean)
            MyBase.AxisX = Value
            If (Not IsNothing(mPp)) Then
                mPp.XRadioButton.Checked = Value
            End If
        End Set
    End Property
    Friend Overrides Property AxisY() As Boolean
        Get
            Return MyBase.AxisY
        End Get
        Set(ByVal Value As Boolean)
            MyBase.AxisY = Value
            If (Not IsNothing(mPp)) Then
                mPp.YRadioButton.Checked = Value
            End If
        End Set
    End Property

    Friend Overrides Property AxisMajor() As Boolean
        Get
            Return MyBase.AxisMajor
        End Get
        Set(ByVal Value As Boolean)
            MyBase.AxisMajor = Value
            If (Not IsNothing(mPp)) Then
                mPp.MajorRadioButton.Checked = Value
            End If
        End Set
    End Property
    Friend Overrides Property AxisMinor() As Boolean
        Get
            Return MyBase.AxisMinor
        End Get
        Set(ByVal Value As Boolean)
            MyBase.AxisMinor = Value
            If (Not IsNothing(mPp)) Then
                mPp.MinorRadioButton.Checked = Value
            End If
        End Set
    End Property

    ' support for pass/fail example
    Private Function PassFailColor(ByVal bActive As Boolean, ByVal dMin As Double, ByVal dMax As Double, ByVal dVal As Double) As UInt32
        ' The range is inclusive at both ends: with limits 1.0 to 2.0, a value of 2.0 is green and
        ' 2.01 is red. If the master test or this metric's test is off, the default text colour is
        ' returned, which the pass/fail report treats as having no result.
        If (mGaussianPFData.bEnabled And bActive) Then
            If dVal >= dMin And dVal <= dMax Then
                Return mPassCol
            Else
                Return mFailCol
            End If
        Else
            Return mDefContCol
        End If
    End Function

    ' handle a new frame from the camera
    Friend Overrides Sub Update(ByVal frame As Video.VideoFrame)
        ' Runs once per camera frame and again from CursorMouseMove. It takes the writer lock and
        ' then the close mutex, fits the Gaussian, fills the caption rows from the top in a fixed
        ' order, blanks stale rows and redraws.
        Dim i As Integer
        Dim j As Integer
        Dim LastRow As Integer
        Dim nRow As Integer = 0
        Dim bFail As Boolean = False

        Dim gData As Video.OneDGaussianResults
        Dim dAlignToX As Double
        Dim dAlignToY As Double
        Try
            If CBool(LogErrors And LogReaderWriterLockWaits) Then
                LogWriterLockRequestToErrorLog("mRWLock", Me, "Update")
            End If
            ' Waits up to 30 ms; on timeout ReaderWriterLock throws ApplicationException, which
            ' the outermost Catch logs. In that case the inner Try is never entered, so no release
            ' is attempted.
            mRWLock.AcquireWriterLock(30)
            If CBool(LogErrors And LogReaderWriterLockWaits) Then
                LogGotWriterLockToErrorLog("mRWLock", True, Me, "Update")
            End If

            Try
                ' The base update runs inside the lock before any Gaussian work, so base state
                ' tied to the frame is current when GetPlotData runs.
                MyBase.Update(frame)

                ' get handle to the aperture object in our frame buffer
                Dim ap As Aperture.ApertureBase = Me.mSupervisor.RegionOfInterest.GetAperture(frame)

                ' lock data
                Dim bGotMutex As Boolean = Me.mCloseMutex.WaitOne(0, False)
                ' WaitOne with a zero timeout never blocks. If another holder has the close mutex,
                ' this frame is skipped entirely and the graph keeps its previous contents.
                If bGotMutex Then
                    Try
                        ' GetPlotData fills mPlotData from the frame. When it leaves Nothing, the
                        ' lines are cleared and Exit Try skips the fit, but the Finally still
                        ' releases the mutex.
                        Me.GetPlotData(frame)
                        Me.mLastUpdated = Now
                        If Me.mPlotData Is Nothing Then
                            Me.ClearGraphLines()
                            Exit Try
                        End If

                        dAlignToX = 0
                        dAlignToY = 0

                        ' alignment position is only needed for line profiles
                        If (Me.mProfileType = ProfileTypes.Line) Then
                            ' Only line profiles use an alignment point; other profile types pass
                            ' (0, 0). Centroid, peak and manual values come from the aperture or
                            ' the page, and the Cursors option uses the shared default cursor.
                            If Me.mPpBase.AlignToCursorsRadioButton.Checked Then
                                ' default line cursor
                                dAlignToX = Boss.DefaultCursor.X
                                dAlignToY = Boss.DefaultCursor.Y
                            ElseIf Me.mPpBase.AlignToCentroidRadioButton.Checked Then
                                dAlignToX = ap.GetCentroidLocation(Axis.X, 0.007)
                                dAlignToY = ap.GetCentroidLocation(Axis.Y, 0.007)
                            ElseIf Me.mPpBase.AlignToPeakRadioButton.Checked Then
                                dAlignToX = ap.GetPeakLocation(Axis.X)
                                dAlignToY = ap.GetPeakLocation(Axis.Y)
                            ElseIf Me.mPpBase.ManualControlRadioButton.Checked Then
                                dAlignToX = Me.mPpBase.XDoubleTextBox.Value
                                dAlignToY = Me.mPpBase.YDoubleTextBox.Value
                            End If
                        End If

                        'Gaussian profiles
                        gData = ap.GetOneDGaussian(Me.mPlotData, Me.mCurrentAxis, Me.mProfileType, dAlignToX, dAlignToY, Me.mModulationType, CDbl(Me.mModulationCursor.XPosition), mPp.AutoSubtractBaselineCheckBox.Checked)
                        ' The fitted result carries the expanded profile, which replaces the raw
                        ' plot data so PlotGraphLines draws it; mExpandedPlotData is updated too
                        ' for other code that reads it.
                        Me.mPlotData = gData.dExpProfile
                        mExpandedPlotData = gData.dExpProfile  ' added so other sub plot updates will work correctly

                        ' The warning takes the first row and pushes every readout down by one.
                        ' Its text and red colour are written only when the row label changes, and
                        ' its value and unit cells are cleared.
                        If (Me.mPp.AutoSubtractBaselineCheckBox.Checked And (Not gData.bBaseLineFound)) Then
                            If Me.mGrid(nRow, 0).Text <> "Cannot find baseline" Then
                                Me.mGrid(nRow, 0).Text = "Cannot find baseline"
                                Me.mGrid(nRow, 0).Color = ToUint(System.Drawing.Color.Red)
                                Me.mGrid(nRow, 1).Text = ""
                                Me.mGrid(nRow, 2).Text = ""
                            End If
                            nRow += 1
                        End If

                        ' Each readout block follows one pattern: rewrite label and unit only when
                        ' this row held a different label, write the value every frame, then copy
                        ' the value's pass/fail colour onto the label and unit so the whole row
                        ' shows the result.
                        If Me.mPp.WCheckBox.Checked Then
                            If Me.mGrid(nRow, 0).Text <> "w" Then
                                Me.mGrid(nRow, 0).Text = "w"
                                Me.mGrid(nRow, 2).Text = "mm"
                            End If
                            ' "g4" keeps four significant digits, so a width of 1.23456 shows as
                            ' 1.235.
                            Me.mGrid(nRow, 1).Text = gData.w.ToString("g4")
                            Me.mGrid(nRow, 1).Color = PassFailColor(mGaussianPFData.bWActive, mGaussianPFData.dMinW, mGaussianPFData.dMaxW, gData.w)
                            Me.mGrid(nRow, 0).Color = Me.mGrid(nRow, 1).Color
                            Me.mGrid(nRow, 2).Color = Me.mGrid(nRow, 1).Color
                            nRow += 1
                        End If
                        If Me.mPp.W2CheckBox.Checked Then
                            If Me.mGrid(nRow, 0).Text <> "2w" Then
                                Me.mGrid(nRow, 0).Text = "2w"
                                Me.mGrid(nRow, 2).Text = "mm"
                            End If
                            Me.mGrid(nRow, 1).Text = gData.w2.ToString("g4")
                            Me.mGrid(nRow, 1).Color = PassFailColor(mGaussianPFData.b2WActive, mGaussianPFData.dMin2W, mGaussianPFData.dMax2W, gData.w2)
                            Me.mGrid(nRow, 0).Color = Me.mGrid(nRow, 1).Color
                            Me.mGrid(nRow, 2).Color = Me.mGrid(nRow, 1).Color
                            nRow += 1
                        End If
                        If Me.mPp.FWHMCheckBox.Checked Then
                            If Me.mGrid(nRow, 0).Text <> "FWHM" Then
                                Me.mGrid(nRow, 0).Text = "FWHM"
                                Me.mGrid(nRow, 2).Text = "mm"
                            End If
                            Me.mGrid(nRow, 1).Text = gData.FWHM.ToString("g4")
                            Me.mGrid(nRow, 1).Color = PassFailColor(mGaussianPFData.bFWHMActive, mGaussianPFData.dMinFWHM, mGaussianPFData.dMaxFWHM, gData.FWHM)
                            Me.mGrid(nRow, 0).Color = Me.mGrid(nRow, 1).Color
                            Me.mGrid(nRow, 2).Color = Me.mGrid(nRow, 1).Color
                            nRow += 1
                        End If
                        ' Correlation uses "g3", so 0.98765 shows as 0.988; it has no unit, so
                        ' column 2 is blanked.
                        If Me.mPp.CorrelationCheckBox.Checked Then
                            LastRow = Me.mExpandedPlotData.GetUpperBound(0)
                            If Me.mGrid(nRow, 0).Text <> "Correlation" Then
                                Me.mGrid(nRow, 0).Text = "Correlation"
                                Me.mGrid(nRow, 2).Text = ""
                            End If
                            Me.mGrid(nRow, 1).Text = gData.Correlation.ToString("g3")
                            Me.mGrid(nRow, 1).Color = PassFailColor(mGaussianPFData.bCorrelationActive, mGaussianPFData.dMinCorrelation, mGaussianPFData.dMaxCorrelation, gData.Correlation)
                            Me.mGrid(nRow, 0).Color = Me.mGrid(nRow, 1).Color
                            Me.mGrid(nRow, 2).Color = Me.mGrid(nRow, 1).Color
                            nRow += 1
                        End If
                        If Me.mPp.PeakHeightCheckBox.Checked Then
                            If Me.mGrid(nRow, 0).Text <> "Peak Height" Then
                                Me.mGrid(nRow, 0).Text = "Peak Height"
                                Me.mGrid(nRow, 2).Text = ""
                            End If
                            Me.mGrid(nRow, 1).Text = gData.PeakHeight.ToString("g4")
                            Me.mGrid(nRow, 1).Color = PassFailColor(mGaussianPFData.bPeakHeightActive, mGaussianPFData.dMinPeakHeight, mGaussianPFData.dMaxPeakHeight, gData.PeakHeight)
                            Me.mGrid(nRow, 0).Color = Me.mGrid(nRow, 1).Color
                            Me.mGrid(nRow, 2).Color = Me.mGrid(nRow, 1).Color

                            If Me.mPp.SumProfileRadioButton.Checked Then
                                ' TrimEnd removes any run of trailing '^' and '2' characters, not
                                ' the literal "^2"; for example "W/cm^2" becomes "W/cm". The
                                ' trimmed form is used for sum profiles, and the full units string
                                ' otherwise.
                                Dim tempStr As String = Me.mSupervisor.PowerUnitsString.TrimEnd("^2".ToCharArray())
                                Me.mGrid(nRow, 2).Text = tempStr
                            Else
                                Me.mGrid(nRow, 2).Text = Me.mSupervisor.PowerUnitsString
                            End If

                            nRow += 1
                        End If
                        If Me.mPp.PeakToAverageCheckBox.Checked Then
                            If Me.mGrid(nRow, 0).Text <> "Peak to Average" Then
                                Me.mGrid(nRow, 0).Text = "Peak to Average"
                                Me.mGrid(nRow, 2).Text = ""
                            End If
                            Me.mGrid(nRow, 1).Text = gData.PeakToAverage.ToString("g4")
                            Me.mGrid(nRow, 1).Color = PassFailColor(mGaussianPFData.bPeakToAverageActive, mGaussianPFData.dMinPeakToAverage, mGaussianPFData.dMaxPeakToAverage, gData.PeakToAverage)
                            Me.mGrid(nRow, 0).Color = Me.mGrid(nRow, 1).Color
                            Me.mGrid(nRow, 2).Color = Me.mGrid(nRow, 1).Color
                            nRow += 1
                        End If
                        ' modulation
                        Me.mModulationCursor.Visible = Me.mPp.ModulationCheckBox.Checked
                        ' The cursor is shown or hidden every frame, so unticking Modulation hides
                        ' it on the next update even though its row is no longer written.
                        If Me.mPp.ModulationCheckBox.Checked Then
                            If Me.mGrid(nRow, 0).Text <> "Modulation" Then
                                Me.mGrid(nRow, 0).Text = "Modulation"
                                Me.mGrid(nRow, 2).Text = "%"
                            End If
                            ' Best and Worst take the fitted CursorPos on every frame; Manual
                            ' takes it only on the first modulation frame, and after that the
                            ' user's position is kept.
                            If Me.mModulationType = ModulationTypeEnum.Best Or Me.mModulationType = ModulationTypeEnum.Worst Or Me.mbModulationCursorInit = False Then
                                Me.mModulationCursor.XPosition = gData.CursorPos
                            End If
                            Me.mbModulationCursorInit = True
                            ' these values will be used to turn of tracking once user drags cursor beyond modulation range
                            mModulationMinLimit = gData.Centroid - (gData.FWHM / 2)
                            ' Example: centroid 2.0 and FWHM 0.8 give limits 1.6 to 2.4, so a
                            ' cursor at 2.5 is pulled back to 2.4. The same limits gate
                            ' PlotAreaMouseMove and CursorMoved.
                            mModulationMaxLimit = gData.Centroid + (gData.FWHM / 2)

                            ' if beyond min range of modulation then limit it
                            If (Me.mModulationCursor.XPosition < Me.mModulationMinLimit) Then
                                Me.mModulationCursor.XPosition = Me.mModulationMinLimit
                            End If
                            ' if beyond max range of modulation then set it 
                            If (Me.mModulationCursor.XPosition > Me.mModulationMaxLimit) Then
                                Me.mModulationCursor.XPosition = Me.mModulationMaxLimit
                            End If

                            Me.mGrid(nRow, 1).Text = gData.Modulation.ToString("g4")
                            Me.mGrid(nRow, 1).Color = PassFailColor(mGaussianPFData.bModulationActive, mGaussianPFData.dMinModulation, mGaussianPFData.dMaxModulation, gData.Modulation)
                            Me.mGrid(nRow, 0).Color = Me.mGrid(nRow, 1).Color
                            Me.mGrid(nRow, 2).Color = Me.mGrid(nRow, 1).Color
                            nRow += 1
                        End If

                        ' blank out remaining rows
                        LastRow = nRow
                        ' Rows from nRow down are blanked in all four columns. The loop stops at
                        ' the first row whose label is already empty, which works because rows are
                        ' always filled as a contiguous block from row 0. Example: last frame used
                        ' 5 rows, this one uses 2, so rows 2 to 4 are cleared and row 5 ends the
                        ' loop.
                        For i = LastRow To Me.mGrid.GetUpperBound(0)
                            If Me.mGrid(i, 0).Text = "" Then
                                Exit For
                            End If
                            For j = 0 To mGrid.GetUpperBound(1)
                                Me.mGrid(i, j).Text = ""
                            Next j
                        Next i
                        ' Drawn last, after mPlotData holds the expanded profile, while both the
                        ' mutex and the writer lock are still held.
                        Me.PlotGraphLines()
                    Catch ex As Exception
                        If CBool(LogErrors And LogExceptions) Then
                            LogExceptionToErrorLog(ex, Me, "Update 0")
                        End If
                    Finally
                        ' Released in Finally so a failed fit or caption write cannot leave the
                        ' close mutex held.
                        Me.mCloseMutex.ReleaseMutex()
                    End Try
                End If
            Catch ex As Exception
                If CBool(LogErrors And LogExceptions) Then
                    LogExceptionToErrorLog(ex, Me, "Update 1")
                End If
            Finally
                ' Runs only after AcquireWriterLock has succeeded, because the acquire sits
                ' outside this Try.
                mRWLock.ReleaseWriterLock()
                If CBool(LogErrors And LogReaderWriterLockWaits) Then
                    LogReleaseWriterLockToErrorLog("mRWLock", Me, "Update")
                End If
            End Try

        Catch exio As InvalidOperationException
            ' Exceptions that escape the inner handlers end up in one of these outer catches, so
            ' Update never throws to the camera loop or to the mouse handler that calls it.
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(exio, Me, "Update 2")
            End If
        Catch exapp As ApplicationException
            ' A lock timeout lands here and is logged as a failed lock acquisition before the
            ' exception itself.
            If CBool(LogErrors And LogReaderWriterLockWaits) Then
                LogGotReaderLockToErrorLog("mRWLock", False, Me, "Update")
            End If
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(exapp, Me, "Update 3")
            End If
        Catch ex As Exception
            If CBool(LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "Update 4")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Any change on the property page asks the base class for a delayed refresh instead of waiting
    ''' for the next camera frame.
    ''' </summary>
    Private Sub mPp_SettingsChanged() Handles mPp.SettingsChanged
        Me.StartDelayedUpdate()
    End Sub

    ''' <summary>
    ''' Starts at the first row of the first ticked readout, checked in the order w, 2w, FWHM,
    ''' Correlation, Peak Height, Peak to Average, Modulation, which skips a baseline warning row.
    ''' It then emits rows until one has an empty label.
    ''' </summary>
    Protected Overrides Function GetReadoutsString(Optional ByRef csvSep As String = "") As String
        Dim row As Integer = 0
        Dim csvHeader As String = ""

        ' If nothing is ticked, row stays 0 and output starts at the top row. If no Update has
        ' written the label yet, the search stops past the last row and no rows are emitted.
        If (Me.mPp.WCheckBox.Checked) Then
            While (row <= mGrid.GetUpperBound(0) AndAlso mGrid(row, 0).Text <> "w")
                row += 1
            End While
        ElseIf (Me.mPp.W2CheckBox.Checked) Then
            While (row <= mGrid.GetUpperBound(0) AndAlso mGrid(row, 0).Text <> "2w")
                row += 1
            End While
        ElseIf (Me.mPp.FWHMCheckBox.Checked) Then
            While (row <= mGrid.GetUpperBound(0) AndAlso mGrid(row, 0).Text <> "FWHM")
                row += 1
            End While
        ElseIf (Me.mPp.CorrelationCheckBox.Checked) Then
            While (row <= mGrid.GetUpperBound(0) AndAlso mGrid(row, 0).Text <> "Correlation")
                row += 1
            End While
        ElseIf (Me.mPp.PeakHeightCheckBox.Checked) Then
            While (row <= mGrid.GetUpperBound(0) AndAlso mGrid(row, 0).Text <> "Peak Height")
                row += 1
            End While
        ElseIf (Me.mPp.PeakToAverageCheckBox.Checked) Then
            While (row <= mGrid.GetUpperBound(0) AndAlso mGrid(row, 0).Text <> "Peak to Average")
                row += 1
            End While
        ElseIf (Me.mPp.ModulationCheckBox.Checked) Then
            While (row <= mGrid.GetUpperBound(0) AndAlso mGrid(row, 0).Text <> "Modulation")
                row += 1
            End While
        End If

        ' Each line is the label padded through CompleteWithBlank to 20, the separator, the value
        ' padded to 10, the separator and the unit, ending with CRLF. Example with "," : a w row
        ' gives the padded "w", a comma, the padded value, a comma, then "mm".
        While row <= mGrid.GetUpperBound(0) AndAlso mGrid(row, 0).Text <> ""
            csvHeader += Util.CompleteWithBlank(mGrid(row, 0).Text, 20, True) + csvSep
            csvHeader += Util.CompleteWithBlank(mGrid(row, 1).Text, 10, True) + csvSep
            csvHeader += mGrid(row, 2).Text + vbCrLf

            row += 1
        End While

        ' This note is appended even when no readout rows were emitted.
        csvHeader += "Fit is to 3 sigma. " & vbCrLf

        Return csvHeader
    End Function
    ''' <summary>
    ''' Moves the cursor only while a drag is active, the mode is Manual, and the mouse x lies
    ''' strictly inside the modulation limits; movement outside those limits is ignored rather than
    ''' clamped.
    ''' </summary>
    Private Sub PlotAreaMouseMove(ByVal sender As Object, ByVal e As AxCWUIControlsLib._DCWGraphEvents_PlotAreaMouseMoveEvent)
        If mbCursorTracking = True And (e.xPos < Me.mModulationMaxLimit) And (e.xPos > Me.mModulationMinLimit) And (Me.mModulationType = ModulationTypeEnum.Manual) Then
            Me.mModulationCursor.XPosition = e.xPos
        End If
    End Sub
    ''' <summary>
    ''' Button value 1 is the left button; other buttons leave tracking as it is.
    ''' </summary>
    Private Sub MouseUpEvent(ByVal sender As Object, ByVal e As AxCWUIControlsLib._DCWGraphEvents_MouseUpEvent)
        If e.button = 1 Then
            Me.mbCursorTracking = False
        End If
    End Sub
    ''' <summary>
    ''' A left-button drag on a cursor moves the modulation cursor and starts tracking. It then
    ''' re-runs Update on the last frame so the modulation value and the clamping follow the drag
    ''' without waiting for a new camera frame.
    ''' </summary>
    Private Sub CursorMouseMove(ByVal sender As Object, ByVal e As AxCWUIControlsLib._DCWGraphEvents_CursorMouseMoveEvent)
        If e.button = 1 Then
            Me.mModulationCursor.XPosition = e.xPos
            mbCursorTracking = True
            ' try to get reader lock 
            Try
                ' Waits up to 100 ms for the frame's reader lock; on timeout the exception is
                ' logged and the readouts stay as they were until the next frame.
                Me.mFrame.Lock.AcquireReaderLock(100)
                Try
                    ' process new frame
                    Me.Update(Me.mFrame)
                Finally
                    ' must free reader lock
                    Me.mFrame.Lock.ReleaseReaderLock()
                End Try
            Catch ex As Exception
                If CBool(LogErrors And LogExceptions) Then
                    LogExceptionToErrorLog(ex, Me, "CursorMouseMove")
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Pulls the modulation cursor back to the nearest limit when pos falls outside it; inside the
    ''' range the cursor is left untouched. No value is returned.
    ''' </summary>
    Protected Overrides Function CursorMoved(ByVal pos As Double) As Object
        ' if beyond min range of modulation then limit it
        If (pos < Me.mModulationMinLimit) Then
            Me.mModulationCursor.XPosition = Me.mModulationMinLimit
        End If
        ' if beyond max range of modulation then set it 
        If (pos > Me.mModulationMaxLimit) Then
            Me.mModulationCursor.XPosition = Me.mModulationMaxLimit
        End If
    End Function

    'pass fail test report data
    Friend Overrides Function ReportGetInfoText(ByVal ReportSettings As Report.strcReportSettings, ByRef DisplayInfo As Report.strcReportGetInfoText) As Boolean
        ' FullReport lists every shown readout; every other report type goes to the pass/fail
        ' report.
        If ReportSettings.ReportType = Report.ReportTypeEnum.Full Then
            Return ReportGetInfoTextFull(ReportSettings, DisplayInfo)
        Else
            Return ReportGetInfoTextPassFail(ReportSettings, DisplayInfo)
        End If
    End Function

    ''' <summary>
    ''' Builds the title and the grid text for the full report from the captions as they stand. It
    ''' returns True in every case, and bWriteNoinfo asks the caller to print a no-info note when no
    ''' cell has text.
    ''' </summary>
    Private Function ReportGetInfoTextFull(ByVal ReportSettings As Report.strcReportSettings, ByRef DisplayInfo As Report.strcReportGetInfoText) As Boolean
        Dim j As Integer
        Dim i As Integer
        Dim bLineHasInfo As Boolean = False
        Dim bInfoExist As Boolean = False
        Dim mPp As GaussianFitTabPage
        Dim sVar As String
        Dim sVar2 As String
        ' One width per grid column (four entries), filled by Util.ReportFillArrayOfColumnLength
        ' for the text layout.
        Dim ColumnWidth(mGrid.GetUpperBound(1)) As Integer


        Dim QUOTE As String = """"
        Dim LF_HF As String = "&nbsp;&nbsp;"

        DisplayInfo.strDisplayText = ""
        DisplayInfo.bDisplayInfoExist = False
        DisplayInfo.bWriteNoinfo = True

        mPp = CType(Me.mPropertyPage, GaussianFitTabPage)

        'The Title
        DisplayInfo.strTitle = Me.Text
        ' The title is the window text, then in parentheses the graph caption and the alignment
        ' suffix; for example "Fit (Line ; Align to Peak)" when the text is "Fit", the caption
        ' "Line" and the alignment Peak.
        DisplayInfo.strTitle += " " + "(" + Me.AxCWGraph1.Caption
        sVar = Me.ReportBuildAlignTo()
        DisplayInfo.strTitle += sVar + ")"

        ' put the grid of data together
        If (ReportSettings.ReportFormat = Report.ReportFormatEnum.Text) Then
            ' Only rows with at least one non-blank cell are written, each padded cell after
            ' another and ending in a carriage return; cells that are Nothing are skipped, not
            ' padded.
            Util.ReportFillArrayOfColumnLength(mGrid, 2, ColumnWidth)

            For j = mGrid.GetLowerBound(0) To mGrid.GetUpperBound(0)
                bLineHasInfo = False
                sVar = ""
                For i = mGrid.GetLowerBound(1) To mGrid.GetUpperBound(1)
                    If Not mGrid(j, i) Is Nothing Then
                        sVar2 = mGrid.GetValue(j, i).Text
                        sVar2 = sVar2.Trim(" "c)
                        If sVar2 <> "" Then
                            bInfoExist = True
                            bLineHasInfo = True
                        End If
                        sVar += Util.CompleteWithBlank(mGrid(j, i).Text, ColumnWidth(i), True)
                    End If
                    If i = mGrid.GetUpperBound(1) Then
                        If bLineHasInfo = True Then
                            DisplayInfo.strDisplayText += sVar + Chr(13)
                        End If
                    End If
                Next
            Next

            ' this looks pretty with an Arial font...
        Else
            ' Each HTML cell is wrapped with this Arial size-2 font tag and followed by two pairs
            ' of non-breaking spaces for spacing.
            Dim tmpStr() As String = {"<font face=", QUOTE, "Arial", QUOTE, " size=", QUOTE, "2", QUOTE, ">"}
            Dim fontArial As String = String.Concat(tmpStr)

            ' One table row per non-empty grid row, with every one of the four columns as a cell,
            ' blank ones included.
            DisplayInfo.strDisplayText = "<table border=" + QUOTE + "0" + QUOTE + ">" + Chr(13)
            For j = mGrid.GetLowerBound(0) To mGrid.GetUpperBound(0)
                bLineHasInfo = False

                For i = mGrid.GetLowerBound(1) To mGrid.GetUpperBound(1)
                    If (i = mGrid.GetLowerBound(1)) Then
                        sVar = "  <tr>" & Chr(13)
                    End If

                    If Not mGrid(j, i) Is Nothing Then
                        sVar2 = mGrid.GetValue(j, i).Text
                        sVar2 = sVar2.Trim(" "c)
                        If sVar2 <> "" Then
                            bInfoExist = True
                            bLineHasInfo = True
                        End If

                        Dim tmpStr2() As String = {sVar, "    <td>", fontArial, mGrid(j, i).Text, LF_HF, LF_HF, "</td>", Chr(13)}
                        sVar = String.Concat(tmpStr2)
                    End If
                    If i = mGrid.GetUpperBound(1) Then
                        If bLineHasInfo = True Then
                            DisplayInfo.strDisplayText += sVar + "  </tr>" + Chr(13)
                        End If
                    End If
                Next
                ' A bare carriage return after each written row keeps the HTML source readable; it
                ' does not change the rendered table.
                If bLineHasInfo = True Then
                    DisplayInfo.strDisplayText += Chr(13)
                End If
            Next
            DisplayInfo.strDisplayText += "</table>" + Chr(13) + vbLf
        End If

        ' bDisplayInfoExist is True only when at least one caption held non-blank text.
        DisplayInfo.bDisplayInfoExist = bInfoExist
        Return True
    End Function


    'pass fail test report data
    Private Function ReportGetInfoTextPassFail(ByVal ReportSettings As Report.strcReportSettings, ByRef DisplayInfo As Report.strcReportGetInfoText) As Boolean
        ' Emits only rows whose value caption carries the pass or fail colour, adding a Results
        ' column with "Pass" or "Fail". Rows in the default colour, whose test is off, are left
        ' out.
        Dim j As Integer
        Dim i As Integer
        Dim bLineHasInfo As Boolean = False
        Dim bInfoExist As Boolean = False
        Dim mPp As GaussianFitTabPage
        Dim sVar As String
        Dim sVar2 As String
        Dim ColumnWidth(mGrid.GetUpperBound(1)) As Integer

        Dim bFailExist As Boolean = False

        Dim QUOTE As String = """"
        Dim LF_HF As String = "&nbsp;&nbsp;"

        Dim StringHead As String
        Dim StringDetail As String
        Dim LineResult As String
        Dim SeparatorDetail As String = "      "

        DisplayInfo.strDisplayText = ""
        DisplayInfo.bDisplayInfoExist = False
        ' Unlike the full report, no placeholder text is requested, so a pass/fail report with
        ' nothing to show is omitted.
        DisplayInfo.bWriteNoinfo = False

        ' if no pass/fail data to report then skip it
        If Not Me.CheckSomePassFailExist Then
            ' Nothing is built unless the master test is on and at least one tested metric is also
            ' displayed.
            Return False
        End If

        mPp = CType(Me.mPropertyPage, GaussianFitTabPage)

        'The Title
        DisplayInfo.strTitle = Me.Text
        DisplayInfo.strTitle += " " + "(" + Me.AxCWGraph1.Caption
        sVar = Me.ReportBuildAlignTo()
        DisplayInfo.strTitle += sVar + ")"

        ' put the grid of data together
        If (ReportSettings.ReportFormat = Report.ReportFormatEnum.Text) Then
            Util.ReportFillArrayOfColumnLength(mGrid, 2, ColumnWidth)

            For j = mGrid.GetLowerBound(0) To mGrid.GetUpperBound(0)
                bLineHasInfo = False
                sVar = ""
                LineResult = ""
                For i = mGrid.GetLowerBound(1) To mGrid.GetUpperBound(1)
                    If Not mGrid(j, i) Is Nothing Then
                        sVar2 = mGrid.GetValue(j, i).Text
                        sVar2 = sVar2.Trim(" "c)
                        If sVar2 <> "" Then
                            bLineHasInfo = True
                            If i = 1 Then 'color from value for pass/fail
                                ' The result is read back from the colour PassFailColor gave the
                                ' value cell in the last Update; the label and unit colours are
                                ' not consulted.
                                If Convert.ToInt32(Me.mGrid(j, i).Color) = Convert.ToInt32(mPassCol) Then
                                    'pass
                                    LineResult = "Pass"
                                    ' Both results set bFailExist and bInfoExist, so in the HTML
                                    ' branch the header appears whenever any row has a result.
                                    bFailExist = True
                                    bInfoExist = True
                                ElseIf Convert.ToInt32(Me.mGrid(j, i).Color) = Convert.ToInt32(mFailCol) Then
                                    'fail
                                    LineResult = "Fail"
                                    bFailExist = True
                                    bInfoExist = True
                                End If
                            End If
                        End If
                        sVar += Util.CompleteWithBlank(mGrid(j, i).Text, ColumnWidth(i), True)
                    End If
                    If i = mGrid.GetUpperBound(1) Then
                        If bLineHasInfo = True Then
                            ' A row with text but no result is dropped; a row with a result gets
                            ' the separator and the padded result appended before it joins
                            ' StringDetail.
                            If LineResult <> "" Then
                                sVar = sVar + SeparatorDetail + Util.CompleteWithBlank(LineResult, 10, True)
                                StringDetail = StringDetail + sVar + Chr(13)
                            End If
                        End If
                    End If
                Next
            Next

            ' The text header is blank-padded to the same column widths so "Results" lines up with
            ' the result column; it is always written, even when StringDetail is empty.
            StringHead = ""
            For i = mGrid.GetLowerBound(1) To mGrid.GetUpperBound(1)
                StringHead += Util.CompleteWithBlank("", ColumnWidth(i), True)
            Next
            StringHead += SeparatorDetail + "Results" + Chr(13)

            DisplayInfo.strDisplayText = DisplayInfo.strDisplayText + StringHead
            DisplayInfo.strDisplayText = DisplayInfo.strDisplayText + StringDetail
        Else
            Dim tmpStr() As String = {"<font face=", QUOTE, "Arial", QUOTE, " size=", QUOTE, "2", QUOTE, ">"}
            Dim fontArial As String = String.Concat(tmpStr)

            DisplayInfo.strDisplayText = "<table border=" + QUOTE + "0" + QUOTE + ">" + Chr(13)
            For j = mGrid.GetLowerBound(0) To mGrid.GetUpperBound(0)
                bLineHasInfo = False
                sVar = ""
                LineResult = ""
                For i = mGrid.GetLowerBound(1) To mGrid.GetUpperBound(1)
                    If (i = mGrid.GetLowerBound(1)) Then
                        sVar = "  <tr>" & Chr(13)
                    End If

                    If Not mGrid(j, i) Is Nothing Then
                        sVar2 = mGrid(j, i).Text
                        sVar2 = sVar2.Trim(" "c)
                        If sVar2 <> "" Then
                            bLineHasInfo = True
                            If i = 1 Then 'color from value for pass/fail
                                If Convert.ToInt32(Me.mGrid(j, i).Color) = Convert.ToInt32(mPassCol) Then
                                    'pass
                                    LineResult = "Pass"
                                    bFailExist = True
                                    bInfoExist = True
                                ElseIf Convert.ToInt32(Me.mGrid(j, i).Color) = Convert.ToInt32(mFailCol) Then
                                    'fail
                                    LineResult = "Fail"
                                    bFailExist = True
                                    bInfoExist = True
                                End If
                            End If
                        End If
                        Dim tmpStr2() As String = {sVar, "    <td>", fontArial, mGrid(j, i).Text, LF_HF, LF_HF, "</td>", Chr(13)}
                        sVar = String.Concat(tmpStr2)
                    End If
                    If i = mGrid.GetUpperBound(1) Then
                        If bLineHasInfo = True Then
                            ' The result becomes an extra fifth cell after the four grid cells,
                            ' and only rows with a result are added to StringDetail.
                            If LineResult <> "" Then
                                Dim tmpStr3() As String = {sVar, "    <td>", fontArial, LineResult, LF_HF, "</td>", Chr(13)}
                                sVar = String.Concat(tmpStr3)
                                StringDetail = String.Concat(StringDetail, sVar, "  </tr>" + Chr(13))
                            End If
                        End If
                    End If
                Next
                If bLineHasInfo = True Then
                    StringDetail += Chr(13)
                End If
            Next

            ' The HTML header row of four blank cells plus "Results" is built only when some row
            ' has a result.
            If bFailExist = True Then
                StringHead = "  <tr>" + Chr(13)
                For i = mGrid.GetLowerBound(1) To mGrid.GetUpperBound(1)
                    Dim tmpStr1() As String = {StringHead, "    <td>", fontArial, "", LF_HF, "</td>", Chr(13)}
                    StringHead = String.Concat(tmpStr1)
                Next
                Dim tmpStr4() As String = {StringHead, "    <td>", fontArial, "Results", LF_HF, "</td>", Chr(13)}
                StringHead = String.Concat(tmpStr4)
                StringHead = String.Concat(StringHead, "  </tr>" + Chr(13))
            End If
            DisplayInfo.strDisplayText = DisplayInfo.strDisplayText + StringHead
            DisplayInfo.strDisplayText = DisplayInfo.strDisplayText + StringDetail

            DisplayInfo.strDisplayText = DisplayInfo.strDisplayText + "</table>" + Chr(13) + vbLf
        End If

        DisplayInfo.bDisplayInfoExist = bInfoExist
        Return True
    End Function


    'Returns true if PassFail test is enabled and if at leat one parameter has both checkboxes checked
    Private Function CheckSomePassFailExist() As Boolean
        ' True only when the master enable is on and some metric has its test active and its
        ' readout ticked; a test whose readout is hidden cannot produce a coloured row, so it does
        ' not count.
        If Not mGaussianPFData.bEnabled Then
            Return False
        End If

        If (mGaussianPFData.bWActive And mPp.WCheckBox.Checked) Then
            Return True
        End If
        If (mGaussianPFData.b2WActive And mPp.W2CheckBox.Checked) Then
            Return True
        End If
        If (mGaussianPFData.bFWHMActive And mPp.FWHMCheckBox.Checked) Then
            Return True
        End If
        If (mGaussianPFData.bCorrelationActive And mPp.CorrelationCheckBox.Checked) Then
            Return True
        End If
        If (mGaussianPFData.bPeakHeightActive And mPp.PeakHeightCheckBox.Checked) Then
            Return True
        End If
        If (mGaussianPFData.bPeakToAverageActive And mPp.PeakToAverageCheckBox.Checked) Then
            Return True
        End If
        If (mGaussianPFData.bModulationActive And mPp.ModulationCheckBox.Checked) Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Produces the alignment suffix for report titles and is empty for anything but a line
    ''' profile.
    ''' </summary>
    Private Function ReportBuildAlignTo() As String
        Dim str As String = ""

        If (Me.ProfileType = ProfileTypes.Line) Then
            str = " ; Align to "
            If Me.mPp.AlignToCursorsRadioButton.Checked Then
                str += "Cursors"
            ElseIf Me.mPp.AlignToCentroidRadioButton.Checked Then
                str += "Centroid"
            ElseIf Me.mPp.AlignToPeakRadioButton.Checked Then
                str += "Peak"
            ElseIf Me.mPp.ManualControlRadioButton.Checked Then
                str += "Manual Control"
                ' Manual mode takes the text boxes' raw text; for example X "1.5" and Y "-0.2"
                ' give " ; Align to Manual Control X=1.5mm Y=-0.2mm".
                str += " X=" + Me.mPp.XDoubleTextBox.Text + "mm"
                str += " Y=" + Me.mPp.YDoubleTextBox.Text + "mm"
            End If
        End If

        Return str

    End Function

    ''' <summary>
    ''' Under global master control, only one pair of axis radio buttons stays usable: X/Y for
    ''' CWLineChartMinor, Major/Minor for CWLineChartMajor. The other pair is cleared and disabled.
    ''' Without master control all four are enabled and none are changed.
    ''' </summary>
    Public Overrides Function ApplyMasterSettings(Optional ByVal bStartup As Boolean = False) As Object
        If (gl_bMasterControl = True) Then
            ' set the local master controls from the global master
            If (gl_MasterAlignment = AxisAligned.DefaultXY) Then
                ' transfer axis to global master
                If (bStartup = False) Then
                    ' Outside startup, the Major/Minor choice carries over to X/Y so the selected
                    ' axis survives the switch; if neither was set, X becomes the default.
                    mPp.XRadioButton.Checked = mPp.MajorRadioButton.Checked
                    mPp.YRadioButton.Checked = mPp.MinorRadioButton.Checked
                    If (False = (mPp.XRadioButton.Checked Or mPp.YRadioButton.Checked)) Then
                        mPp.XRadioButton.Checked = True
                    End If
                End If

                mPp.MinorRadioButton.Checked = False
                mPp.MajorRadioButton.Checked = False
            ElseIf (gl_MasterAlignment = AxisAligned.MajorMinor) Then
                ' transfer axis from global master
                If (bStartup = False) Then
                    ' The reverse transfer: X/Y carry over to Major/Minor, defaulting to Major
                    ' when neither is set, before X/Y are cleared.
                    mPp.MajorRadioButton.Checked = mPp.XRadioButton.Checked
                    mPp.MinorRadioButton.Checked = mPp.YRadioButton.Checked
                    If (False = (mPp.MajorRadioButton.Checked Or mPp.MinorRadioButton.Checked)) Then
                        mPp.MajorRadioButton.Checked = True
                    End If
                End If
                mPp.XRadioButton.Checked = False
                mPp.YRadioButton.Checked = False
            End If

            ' The enabled states are applied after the transfer, so the pair left usable always
            ' holds a selection when master control is on.
            mPp.MinorRadioButton.Enabled = (gl_MasterAlignment = AxisAligned.MajorMinor)
            mPp.MajorRadioButton.Enabled = (gl_MasterAlignment = AxisAligned.MajorMinor)
            mPp.XRadioButton.Enabled = (gl_MasterAlignment = AxisAligned.DefaultXY)
            mPp.YRadioButton.Enabled = (gl_MasterAlignment = AxisAligned.DefaultXY)
        Else
            ' With master control off, every axis button is usable and the current selections are
            ' kept.
            mPp.MinorRadioButton.Enabled = True
            mPp.MajorRadioButton.Enabled = True
            mPp.XRadioButton.Enabled = True
            mPp.YRadioButton.Enabled = True
        End If
    End Function

#End Region


End Class
