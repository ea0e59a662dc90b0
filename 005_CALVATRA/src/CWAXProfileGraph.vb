Partial Friend Class CWAXProfileGraph
    Inherits CWAX2DGraph

    ''' <summary>
    ''' Typed view of the property page; it is declared WithEvents so that SettingsChanged is
    ''' handled below, and the Axis setters write through it to keep the checkboxes in step.
    ''' </summary>
    Private WithEvents mPp As CALVATRA.ProfileGraphTabPage

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Chains to the supervisor constructor to build the tab page, then keeps the settings table in
    ''' mInitTable.
    ''' </summary>
    Sub New(ByVal supervisor As ControlPanel, ByVal tbl As Hashtable)
        Me.New(supervisor)
        mInitTable = tbl
    End Sub

    '8/9/12 - Moved InitializeComponent up so Tag property can be set before creating the tab
    'in order to allow the EndInit method to update the existing tab of this type instead of
    'creating a new tab.
    Friend Sub New(ByVal supervisor As ControlPanel)
        Me.New()

        mSupervisor = supervisor

        ' Adds the new property page to the supervisor's tab control and selects it, so the page
        ' for this graph is the one shown.
        mPropertyPage = New ProfileGraphTabPage(Me)
        With mSupervisor.TabControl1
            .SuspendLayout()
            .Controls.Add(mPropertyPage)
            .ResumeLayout()
            .SelectedTab = mPropertyPage
        End With

        mVideoSource = mSupervisor.VideoSource

        mProfileType = ProfileTypes.Line

        ' These lines set default settings.  If these lines are changed then be sure to 
        ' change the objects in the tab page so they have the same settings.
        mAxisX = False
        mAxisY = False
        mContinuePlotting = False
        ' mPp and mPpBase both point at the page created above. They must be set before the radio
        ' buttons are checked below and before any Axis setter runs, because those setters use
        ' mPp.
        mPp = CType(mPropertyPage, ProfileGraphTabPage)
        mPpBase = mPp

        'MUST FORCE ALIGNMENT AND PROFILE TYPE TO CAUSE THE CWGRAPH LINES TO BE CREATED
        '*******************************************************************************
        mPp.AlignToCursorsRadioButton.Checked = True
        mPp.LineProfileRadioButton.Checked = True
    End Sub

    ''' <summary>
    ''' The local alignment starts as the current global. If the table has no saved alignment, or
    ''' parsing fails, the comparison below is True.
    ''' </summary>
    Protected Overrides Sub InitUnpack(ByVal tbl As Hashtable)
        Dim masterAlignment As AxisAligned = gl_MasterAlignment

        Try
            ' A failure in the base unpack is logged and ignored, so the alignment step still
            ' runs.
            MyBase.InitUnpack(tbl)
        Catch exc As Exception
            If LogErrors And LogExceptions Then LogExceptionToErrorLog(exc, Me, "InitUnpack 0")
        End Try

        Try
            If tbl.Contains("gl_MasterAlignment") Then masterAlignment = CInt([Enum].Parse(GetType(AxisAligned), CStr(ExtractSettingFromHashtable(tbl, "gl_MasterAlignment"))))
        Catch exc As Exception
            If LogErrors And LogExceptions Then LogExceptionToErrorLog(exc, Me, "InitUnpack 1")
        End Try

        ' The argument is True when the saved alignment equals the current one; then the selection
        ' is not carried across. For example, saved Ellipse under a global Cursors gives False, so
        ' the ellipse choices are copied onto X and Y.
        ApplyMasterSettings(masterAlignment = gl_MasterAlignment)
    End Sub

    Friend Overrides Property ProfileType() As ProfileTypes
        Get
            Return MyBase.ProfileType
        End Get
        Set(ByVal Value As ProfileTypes)
            MyBase.ProfileType = Value
        End Set
    End Property

    Friend Overrides Property AxisX() As Boolean
        Get
            Return MyBase.AxisX
        End Get
        Set(ByVal Value As Boolean)
            ' Each Axis setter stores the value in the base and also ticks the matching checkbox,
            ' so code-driven changes show on the page.
            MyBase.AxisX = Value
            mPp.XCheckBox.Checked = Value
        End Set
    End Property

    Friend Overrides Property AxisY() As Boolean
        Get
            Return MyBase.AxisY
        End Get
        Set(ByVal Value As Boolean)
            MyBase.AxisY = Value
            mPp.YCheckBox.Checked = Value
        End Set
    End Property

    Friend Overrides Property AxisMajor() As Boolean
        Get
            Return MyBase.AxisMajor
        End Get
        Set(ByVal Value As Boolean)
            MyBase.AxisMajor = Value
            mPp.EllipseMajorCheckBox.Checked = Value
        End Set
    End Property

    Friend Overrides Property AxisMinor() As Boolean
        Get
            Return MyBase.AxisMinor
        End Get
        Set(ByVal Value As Boolean)
            MyBase.AxisMinor = Value
            mPp.EllipseMinorCheckBox.Checked = Value
        End Set
    End Property

    ''' <summary>
    ''' The writer lock waits at most 30 ms. ReaderWriterLock signals a timeout with an
    ''' ApplicationException, which is caught and logged at the outer level, and the frame is then
    ''' dropped without plotting.
    ''' </summary>
    Friend Overrides Sub Update(ByVal frame As Video.VideoFrame)
        Dim mutexWaitSucceeded As Boolean

        Try
            'Wait for 30 milliseconds to get the write lock.
            If LogErrors And LogReaderWriterLockWaits Then LogWriterLockRequestToErrorLog("mRWLock", Me, "Update")
            mRWLock.AcquireWriterLock(30)
            If LogErrors And LogReaderWriterLockWaits Then LogGotWriterLockToErrorLog("mRWLock", True, Me, "Update")

            Try
                MyBase.Update(frame)
                ' WaitOne(0) only tests the close mutex and does not wait. If another thread holds
                ' it, plotting is skipped for this frame, and the mutex is released only on the
                ' path where it was acquired.
                mutexWaitSucceeded = mCloseMutex.WaitOne(0, False)
                If mutexWaitSucceeded Then
                    Try
                        GetPlotData(frame)
                        mLastUpdated = Now

                        ' No plot data means the lines are cleared, not left showing the previous
                        ' frame.
                        If mPlotData Is Nothing Then
                            ClearGraphLines()
                        Else
                            ' Sleep(0) gives up the rest of the time slice before the redraw.
                            System.Threading.Thread.Sleep(0)
                            PlotGraphLines()
                        End If
                    Catch exc As Exception
                        If LogErrors And LogExceptions Then LogExceptionToErrorLog(exc, Me, "Update 0")
                    Finally
                        mCloseMutex.ReleaseMutex()
                    End Try
                End If
            Catch exc As Exception
                If LogErrors And LogExceptions Then LogExceptionToErrorLog(exc, Me, "Update 1")
            Finally
                ' This Finally belongs to the Try that follows a successful acquire, so the writer
                ' lock is released only when it is held.
                mRWLock.ReleaseWriterLock()
                If LogErrors And LogReaderWriterLockWaits Then LogReleaseWriterLockToErrorLog("mRWLock", Me, "Update")
            End Try
        Catch exc As System.InvalidOperationException
            If LogErrors And LogExceptions Then LogExceptionToErrorLog(exc, Me, "Update 2")
        Catch exc As System.ApplicationException
            If LogErrors And LogReaderWriterLockWaits Then LogGotWriterLockToErrorLog("mRWLock", False, Me, "Update")
            If LogErrors And LogExceptions Then LogExceptionToErrorLog(exc, Me, "Update 3")
        Catch exc As Exception
            If LogErrors And LogExceptions Then LogExceptionToErrorLog(exc, Me, "Update 4")
        End Try
    End Sub

    Private Sub mPp_SettingsChanged() Handles mPp.SettingsChanged
        ' Page edits start a delayed update instead of redrawing at once.
        StartDelayedUpdate()
    End Sub

    Private Sub CWAXProfileGraph_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Works only when master control is on. Outside startup, it carries the user's choices to the
    ''' enforced axis pair: major goes to X and minor to Y, or the reverse. If neither box ends up
    ''' ticked, it ticks the first box of the pair. It then clears the other pair. For example,
    ''' switching to Cursors with Major off and Minor on gives X off and Y on.
    ''' </summary>
    Public Overrides Function ApplyMasterSettings(Optional ByVal bStartup As Boolean = False) As Object
        If gl_bMasterControl Then
            Dim major As Boolean
            Dim minor As Boolean

            If gl_MasterAlignment = AxisAligned.DefaultXY Then
                If Not bStartup Then
                    major = mPp.EllipseMajorCheckBox.Checked
                    minor = mPp.EllipseMinorCheckBox.Checked
                    mPp.XCheckBox.Checked = major
                    mPp.YCheckBox.Checked = minor
                    If Not (mPp.XCheckBox.Checked Or mPp.YCheckBox.Checked) Then
                        mPp.XCheckBox.Checked = True
                    End If
                End If

                mPp.EllipseMajorCheckBox.Checked = False
                mPp.EllipseMinorCheckBox.Checked = False
            ElseIf gl_MasterAlignment = AxisAligned.MajorMinor Then
                If Not bStartup Then
                    major = mPp.XCheckBox.Checked
                    minor = mPp.YCheckBox.Checked
                    mPp.EllipseMajorCheckBox.Checked = major
                    mPp.EllipseMinorCheckBox.Checked = minor
                    If Not (mPp.EllipseMajorCheckBox.Checked Or mPp.EllipseMinorCheckBox.Checked) Then
                        mPp.EllipseMajorCheckBox.Checked = True
                    End If
                End If

                mPp.XCheckBox.Checked = False
                mPp.YCheckBox.Checked = False
            End If

            ' Only the pair that matches the master alignment stays enabled. If the alignment is
            ' neither Cursors nor Ellipse, all four boxes are disabled and no checks change.
            mPp.EllipseMajorCheckBox.Enabled = (gl_MasterAlignment = AxisAligned.MajorMinor)
            mPp.EllipseMinorCheckBox.Enabled = (gl_MasterAlignment = AxisAligned.MajorMinor)
            mPp.XCheckBox.Enabled = (gl_MasterAlignment = AxisAligned.DefaultXY)
            mPp.YCheckBox.Enabled = (gl_MasterAlignment = AxisAligned.DefaultXY)
        Else
            ' With master control off, the user may choose any axes, and the current checks are
            ' kept.
            mPp.EllipseMajorCheckBox.Enabled = True
            mPp.EllipseMinorCheckBox.Enabled = True
            mPp.XCheckBox.Enabled = True
            mPp.YCheckBox.Enabled = True
        End If
    End Function

End Class
