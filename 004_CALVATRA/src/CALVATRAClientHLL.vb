Imports System.Windows.Forms
Imports System.Runtime.InteropServices

''' <summary>
''' High-level, type-safe client interface to the CALVATRA server. Reflection-based.
''' </summary>
''' <history>
''' 3/2004 - Initial version.
''' 4/2004 - Moved properties to GetXXX() methods.
''' </history>
<ClassInterface(ClassInterfaceType.None), ComVisible(True), ProgId("CALVATRA.CALVATRAClientHLL"), Guid("8ADF2AF3-E7E4-4314-8F56-8D6C4F8AA7EE")> _
Public Class CALVATRAClientHLL
    Implements IClientHLL

#Region "Error Codes"
    ''' <summary>
    ''' Success status for the Get/Set wrapper methods below. Those wrappers report failure with
    ''' the 300-range codes. The methods that pass a server call straight through report failure
    ''' with AutomationGeneralError instead.
    ''' </summary>
    Const NoError As Integer = 0

    ''' <summary>
    ''' The 301 to 307 codes are what the status-code wrappers return. 302 and 303 come from the
    ''' numeric-display checks and 304 from a missing 2D display. 305 comes from a local range
    ''' check or a server status of 2, 306 from missing trigger support, and 307 from a
    ''' camera-closing status in OpenCamera. 301 covers any other failure.
    ''' </summary>
    Const BeamStarAutomationError As Integer = 301
    Const NumericDisplayNotOpen As Integer = 302
    Const NumericDisplayItemNotSelected As Integer = 303
    Const TWODDisplayNotOpen As Integer = 304
    Const ParameterOutOfRange As Integer = 305
    Const NoTriggerSupport As Integer = 306
    Const CameraClosing As Integer = 307

    ''' <summary>
    ''' Returned by the pass-through methods (frame, Gauss and application control) when the
    ''' control panel cannot be reached or the reflective call throws. GaussGetManualAlignment
    ''' and GaussGetReadout return it widened to a Double, so there -900000.0 marks failure.
    ''' </summary>
    Const AutomationGeneralError As Integer = -900000
    Const AutomationParamError As Integer = -900001
#End Region

#Region " Private fields "
    '===========================================

    Private mApp As CALVATRAComClass
    ''' <summary>
    ''' Active control panel of the remote main form. Almost every helper re-reads and
    ''' overwrites it before use, so its value is only as current as the last lookup. The
    ''' pass-through methods rely on FillControlPanel having just set it.
    ''' </summary>
    Private mControlPanel As Object
    ''' <summary>
    ''' Results-table window captured by RefreshNumericalValues. The
    ''' PropertySettablePercentOfPeak getter reads from it, so that getter sees Nothing until a
    ''' refresh has run.
    ''' </summary>
    Private mRT As Object

    ''' <summary>
    ''' Value labels from the results grid, captured by RefreshNumericalValues. A label stays
    ''' Nothing when its row caption was not found. The read-only measurement properties parse
    ''' the Text of these stored labels.
    ''' </summary>
    Private mPeakPowerDensity As Label
    Private mPeakLocationX As Label
    Private mPeakLocationY As Label
    Private mCentroidLocationX As Label
    Private mCentroidLocationY As Label
    Private mTotalPower As Label
    Private m4sigmaX As Label
    Private m4sigmaY As Label
    Private mKnifeEdgeX As Label
    Private mKnifeEdgeY As Label
    Private mPercentOfPeakX As Label
    Private mPercentOfPeakY As Label
    Private mSettablePercentOfPeakX As Label
    Private mSettablePercentOfPeakY As Label

    ''' <summary>
    ''' Filled from the row captioned "Azimuth", column 2. Unlike the location rows it has no Y
    ''' counterpart.
    ''' </summary>
    Private mAzimuth As Label

    '===========================================
#End Region

#Region " Const "
    '===========================================

    Public Const ClassId As String = "8ADF2AF3-E7E4-4314-8F56-8D6C4F8AA7EE"
    ''' <summary>
    ''' ClassId repeats the Guid given in the class attribute. InterfaceId and EventsId are only
    ''' exposed as constants; nothing in this class reads them.
    ''' </summary>
    Public Const InterfaceId As String = "F7AEBA44-18BD-4D9E-8920-4259F00763AC"
    Public Const EventsId As String = "210E6988-E471-4B74-ACA3-0ABB8C19C953"

    '===========================================
#End Region

#Region " Constructors "
    '===========================================

    ' Creates clint connected to CLIENT_PORT on localhost
    Public Sub New()
        ' Construction connects to the local host and, when that succeeds, caches the active
        ' control panel and the results-grid labels. The measurement properties can therefore
        ' be read straight away without calling RefreshNumericalValues first.
        MyBase.New()

        mApp = New CALVATRAComClass()

        ' A socket failure can arrive either bare or wrapped in TargetInvocationException, so
        ' both forms are caught. Socket error code 10061, and the RemotingException that Mono
        ' raises for a refused connection, are swallowed and construction finishes with an
        ' unconnected client. Any other error propagates to the caller.
        Try
            mApp.Connect("localhost")
        Catch e As System.Reflection.TargetInvocationException
            ' the real cause is here
            Dim cause As Exception = e.InnerException
            ' The type test is exact. An inner exception whose type derives from
            ' SocketException is not treated as a socket error and is rethrown like any other
            ' cause.
            If cause.GetType.Equals(GetType(System.Net.Sockets.SocketException)) Then

                If DirectCast(cause, System.Net.Sockets.SocketException).ErrorCode <> 10061 Then
                    ' rethrow
                    Throw e
                End If

            ElseIf Not TypeOf cause Is System.Runtime.Remoting.RemotingException Then
                ' rethrow
                Throw e
            End If
        Catch e As System.Net.Sockets.SocketException
            If e.ErrorCode <> 10061 Then
                ' rethrow
                Throw e
            End If
        End Try

        ' Both follow-up steps are skipped when the connect attempt was swallowed above. A
        ' caller can check LowLevelClient.IsConnected and call Connect later, which repeats
        ' the same initialisation.
        If mApp.IsConnected Then
            InitControlPanel()
        End If
        If mApp.IsConnected Then
            Call RefreshNumericalValues()
        End If
    End Sub

    '===========================================
#End Region

