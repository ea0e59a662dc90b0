Imports System.Runtime.InteropServices


Friend Module Util

    ''' <summary>
    ''' The GDI SRCCOPY raster operation, which makes BitBlt copy the source pixels unchanged into
    ''' the destination.
    ''' </summary>
    Private Const SRCCOPY As Int32 = 13369376

    ''' <summary>
    ''' SetLastError is set on these imports, so the Win32 error code of a failed call can be read
    ''' through Marshal.GetLastWin32Error right after the call.
    ''' </summary>
    <DllImport("gdi32.dll", ExactSpelling:=True, _
    SetLastError:=True, CharSet:=CharSet.Ansi)> _
    Private Function BitBlt(ByVal hObject As IntPtr, _
    ByVal nXDest As Integer, _
    ByVal nYDest As Integer, _
    ByVal nWidth As Integer, _
    ByVal nHeight As Integer, _
    ByVal hObjectSource As IntPtr, _
    ByVal nXSrc As Integer, _
    ByVal nYSrc As Integer, _
    ByVal dwRop As Integer) As Boolean
    End Function


    <DllImport("gdi32.dll", ExactSpelling:=True, _
     SetLastError:=True, CharSet:=CharSet.Ansi)> _
    Private Function CreateCompatibleBitmap(ByVal hDC As IntPtr, _
    ByVal nWidth As Integer, _
    ByVal nHeight As Integer) As IntPtr
    End Function


    <DllImport("gdi32.dll", ExactSpelling:=True, _
      SetLastError:=True, CharSet:=CharSet.Ansi)> _
    Private Function CreateCompatibleDC(ByVal hDC As IntPtr) As IntPtr
    End Function


    <DllImport("gdi32.dll", ExactSpelling:=True, _
     SetLastError:=True, CharSet:=CharSet.Ansi)> _
    Private Function DeleteDC(ByVal hDC As IntPtr) As Boolean
    End Function


    <DllImport("gdi32.dll", ExactSpelling:=True, _
      SetLastError:=True, CharSet:=CharSet.Ansi)> _
    Private Function DeleteObject(ByVal hObject As IntPtr) As Boolean
    End Function

    <DllImport("gdi32.dll", ExactSpelling:=True, _
     SetLastError:=True, CharSet:=CharSet.Ansi)> _
    Private Function SelectObject(ByVal hDC As IntPtr, _
    ByVal hObject As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' Gives a device context for the whole window, including title bar and borders, not just the
    ''' client area; it must be handed back with ReleaseDC.
    ''' </summary>
    <DllImport("user32.dll", ExactSpelling:=True, _
    SetLastError:=True, CharSet:=CharSet.Ansi)> _
    Private Function GetWindowDC(ByVal hWnd As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' Fills rect with the outer bounds of the window in screen coordinates, which is the same area
    ''' that GetWindowDC covers.
    ''' </summary>
    <DllImport("user32.dll", ExactSpelling:=True, _
    SetLastError:=True, CharSet:=CharSet.Ansi)> _
    Private Function GetWindowRect(ByVal hWnd As IntPtr, _
    ByRef rect As RECT) As IntPtr
    End Function

    <DllImport("user32.dll", ExactSpelling:=True, _
    SetLastError:=True, CharSet:=CharSet.Ansi)> _
    Private Function ReleaseDC(ByVal hWnd As IntPtr, _
    ByVal hDC As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' The fields are declared in the Win32 order left, top, right, bottom, so the layout matches
    ''' the native RECT that GetWindowRect fills by reference.
    ''' </summary>
    Public Structure RECT
        Public left, top, right, bottom As Integer
    End Structure

    ''' <summary>
    ''' Moves the form back inside its MDI parent if it spills over, makes it repaint, captures it
    ''' and then puts it back; frm.MdiParent must be set, because PutWindowInsideMain reads its
    ''' bounds.
    ''' </summary>
    Public Function CaptureWindowInside(ByVal frm As System.Windows.Forms.Form) As Bitmap

        Dim InitialPos As BSWindowPos
        Dim NewPos As BSWindowPos

        Dim bChanged As Boolean

        InitialPos = New BSWindowPos
        NewPos = New BSWindowPos

        bChanged = False
        ' NewPos keeps the old value on any axis that did not spill, so assigning both Left and
        ' Top moves the form only where needed.
        If PutWindowInsideMain(frm, InitialPos, NewPos) Then
            frm.Left = NewPos.Left
            frm.Top = NewPos.Top
            bChanged = True
        End If

        ' Refresh forces a synchronous repaint, so the form is drawn at its new place before its
        ' pixels are copied.
        frm.Focus()
        ' Focus brings an MDI child to the front under Windows; Mono's needs Activate for that.
        frm.Activate()
        ' Lets a dialog that has just closed over the form leave the screen first (under Mono
        ' the X server only hears of it from the message loop).
        DoEventsWithDisplaysFrozen(frm.MdiParent)
        frm.Refresh()

        Dim bmp As Bitmap = _
          CaptureWindow(frm.Handle)

        ' Only the position is restored, since PutWindowInsideMain never changes Width or Height.
        If bChanged Then
            frm.Left = InitialPos.Left
            frm.Top = InitialPos.Top
        End If
        Return bmp

    End Function

    ''' <summary>
    ''' Application.DoEvents with the open displays frozen meanwhile: under Mono it returns only
    ''' once the message queue is empty, and their frame updates would keep it filled for as long
    ''' as frames come faster than the windows paint.
    ''' </summary>
    Public Sub DoEventsWithDisplaysFrozen(ByVal mdiParent As Form)
        Dim frozen As New List(Of Display)
        For Each child As Form In mdiParent.MdiChildren
            Dim d As Display = TryCast(child, Display)
            If d IsNot Nothing AndAlso Not d.Freeze Then
                d.Freeze = True
                frozen.Add(d)
            End If
        Next
        Try
            System.Windows.Forms.Application.DoEvents()
        Finally
            For Each d As Display In frozen
                d.Freeze = False
            Next
        End Try
    End Sub

    'PURPOSE: Returns the Bitmap image of the window with the given handle. 
    Public Function CaptureWindow(ByVal handle As IntPtr) As Bitmap

        ' get device context of the window that was passed in
        Dim hdcSrc As IntPtr = GetWindowDC(handle)

        ' create destination device context
        Dim hdcDest As IntPtr
        ' The GDI bitmap that receives the copy; it is turned into a managed Bitmap and then
        ' deleted with DeleteObject.
        Dim hBitmap As IntPtr
        ' Keeps the bitmap that was selected in hdcDest before, so it can be selected back; this
        ' frees hBitmap from the DC before DeleteDC and before the bitmap is converted and
        ' deleted.
        Dim lastBMP As IntPtr


        ' get the dimensions of the window
        Dim windowRect As New RECT
        ' The capture starts at 0,0 of the window DC, so only the size of this rectangle is used,
        ' not its screen position.
        GetWindowRect(handle, windowRect)

        ' get the height and width of the screen bounds via struct members
        Dim width As Integer = windowRect.right - windowRect.left
        ' Width and height are differences of the edges, e.g. left 100 and right 740 give a width
        ' of 640.
        Dim height As Integer = windowRect.bottom - windowRect.top

        ' create device context that is compatible with the window
        hdcDest = CreateCompatibleDC(hdcSrc)

        ' create bitmap compatible with the window
        hBitmap = CreateCompatibleBitmap(hdcSrc, width, height)

        ' select bitmap into device context
        lastBMP = SelectObject(hdcDest, hBitmap)

        ' copy window contents w/ parent to newly created bitmap
        BitBlt(hdcDest, 0, 0, width, height, hdcSrc, 0, 0, SRCCOPY)

        ' select the last GDI object into the device context
        SelectObject(hdcDest, lastBMP)

        ' delete the DCs
        DeleteDC(hdcDest)

        ' The window DC is released only after BitBlt, since it is the source of the copy; each
        ' GetWindowDC needs exactly one ReleaseDC.
        ReleaseDC(handle, hdcSrc)

        ' get image of bitmap
        Dim bmp As Bitmap = Bitmap.FromHbitmap(hBitmap)

        ' delete used GDI object
        DeleteObject(hBitmap)

        ' The caller owns the returned Bitmap; every GDI handle made here has been deleted or
        ' released before this point.
        Return bmp
    End Function


    '******************************************************************************************
    ' PURPOSE: Gets the path and the filename from the full path and the filename
    ' PARAMETERS:
    '           strFullPathFileName: full path to the file, including the filename
    '           strFullPath (change): full path to the file, excluding the filename
    '           strFileName (change): name of the file, excluding the path
    '******************************************************************************************
    Public Function GetPathAndFileName(ByVal strFullPathFileName As String, ByRef strFullPath As String, ByRef strFileName As String) As Boolean
        Dim nLastPosition As Integer

        ' Both outputs are cleared first, so on every False return the caller gets empty strings.
        strFullPath = ""
        strFileName = ""

        If IsNothing(strFullPathFileName) Then
            GetPathAndFileName = False
            Exit Function
        End If

        Try
            nLastPosition = strFullPathFileName.LastIndexOfAny(New Char() {"\"c, "/"c})
        Catch ex As Exception
            GetPathAndFileName = False
            Exit Function
        End Try

        ' Fails when there is no separator, "\" or "/" (-1), or when the only one is the first
        ' character, e.g. "\log.txt" returns False.
        If nLastPosition <= 0 Then
            GetPathAndFileName = False
            Exit Function
        End If

        ' For "C:\Logs\run.txt" the last backslash is at 7, so the path is "C:\Logs" without a
        ' trailing backslash and the file is the last 15 - 7 - 1 = 7 characters, "run.txt"; an
        ' input ending in a backslash gives an empty file name and still returns True.
        strFullPath = Left(strFullPathFileName, nLastPosition)
        strFileName = Right(strFullPathFileName, strFullPathFileName.Length - nLastPosition - 1)
        GetPathAndFileName = True
    End Function

    '******************************************************************************************
    ' PURPOSE: Increment file name using filename pattern.
    ' PARAMETERS:
    '           strFullPathInput: file name that was used that appears to be ok
    '           strPrefix: prefix of the filename pattern (before incrementing value)
    '           strSuffix: suffix of the filename pattern (after incrementing value)
    '           strFullPathOutput (change): the file name which will be used
    '******************************************************************************************
    Function LogFileNameIncrement(ByVal strFullPathInput As String, ByVal strPrefix As String, ByVal strSuffix As String, ByRef strFullPathOutput As String) As Boolean
        Dim strPath, strFile, strTmp As String

        ' The input is reused as is only when it splits, its folder exists and the file itself is
        ' missing; in every other case a new numbered name is built.
        If GetPathAndFileName(strFullPathInput, strPath, strFile) Then
            If Not System.IO.Directory.Exists(strPath) Then
                ' A folder that is missing sends the numbering to LogPath instead; an existing
                ' file keeps its own folder and gets the next free number there.
                strPath = LogPath
            ElseIf Not System.IO.File.Exists(strFullPathInput) Then 'the name of the file exists, but the file does not exist
                strFullPathOutput = strFullPathInput
                LogFileNameIncrement = True
                Exit Function
            End If
        Else
            ' Input with no usable backslash is also numbered in LogPath.
            strPath = LogPath
        End If

        ' On failure strFullPathOutput is not assigned, so the caller keeps its earlier value.
        If Not FullGetNextFileName(strPath, strPrefix, strSuffix, strTmp) Then
            LogFileNameIncrement = False
            Exit Function
        End If

        strFullPathOutput = strTmp
        LogFileNameIncrement = True
    End Function

    '******************************************************************************************
    ' PURPOSE: Gets the next free filename
    ' PARAMETERS:
    '           strPath: path to file
    '           strPrefix: prefix of the filename pattern (before incrementing value)
    '           strSuffix: suffix of the filename pattern (after incrementing value)
    '           strResult (change): returns the next file name for the specified pattern
    ' REMARKS:
    '      !!!!!!!!!ATTENTION!!!!!!!!!
    '      Algorithm sort
    '      if all files have name with value, which contain over 4 digits for the incremental value
    '      the sort will be wrong and as result the file incrementing value should be wrong...
    '      but this amount of files are unnecessary...
    '******************************************************************************************
    Function FullGetNextFileName(ByVal strPath As String, ByVal strPrefix As String, ByVal strSuffix As String, ByRef strResult As String) As Boolean
        Dim nValue As Integer
        Dim strPattern As String
        Dim strFiles() As String
        Dim nIndex, nIndex2 As Integer

        ' With prefix "Log" and suffix ".txt" the pattern is "Log*.txt", which also matches
        ' "Log.txt" with nothing in between.
        strPattern = strPrefix & "*" & strSuffix

        Dim nlSuffix = strSuffix.Length

        Try
            ' GetFiles returns full paths; a missing or invalid folder throws here, and the
            ' function returns False with strResult untouched.
            strFiles = System.IO.Directory.GetFiles(strPath, strPattern)
        Catch ex As Exception
            FullGetNextFileName = False
            Exit Function
        End Try

        strResult = ""

        ' With no matching file nValue stays 0, so the first name gets the number 0001.
        If strFiles.Length = 0 Then
            nValue = 0
        Else
            Dim comp As New NumericStringCompare
            ' The scan below runs from the last entry to the first and stops at the first
            ' all-digit number, so it relies on the comparer putting the highest number last.
            Array.Sort(strFiles, comp)
            Dim strTemp As String

            For nIndex = strFiles.GetUpperBound(0) To strFiles.GetLowerBound(0) Step -1
                strTemp = strFiles(nIndex)
                'Remove the path for file
                nIndex2 = strTemp.LastIndexOfAny(New Char() {"\"c, "/"c})
                ' Drops the folder part, so only the bare file name is cut down. Under Mono a
                ' "/" comes before the file name, after any backslashes of the folder given.
                If nIndex2 >= 0 Then
                    strTemp = strTemp.Remove(0, nIndex2 + 1)
                End If

                'Remove prefix
                Dim nLen As Integer = strPrefix.Length
                ' Prefix and suffix are cut by length, not by text, e.g. "C:\Logs\Log0012.txt"
                ' becomes "Log0012.txt", then "0012.txt", then "0012".
                strTemp = strTemp.Remove(0, strPrefix.Length)

                'Remove suffix
                strTemp = strTemp.Remove((strTemp.Length - nlSuffix), nlSuffix)

                Try
                    ' IsNumeric also accepts forms like " 12" or "1e3", so the per-character check
                    ' keeps only middles made entirely of digits; an empty middle fails IsNumeric
                    ' and is skipped.
                    If IsNumeric(strTemp) Then
                        Dim bResult As Boolean = True
                        For nIndex2 = 0 To (strTemp.Length - 1)
                            If Not Char.IsNumber(strTemp, nIndex2) Then
                                bResult = False
                            End If
                        Next
                        If bResult Then
                            ' Val turns "0012" into 12; a number too large for an Integer throws
                            ' in CType, which the Catch turns into a False result.
                            nValue = CType(Val(strTemp), Integer)
                            Exit For
                        End If
                    End If
                Catch ex As Exception
                    FullGetNextFileName = False
                    Exit Function
                End Try
            Next
        End If

        ' The new number is one past the highest found, e.g. 12 becomes 13, or 1 when no file had
        ' a valid number.
        nValue = nValue + 1

        ' Format "d4" pads to at least four digits, so 13 gives "Log0013.txt"; from 10000 on the
        ' name simply grows to five digits.
        strResult = strPath & "\" & strPrefix & nValue.ToString("d4") & strSuffix
        FullGetNextFileName = True
    End Function

    '******************************************************************************************
    ' PURPOSE: Gets the file name without the suffix of the file name
    ' PARAMETERS:
    '           strFileName: input file name
    '           strFileNameWithoutSuffix (change): output file name without suffix 
    '******************************************************************************************
    Function GetFileNameWithoutSuffix(ByVal strFileName As String, ByRef strFileNameWithoutSuffix As String) As Boolean
        Dim nLastPosition As Integer

        ' Cleared first, so every False return hands back an empty string.
        strFileNameWithoutSuffix = ""

        If IsNothing(strFileName) Then
            GetFileNameWithoutSuffix = False
            Exit Function
        End If

        Try
            nLastPosition = strFileName.LastIndexOf("."c)
        Catch ex As Exception
            GetFileNameWithoutSuffix = False
            Exit Function
        End Try

        ' Fails when there is no dot or when the dot is the first character, e.g. ".txt" returns
        ' False.
        If nLastPosition <= 0 Then
            GetFileNameWithoutSuffix = False
            Exit Function
        End If

        ' Only the text after the last dot is dropped: "run.txt" gives "run" and "archive.tar.gz"
        ' gives "archive.tar".
        strFileNameWithoutSuffix = Left(strFileName, nLastPosition)
        GetFileNameWithoutSuffix = True
    End Function

    '******************************************************************************************
    ' PURPOSE: Calculates the number of sec for the input Time Duration structure
    ' PARAMETERS:
    '             nDuration: input Time Duration structure
    '             nValue (change): calculated value
    '******************************************************************************************
    Function ConvertTimeToSec(ByVal nDuration As UtilFun.TimeDuration, ByRef nValue As Integer) As Boolean
        nValue = 0
        ' Units are 0 for hours, 1 for minutes and 2 for seconds, e.g. 2 hours gives 7200; any
        ' other unit leaves 0 and still returns True.
        If nDuration.nUnits = 0 Then 'hours
            nValue = nDuration.nValue * 3600
        ElseIf nDuration.nUnits = 1 Then 'minutes
            nValue = nDuration.nValue * 60
        ElseIf nDuration.nUnits = 2 Then 'seconds
            nValue = nDuration.nValue
        End If
        ConvertTimeToSec = True
    End Function

    '******************************************************************************************
    ' PURPOSE: Calculates the number of msec for the input Time Duration structure
    ' PARAMETERS:
    '           nDuration: input Time Duration structure
    '           nValue (change): calculated value
    '******************************************************************************************
    Function ConvertTimeToMilliSec(ByVal nDuration As UtilFun.TimeDuration, ByRef nValue As Integer) As Boolean
        nValue = 0
        If nDuration.nUnits = 0 Then 'hours
            ' The result must fit an Integer: 596 hours is 2,145,600,000 ms, the largest whole
            ' number of hours that fits.
            nValue = nDuration.nValue * 3600 * 1000
        ElseIf nDuration.nUnits = 1 Then 'minutes
            nValue = nDuration.nValue * 60 * 1000
        ElseIf nDuration.nUnits = 2 Then 'seconds
            nValue = nDuration.nValue * 1000
        End If
        ConvertTimeToMilliSec = True
    End Function

    '******************************************************************************************
    ' PURPOSE: Completes the string with blank (adds the blanks at the end of the string)
    ' PARAMETERS:
    '           strValue: string
    '           nNumber: amount of blank to add
    '           bAppendToRight: is bottom of string
    ' RETURNS:
    '           completed string
    '******************************************************************************************
    Function CompleteWithBlank(ByVal strValue As String, ByVal nNumber As Integer, Optional ByVal bAppendToRight As Boolean = True) As String
        Dim nIndex As Integer
        Dim nLen As Integer
        Dim strAdd As String

        ' strValue must not be Nothing, since its Length is read directly.
        nLen = strValue.Length
        ' nNumber is the total width, not the number of blanks to add: "ab" with 5 gets three
        ' blanks, and a string that is already long enough comes back unchanged, never cut.
        If nLen >= nNumber Then
            CompleteWithBlank = strValue
            Exit Function
        End If

        For nIndex = 0 To nNumber - nLen - 1
            strAdd = strAdd & " "
        Next

        ' True puts the blanks after the text, giving a left-aligned column; False puts them
        ' before it, giving a right-aligned one.
        If bAppendToRight Then
            CompleteWithBlank = strValue & strAdd
        Else
            CompleteWithBlank = strAdd & strValue
        End If
    End Function

    '******************************************************************************************
    ' PURPOSE: Puts the window existing in the MID container to the edge of screen 
    ' PARAMETERS:
    '           frm: window to put inside the MDI frame 
    '           InitialPos (change): initial position of the window
    '           NewPos (change): the new position of the window
    '******************************************************************************************
    Function PutWindowInsideMain(ByVal frm As System.Windows.Forms.Form, ByRef InitialPos As BSWindowPos, ByRef NewPos As BSWindowPos) As Boolean
        Dim FrameDim As New BSWindowPos
        Dim bChanged As Boolean

        'Save current position
        bChanged = False

        ' The caller must pass instances that already exist; only their fields are overwritten
        ' here, and NewPos starts as a copy of the current position.
        InitialPos.Left = frm.Left
        InitialPos.Top = frm.Top
        InitialPos.Width = frm.Width
        InitialPos.Height = frm.Height
        NewPos.Left = InitialPos.Left
        NewPos.Top = InitialPos.Top
        NewPos.Width = InitialPos.Width
        NewPos.Height = InitialPos.Height

        ' frm.MdiParent must not be Nothing, because its bounds are read directly.
        FrameDim.Left = 0
        FrameDim.Top = 0
        FrameDim.Width = frm.MdiParent.ClientSize.Width
        FrameDim.Height = frm.MdiParent.ClientSize.Height

        ' Each axis is checked on its own, e.g. parent Left 0 and Width 1000 with child Left 800
        ' and Width 300 gives 1100 > 1000, so only NewPos.Left becomes 0.
        If (((InitialPos.Left + InitialPos.Width > FrameDim.Left + FrameDim.Width) Or (InitialPos.Left < FrameDim.Left))) Then
            NewPos.Left = 0
            bChanged = True
        End If

        If (((InitialPos.Top + InitialPos.Height > FrameDim.Top + FrameDim.Height) Or (InitialPos.Top < FrameDim.Top))) Then
            NewPos.Top = 0
            bChanged = True
        End If

        ' True when either axis was moved; Width and Height are never changed.
        PutWindowInsideMain = bChanged

    End Function

    '******************************************************************************************
    ' PURPOSE: Finds the amount of the char needed for every column
    ' PARAMETERS:
    '           matrix: source string array
    '           nSpaces: additional spaces between the records of the table
    '           arrcolumn (change): array of columns
    '******************************************************************************************
    Sub ReportFillArrayOfColumnLength(ByVal matrix(,) As String, ByVal nSpaces As Integer, ByRef arrColumn() As Integer)
        Dim nRow, nCol As Integer
        Dim nMaxLen As Integer
        Dim nStrLen As Integer
        Dim str As String

        ' Widths are gathered per index of the second dimension while scanning every index of the
        ' first, so nRow actually runs over columns and nCol over rows.
        For nRow = matrix.GetLowerBound(1) To matrix.GetUpperBound(1)
            nMaxLen = 0
            For nCol = matrix.GetLowerBound(0) To matrix.GetUpperBound(0)
                ' Nothing cells are skipped; a column that is all Nothing or empty gets width 0
                ' and no extra spacing.
                If matrix(nCol, nRow) IsNot Nothing Then
                    str = matrix(nCol, nRow)
                    nStrLen = str.Length
                    If nStrLen > nMaxLen Then
                        nMaxLen = nStrLen
                    End If
                End If
            Next
            If nMaxLen > 0 Then
                ' nSpaces is added once to the longest entry, e.g. "ab" and "abcd" with nSpaces 2
                ' give a width of 6.
                nMaxLen = nMaxLen + nSpaces
            End If
            ' arrColumn is not resized here, so it must already cover every index of the matrix's
            ' second dimension.
            arrColumn(nRow) = nMaxLen
        Next
    End Sub

    '******************************************************************************************
    ' PURPOSE: Finds the size of string for columns (text elements of the objects)
    ' PARAMETERS:
    '           matrix: two dimensional array of objects (textboxes)
    '           nSpaces: Integer, size of spaces
    '           arrcolumn: array of columns(Integer)
    '******************************************************************************************
    Sub ReportFillArrayOfColumnLength(ByVal matrix(,) As Object, ByVal nSpaces As Integer, ByRef arrColumn() As Integer)
        Dim nRow, nCol As Integer
        Dim nMaxLen As Integer
        Dim nStrLen As Integer
        Dim str As String

        For nRow = matrix.GetLowerBound(1) To matrix.GetUpperBound(1)
            nMaxLen = 0
            For nCol = matrix.GetLowerBound(0) To matrix.GetUpperBound(0)
                If matrix(nCol, nRow) IsNot Nothing Then
                    ' Text is read through late binding on Object, so any cell object with a Text
                    ' property works; that Text must not be Nothing, since its Length is read.
                    str = matrix(nCol, nRow).Text
                    nStrLen = str.Length
                    If nStrLen > nMaxLen Then
                        nMaxLen = nStrLen
                    End If
                End If
            Next
            If nMaxLen > 0 Then
                nMaxLen = nMaxLen + nSpaces
            End If
            ' The same rules as the String overload apply: empty columns get 0, and arrColumn must
            ' already be large enough.
            arrColumn(nRow) = nMaxLen
        Next
    End Sub
End Module
