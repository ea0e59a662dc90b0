' Declares the COM-visible dual interface, reachable through both vtable and IDispatch callers,
' for a client exposing frame rate, video format, gain, shutter speed, region of interest and a
' set of computed readouts. Most settings appear twice: once as a property and once as a Get or
' Set function that returns an Integer and passes the value through a ByRef argument. Readouts
' with no setter come the same two ways. A final block adds Connect, RefreshNumericalValues,
' automatic gain, shutter and dark-level flags, and OpenCamera, none of which the comment there
' places in the low-level client.
Imports System.Runtime.InteropServices

<ComVisible(True)> _
<InterfaceType(ComInterfaceType.InterfaceIsDual)> _
<Guid("F703EA0D-12BD-4b63-B0F7-6C77C3D6DAB7")> _
Public Interface IClientHLL
    Property FrameRate() As String
    ''' <summary>
    ''' The list properties return Object arrays, which COM sees as SAFEARRAYs of VARIANT.
    ''' </summary>
    ReadOnly Property FrameRates() As Object()
    Property VideoFormat() As String
    ReadOnly Property VideoFormats() As Object()
    Property Gain() As Double
    Property ShutterSpeed() As Double
    Property RegionOfInterestEnable() As Boolean
    Property RegionOfInterestCenterX() As Double
    Property RegionOfInterestCenterY() As Double
    Property RegionOfInterestSizeX() As Double
    Property RegionOfInterestSizeY() As Double

    ''' <summary>
    ''' Exposes the underlying CALVATRAComClass instance directly to callers.
    ''' </summary>
    ReadOnly Property LowLevelClient() As CALVATRAComClass
    ''' <summary>
    ''' The Property-prefixed members mirror the Get and Set function pairs further down the
    ''' interface.
    ''' </summary>
    Property PropertyPhotodiodeAccessory() As Boolean
    Property PropertyExternalTrigger() As Boolean
    Property PropertyPreTrigger() As Boolean
    Property PropertyBits10() As Boolean
    Property PropertyDarkLevel() As Double
    Property PropertySettablePercentOfPeak() As Double
    Property PropertyTotalPower() As Double
    Property PropertyAlignAxis() As Integer

    'Values not settable by the user
    ReadOnly Property PeakPowerDensity() As Double
    ReadOnly Property Azimuth() As Double
    ReadOnly Property PeakLocationX() As Double
    ReadOnly Property PeakLocationY() As Double
    ReadOnly Property CentroidLocationX() As Double
    ReadOnly Property CentroidLocationY() As Double
    ReadOnly Property FourSigmaX() As Double
    ReadOnly Property FourSigmaY() As Double
    ReadOnly Property KnifeEdgeX() As Double
    ReadOnly Property KnifeEdgeY() As Double
    ReadOnly Property PercentOfPeakX() As Double
    ReadOnly Property PercentOfPeakY() As Double
    ReadOnly Property SettablePercentOfPeakX() As Double
    ReadOnly Property SettablePercentOfPeakY() As Double

    ''' <summary>
    ''' Returns the frame as a two-dimensional Short array, while GetFrameData below returns the
    ''' same kind of data through a ByRef Object.
    ''' </summary>
    ReadOnly Property FrameData() As Short(,)

    ''' <summary>
    ''' The Integer returns of these functions are status values, so actual values come back either
    ''' directly or through ByRef arguments.
    ''' </summary>
    Function GetFrameNumber() As Integer
    Function LockFrame() As Integer
    Function UnlockFrame() As Integer
    Function GaussGetAlignTo() As Integer
    Function GaussSetAlignTo(ByVal nValue As Integer) As Integer
    Function GaussGetAutoSubtractBaseline() As Integer
    Function GaussSetAutoSubtractBaseline(ByVal nValue As Integer) As Integer
    Function GaussGetAxis() As Integer
    Function GaussSetAxis(ByVal nValue As Integer) As Integer
    ''' <summary>
    ''' Manual alignment is read and written per axis, selected by nAxis.
    ''' </summary>
    Function GaussGetManualAlignment(ByVal nAxis As Integer) As Double
    Function GaussSetManualAlignment(ByVal nAxis As Integer, ByVal dValue As Double) As Integer
    Function GaussGetProfileType() As Integer
    Function GaussSetProfileType(ByVal nValue As Integer) As Integer
    Function GaussGetMeasurementLimits() As Integer
    Function GaussSetMeasurementLimits(ByVal nValue As Integer) As Integer
    Function GaussGetModulationMode() As Integer
    Function GaussSetModulationMode(ByVal nValue As Integer) As Integer
    ''' <summary>
    ''' Returns its Double directly rather than through a ByRef argument, with nValue choosing the
    ''' readout.
    ''' </summary>
    Function GaussGetReadout(ByVal nValue As Integer) As Double

    ''' <summary>
    ''' Each Get function writes its ByRef argument and returns an Integer, so callers must read the
    ''' argument and not the return value.
    ''' </summary>
    Function GetPhotodiodeAccessory(ByRef bValue As Boolean) As Integer
    Function SetPhotodiodeAccessory(ByVal bValue As Boolean) As Integer
    Function GetExternalTrigger(ByRef bValue As Boolean) As Integer
    Function SetExternalTrigger(ByVal bValue As Boolean) As Integer
    Function GetPreTrigger(ByRef bValue As Boolean) As Integer
    Function SetPreTrigger(ByVal bValue As Boolean) As Integer
    Function GetBits10(ByRef bValue As Boolean) As Integer
    Function SetBits10(ByVal bValue As Boolean) As Integer
    Function GetDarkLevel(ByRef dValue As Double) As Integer
    Function SetDarkLevel(ByVal dValue As Double) As Integer
    Function GetSettablePercentOfPeak(ByRef dValue As Double) As Integer
    Function SetSettablePercentOfPeak(ByVal dValue As Double) As Integer
    Function GetTotalPower(ByRef dValue As Double) As Integer
    Function SetTotalPower(ByVal dValue As Double) As Integer

    'ReadOnly Properties
    Function GetPeakPowerDensity(ByRef dValue As Double) As Integer
    Function GetAzimuth(ByRef dValue As Double) As Integer
    Function GetPeakLocationX(ByRef dValue As Double) As Integer
    Function GetPeakLocationY(ByRef dValue As Double) As Integer
    Function GetCentroidLocationX(ByRef dValue As Double) As Integer
    Function GetCentroidLocationY(ByRef dValue As Double) As Integer
    Function GetFourSigmaX(ByRef dValue As Double) As Integer
    Function GetFourSigmaY(ByRef dValue As Double) As Integer
    Function GetKnifeEdgeX(ByRef dValue As Double) As Integer
    Function GetKnifeEdgeY(ByRef dValue As Double) As Integer
    Function GetPercentOfPeakX(ByRef dValue As Double) As Integer
    Function GetPercentOfPeakY(ByRef dValue As Double) As Integer
    Function GetSettablePercentOfPeakX(ByRef dValue As Double) As Integer
    Function GetSettablePercentOfPeakY(ByRef dValue As Double) As Integer
    ''' <summary>
    ''' GetAlignAxis and SetAlignAxis back PropertyAlignAxis.
    ''' </summary>
    Function GetAlignAxis(ByRef nValue As Integer) As Integer
    Function SetAlignAxis(ByVal nValue As Integer) As Integer

    Function SaveFrameToTextFile(ByVal filename As String, ByVal area As Integer) As Integer
    Function SaveFrameToPictureFile(ByVal filename As String, ByVal FormatType As Integer) As Integer
    Function GetFrameData(ByRef Matrix As Object) As Integer
    Function HideApp() As Integer
    Function ShowApp() As Integer
    Function CloseApp() As Integer

    'Additional functions that are not part of the low level client
    Sub Connect(ByVal host As String)
    Sub RefreshNumericalValues()
    Property PropertyGainAuto() As Boolean
    Property PropertyShutterAuto() As Boolean
    Property PropertyDarkLevelAuto() As Boolean
    Function GetGainAuto(ByRef bValue As Boolean) As Integer
    Function SetGainAuto(ByVal bValue As Boolean) As Integer
    Function GetShutterAuto(ByRef bValue As Boolean) As Integer
    Function SetShutterAuto(ByVal bValue As Boolean) As Integer
    Function GetDarkLevelAuto(ByRef bValue As Boolean) As Integer
    Function SetDarkLevelAuto(ByVal bValue As Boolean) As Integer
    ''' <summary>
    ''' Takes the serial number as a string.
    ''' </summary>
    Function OpenCamera(ByVal serialno As String) As Integer
End Interface