#Region " Connecting "
    '===========================================

    ''' <summary>
    ''' Disconnects old connection and connects to a new host.
    ''' </summary>
    ''' <param name="host"></param>
    ''' <remarks></remarks>
    Public Sub Connect(ByVal host As String) Implements IClientHLL.Connect
        ' Any existing connection is dropped before the new one is made. Unlike in the
        ' constructor, connection errors here are not caught and reach the caller.
        mApp.Disconnect()
        mApp.Connect(host)

        ' Refreshes mControlPanel for the new host. The label cache is rebuilt only when
        ' IsConnected is true. Otherwise the labels still point at whatever the previous
        ' refresh found.
        InitControlPanel()
        If mApp.IsConnected Then
            Call RefreshNumericalValues()
        End If
    End Sub

    '===========================================
#End Region

#Region " Public Methods "
    '===========================================

    Private Sub InitControlPanel()
        ' Called only for its side effect: Display stores the active control panel in
        ' mControlPanel. The window it returns is discarded.
        Display("Numerical Values 1")
    End Sub

    ''' <summary>
    ''' Looks up the MDI child captioned "2D Display 1". It returns Nothing when that window is
    ''' not open, which SaveFrameToPictureFile turns into TWODDisplayNotOpen.
    ''' </summary>
    Private Function TwoDDisplay() As Object
        Dim twoD As Object
        twoD = Display("2D Display 1")
        TwoDDisplay = twoD
    End Function

    ''' <summary>
    ''' Looks up the MDI child captioned "Numerical Values 1", the window whose grid
    ''' RefreshNumericalValues reads. Nothing means the numeric display is closed.
    ''' </summary>
    Private Function ResultsTable() As Object
        Dim table As Object
        table = Display("Numerical Values 1")
        ResultsTable = table
    End Function

    ''' <summary>
    ''' Finds an MDI child of the remote main form by exact caption. The main form is reached as
    ''' the Parent of the form field "_ToolBar1", and as a side effect mControlPanel is
    ''' refreshed. A missing main form or a missing active control panel yields Nothing before
    ''' any window is searched.
    ''' </summary>
    Private Function Display(ByVal name As String) As Object
        ' Try to find name
        Dim idx As Integer
        Dim mainForm As Object
        mainForm = mApp.GetProperty(mApp.GetFormField("_ToolBar1"), "Parent") 'New code

        If IsNothing(mainForm) Then
            Return Nothing
        End If
        mControlPanel = mApp.GetProperty(mainForm, "ActiveControlPanel")
        If IsNothing(mControlPanel) Then
            Return Nothing
        End If

        ' Try and find the indicated window

        ' Had to go back to this method.
        Dim childForms() As Form = CType(mApp.GetProperty(mainForm, "MdiChildren"), Form())
        ' The loop does not stop at the first hit, so if two children share a caption the one
        ' latest in MdiChildren is returned. With no match, the function's default of Nothing
        ' is returned.
        For idx = 0 To childForms.Length - 1
            If CType(childForms(idx), Control).Text = name Then
                Display = childForms(idx)
            End If
        Next
    End Function

    ''' <summary>
    ''' Re-resolves the results table and walks its label grid, keeping references to the value
    ''' cells of known rows. Column 0 is matched against the row caption, column 2 supplies the
    ''' X or single value and column 3 the Y value. Captions must match exactly, including the
    ''' two leading spaces of the indented rows.
    ''' </summary>
    Public Sub RefreshNumericalValues() Implements IClientHLL.RefreshNumericalValues
        mRT = ResultsTable()
        If IsNothing(mRT) Then
            Return
        End If

        ' The grid is read through GetField rather than GetProperty, as a two-dimensional
        ' Label array indexed as (row, column).
        Dim lbls(,) As Label = CType(mApp.GetField(mRT, "mGrid"), Label(,))

        Dim idx1 As Integer
        ' Rows that match no caption leave their fields untouched. A label found by an earlier
        ' refresh is therefore kept when that row is no longer present.
        For idx1 = 0 To lbls.GetLength(0) - 1
            If CType(lbls(idx1, 0), Control).Text = "Peak Power Density" Then
                mPeakPowerDensity = lbls(idx1, 2)
            ElseIf CType(lbls(idx1, 0), Control).Text = "Total Power" Then
                mTotalPower = lbls(idx1, 2)
            ElseIf CType(lbls(idx1, 0), Control).Text = "Azimuth" Then
                mAzimuth = lbls(idx1, 2)
            ElseIf CType(lbls(idx1, 0), Control).Text = "  Centroid" Then
                mCentroidLocationX = lbls(idx1, 2)
                mCentroidLocationY = lbls(idx1, 3)
            ElseIf CType(lbls(idx1, 0), Control).Text = "  Peak" Then
                mPeakLocationX = lbls(idx1, 2)
                mPeakLocationY = lbls(idx1, 3)
            ElseIf CType(lbls(idx1, 0), Control).Text = "  4 Sigma" Then
                m4sigmaX = lbls(idx1, 2)
                m4sigmaY = lbls(idx1, 3)
            ElseIf CType(lbls(idx1, 0), Control).Text = "  90/10 Knife Edge" Then
                mKnifeEdgeX = lbls(idx1, 2)
                mKnifeEdgeY = lbls(idx1, 3)
            ElseIf CType(lbls(idx1, 0), Control).Text = "  13.5% of Peak" Then
                mPercentOfPeakX = lbls(idx1, 2)
                mPercentOfPeakY = lbls(idx1, 3)
            ElseIf CType(lbls(idx1, 0), Control).Text.EndsWith("% of Peak") Then
                ' Reached only for captions ending in "% of Peak" that failed the exact 13.5%
                ' test above, so the order of these two branches matters. For example "  50%
                ' of Peak" lands here, while "  13.5% of Peak" never does. If several such
                ' rows exist, the last one in the grid wins.
                mSettablePercentOfPeakX = lbls(idx1, 2)
                mSettablePercentOfPeakY = lbls(idx1, 3)
            End If
        Next
    End Sub

    '===========================================
#End Region

#Region " Extensions "
    '===========================================

    Public ReadOnly Property LowLevelClient() As CALVATRAComClass Implements IClientHLL.LowLevelClient
        Get
            ' Exposes the underlying connection object so callers can make reflective calls
            ' this class does not wrap. Changes made through it can leave mControlPanel and
            ' the cached labels stale until the next lookup or refresh.
            Return mApp
        End Get
    End Property

    ''' <summary>
    ''' Reads the Checked state of a named control on the active control panel. False is
    ''' returned both for an unchecked box and when the form, panel or control cannot be found,
    ''' so callers cannot tell the two apart.
    ''' </summary>
    Private Function GetCheckbox(ByVal name As String) As Boolean
        ' Try to find name
        Dim form As Object
        form = mApp.GetProperty(mApp.GetFormField("_ToolBar1"), "Parent") 'New code

        If IsNothing(form) Then
            Return False
        End If
        mControlPanel = mApp.GetProperty(form, "ActiveControlPanel")
        If IsNothing(mControlPanel) Then
            Return False
        End If

        ' Try and find the indicated window
        Dim wnd As Object
        wnd = mApp.GetProperty(mControlPanel, name)
        If IsNothing(wnd) Then
            Return False
        End If

        ' CBool converts whatever the remote Checked property returns. This works for radio
        ' buttons as well as check boxes, which is how PropertyBits10 uses it.
        Return CBool(mApp.GetProperty(wnd, "Checked"))
    End Function

    ''' <summary>
    ''' Mirror of GetCheckbox that writes Checked. Every lookup failure returns silently, so the
    ''' public setters built on it give no sign that nothing changed.
    ''' </summary>
    Private Sub SetCheckbox(ByVal name As String, ByVal val As Boolean)
        ' Try to find name
        Dim form As Object
        form = mApp.GetProperty(mApp.GetFormField("_ToolBar1"), "Parent") 'New code

        If IsNothing(form) Then
            Return
        End If
        mControlPanel = mApp.GetProperty(form, "ActiveControlPanel")
        If IsNothing(mControlPanel) Then
            Return
        End If

        ' Try and find the indicated window
        Dim wnd As Object
        wnd = mApp.GetProperty(mControlPanel, name)
        If IsNothing(wnd) Then
            Return
        End If

        mApp.SetProperty(wnd, "Checked", val)
    End Sub

    ''' <summary>
    ''' Refreshes mControlPanel and reports whether it is usable: 0 when the main form or its
    ''' active control panel is missing, -1 otherwise. Every pass-through method tests for 0
    ''' before invoking a method on mControlPanel.
    ''' </summary>
    Private Function FillControlPanel() As Integer
        ' Try to find name
        Dim form As Object
        form = mApp.GetProperty(mApp.GetFormField("_ToolBar1"), "Parent") 'New code

        If IsNothing(form) Then
            Return 0
        End If
        mControlPanel = mApp.GetProperty(form, "ActiveControlPanel")
        If IsNothing(mControlPanel) Then
            Return 0
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Pass-through pattern shared by the frame, Gauss and application methods. It ensures the
    ''' control panel exists, invokes the named Autom method on it by reflection, and returns
    ''' the server's integer unchanged. A failed panel lookup or a throwing call comes back as
    ''' AutomationGeneralError.
    ''' </summary>
    Public Function GetFrameNumber() As Integer Implements IClientHLL.GetFrameNumber
        GetFrameNumber = AutomationGeneralError

        If FillControlPanel() = 0 Then
            Return AutomationGeneralError
        End If
        Dim ret1 As Integer = AutomationGeneralError

        Try
            ' Nothing is passed as the argument for a method that takes no parameters. CType
            ' then converts the returned object, and a conversion failure lands in the same
            ' catch.
            ret1 = CType(mApp.InvokeMethod(mControlPanel, "AutomGetFrameNumber", Nothing), Integer)
        Catch ex As Exception
            Return AutomationGeneralError
        End Try

        GetFrameNumber = ret1
    End Function


    ''' <summary>
    ''' Same pass-through as GetFrameNumber, invoking AutomLockFrame. The integer it returns is
    ''' the server's own status and is not mapped onto this class's error codes.
    ''' </summary>
    Public Function LockFrame() As Integer Implements IClientHLL.LockFrame
        LockFrame = AutomationGeneralError

        If FillControlPanel() = 0 Then
            Return AutomationGeneralError
        End If
        Dim ret1 As Integer = AutomationGeneralError

        Try
            ret1 = CType(mApp.InvokeMethod(mControlPanel, "AutomLockFrame", Nothing), Integer)
        Catch ex As Exception
            Return AutomationGeneralError
        End Try

        LockFrame = ret1
    End Function

    ''' <summary>
    ''' Pass-through for AutomUnlockFrame with the same failure rule as LockFrame.
    ''' </summary>
    Public Function UnlockFrame() As Integer Implements IClientHLL.UnlockFrame
        UnlockFrame = AutomationGeneralError
        Dim ret1 As Integer = AutomationGeneralError

        If FillControlPanel() = 0 Then
            Return AutomationGeneralError
        End If

        Try
            ret1 = CType(mApp.InvokeMethod(mControlPanel, "AutomUnlockFrame", Nothing), Integer)
        Catch ex As Exception
            Return AutomationGeneralError
        End Try

        Return ret1
    End Function

    '===========================================
#End Region

