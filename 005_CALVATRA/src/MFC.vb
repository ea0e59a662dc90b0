Option Strict Off
Option Explicit On

Friend Module MFC

	''' <summary>
	''' Imported from oobsmfc.dll as Friend, so code elsewhere in the assembly can call it; the
	''' result comes back as an unsigned 32-bit value.
	''' </summary>
	Friend Declare Function TotalPhysicalMemory Lib "oobsmfc.dll" () As UInteger

    ''' <summary>
    ''' Error codes for the nError value; OPH_NO_ERROR is zero, which is also the default of a new
    ''' Integer.
    ''' </summary>
    Private Const OPH_NO_ERROR = 0
	Private Const OPH_NOT_ADMIN = 1
	Private Const OPH_FAILED = 2

	''' <summary>
	''' These native routines return a Short and report an error code through the ByRef nError,
	''' which the native side writes straight into the caller's variable.
	''' </summary>
	Private Declare Function InstallBC10x Lib "oobsmfc.dll" (ByRef nError As Integer) As Short
	Private Declare Function ReInstallBC10x Lib "oobsmfc.dll" (ByVal hWnd As IntPtr, ByRef nError As Integer) As Short
	Private Declare Function GetInfoBC10x Lib "oobsmfc.dll" (ByRef nCameraExists As Integer, ByRef nDriverExists As Integer, ByRef nDriverExistsForCamera As Integer, ByRef nError As Integer) As Short
	Private Declare Function CheckAdmin Lib "oobsmfc.dll" () As Short

    ' PURPOSE: Handles installation of camera drivers
    ' To Install a driver both the camera and the driver must not be present
    ' To RE-Install a driver the camera must be present but the driver either must
    ' not be present or the driver and the camera must match
    ' please note that a driver match occurs when the driver is for that camera
    ' - if the camera is different then it needs a different driver.
    ' PARAMETERS: hWnd: handle of the window

    Friend Sub InstallCameraDrivers(ByVal hWnd As IntPtr)

        Dim nCameraExists As Integer
        Dim nDriverExists As Integer
        Dim nDriverExistsForCamera As Integer
        Dim nError As Integer
        Dim nStatus As Integer

        Dim nFailed As Integer = 0

        ' Every status starts at zero and nError starts at OPH_NO_ERROR, so no earlier value can
        ' carry into a later check.
        nCameraExists = 0
        nDriverExists = 0
        nDriverExistsForCamera = 0
        nError = OPH_NO_ERROR
        nStatus = 0

        Dim strNoBC As Object = "" & vbNewLine
    End Sub

    ' PURPOSE: Handles the re-installation of camera drivers
    ' To Install a driver both the camera and the driver must not be present
    ' To RE-Install a driver the camera must be present but the driver either must
    ' not be present or the driver and the camera must match
    ' please note that a driver match occurs when the driver is for that camera
    ' - if the camera is different then it needs a different driver.
    ' PARAMETERS: hWnd: handle of the window

    Friend Sub RefreshCameraDrivers(ByVal hWnd As IntPtr, ByRef nFailed As Integer)

        Dim nCameraExists As Integer
        Dim nDriverExists As Integer
        Dim nDriverExistsForCamera As Integer
        Dim nError As Integer
        Dim nStatus As Integer

        ' nResult is local; the caller's nFailed, passed ByRef, is not assigned in this body and
        ' keeps whatever value the caller gave it.
        Dim nResult As Integer = 0

        nCameraExists = 0
        nDriverExists = 0
        nDriverExistsForCamera = 0
        nError = OPH_NO_ERROR
        nStatus = 0

        Dim strNoBC As Object = "" & vbNewLine
    End Sub

End Module
