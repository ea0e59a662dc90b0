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

        Dim strNoBC As Object = "The BC10x camera driver is not installed." & vbNewLine

        nStatus = CheckBC10xDrivers(hWnd, nCameraExists, nDriverExists, nDriverExistsForCamera, nError)
        If nError <> OPH_NO_ERROR Then nFailed = 1
        If nFailed <> 0 Then MsgBox(BC10xMessage(strNoBC, nError), MsgBoxStyle.Exclamation, "Camera Drivers")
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

        ' nResult is local, 1 when the checks failed; the caller's nFailed, passed ByRef, is set
        ' only when they failed for an attached camera, which the caller then does not reopen, and
        ' otherwise keeps whatever value the caller gave it.
        Dim nResult As Integer = 0

        nCameraExists = 0
        nDriverExists = 0
        nDriverExistsForCamera = 0
        nError = OPH_NO_ERROR
        nStatus = 0

        Dim strNoBC As Object = "The BC10x camera driver is not installed." & vbNewLine

        nStatus = CheckBC10xDrivers(hWnd, nCameraExists, nDriverExists, nDriverExistsForCamera, nError)
        If nError <> OPH_NO_ERROR Then nResult = 1
        If nResult <> 0 And nCameraExists <> 0 Then nFailed = 1
        If nResult <> 0 Then MsgBox(BC10xMessage(strNoBC, nError), MsgBoxStyle.Exclamation, "Camera Drivers")
    End Sub

    ' The checks of both routines above, by their rules: with neither camera nor driver present
    ' the driver is installed; with the camera present and no driver, or a driver for another
    ' camera, it is re-installed; either needs administrator rights. nError holds the outcome.
    Private Function CheckBC10xDrivers(ByVal hWnd As IntPtr, ByRef nCameraExists As Integer, ByRef nDriverExists As Integer, ByRef nDriverExistsForCamera As Integer, ByRef nError As Integer) As Integer
        Dim nStatus As Integer = GetInfoBC10x(nCameraExists, nDriverExists, nDriverExistsForCamera, nError)
        If nError <> OPH_NO_ERROR Then Return nStatus
        If (nCameraExists = 0 And nDriverExists = 0) Or (nCameraExists <> 0 And (nDriverExists = 0 Or nDriverExistsForCamera = 0)) Then
            If CheckAdmin() = 0 Then
                nError = OPH_NOT_ADMIN
            ElseIf nCameraExists = 0 Then
                nStatus = InstallBC10x(nError)
            Else
                nStatus = ReInstallBC10x(hWnd, nError)
            End If
        End If
        Return nStatus
    End Function

    ' strNoBC's first line followed by the reason nError gives.
    Private Function BC10xMessage(ByVal strNoBC As Object, ByVal nError As Integer) As Object
        If nError = OPH_NOT_ADMIN Then Return strNoBC & "Installing it needs administrator rights."
        Return strNoBC & "Its installation failed."
    End Function

End Module