#Region " Gauss "
    '===========================================
    Public Function GaussGetAlignTo() As Integer Implements IClientHLL.GaussGetAlignTo
        ' The Gauss getters and setters all follow the GetFrameNumber pattern against the
        ' control panel. They differ only in the Autom method name and in forwarding the
        ' caller's value without any range check here.
        GaussGetAlignTo = AutomationGeneralError

        If FillControlPanel() = 0 Then
            Return AutomationGeneralError
        End If
        Dim ret1 As Integer = AutomationGeneralError

        Try
            ret1 = CType(mApp.InvokeMethod(mControlPanel, "AutomGaussGetAlignTo", Nothing), Integer)
        Catch ex As Exception
            Return AutomationGeneralError
        End Try

        Return ret1
    End Function

    ''' <summary>
    ''' nValue goes to AutomGaussSetAlignTo unchanged. The server decides whether it is
    ''' accepted, and its status integer is returned as is.
    ''' </summary>
    Public Function GaussSetAlignTo(ByVal nValue As Integer) As Integer Implements IClientHLL.GaussSetAlignTo
        GaussSetAlignTo = AutomationGeneralError
        Dim ret1 As Integer = AutomationGeneralError

        If FillControlPanel() = 0 Then
            Return AutomationGeneralError
        End If

        Try
            ret1 = CType(mApp.InvokeMethod(mControlPanel, "AutomGaussSetAlignTo", nValue), Integer)
        Catch ex As Exception
            Return AutomationGeneralError
        End Try
        Return ret1
    End Function

    ''' <summary>
    ''' Pass-through for AutomGaussGetAutoSubtractBaseline. It returns the server integer or
    ''' AutomationGeneralError.
    ''' </summary>
    Public Function GaussGetAutoSubtractBaseline() As Integer Implements IClientHLL.GaussGetAutoSubtractBaseline
        GaussGetAutoSubtractBaseline = AutomationGeneralError

        If FillControlPanel() = 0 Then
            Return AutomationGeneralError
        End If
        Dim ret1 As Integer = AutomationGeneralError

        Try
            ret1 = CType(mApp.InvokeMethod(mControlPanel, "AutomGaussGetAutoSubtractBaseline", Nothing), Integer)
        Catch ex As Exception
            Return AutomationGeneralError
        End Try

        Return ret1
    End Function

    ''' <summary>
    ''' Pass-through setter with the same contract as GaussSetAlignTo. nValue is not checked
    ''' locally.
    ''' </summary>
    Public Function GaussSetAutoSubtractBaseline(ByVal nValue As Integer) As Integer Implements IClientHLL.GaussSetAutoSubtractBaseline
        GaussSetAutoSubtractBaseline = AutomationGeneralError
        Dim ret1 As Integer = AutomationGeneralError

        If FillControlPanel() = 0 Then
            Return AutomationGeneralError
        End If

        Try
            ret1 = CType(mApp.InvokeMethod(mControlPanel, "AutomGaussSetAutoSubtractBaseline", nValue), Integer)
        Catch ex As Exception
            Return AutomationGeneralError
        End Try
        Return ret1
    End Function
    ''' <summary>
    ''' Pass-through for AutomGaussGetAxis, with no argument sent.
    ''' </summary>
    Public Function GaussGetAxis() As Integer Implements IClientHLL.GaussGetAxis
        GaussGetAxis = AutomationGeneralError

        If FillControlPanel() = 0 Then
            Return AutomationGeneralError
        End If
        Dim ret1 As Integer = AutomationGeneralError

        Try
            ret1 = CType(mApp.InvokeMethod(mControlPanel, "AutomGaussGetAxis", Nothing), Integer)
        Catch ex As Exception
            Return AutomationGeneralError
        End Try

        Return ret1
    End Function

    ''' <summary>
    ''' Forwards nValue to AutomGaussSetAxis and returns the server's status unchanged.
    ''' </summary>
    Public Function GaussSetAxis(ByVal nValue As Integer) As Integer Implements IClientHLL.GaussSetAxis
        GaussSetAxis = AutomationGeneralError
        Dim ret1 As Integer = AutomationGeneralError

        If FillControlPanel() = 0 Then
            Return AutomationGeneralError
        End If

        Try
            ret1 = CType(mApp.InvokeMethod(mControlPanel, "AutomGaussSetAxis", nValue), Integer)
        Catch ex As Exception
            Return AutomationGeneralError
        End Try
        Return ret1
    End Function
    ''' <summary>
    ''' Returns a Double, so the AutomationGeneralError sentinel arrives as -900000.0. nAxis is
    ''' forwarded as the method's single argument.
    ''' </summary>
    Public Function GaussGetManualAlignment(ByVal nAxis As Integer) As Double Implements IClientHLL.GaussGetManualAlignment
        GaussGetManualAlignment = AutomationGeneralError

        If FillControlPanel() = 0 Then
            Return AutomationGeneralError
        End If
        Dim ret1 As Double = AutomationGeneralError

        Try
            ret1 = CType(mApp.InvokeMethod(mControlPanel, "AutomGaussGetManualAlignment", nAxis), Double)
        Catch ex As Exception
            Return AutomationGeneralError
        End Try

        Return ret1
    End Function

    Public Function GaussSetManualAlignment(ByVal nAxis As Integer, ByVal dValue As Double) As Integer Implements IClientHLL.GaussSetManualAlignment
        GaussSetManualAlignment = AutomationGeneralError
        Dim ret1 As Integer = AutomationGeneralError

        If FillControlPanel() = 0 Then
            Return AutomationGeneralError
        End If

        Try
            ' Both arguments are forwarded in the order nAxis, dValue. The server's integer
            ' status is returned as is.
            ret1 = CType(mApp.InvokeMethod(mControlPanel, "AutomGaussSetManualAlignment", nAxis, dValue), Integer)
        Catch ex As Exception
            Return AutomationGeneralError
        End Try
        Return ret1
    End Function
    ''' <summary>
    ''' Pass-through for AutomGaussGetProfileType.
    ''' </summary>
    Public Function GaussGetProfileType() As Integer Implements IClientHLL.GaussGetProfileType
        GaussGetProfileType = AutomationGeneralError

        If FillControlPanel() = 0 Then
            Return AutomationGeneralError
        End If
        Dim ret1 As Integer = AutomationGeneralError

        Try
            ret1 = CType(mApp.InvokeMethod(mControlPanel, "AutomGaussGetProfileType", Nothing), Integer)
        Catch ex As Exception
            Return AutomationGeneralError
        End Try

        Return ret1
    End Function

    ''' <summary>
    ''' Forwards nValue to AutomGaussSetProfileType without a local range check.
    ''' </summary>
    Public Function GaussSetProfileType(ByVal nValue As Integer) As Integer Implements IClientHLL.GaussSetProfileType
        GaussSetProfileType = AutomationGeneralError
        Dim ret1 As Integer = AutomationGeneralError

        If FillControlPanel() = 0 Then
            Return AutomationGeneralError
        End If

        Try
            ret1 = CType(mApp.InvokeMethod(mControlPanel, "AutomGaussSetProfileType", nValue), Integer)
        Catch ex As Exception
            Return AutomationGeneralError
        End Try
        Return ret1
    End Function
    ''' <summary>
    ''' Pass-through for AutomGaussGetMeasurementLimits.
    ''' </summary>
    Public Function GaussGetMeasurementLimits() As Integer Implements IClientHLL.GaussGetMeasurementLimits
        GaussGetMeasurementLimits = AutomationGeneralError

        If FillControlPanel() = 0 Then
            Return AutomationGeneralError
        End If
        Dim ret1 As Integer = AutomationGeneralError

        Try
            ret1 = CType(mApp.InvokeMethod(mControlPanel, "AutomGaussGetMeasurementLimits", Nothing), Integer)
        Catch ex As Exception
            Return AutomationGeneralError
        End Try

        Return ret1
    End Function

    ''' <summary>
    ''' Forwards nValue to AutomGaussSetMeasurementLimits and returns the server status.
    ''' </summary>
    Public Function GaussSetMeasurementLimits(ByVal nValue As Integer) As Integer Implements IClientHLL.GaussSetMeasurementLimits
        GaussSetMeasurementLimits = AutomationGeneralError
        Dim ret1 As Integer = AutomationGeneralError

        If FillControlPanel() = 0 Then
            Return AutomationGeneralError
        End If

        Try
            ret1 = CType(mApp.InvokeMethod(mControlPanel, "AutomGaussSetMeasurementLimits", nValue), Integer)
        Catch ex As Exception
            Return AutomationGeneralError
        End Try
        Return ret1
    End Function
    ''' <summary>
    ''' Pass-through for AutomGaussGetModulationMode.
    ''' </summary>
    Public Function GaussGetModulationMode() As Integer Implements IClientHLL.GaussGetModulationMode
        GaussGetModulationMode = AutomationGeneralError

        If FillControlPanel() = 0 Then
            Return AutomationGeneralError
        End If
        Dim ret1 As Integer = AutomationGeneralError

        Try
            ret1 = CType(mApp.InvokeMethod(mControlPanel, "AutomGaussGetModulationMode", Nothing), Integer)
        Catch ex As Exception
            Return AutomationGeneralError
        End Try

        Return ret1
    End Function

    ''' <summary>
    ''' Forwards nValue to AutomGaussSetModulationMode and returns the server status.
    ''' </summary>
    Public Function GaussSetModulationMode(ByVal nValue As Integer) As Integer Implements IClientHLL.GaussSetModulationMode
        GaussSetModulationMode = AutomationGeneralError
        Dim ret1 As Integer = AutomationGeneralError

        If FillControlPanel() = 0 Then
            Return AutomationGeneralError
        End If

        Try
            ret1 = CType(mApp.InvokeMethod(mControlPanel, "AutomGaussSetModulationMode", nValue), Integer)
        Catch ex As Exception
            Return AutomationGeneralError
        End Try
        Return ret1
    End Function
    ''' <summary>
    ''' Like GaussGetManualAlignment, this returns a Double with -900000.0 marking failure.
    ''' nValue is forwarded as the single argument to AutomGaussGetReadout.
    ''' </summary>
    Public Function GaussGetReadout(ByVal nValue As Integer) As Double Implements IClientHLL.GaussGetReadout
        GaussGetReadout = AutomationGeneralError

        If FillControlPanel() = 0 Then
            Return AutomationGeneralError
        End If
        Dim ret1 As Double = AutomationGeneralError

        Try
            ret1 = CType(mApp.InvokeMethod(mControlPanel, "AutomGaussGetReadout", nValue), Double)
        Catch ex As Exception
            Return AutomationGeneralError
        End Try

        Return ret1
    End Function

    '===========================================
#End Region

#Region " Image acquisition "
    '===========================================
#Region " Photo-diode Gauss Accessory "
    '===========================================

    Public Property PropertyPhotodiodeAccessory() As Boolean Implements IClientHLL.PropertyPhotodiodeAccessory
        Get
            ' Property form of Get/SetPhotodiodeAccessory. It skips the trigger-support check
            ' and reports lookup failures only as False.
            Return GetCheckbox("PhotodiodeAccessoryCheckBox")
        End Get
        Set(ByVal Value As Boolean)
            SetCheckbox("PhotodiodeAccessoryCheckBox", Value)
        End Set
    End Property

    ''' <summary>
    ''' Status-code form that checks trigger support first. On a server without trigger support,
    ''' bValue is False and NoTriggerSupport (306) is returned without the check box being read.
    ''' </summary>
    Public Function GetPhotodiodeAccessory(ByRef bValue As Boolean) As Integer Implements IClientHLL.GetPhotodiodeAccessory
        GetPhotodiodeAccessory = NoError
        bValue = False

        ' CheckTriggerSupport does its own panel lookup and lets exceptions from the remote
        ' call propagate. Such an exception reaches the caller instead of becoming a status
        ' code.
        If Not CheckTriggerSupport() Then
            GetPhotodiodeAccessory = NoTriggerSupport
            Exit Function
        End If

        bValue = GetCheckbox("PhotodiodeAccessoryCheckBox")

        GetPhotodiodeAccessory = NoError
    End Function

    ''' <summary>
    ''' Returns NoError whenever trigger support is present, even if the check box itself could
    ''' not be found, because SetCheckbox fails silently.
    ''' </summary>
    Public Function SetPhotodiodeAccessory(ByVal bValue As Boolean) As Integer Implements IClientHLL.SetPhotodiodeAccessory
        Dim bTemp As Boolean

        SetPhotodiodeAccessory = NoError
        bTemp = False

        If Not CheckTriggerSupport() Then
            SetPhotodiodeAccessory = NoTriggerSupport
            Exit Function
        End If

        SetCheckbox("PhotodiodeAccessoryCheckBox", bValue)

        SetPhotodiodeAccessory = NoError
    End Function

    '===========================================
#End Region
#Region " Trigger "
    '===========================================

    Public Property PropertyExternalTrigger() As Boolean Implements IClientHLL.PropertyExternalTrigger
        Get
            ' Same silent pattern as the other check-box properties. Only GetExternalTrigger
            ' and SetExternalTrigger gate on trigger support.
            Return GetCheckbox("ExternalTriggerCheckBox")
        End Get
        Set(ByVal Value As Boolean)
            SetCheckbox("ExternalTriggerCheckBox", Value)
        End Set
    End Property

    ''' <summary>
    ''' Gated on trigger support like GetPhotodiodeAccessory. bValue is reset to False before
    ''' the check, so a 306 result always leaves it False.
    ''' </summary>
    Public Function GetExternalTrigger(ByRef bValue As Boolean) As Integer Implements IClientHLL.GetExternalTrigger
        GetExternalTrigger = NoError
        bValue = False

        If Not CheckTriggerSupport() Then
            GetExternalTrigger = NoTriggerSupport
            Exit Function
        End If

        bValue = GetCheckbox("ExternalTriggerCheckBox")
        GetExternalTrigger = NoError
    End Function

    ''' <summary>
    ''' Returns 306 without changing anything when trigger support is absent. Otherwise it
    ''' returns NoError whether or not the check box was found.
    ''' </summary>
    Public Function SetExternalTrigger(ByVal bValue As Boolean) As Integer Implements IClientHLL.SetExternalTrigger
        Dim bTemp As Boolean
        SetExternalTrigger = NoError
        bTemp = False
        If Not CheckTriggerSupport() Then
            SetExternalTrigger = NoTriggerSupport
            Exit Function
        End If
        SetCheckbox("ExternalTriggerCheckBox", bValue)
        SetExternalTrigger = NoError
    End Function

    Public Property PropertyPreTrigger() As Boolean Implements IClientHLL.PropertyPreTrigger
        Get
            ' Property access to the pre-trigger box with no trigger-support gate.
            Return GetCheckbox("PreTriggerCheckBox")
        End Get
        Set(ByVal Value As Boolean)
            SetCheckbox("PreTriggerCheckBox", Value)
        End Set
    End Property

    ''' <summary>
    ''' Same gate and defaults as GetExternalTrigger, applied to the pre-trigger box.
    ''' </summary>
    Public Function GetPreTrigger(ByRef bValue As Boolean) As Integer Implements IClientHLL.GetPreTrigger
        GetPreTrigger = NoError
        bValue = False

        If Not CheckTriggerSupport() Then
            GetPreTrigger = NoTriggerSupport
            Exit Function
        End If

        bValue = GetCheckbox("PreTriggerCheckBox")
        GetPreTrigger = NoError
    End Function

    ''' <summary>
    ''' Same contract as SetExternalTrigger, applied to the pre-trigger box.
    ''' </summary>
    Public Function SetPreTrigger(ByVal bValue As Boolean) As Integer Implements IClientHLL.SetPreTrigger
        SetPreTrigger = NoError

        If Not CheckTriggerSupport() Then
            SetPreTrigger = NoTriggerSupport
            Exit Function
        End If

        SetCheckbox("PreTriggerCheckBox", bValue)
        SetPreTrigger = NoError
    End Function

#End Region
    '===========================================
#End Region

#Region " Camera Control "

    ''' <summary>
    ''' Bit depth is chosen through two radio buttons. True checks the 10-bit button and False
    ''' checks the 8-bit one, since writing False to a radio button would not select its
    ''' partner.
    ''' </summary>
    Public Property PropertyBits10() As Boolean Implements IClientHLL.PropertyBits10
        Get
            Return GetCheckbox("Bits10RadioButton")
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                SetCheckbox("Bits10RadioButton", Value)
            Else
                SetCheckbox("Bits8RadioButton", True)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Always returns NoError. A missing control shows up only as bValue False, which reads the
    ''' same as 8-bit mode.
    ''' </summary>
    Public Function GetBits10(ByRef bValue As Boolean) As Integer Implements IClientHLL.GetBits10
        GetBits10 = NoError

        bValue = False
        bValue = GetCheckbox("Bits10RadioButton")

        GetBits10 = NoError
    End Function

    ''' <summary>
    ''' Same mapping as the PropertyBits10 setter. It always returns NoError.
    ''' </summary>
    Public Function SetBits10(ByVal bValue As Boolean) As Integer Implements IClientHLL.SetBits10
        SetBits10 = NoError

        If bValue Then
            SetCheckbox("Bits10RadioButton", bValue)
        Else
            SetCheckbox("Bits8RadioButton", True)
        End If

        SetBits10 = NoError
    End Function

    ''' <summary>
    ''' Auto-gain check box. The Gain setter clears it before writing a manual value.
    ''' </summary>
    Public Property PropertyGainAuto() As Boolean Implements IClientHLL.PropertyGainAuto
        Get
            Return GetCheckbox("GainAutoCheckBox")
        End Get
        Set(ByVal Value As Boolean)
            SetCheckbox("GainAutoCheckBox", Value)
        End Set
    End Property

    ''' <summary>
    ''' Always NoError; a failed lookup reads as False.
    ''' </summary>
    Public Function GetGainAuto(ByRef bValue As Boolean) As Integer Implements IClientHLL.GetGainAuto
        GetGainAuto = NoError

        bValue = False
        bValue = GetCheckbox("GainAutoCheckBox")

        GetGainAuto = NoError
    End Function

    ''' <summary>
    ''' Always NoError, because SetCheckbox gives no failure signal.
    ''' </summary>
    Public Function SetGainAuto(ByVal bValue As Boolean) As Integer Implements IClientHLL.SetGainAuto
        SetGainAuto = NoError

        SetCheckbox("GainAutoCheckBox", bValue)

        SetGainAuto = NoError
    End Function

    ''' <summary>
    ''' Auto-shutter check box. The ShutterSpeed setter clears it before writing.
    ''' </summary>
    Public Property PropertyShutterAuto() As Boolean Implements IClientHLL.PropertyShutterAuto
        Get
            Return GetCheckbox("ShutterAutoCheckBox")
        End Get
        Set(ByVal Value As Boolean)
            SetCheckbox("ShutterAutoCheckBox", Value)
        End Set
    End Property

    ''' <summary>
    ''' Always NoError; a failed lookup reads as False.
    ''' </summary>
    Public Function GetShutterAuto(ByRef bValue As Boolean) As Integer Implements IClientHLL.GetShutterAuto
        GetShutterAuto = NoError

        bValue = False
        bValue = GetCheckbox("ShutterAutoCheckBox")

        GetShutterAuto = NoError
    End Function
    ''' <summary>
    ''' Always NoError, whether or not the box was found.
    ''' </summary>
    Public Function SetShutterAuto(ByVal bValue As Boolean) As Integer Implements IClientHLL.SetShutterAuto
        SetShutterAuto = NoError

        SetCheckbox("ShutterAutoCheckBox", bValue)

        SetShutterAuto = NoError
    End Function

    ''' <summary>
    ''' Auto dark-level check box. PropertyDarkLevel and SetDarkLevel clear it before writing a
    ''' level.
    ''' </summary>
    Public Property PropertyDarkLevelAuto() As Boolean Implements IClientHLL.PropertyDarkLevelAuto
        Get
            Return GetCheckbox("DarkLevelAutoCheckBox")
        End Get
        Set(ByVal Value As Boolean)
            SetCheckbox("DarkLevelAutoCheckBox", Value)
        End Set
    End Property
    ''' <summary>
    ''' Always NoError; a failed lookup reads as False.
    ''' </summary>
    Public Function GetDarkLevelAuto(ByRef bValue As Boolean) As Integer Implements IClientHLL.GetDarkLevelAuto
        GetDarkLevelAuto = NoError

        bValue = False
        bValue = GetCheckbox("DarkLevelAutoCheckBox")

        GetDarkLevelAuto = NoError
    End Function

    ''' <summary>
    ''' Always NoError, whether or not the box was found.
    ''' </summary>
    Public Function SetDarkLevelAuto(ByVal bValue As Boolean) As Integer Implements IClientHLL.SetDarkLevelAuto
        SetDarkLevelAuto = NoError

        SetCheckbox("DarkLevelAutoCheckBox", bValue)

        SetDarkLevelAuto = NoError
    End Function
#End Region

#Region " Combobox control "

    ''' <summary>
    ''' Returns the text of the selected item of a named combo box on the control panel. An
    ''' empty string means the form, panel or combo box was not found, or no item is selected.
    ''' </summary>
    Private Function GetCombobox(ByVal name As String) As String
        ' Try to find name
        Dim form As Object
        form = mApp.GetProperty(mApp.GetFormField("_ToolBar1"), "Parent") 'New code

        If IsNothing(form) Then
            Return ""
        End If
        mControlPanel = mApp.GetProperty(form, "ActiveControlPanel")
        If IsNothing(mControlPanel) Then
            Return ""
        End If

        ' Try and find the indicated window
        Dim CB As Object
        CB = mApp.GetProperty(mControlPanel, name)
        If IsNothing(CB) Then
            Return ""
        End If

        Return Convert.ToString(mApp.GetProperty(CB, "SelectedItem"))
    End Function

    ''' <summary>
    ''' Writes SelectedItem with a string. The value is meant to be one of the entries that
    ''' GetComboboxItems reports for the same box, as exposed by FrameRates and VideoFormats.
    ''' </summary>
    Private Sub SetComboxbox(ByVal name As String, ByVal val As String)
        ' Try to find name
        Dim form As Object
        form = mApp.GetProperty(mApp.GetFormField("_ToolBar1"), "Parent") 'New code

        If IsNothing(form) Then
            Return
        End If
        mControlPanel = mApp.GetProperty(form, "ActiveControlPanel")
        If IsNothing(mControlPanel) Then
            Return
        End If

        ' Try and find the indicated window
        Dim CB As Object
        CB = mApp.GetProperty(mControlPanel, name)
        If IsNothing(CB) Then
            Return
        End If

        ' A value that is not in the list leaves the selection as it was, as on Windows; Mono's
        ' ComboBox would clear it.
        If Array.IndexOf(GetComboboxItems(name), val) < 0 Then Return
        mApp.SetProperty(CB, "SelectedItem", val)
    End Sub

    ''' <summary>
    ''' Returns the item list of a named combo box as an object array. It returns Nothing if any
    ''' lookup fails.
    ''' </summary>
    Private Function GetComboboxItems(ByVal name As String) As Object()
        ' Try to find name
        Dim form As Object
        form = mApp.GetProperty(mApp.GetFormField("_ToolBar1"), "Parent")

        If IsNothing(form) Then
            Return Nothing
        End If
        mControlPanel = mApp.GetProperty(form, "ActiveControlPanel")
        If IsNothing(mControlPanel) Then
            Return Nothing
        End If

        ' Try and find the indicated window
        Dim CB As Object
        CB = mApp.GetProperty(mControlPanel, name)
        If IsNothing(CB) Then
            Return Nothing
        End If

        Return CType(mApp.GetProperty(CB, "Items"), Object())

    End Function
#End Region

#Region " Textbox control "

    ''' <summary>
    ''' Reports whether the "Numerical Values 1" window can be found. Any exception during the
    ''' lookup is swallowed and treated as not open.
    ''' </summary>
    Private Function IsNumericalOpened() As Boolean
        IsNumericalOpened = False

        Dim NumericOpened As Object
        Try
            NumericOpened = ResultsTable()
            If Not IsNothing(NumericOpened) Then
                IsNumericalOpened = True
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Asks the active control panel whether triggers are supported. A missing form, a missing
    ''' panel or a Nothing answer all give False. The answer is converted to Boolean implicitly,
    ''' and an exception from the invoke is not caught here.
    ''' </summary>
    Private Function CheckTriggerSupport() As Boolean
        Dim bSupported As Object
        Dim form As Object
        Dim bTriggerSupport As Boolean = False

        form = mApp.GetProperty(mApp.GetFormField("_ToolBar1"), "Parent") 'New code

        If IsNothing(form) Then
            Return False
        End If
        mControlPanel = mApp.GetProperty(form, "ActiveControlPanel")
        If IsNothing(mControlPanel) Then
            Return False
        End If

        bSupported = mApp.InvokeMethod(mControlPanel, "AutomGetTriggerSupport", Nothing)
        If IsNothing(bSupported) Then
            Return False
        End If

        bTriggerSupport = bSupported
        Return bTriggerSupport
    End Function

    ''' <summary>
    ''' Asks the numeric display whether the check box named strCheckBox is ticked. This is how
    ''' the measurement getters tell whether a result is selected. It returns False if the
    ''' window or the answer is missing.
    ''' </summary>
    Private Function GetCheckedBoxInNumeric(ByVal strCheckBox As String) As Boolean

        Dim bReturn As Object
        Dim NumericOpened As Object

        NumericOpened = Display("Numerical Values 1")
        If IsNothing(NumericOpened) Then
            Return False
        End If

        bReturn = mApp.InvokeMethod(NumericOpened, "AutomGetControlIsChecked", strCheckBox)
        If IsNothing(bReturn) Then
            Return False
        End If

        Return bReturn
    End Function

    ''' <summary>
    ''' Fetches a result from the numeric display, using a check-box name as the key. It returns
    ''' 0 when the window or the answer is missing, so a 0 result can also mean nothing was
    ''' found.
    ''' </summary>
    Private Function GetValueInNumeric(ByVal strCheckBox As String) As Double
        Dim dblValue As Object
        Dim NumericOpened As Object

        NumericOpened = Display("Numerical Values 1")
        If IsNothing(NumericOpened) Then
            Return 0
        End If

        dblValue = mApp.InvokeMethod(NumericOpened, "AutomGetResult", strCheckBox)
        If IsNothing(dblValue) Then
            Return 0
        End If
        ' The returned object is converted to Double implicitly on return.
        Return dblValue
    End Function

    ''' <summary>
    ''' Selected frame rate as shown in the combo box. It is an empty string when the box cannot
    ''' be found.
    ''' </summary>
    Public Property FrameRate() As String Implements IClientHLL.FrameRate
        Get
            Return GetCombobox("FrameRateComboBox")
        End Get
        Set(ByVal Value As String)
            SetComboxbox("FrameRateComboBox", Value)
        End Set
    End Property

    Public ReadOnly Property FrameRates() As Object() Implements IClientHLL.FrameRates
        Get
            Return GetComboboxItems("FrameRateComboBox")
        End Get
    End Property

    Public Property VideoFormat() As String Implements IClientHLL.VideoFormat
        Get
            Return GetCombobox("VideoFormatComboBox")
        End Get
        Set(ByVal Value As String)
            SetComboxbox("VideoFormatComboBox", Value)
        End Set
    End Property

    Public ReadOnly Property VideoFormats() As Object() Implements IClientHLL.VideoFormats
        Get
            Return GetComboboxItems("VideoFormatComboBox")
        End Get
    End Property

    ''' <summary>
    ''' Reads the numeric Value of a named text box on the control panel, converted with CDbl.
    ''' It returns 0 when the form, panel or box is missing, the same as a real zero.
    ''' </summary>
    Private Function GetTextbox(ByVal name As String) As Double
        ' Try to find name
        Dim form As Object
        form = mApp.GetProperty(mApp.GetFormField("_ToolBar1"), "Parent") 'New code

        If IsNothing(form) Then
            Return 0
        End If
        mControlPanel = mApp.GetProperty(form, "ActiveControlPanel")
        If IsNothing(mControlPanel) Then
            Return 0
        End If

        ' Try and find the indicated window
        Dim TB As Object
        TB = mApp.GetProperty(mControlPanel, name)
        If IsNothing(TB) Then
            Return 0
        End If

        Return CDbl(mApp.GetProperty(TB, "Value"))
    End Function

    ''' <summary>
    ''' Writes a number into a named text box by setting its Text and then invoking its
    ''' DoubleTextBox_LostFocus handler by name. The handler therefore runs with the new text in
    ''' place. Failed lookups return silently.
    ''' </summary>
    Private Sub SetTextbox(ByVal name As String, ByVal val As Double)
        ' Try to find name
        Dim form As Object
        form = mApp.GetProperty(mApp.GetFormField("_ToolBar1"), "Parent") 'New code

        If IsNothing(form) Then
            Return
        End If
        mControlPanel = mApp.GetProperty(form, "ActiveControlPanel")
        If IsNothing(mControlPanel) Then
            Return
        End If

        ' Try and find the indicated window
        Dim TB As Object
        TB = mApp.GetProperty(mControlPanel, name)
        If IsNothing(TB) Then
            Return
        End If

        ' Double.ToString formats with this process's current culture, so the decimal
        ' separator written depends on the client's culture settings.
        mApp.SetProperty(TB, "Text", val.ToString)
        mApp.InvokeMethod(TB, "DoubleTextBox_LostFocus")
    End Sub

    ''' <summary>
    ''' Reading returns the text box value. Writing first unticks auto gain and only then enters
    ''' the value, so the manual value is applied with auto mode off.
    ''' </summary>
    Public Property Gain() As Double Implements IClientHLL.Gain
        Get
            Return GetTextbox("GainDoubleTextBox")
        End Get
        Set(ByVal Value As Double)
            SetCheckbox("GainAutoCheckBox", False)
            SetTextbox("GainDoubleTextBox", Value)
        End Set
    End Property

    ''' <summary>
    ''' Same order as Gain: auto shutter off first, then the value is written.
    ''' </summary>
    Public Property ShutterSpeed() As Double Implements IClientHLL.ShutterSpeed
        Get
            Return GetTextbox("ShutterSpeedDoubleTextBox")
        End Get
        Set(ByVal Value As Double)
            SetCheckbox("ShutterAutoCheckBox", False)
            SetTextbox("ShutterSpeedDoubleTextBox", Value)
        End Set
    End Property

    ''' <summary>
    ''' Same order as Gain, applied to the dark level. No status is reported.
    ''' </summary>
    Public Property PropertyDarkLevel() As Double Implements IClientHLL.PropertyDarkLevel
        Get
            Return GetTextbox("DarkLevelLevelDoubleTextBox")
        End Get
        Set(ByVal Value As Double)
            SetCheckbox("DarkLevelAutoCheckBox", False)
            SetTextbox("DarkLevelLevelDoubleTextBox", Value)
        End Set
    End Property

    ''' <summary>
    ''' Always returns NoError. dValue becomes 0 when the text box cannot be found.
    ''' </summary>
    Public Function GetDarkLevel(ByRef dValue As Double) As Integer Implements IClientHLL.GetDarkLevel
        GetDarkLevel = NoError

        dValue = GetTextbox("DarkLevelLevelDoubleTextBox")

        GetDarkLevel = NoError
    End Function

    ''' <summary>
    ''' Unlike the property, this checks the form and control panel itself first, so a missing
    ''' panel returns BeamStarAutomationError (301). After that the same uncheck-then-write
    ''' sequence runs and NoError is returned.
    ''' </summary>
    Public Function SetDarkLevel(ByVal dValue As Double) As Integer Implements IClientHLL.SetDarkLevel
        SetDarkLevel = NoError

        ' Try to find name
        Dim form As Object
        form = mApp.GetProperty(mApp.GetFormField("_ToolBar1"), "Parent") 'New code

        If IsNothing(form) Then
            Return BeamStarAutomationError
        End If
        mControlPanel = mApp.GetProperty(form, "ActiveControlPanel")
        If IsNothing(mControlPanel) Then
            Return BeamStarAutomationError
        End If

        SetCheckbox("DarkLevelAutoCheckBox", False)
        SetTextbox("DarkLevelLevelDoubleTextBox", dValue)

        SetDarkLevel = NoError
    End Function

    ''' <summary>
    ''' The getter parses the cached label text, and CType raises an exception if the label was
    ''' never found or the text is not a number. The setter writes through the results table's
    ''' mTotalPowerTB box with no range check and no status.
    ''' </summary>
    Public Property PropertyTotalPower() As Double Implements IClientHLL.PropertyTotalPower
        Get
            Return CType(mTotalPower.Text, Double)
        End Get
        Set(ByVal Value As Double)
            Dim TB As Object

            ' Try and find the indicated window
            Dim rt As Object
            rt = ResultsTable()

            TB = mApp.GetProperty(rt, "mTotalPowerTB")

            mApp.SetProperty(TB, "Text", Value.ToString)
            mApp.InvokeMethod(TB, "DoubleTextBox_LostFocus")
        End Set
    End Property

    ''' <summary>
    ''' Three-step read used by all the measurement getters below. The numeric display must be
    ''' open (else 302) and the matching check box must be ticked (else 303). Only then is the
    ''' result fetched, with the same name as key. dValue is 0 in every failure case.
    ''' </summary>
    Public Function GetTotalPower(ByRef dValue As Double) As Integer Implements IClientHLL.GetTotalPower
        GetTotalPower = NoError

        dValue = 0
        If Not IsNumericalOpened() Then
            GetTotalPower = NumericDisplayNotOpen
            Exit Function
        End If

        If Not GetCheckedBoxInNumeric("TotalPowerCheckBox") Then
            GetTotalPower = NumericDisplayItemNotSelected
            Exit Function
        End If

        dValue = GetValueInNumeric("TotalPowerCheckBox")

        GetTotalPower = NoError
    End Function

    ''' <summary>
    ''' Status-code setter for the total power box. It returns 302 when the numeric display is
    ''' closed and 301 when the box is missing. Otherwise the value is written and NoError
    ''' returned.
    ''' </summary>
    Public Function SetTotalPower(ByVal dValue As Double) As Integer Implements IClientHLL.SetTotalPower
        Dim TB As Object
        SetTotalPower = NoError
        Dim rt As Object
        ' Try and find the indicated window
        rt = ResultsTable()

        If IsNothing(rt) Then
            SetTotalPower = NumericDisplayNotOpen
            Exit Function
        End If

        TB = mApp.GetProperty(rt, "mTotalPowerTB")
        If IsNothing(TB) Then
            SetTotalPower = BeamStarAutomationError
            Exit Function
        End If

        ' Negative input is clamped rather than rejected. For example -3.2 is written as 0 and
        ' the call still returns NoError.
        If dValue < 0 Then
            dValue = 0
        End If

        mApp.SetProperty(TB, "Text", dValue.ToString)
        mApp.InvokeMethod(TB, "DoubleTextBox_LostFocus")

        SetTotalPower = NoError
    End Function

    ''' <summary>
    ''' The getter reads from mRT, the table captured by the last RefreshNumericalValues, while
    ''' the setter looks the table up fresh. The setter does no range check, unlike
    ''' SetSettablePercentOfPeak.
    ''' </summary>
    Public Property PropertySettablePercentOfPeak() As Double Implements IClientHLL.PropertySettablePercentOfPeak
        Get
            Return CType(mApp.GetProperty(mRT, "SettablePercentOfPeak"), Double)
        End Get
        Set(ByVal Value As Double)
            Dim rt As Object

            ' Try and find the indicated window
            rt = ResultsTable()
            mApp.SetProperty(rt, "SettablePercentOfPeak", Value)
        End Set
    End Property

    ''' <summary>
    ''' Only checks that the numeric display is open; there is no check-box test. dValue may
    ''' therefore be 0 either as a real value or because no result was found.
    ''' </summary>
    Public Function GetSettablePercentOfPeak(ByRef dValue As Double) As Integer Implements IClientHLL.GetSettablePercentOfPeak
        GetSettablePercentOfPeak = NoError

        dValue = 0
        Dim rt As Object
        rt = ResultsTable()
        If IsNothing(rt) Then
            GetSettablePercentOfPeak = NumericDisplayNotOpen
            Exit Function
        End If

        dValue = GetValueInNumeric("SettablePercentOfPeakCheckBox")

        GetSettablePercentOfPeak = NoError
    End Function

    ''' <summary>
    ''' The accepted range is 0 to 100 inclusive. For example 50 and 100 are accepted, while -1
    ''' or 100.5 return ParameterOutOfRange (305) with nothing sent.
    ''' </summary>
    Public Function SetSettablePercentOfPeak(ByVal dValue As Double) As Integer Implements IClientHLL.SetSettablePercentOfPeak
        Dim bReturn As Object
        SetSettablePercentOfPeak = NoError
        Dim rt As Object
        rt = ResultsTable()
        If IsNothing(rt) Then
            SetSettablePercentOfPeak = NumericDisplayNotOpen
            Exit Function
        End If

        If dValue < 0 Or dValue > 100 Then
            SetSettablePercentOfPeak = ParameterOutOfRange
            Exit Function
        End If

        ' Try and find the indicated window
        Dim rtTwo As Object
        ' The window is resolved again here and AutomSetSettablePercentOfPeak is invoked on
        ' it. A Nothing answer is reported as BeamStarAutomationError. Any non-Nothing answer
        ' counts as success whatever its value.
        rtTwo = Display("Numerical Values 1")
        If IsNothing(rtTwo) Then
            SetSettablePercentOfPeak = BeamStarAutomationError
            Exit Function
        End If
        bReturn = mApp.InvokeMethod(rtTwo, "AutomSetSettablePercentOfPeak", dValue)

        If IsNothing(bReturn) Then
            SetSettablePercentOfPeak = BeamStarAutomationError
            Exit Function
        End If

        SetSettablePercentOfPeak = NoError
    End Function

    ''' <summary>
    ''' Parses the cached Azimuth label. Like the other cached-label properties, it throws when
    ''' the label was not found or its text is not numeric.
    ''' </summary>
    Public ReadOnly Property Azimuth() As Double Implements IClientHLL.Azimuth
        Get
            Return CType(mAzimuth.Text, Double)
        End Get
    End Property

    ''' <summary>
    ''' Follows the GetTotalPower sequence. The azimuth result is keyed by "RotationCheckBox".
    ''' </summary>
    Public Function GetAzimuth(ByRef dValue As Double) As Integer Implements IClientHLL.GetAzimuth
        GetAzimuth = NoError

        dValue = 0
        If Not IsNumericalOpened() Then
            GetAzimuth = NumericDisplayNotOpen
            Exit Function
        End If

        If Not GetCheckedBoxInNumeric("RotationCheckBox") Then
            GetAzimuth = NumericDisplayItemNotSelected
            Exit Function
        End If

        dValue = GetValueInNumeric("RotationCheckBox")

        GetAzimuth = NoError
    End Function

    Public ReadOnly Property PeakPowerDensity() As Double Implements IClientHLL.PeakPowerDensity
        Get
            Return CType(mPeakPowerDensity.Text, Double)
        End Get
    End Property

    ''' <summary>
    ''' Same three steps, with "PeakPowerDensityCheckBox" as both the check and the key.
    ''' </summary>
    Public Function GetPeakPowerDensity(ByRef dValue As Double) As Integer Implements IClientHLL.GetPeakPowerDensity
        GetPeakPowerDensity = NoError

        dValue = 0
        If Not IsNumericalOpened() Then
            GetPeakPowerDensity = NumericDisplayNotOpen
            Exit Function
        End If

        If Not GetCheckedBoxInNumeric("PeakPowerDensityCheckBox") Then
            GetPeakPowerDensity = NumericDisplayItemNotSelected
            Exit Function
        End If

        dValue = GetValueInNumeric("PeakPowerDensityCheckBox")

        GetPeakPowerDensity = NoError
    End Function

    Public ReadOnly Property PeakLocationX() As Double Implements IClientHLL.PeakLocationX
        Get
            Return CType(mPeakLocationX.Text, Double)
        End Get
    End Property

    ''' <summary>
    ''' Needs two boxes ticked, the peak quantity and the X axis, then reads the combined key
    ''' "PeakLocationXCheckBox". Because VB Or does not short-circuit, both checks are sent to
    ''' the server even when the first is already False.
    ''' </summary>
    Public Function GetPeakLocationX(ByRef dValue As Double) As Integer Implements IClientHLL.GetPeakLocationX
        GetPeakLocationX = NoError

        dValue = 0
        If Not IsNumericalOpened() Then
            GetPeakLocationX = NumericDisplayNotOpen
            Exit Function
        End If

        If Not GetCheckedBoxInNumeric("PeakCheckBox") Or Not GetCheckedBoxInNumeric("LocationXCheckBox") Then
            GetPeakLocationX = NumericDisplayItemNotSelected
            Exit Function
        End If

        dValue = GetValueInNumeric("PeakLocationXCheckBox")

        GetPeakLocationX = NoError
    End Function

    Public ReadOnly Property PeakLocationY() As Double Implements IClientHLL.PeakLocationY
        Get
            Return CType(mPeakLocationY.Text, Double)
        End Get
    End Property
    ''' <summary>
    ''' Same as GetPeakLocationX, using the Y axis box and the "PeakLocationYCheckBox" key.
    ''' </summary>
    Public Function GetPeakLocationY(ByRef dValue As Double) As Integer Implements IClientHLL.GetPeakLocationY
        GetPeakLocationY = NoError

        dValue = 0
        If Not IsNumericalOpened() Then
            GetPeakLocationY = NumericDisplayNotOpen
            Exit Function
        End If

        If Not GetCheckedBoxInNumeric("PeakCheckBox") Or Not GetCheckedBoxInNumeric("LocationYCheckBox") Then
            GetPeakLocationY = NumericDisplayItemNotSelected
            Exit Function
        End If

        dValue = GetValueInNumeric("PeakLocationYCheckBox")

        GetPeakLocationY = NoError
    End Function

    Public ReadOnly Property CentroidLocationX() As Double Implements IClientHLL.CentroidLocationX
        Get
            Return CType(mCentroidLocationX.Text, Double)
        End Get
    End Property
    ''' <summary>
    ''' Centroid counterpart of GetPeakLocationX. CentroidCheckBox and LocationXCheckBox must
    ''' both be ticked, then "CentroidLocationXCheckBox" is read.
    ''' </summary>
    Public Function GetCentroidLocationX(ByRef dValue As Double) As Integer Implements IClientHLL.GetCentroidLocationX
        GetCentroidLocationX = NoError

        dValue = 0
        If Not IsNumericalOpened() Then
            GetCentroidLocationX = NumericDisplayNotOpen
            Exit Function
        End If

        If Not GetCheckedBoxInNumeric("CentroidCheckBox") Or Not GetCheckedBoxInNumeric("LocationXCheckBox") Then
            GetCentroidLocationX = NumericDisplayItemNotSelected
            Exit Function
        End If

        dValue = GetValueInNumeric("CentroidLocationXCheckBox")

        GetCentroidLocationX = NoError
    End Function

    Public ReadOnly Property CentroidLocationY() As Double Implements IClientHLL.CentroidLocationY
        Get
            Return CType(mCentroidLocationY.Text, Double)
        End Get
    End Property
    ''' <summary>
    ''' Y-axis centroid, with the same rule applied through LocationYCheckBox.
    ''' </summary>
    Public Function GetCentroidLocationY(ByRef dValue As Double) As Integer Implements IClientHLL.GetCentroidLocationY
        GetCentroidLocationY = NoError

        dValue = 0
        If Not IsNumericalOpened() Then
            GetCentroidLocationY = NumericDisplayNotOpen
            Exit Function
        End If

        If Not GetCheckedBoxInNumeric("CentroidCheckBox") Or Not GetCheckedBoxInNumeric("LocationYCheckBox") Then
            GetCentroidLocationY = NumericDisplayItemNotSelected
            Exit Function
        End If

        dValue = GetValueInNumeric("CentroidLocationYCheckBox")

        GetCentroidLocationY = NoError
    End Function

    ''' <summary>
    ''' Cached-label read of the 4 sigma row's X cell.
    ''' </summary>
    Public ReadOnly Property FourSigmaX() As Double Implements IClientHLL.FourSigmaX
        Get
            Return CType(m4sigmaX.Text, Double)
        End Get
    End Property
    ''' <summary>
    ''' A single check box serves as both the selection test and the result key.
    ''' </summary>
    Public Function GetFourSigmaX(ByRef dValue As Double) As Integer Implements IClientHLL.GetFourSigmaX
        GetFourSigmaX = NoError

        dValue = 0
        If Not IsNumericalOpened() Then
            GetFourSigmaX = NumericDisplayNotOpen
            Exit Function
        End If

        If Not GetCheckedBoxInNumeric("FourSigmaXCheckBox") Then
            GetFourSigmaX = NumericDisplayItemNotSelected
            Exit Function
        End If

        dValue = GetValueInNumeric("FourSigmaXCheckBox")

        GetFourSigmaX = NoError
    End Function

    Public ReadOnly Property FourSigmaY() As Double Implements IClientHLL.FourSigmaY
        Get
            Return CType(m4sigmaY.Text, Double)
        End Get
    End Property
    ''' <summary>
    ''' Same single-box rule as GetFourSigmaX, for the Y value.
    ''' </summary>
    Public Function GetFourSigmaY(ByRef dValue As Double) As Integer Implements IClientHLL.GetFourSigmaY
        GetFourSigmaY = NoError

        dValue = 0
        If Not IsNumericalOpened() Then
            GetFourSigmaY = NumericDisplayNotOpen
            Exit Function
        End If

        If Not GetCheckedBoxInNumeric("FourSigmaYCheckBox") Then
            GetFourSigmaY = NumericDisplayItemNotSelected
            Exit Function
        End If

        dValue = GetValueInNumeric("FourSigmaYCheckBox")

        GetFourSigmaY = NoError
    End Function

    Public ReadOnly Property KnifeEdgeX() As Double Implements IClientHLL.KnifeEdgeX
        Get
            Return CType(mKnifeEdgeX.Text, Double)
        End Get
    End Property
    ''' <summary>
    ''' Single-box read keyed by "KnifeEdgeXCheckBox"; 302 or 303 when the display or box is not
    ''' ready.
    ''' </summary>
    Public Function GetKnifeEdgeX(ByRef dValue As Double) As Integer Implements IClientHLL.GetKnifeEdgeX
        GetKnifeEdgeX = NoError

        dValue = 0
        If Not IsNumericalOpened() Then
            GetKnifeEdgeX = NumericDisplayNotOpen
            Exit Function
        End If

        If Not GetCheckedBoxInNumeric("KnifeEdgeXCheckBox") Then
            GetKnifeEdgeX = NumericDisplayItemNotSelected
            Exit Function
        End If

        dValue = GetValueInNumeric("KnifeEdgeXCheckBox")

        GetKnifeEdgeX = NoError
    End Function

    Public ReadOnly Property KnifeEdgeY() As Double Implements IClientHLL.KnifeEdgeY
        Get
            Return CType(mKnifeEdgeY.Text, Double)
        End Get
    End Property
    ''' <summary>
    ''' Y counterpart of GetKnifeEdgeX.
    ''' </summary>
    Public Function GetKnifeEdgeY(ByRef dValue As Double) As Integer Implements IClientHLL.GetKnifeEdgeY
        GetKnifeEdgeY = NoError

        dValue = 0
        If Not IsNumericalOpened() Then
            GetKnifeEdgeY = NumericDisplayNotOpen
            Exit Function
        End If

        If Not GetCheckedBoxInNumeric("KnifeEdgeYCheckBox") Then
            GetKnifeEdgeY = NumericDisplayItemNotSelected
            Exit Function
        End If

        dValue = GetValueInNumeric("KnifeEdgeYCheckBox")

        GetKnifeEdgeY = NoError
    End Function

    ''' <summary>
    ''' Cached label from the "  13.5% of Peak" row.
    ''' </summary>
    Public ReadOnly Property PercentOfPeakX() As Double Implements IClientHLL.PercentOfPeakX
        Get
            Return CType(mPercentOfPeakX.Text, Double)
        End Get
    End Property
    ''' <summary>
    ''' Single-box read keyed by "PercentOfPeakXCheckBox".
    ''' </summary>
    Public Function GetPercentOfPeakX(ByRef dValue As Double) As Integer Implements IClientHLL.GetPercentOfPeakX
        GetPercentOfPeakX = NoError

        dValue = 0
        If Not IsNumericalOpened() Then
            GetPercentOfPeakX = NumericDisplayNotOpen
            Exit Function
        End If

        If Not GetCheckedBoxInNumeric("PercentOfPeakXCheckBox") Then
            GetPercentOfPeakX = NumericDisplayItemNotSelected
            Exit Function
        End If

        dValue = GetValueInNumeric("PercentOfPeakXCheckBox")

        GetPercentOfPeakX = NoError
    End Function

    Public ReadOnly Property PercentOfPeakY() As Double Implements IClientHLL.PercentOfPeakY
        Get
            Return CType(mPercentOfPeakY.Text, Double)
        End Get
    End Property

    Public Function GetPercentOfPeakY(ByRef dValue As Double) As Integer Implements IClientHLL.GetPercentOfPeakY
        GetPercentOfPeakY = NoError

        dValue = 0
        If Not IsNumericalOpened() Then
            GetPercentOfPeakY = NumericDisplayNotOpen
            Exit Function
        End If

        If Not GetCheckedBoxInNumeric("PercentOfPeakYCheckBox") Then
            GetPercentOfPeakY = NumericDisplayItemNotSelected
            Exit Function
        End If

        dValue = GetValueInNumeric("PercentOfPeakYCheckBox")

        GetPercentOfPeakY = NoError
    End Function

    ''' <summary>
    ''' Cached label from whichever "% of Peak" row other than 13.5% the last refresh matched.
    ''' </summary>
    Public ReadOnly Property SettablePercentOfPeakX() As Double Implements IClientHLL.SettablePercentOfPeakX
        Get
            Return CType(mSettablePercentOfPeakX.Text, Double)
        End Get
    End Property

    ''' <summary>
    ''' Single-box read keyed by "SettablePercentOfPeakXCheckBox". The threshold itself is set
    ''' through SetSettablePercentOfPeak.
    ''' </summary>
    Public Function GetSettablePercentOfPeakX(ByRef dValue As Double) As Integer Implements IClientHLL.GetSettablePercentOfPeakX
        GetSettablePercentOfPeakX = NoError

        dValue = 0
        If Not IsNumericalOpened() Then
            GetSettablePercentOfPeakX = NumericDisplayNotOpen
            Exit Function
        End If

        If Not GetCheckedBoxInNumeric("SettablePercentOfPeakXCheckBox") Then
            GetSettablePercentOfPeakX = NumericDisplayItemNotSelected
            Exit Function
        End If

        dValue = GetValueInNumeric("SettablePercentOfPeakXCheckBox")

        GetSettablePercentOfPeakX = NoError
    End Function

    Public ReadOnly Property SettablePercentOfPeakY() As Double Implements IClientHLL.SettablePercentOfPeakY
        Get
            Return CType(mSettablePercentOfPeakY.Text, Double)
        End Get
    End Property

    ''' <summary>
    ''' Y counterpart of GetSettablePercentOfPeakX.
    ''' </summary>
    Public Function GetSettablePercentOfPeakY(ByRef dValue As Double) As Integer Implements IClientHLL.GetSettablePercentOfPeakY
        GetSettablePercentOfPeakY = NoError

        dValue = 0
        If Not IsNumericalOpened() Then
            GetSettablePercentOfPeakY = NumericDisplayNotOpen
            Exit Function
        End If

        If Not GetCheckedBoxInNumeric("SettablePercentOfPeakYCheckBox") Then
            GetSettablePercentOfPeakY = NumericDisplayItemNotSelected
            Exit Function
        End If

        dValue = GetValueInNumeric("SettablePercentOfPeakYCheckBox")

        GetSettablePercentOfPeakY = NoError
    End Function

#End Region

#Region " Region of interest "

    ''' <summary>
    ''' Region-of-interest values go through the same silent check-box and text-box helpers.
    ''' Nothing here validates the centre or size.
    ''' </summary>
    Public Property RegionOfInterestEnable() As Boolean Implements IClientHLL.RegionOfInterestEnable
        Get
            Return GetCheckbox("ROIEnableCheckBox")
        End Get
        Set(ByVal Value As Boolean)
            SetCheckbox("ROIEnableCheckBox", Value)
        End Set
    End Property

    ''' <summary>
    ''' Unlike Gain, no auto box is cleared. The value is written and the lost-focus handler is
    ''' run.
    ''' </summary>
    Public Property RegionOfInterestCenterX() As Double Implements IClientHLL.RegionOfInterestCenterX
        Get
            Return GetTextbox("ROICenterXDoubleTextBox")
        End Get
        Set(ByVal Value As Double)
            SetTextbox("ROICenterXDoubleTextBox", Value)
        End Set
    End Property

    Public Property RegionOfInterestCenterY() As Double Implements IClientHLL.RegionOfInterestCenterY
        Get
            Return GetTextbox("ROICenterYDoubleTextBox")
        End Get
        Set(ByVal Value As Double)
            SetTextbox("ROICenterYDoubleTextBox", Value)
        End Set
    End Property

    Public Property RegionOfInterestSizeX() As Double Implements IClientHLL.RegionOfInterestSizeX
        Get
            Return GetTextbox("ROISizeXDoubleTextBox")
        End Get
        Set(ByVal Value As Double)
            SetTextbox("ROISizeXDoubleTextBox", Value)
        End Set
    End Property

    Public Property RegionOfInterestSizeY() As Double Implements IClientHLL.RegionOfInterestSizeY
        Get
            Return GetTextbox("ROISizeYDoubleTextBox")
        End Get
        Set(ByVal Value As Double)
            SetTextbox("ROISizeYDoubleTextBox", Value)
        End Set
    End Property

    '===========================================
#End Region

#Region "Align"
    '===========================================
    'The item MasterAlignment on the first ToolBar (which is probably not available in other
    'versions) is just the index of the combo-box selection in the
    'ToolBar. In this version that e.g. was the first (hence 0) page of the ControlPanel.

    Public Property PropertyAlignAxis() As Integer Implements IClientHLL.PropertyAlignAxis
        Get
            ' Reads and writes MasterAlignment directly on the main form, with the value
            ' converted implicitly. There is no null check or error handling, so any failure
            ' in the lookup or call propagates to the caller.
            Return mApp.GetProperty(mApp.GetProperty(mApp.GetFormField("_ToolBar1"), "Parent"), "MasterAlignment")
        End Get
        Set(ByVal Value As Integer)
            mApp.SetProperty(mApp.GetProperty(mApp.GetFormField("_ToolBar1"), "Parent"), "MasterAlignment", Value)
        End Set
    End Property

    ''' <summary>
    ''' Method form that goes through AutomGetMasterAlignment instead of the property. If
    ''' anything throws, nValue is left unchanged and 301 is returned.
    ''' </summary>
    Public Function GetAlignAxis(ByRef nValue As Integer) As Integer Implements IClientHLL.GetAlignAxis

        GetAlignAxis = NoError

        Try
            Dim oBSForm As Object
            oBSForm = mApp.GetProperty(mApp.GetFormField("_ToolBar1"), "Parent") 'New code
            nValue = CType(mApp.InvokeMethod(oBSForm, "AutomGetMasterAlignment", Nothing), Integer)
        Catch ex As Exception
            GetAlignAxis = BeamStarAutomationError
        End Try

    End Function

    ''' <summary>
    ''' nValue is reused to hold the server's status, which does not affect the caller because
    ''' it is passed ByVal. Status 0 means success and 2 means ParameterOutOfRange. Status 1 or
    ''' any other value, or an exception, means BeamStarAutomationError.
    ''' </summary>
    Public Function SetAlignAxis(ByVal nValue As Integer) As Integer Implements IClientHLL.SetAlignAxis
        SetAlignAxis = NoError
        Dim oBSForm As Object

        Try
            oBSForm = mApp.GetProperty(mApp.GetFormField("_ToolBar1"), "Parent") 'New code
            nValue = CType(mApp.InvokeMethod(oBSForm, "AutomSetMasterAlignment", nValue), Integer)
            Select Case nValue
                Case 0
                    ' no error

                Case 1
                    'beam star error
                    SetAlignAxis = BeamStarAutomationError

                Case 2
                    SetAlignAxis = ParameterOutOfRange
                    'param error

                Case Else
                    SetAlignAxis = BeamStarAutomationError

            End Select
        Catch ex As Exception
            SetAlignAxis = BeamStarAutomationError
        End Try

    End Function
    '===========================================
#End Region

#Region " Frame "
    '===========================================

    Public Function SaveFrameToTextFile(ByVal filename As String, ByVal area As Integer) As Integer Implements IClientHLL.SaveFrameToTextFile 'area = SaveArea
        ' Try to find name
        SaveFrameToTextFile = NoError

        ' The 2D display must be open, else 304 is returned. area is forwarded unchecked to
        ' SavePixelDataToTextFile, and any exception becomes 301. On success NoError is
        ' returned, since the server's return value is not read.
        Dim twoD As Object
        twoD = Display("2D Display 1")
        If IsNothing(twoD) Then
            Return TWODDisplayNotOpen
        End If

        Try
            mApp.InvokeMethod(twoD, "SavePixelDataToTextFile", filename, area)
        Catch ex As Exception
            Return BeamStarAutomationError
        End Try


    End Function

    ''' <summary>
    ''' Resolves the 2D display through TwoDDisplay, then checks the format range 0 to 4
    ''' inclusive; for example 4 is passed on while 5 returns ParameterOutOfRange. The window
    ''' check comes first, so with no 2D display even a bad format returns 304.
    ''' </summary>
    Public Function SaveFrameToPictureFile(ByVal filename As String, ByVal FormatType As Integer) As Integer Implements IClientHLL.SaveFrameToPictureFile 'FormatType = PictureFormatType
        SaveFrameToPictureFile = NoError

        Dim twoDWnd As Object
        twoDWnd = TwoDDisplay()
        If IsNothing(twoDWnd) Then
            Return TWODDisplayNotOpen
        End If

        If (FormatType < 0) Or (FormatType > 4) Then
            Return ParameterOutOfRange
        End If

        Try
            mApp.InvokeMethod(twoDWnd, "AutomSaveFrameToPictureFile", filename, FormatType)
        Catch ex As Exception
            Return BeamStarAutomationError
        End Try

    End Function

    ''' <summary>
    ''' Returns the current frame as a Short matrix. It returns Nothing when the 2D display is
    ''' closed or the call throws, since exceptions are swallowed here, unlike in GetFrameData.
    ''' </summary>
    Public ReadOnly Property FrameData() As Short(,) Implements IClientHLL.FrameData
        Get
            Dim Matrix As Object = Nothing
            Dim twoD As Object
            twoD = Display("2D Display 1")
            If IsNothing(twoD) Then
                Return CType(Matrix, Short(,))
            Else
                Try
                    Matrix = mApp.InvokeMethod(twoD, "AutomGetFrameData", Nothing)
                Catch ex As Exception
                End Try
            End If
            ' The conversion to Short(,) happens outside the try block, so an answer of a
            ' different type raises here rather than being swallowed.
            Return CType(Matrix, Short(,))
        End Get
    End Property

    ''' <summary>
    ''' Status form that returns 304 when the 2D display is closed, 301 when the call throws,
    ''' and NoError otherwise. Matrix is assigned only on a successful call and keeps the
    ''' caller's value on failure.
    ''' </summary>
    Public Function GetFrameData(ByRef Matrix As Object) As Integer Implements IClientHLL.GetFrameData
        GetFrameData = NoError
        Dim twoD As Object
        twoD = Display("2D Display 1")
        If IsNothing(twoD) Then
            GetFrameData = TWODDisplayNotOpen
            Exit Function
        End If

        Try
            Matrix = mApp.InvokeMethod(twoD, "AutomGetFrameData", Nothing)
        Catch ex As Exception
            GetFrameData = BeamStarAutomationError
        End Try

    End Function

    '===========================================
#End Region

#Region " Beam Star Application and Camera Control "
    '===========================================

    Public Function HideApp() As Integer Implements IClientHLL.HideApp
        ' Pass-through to AutomHideApp with the GetFrameNumber contract.
        HideApp = AutomationGeneralError

        If FillControlPanel() = 0 Then
            Return AutomationGeneralError
        End If
        Dim ret1 As Integer = AutomationGeneralError

        Try
            ret1 = CType(mApp.InvokeMethod(mControlPanel, "AutomHideApp", Nothing), Integer)
        Catch ex As Exception
            Return AutomationGeneralError
        End Try

        HideApp = ret1
    End Function

    ''' <summary>
    ''' Pass-through to AutomShowApp with the same contract.
    ''' </summary>
    Public Function ShowApp() As Integer Implements IClientHLL.ShowApp

        ShowApp = AutomationGeneralError

        If FillControlPanel() = 0 Then
            Return AutomationGeneralError
        End If
        Dim ret1 As Integer = AutomationGeneralError

        Try
            ret1 = CType(mApp.InvokeMethod(mControlPanel, "AutomShowApp", Nothing), Integer)
        Catch ex As Exception
            Return AutomationGeneralError
        End Try

        ShowApp = ret1
    End Function

    ''' <summary>
    ''' Pass-through to AutomCloseApp. The server's integer is returned unchanged, or
    ''' AutomationGeneralError on failure.
    ''' </summary>
    Public Function CloseApp() As Integer Implements IClientHLL.CloseApp
        CloseApp = AutomationGeneralError

        If FillControlPanel() = 0 Then
            Return AutomationGeneralError
        End If
        Dim ret1 As Integer = AutomationGeneralError

        Try
            ret1 = CType(mApp.InvokeMethod(mControlPanel, "AutomCloseApp", Nothing), Integer)
        Catch ex As Exception
            Return AutomationGeneralError
        End Try

        CloseApp = ret1
    End Function

    ''' <summary>
    ''' Asks the main form, not the control panel, to open the camera with the given serial
    ''' number, then maps its status. Status 0 gives NoError, 1 gives CameraClosing (307) and 2
    ''' gives ParameterOutOfRange (305). Any other value or an exception gives
    ''' BeamStarAutomationError (301).
    ''' </summary>
    Public Function OpenCamera(ByVal serialno As String) As Integer Implements IClientHLL.OpenCamera

        OpenCamera = NoError

        Try
            Dim form As Object
            form = mApp.GetProperty(mApp.GetFormField("_ToolBar1"), "Parent")
            Dim status As Integer
            status = CType(mApp.InvokeMethod(form, "AutomOpenCamera", serialno), Integer)
            Select Case status
                Case 0 ' no error

                Case 1 ' camera is closing
                    OpenCamera = CameraClosing

                Case 2 ' serial no doesn't match

                    OpenCamera = ParameterOutOfRange

                Case Else
                    OpenCamera = BeamStarAutomationError

            End Select
        Catch ex As Exception
            OpenCamera = BeamStarAutomationError
        End Try
    End Function
    '===========================================
#End Region

End Class
