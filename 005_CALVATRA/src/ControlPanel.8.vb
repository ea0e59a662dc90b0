#Region " Imported Namespaces "

Imports CWUIControlsLib
Imports CALVATRA.Util
Imports CALVATRA.Aperture
Imports System.Windows.Forms

Imports System.io

#End Region ' Imported Namespaces

Partial Class ControlPanel
    Inherits System.Windows.Forms.Form

#Region " Region of Interest "

#Region " Region of Interest class "

    Partial Friend Class RegionOfInterestClass

#Region " Member variables "

        ''' <summary>
        ''' The owning panel. The class keeps no geometry of its own: every call reads the four ROI
        ''' text boxes and the enable check box through this reference, and the edge setters write
        ''' back to them.
        ''' </summary>
        Private mcp As ControlPanel

#End Region ' Member variables

#Region " Constructor "

        ''' <summary>
        ''' Every member dereferences mcp, so the panel passed here must not be Nothing.
        ''' </summary>
        Friend Sub New(ByVal cp As ControlPanel)
            mcp = cp
        End Sub

#End Region ' Constructor

#Region " methods "

        ''' <summary>
        ''' Builds a rectangle for the given frame. Only when the ROI check box is ticked are its
        ''' center and size overwritten from the four text boxes. Otherwise the aperture is returned
        ''' as the RectangleAperture constructor left it. For example, center boxes 1.0 and 2.0 with
        ''' size boxes 4.0 and 3.0 give a 4 by 3 rectangle centered at (1, 2). The edge setters and
        ''' the report call this with Nothing as the frame.
        ''' </summary>
        Friend Function GetAperture(ByVal frame As Video.VideoFrame) As Aperture.ApertureBase
            Dim aperture_ As New Aperture.RectangleAperture(frame)
            If mcp.ROIEnableCheckBox.Checked Then
                aperture_.Center = New Aperture.DPoint( _
                    mcp.ROICenterXDoubleTextBox.Value, _
                    mcp.ROICenterYDoubleTextBox.Value)
                aperture_.Width = mcp.ROISizeXDoubleTextBox.Value
                aperture_.Height = mcp.ROISizeYDoubleTextBox.Value
            End If
            Return aperture_
        End Function

        ''' <summary>
        ''' Hands back the lower bounds configured on the two size boxes through the ByRef
        ''' arguments, not their current values.
        ''' </summary>
        Friend Sub GetMinimumSize(ByRef dXminSize As Double, ByRef dYminSize As Double)
            dXminSize = mcp.ROISizeXDoubleTextBox.MinValue
            dYminSize = mcp.ROISizeYDoubleTextBox.MinValue
        End Sub

#End Region ' methods

#Region " Fields "

        ''' <summary>
        ''' ReportBuildTextFile reads this to decide whether a Region of Interest section is
        ''' written.
        ''' </summary>
        Friend ReadOnly Property Enabled() As Boolean
            Get
                Return (mcp.ROIEnableCheckBox.Checked)
            End Get
        End Property

        ''' <summary>
        ''' Moves the left edge while the right edge stays put. With the TopLeft anchor the width is
        ''' first widened by the amount the left edge moves out, then Left is moved. For example,
        ''' left 2 and width 6 (right 8), set to 1: the width becomes 2 - 1 + 6 = 7, the left
        ''' becomes 1, the right stays 1 + 7 = 8 and the center X becomes 4.5.
        ''' </summary>
        Friend WriteOnly Property Left() As Double
            Set(ByVal Value As Double)
                Dim aperture_ As Aperture.ApertureBase = GetAperture(Nothing)
                aperture_.Anchor = AnchorType.TopLeft
                aperture_.Width = aperture_.Left - Value + aperture_.Width
                aperture_.Left = Value
                ' A box is written, and its change handler called with the new value, only when
                ' the value actually differs. This keeps an unchanged value from triggering panel
                ' updates.
                If Not mcp.ROICenterXDoubleTextBox.Value = aperture_.Center.X Then
                    mcp.ROICenterXDoubleTextBox.Value = aperture_.Center.X
                    mcp.ROICenterXDoubleTextBox_ValueChanged(mcp.ROICenterXDoubleTextBox.Value)
                End If
                ' This compares against the local aperture's width, not a re-read of the boxes.
                ' The center handler above therefore cannot change what is written here.
                If Not mcp.ROISizeXDoubleTextBox.Value = aperture_.Width Then
                    mcp.ROISizeXDoubleTextBox.Value = aperture_.Width
                    mcp.ROISizeXDoubleTextBox_ValueChanged(mcp.ROISizeXDoubleTextBox.Value)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Moves the right edge with the left edge fixed. The anchor keeps Left in place, so only
        ''' the width changes. For example, left 2 set to 10 gives width 8 and center X 6.
        ''' </summary>
        Friend WriteOnly Property Right() As Double
            Set(ByVal Value As Double)
                Dim aperture_ As Aperture.ApertureBase = GetAperture(Nothing)
                aperture_.Anchor = AnchorType.TopLeft
                aperture_.Width = Value - aperture_.Left
                If Not mcp.ROICenterXDoubleTextBox.Value = aperture_.Center.X Then
                    mcp.ROICenterXDoubleTextBox.Value = aperture_.Center.X
                    mcp.ROICenterXDoubleTextBox_ValueChanged(mcp.ROICenterXDoubleTextBox.Value)
                End If
                If Not mcp.ROISizeXDoubleTextBox.Value = aperture_.Width Then
                    mcp.ROISizeXDoubleTextBox.Value = aperture_.Width
                    mcp.ROISizeXDoubleTextBox_ValueChanged(mcp.ROISizeXDoubleTextBox.Value)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Moves the top edge while the bottom stays put, using the same bottom = Top - Height
        ''' convention as the report code. For example, top 5 and height 4 (bottom 1), set to 7: the
        ''' height becomes 7 - 5 + 4 = 6, the top becomes 7, the bottom stays 7 - 6 = 1 and the
        ''' center Y becomes 4.
        ''' </summary>
        Friend WriteOnly Property Top() As Double
            Set(ByVal Value As Double)
                Dim aperture_ As Aperture.ApertureBase = GetAperture(Nothing)
                aperture_.Anchor = AnchorType.TopLeft
                aperture_.Height = Value - aperture_.Top + aperture_.Height
                aperture_.Top = Value
                If Not mcp.ROICenterYDoubleTextBox.Value = aperture_.Center.Y Then
                    mcp.ROICenterYDoubleTextBox.Value = aperture_.Center.Y
                    mcp.ROICenterYDoubleTextBox_ValueChanged(mcp.ROICenterYDoubleTextBox.Value)
                End If
                If Not mcp.ROISizeYDoubleTextBox.Value = aperture_.Height Then
                    mcp.ROISizeYDoubleTextBox.Value = aperture_.Height
                    mcp.ROISizeYDoubleTextBox_ValueChanged(mcp.ROISizeYDoubleTextBox.Value)
                End If
            End Set
        End Property

#End Region ' Fields

    End Class

#End Region ' Region of Interest class

#End Region ' Region of Interest

#Region " Declarations "
#Region " Member Variables "

#End Region ' Member Variables

#Region " Controls "

#End Region ' Controls
#End Region ' Declarations
#Region " Methods "

#Region " Report functions "

    ''' <summary>
    ''' Writes a whole text report. It initializes the file and header, sorts the displays into
    ''' per-kind lists, writes one section per kind, then the ROI and camera-settings sections, and
    ''' closes the file. Each list maps a display's caption to its position in mSControlObject. Any
    ''' failing step returns False at once, before CloseTextFile is reached. Two displays with the
    ''' same caption and kind make SortedList.Add throw; the general handler catches that and the
    ''' build fails.
    ''' </summary>
    Private Function ReportBuildTextFile(ByVal HeaderInfo As Report.strcHeaderInfo) As Boolean
        Dim i As Integer = 0
        Dim oInfoText As New Report.strcReportGetInfoText
        Dim DisplaySortedList, NumericDataSortedList, GaussianFitsSortedList, TopHatFitsSortedList As SortedList
        Dim ThreeDGraphSortedList, ProfileGraphSortedList As SortedList
        Dim BeamWanderSortedList, MSquareSortedList As SortedList
        Dim SortedListObject As Object

        DisplaySortedList = New SortedList
        ThreeDGraphSortedList = New SortedList
        NumericDataSortedList = New SortedList
        GaussianFitsSortedList = New SortedList
        TopHatFitsSortedList = New SortedList
        ProfileGraphSortedList = New SortedList
        BeamWanderSortedList = New SortedList
        MSquareSortedList = New SortedList
        'Init report with path
        If mReportText.InitReport() = 0 Then Return False
        'Create header
        If mReportText.CreateHeader(HeaderInfo) = 0 Then Return False
        'build displays report info
        For i = 0 To mSControlObject.Count - 1
            ' The Try wraps each display on its own. A list entry that is not a Display raises
            ' InvalidCastException, which is logged and fails the build without a dialog.
            Try
                SortedListObject = mSControlObject.GetByIndex(i)
                Dim disp As Display = CType(SortedListObject, Display)
                ' A performance report lists every display of a known kind. Displays of any other
                ' type are skipped silently.
                If mReportSettings.ReportType = Report.ReportTypeEnum.Full Then
                    If TypeOf disp Is TwoDPicture Then
                        DisplaySortedList.Add(disp.Text, i)
                    ElseIf TypeOf disp Is CWAX3DGraph Then
                        ThreeDGraphSortedList.Add(disp.Text, i)
                    ElseIf TypeOf disp Is ResultsTable Then
                        NumericDataSortedList.Add(disp.Text, i)
                    ElseIf TypeOf disp Is CWAXGaussianFit Then
                        GaussianFitsSortedList.Add(disp.Text, i)
                    ElseIf TypeOf disp Is CWAXTopHatFit Then
                        TopHatFitsSortedList.Add(disp.Text, i)
                    ElseIf TypeOf disp Is CWAXProfileGraph Then
                        ProfileGraphSortedList.Add(disp.Text, i)
                    ElseIf TypeOf disp Is BeamWander Then
                        BeamWanderSortedList.Add(disp.Text, i)
                    ElseIf TypeOf disp Is MSquare Then
                        MSquareSortedList.Add(disp.Text, i)
                    End If
                Else
                    'This object is a pass/fail report, the text data may be included
                    If disp.ReportGetInfoText(mReportSettings, oInfoText) Then

                        If TypeOf disp Is TwoDPicture Then
                            DisplaySortedList.Add(disp.Text, i)
                        ElseIf TypeOf disp Is CWAX3DGraph Then
                            ThreeDGraphSortedList.Add(disp.Text, i)
                        ElseIf TypeOf disp Is ResultsTable Then
                            NumericDataSortedList.Add(disp.Text, i)
                        ElseIf TypeOf disp Is CWAXGaussianFit Then
                            GaussianFitsSortedList.Add(disp.Text, i)
                        ElseIf TypeOf disp Is CWAXTopHatFit Then
                            TopHatFitsSortedList.Add(disp.Text, i)
                        ElseIf TypeOf disp Is CWAXProfileGraph Then
                            ProfileGraphSortedList.Add(disp.Text, i)
                        ElseIf TypeOf disp Is BeamWander Then
                            BeamWanderSortedList.Add(disp.Text, i)
                        ElseIf TypeOf disp Is MSquare Then
                            MSquareSortedList.Add(disp.Text, i)
                        End If
                    End If
                End If
            Catch ExcepInvalidCast As InvalidCastException
                If LogErrors And LogExceptions Then
                    LogExceptionToErrorLog(ExcepInvalidCast, Me, "ReportBuildTextFile 1")
                End If
                Return False
            Catch Excep As Exception
                If LogErrors And LogExceptions Then
                    LogExceptionToErrorLog(Excep, Me, "ReportBuildTextFile 2")
                End If
                If ShowDialogOnError Then
                    MessageBox.Show(Excep.Message)
                End If
                Return False
            End Try
        Next i

        ' The order of these calls sets the order of sections in the file. Each helper writes its
        ' heading only when at least one display qualifies, so empty kinds leave no trace.
        If ReportBuildSectionTextPart("2D Displays", DisplaySortedList) = False Then Return False
        If ReportBuildSectionTextPart("Numeric Data", NumericDataSortedList) = False Then Return False
        If ReportBuildSectionTextPart("Gaussian Fits", GaussianFitsSortedList) = False Then Return False
        If ReportBuildSectionTextPart("Top Hat Fits", TopHatFitsSortedList) = False Then Return False
        If ReportBuildSectionTextPart("Beam Wander", BeamWanderSortedList) = False Then Return False
        If ReportBuildSectionTextPart("MSquare", MSquareSortedList) = False Then Return False


        ' The heading always goes through mReportText, while the body picks its writer by
        ' ReportFormat.
        If RegionOfInterest.Enabled Then
            If mReportText.AddSection("Region of Interest") = 0 Then Return False
            ReportBuildRegionOfInterestTextPart()
        End If

        ' The return value of ReportBuildControlPanelTextPart is not checked. The base class's
        ' False therefore does not abort the report, and a derived panel may write its settings
        ' here.
        If mReportSettings.bIncludeCameraSettings Then
            If mReportText.AddSection("Camera Settings") = 0 Then Return False
            ReportBuildControlPanelTextPart()
        End If

        'Close file
        If mReportText.CloseTextFile() = 0 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Adds a heading and the displays' images only for a non-empty list. The heading's writer is
    ''' chosen by FileType, but the images always go to mReportHtml. The result of
    ''' ReportBuildGraphicPart is ignored, so this returns False only when the heading fails.
    ''' </summary>
    Private Function ReportBuildSectionGraphicPart(ByVal strSection As String, ByVal DisplayList As SortedList) As Boolean
        If DisplayList.Count > 0 Then
            If mReportSettings.FileType = Report.ReportFileEnum.Mht Then
                If mReportHtml.AddSection(strSection) = 0 Then Return False
            Else
                If mReportText.AddSection(strSection) = 0 Then Return False
            End If
            ReportBuildGraphicPart(DisplayList)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Filters a kind's list a second time. A display is kept when ReportGetInfoText returns True
    ''' and it either has text or asks for a "no info" line. The values passed on are still
    ''' positions in mSControlObject. An empty result writes nothing and still returns True.
    ''' ReportGetInfoText runs again in ReportBuildTextPart, so a display must answer the same both
    ''' times.
    ''' </summary>
    Private Function ReportBuildSectionTextPart(ByVal strSection As String, ByVal DisplayList As SortedList) As Boolean

        Dim i, nDisplay As Integer
        Dim SortedListObject As Object
        Dim DisplaySortedList As New SortedList
        nDisplay = 0
        i = 0
        Dim oInfoText As New Report.strcReportGetInfoText

        For i = 0 To DisplayList.Count - 1
            Try
                SortedListObject = DisplayList.GetByIndex(i)
                ' The stored value is the display's position, not its caption.
                nDisplay = CInt(SortedListObject)
                SortedListObject = mSControlObject.GetByIndex(nDisplay)
                Dim disp As Display = CType(SortedListObject, Display)
                If disp.ReportGetInfoText(mReportSettings, oInfoText) Then
                    If oInfoText.bDisplayInfoExist Then
                        DisplaySortedList.Add(disp.Text, nDisplay)
                    ElseIf oInfoText.bWriteNoinfo Then
                        DisplaySortedList.Add(disp.Text, nDisplay)
                    End If
                End If
            Catch ExcepInvalidCast As InvalidCastException
                If LogErrors And LogExceptions Then
                    LogExceptionToErrorLog(ExcepInvalidCast, Me, "ReportBuildSectionTextPart 1")
                End If
                Return False
            Catch Excep As Exception
                If LogErrors And LogExceptions Then
                    LogExceptionToErrorLog(Excep, Me, "ReportBuildSectionTextPart 2")
                End If
                If ShowDialogOnError Then
                    MessageBox.Show(Excep.Message)
                End If
                Return False
            End Try
        Next i

        If DisplaySortedList.Count > 0 Then
            If mReportSettings.FileType = Report.ReportFileEnum.Mht Then
                If mReportHtml.AddSection(strSection) = 0 Then Return False
            Else
                If mReportText.AddSection(strSection) = 0 Then Return False
            End If
            ReportBuildTextPart(DisplaySortedList)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Asks each display to render its images into the HTML writer's temporary folder. It then adds
    ''' the display's name, its images and a blank line. Displays that return False are left out
    ''' without failing. Any exception fails the whole part.
    ''' </summary>
    Private Function ReportBuildGraphicPart(ByVal DisplayList As SortedList) As Boolean

        Dim i, nDisplay As Integer
        Dim SortedListObject As Object
        Dim ImageList As SortedList
        nDisplay = 0
        i = 0
        ImageList = New SortedList
        For i = 0 To DisplayList.Count - 1
            Try
                SortedListObject = DisplayList.GetByIndex(i)
                nDisplay = CInt(SortedListObject)
                SortedListObject = mSControlObject.GetByIndex(nDisplay)
                Dim disp As Display = CType(SortedListObject, Display)
                ' Cleared before every display, so one display's images are never repeated under
                ' the next name.
                ImageList.Clear()
                If disp.ReportGetInfoGraphical(mReportHtml.GetTmpDirPath(), ImageList) Then
                    mReportHtml.AddName(disp.Text)
                    mReportHtml.AddImageList(ImageList)
                    mReportHtml.AddBlankLines(1)
                End If
            Catch ExcepInvalidCast As InvalidCastException
                If LogErrors And LogExceptions Then
                    LogExceptionToErrorLog(ExcepInvalidCast, Me, "ReportBuildGraphicPart 1")
                End If
                Return False
            Catch Excep As Exception
                If LogErrors And LogExceptions Then
                    LogExceptionToErrorLog(Excep, Me, "ReportBuildGraphicPart 2")
                End If
                If ShowDialogOnError Then
                    MessageBox.Show(Excep.Message)
                End If
                Return False
            End Try
        Next i
        ImageList.Clear()
        mReportHtml.AddBlankLines(2)
        Return True
    End Function

    ''' <summary>
    ''' Writes each display's title and then its text, one report line per CR-separated piece.
    ''' Pieces that are empty after trimming are dropped, but kept lines are written untrimmed. For
    ''' example, "a" CR CR "  b" CR splits into "a", "", "  b", "", so "a" and "  b" are written.
    ''' With CR LF text the LF stays at the start of the next piece; it counts only for the
    ''' emptiness test.
    ''' </summary>
    Private Function ReportBuildTextPart(ByVal DisplayList As SortedList) As Boolean

        Dim i, nDisplay As Integer
        Dim SortedListObject As Object
        Dim oInfoText As New Report.strcReportGetInfoText
        Dim strBlankLine As String = ControlChars.Cr
        nDisplay = 0
        i = 0

        For i = 0 To DisplayList.Count - 1
            Try
                SortedListObject = DisplayList.GetByIndex(i)
                nDisplay = CInt(SortedListObject)
                SortedListObject = mSControlObject.GetByIndex(nDisplay)
                Dim disp As Display = CType(SortedListObject, Display)
                If disp.ReportGetInfoText(mReportSettings, oInfoText) Then
                    'The object has info to report
                    If mReportSettings.FileType = Report.ReportFileEnum.Mht Then
                        mReportHtml.AddName(oInfoText.strTitle)
                    Else
                        mReportText.AddName(oInfoText.strTitle)
                    End If
                    If oInfoText.bDisplayInfoExist Then
                        Dim arrayTextLines() As String
                        Dim nLine As Integer
                        Dim strLine As String
                        arrayTextLines = oInfoText.strDisplayText.Split( _
                            CChar(strBlankLine))
                        For nLine = 0 To arrayTextLines.Length - 1
                            strLine = arrayTextLines(nLine)
                            strLine = strLine.Trim
                            If strLine <> "" Then
                                If mReportSettings.FileType = Report.ReportFileEnum.Mht Then
                                    mReportHtml.AddFormatedTextLine(arrayTextLines(nLine))
                                Else
                                    mReportText.AddTextLine(arrayTextLines(nLine))
                                End If
                            End If
                        Next
                    ElseIf oInfoText.bWriteNoinfo Then
                        If mReportSettings.ReportType = Report.ReportTypeEnum.Full Then
                            If mReportSettings.FileType = Report.ReportFileEnum.Mht Then
                                mReportHtml.AddTextLine("No readouts displayed")
                            Else
                                mReportText.AddTextLine("No readouts displayed")
                            End If
                        End If
                    End If
                    ' Each display is followed by one blank line in HTML and two in text, and the
                    ' whole part ends with two more in either format.
                    If mReportSettings.FileType = Report.ReportFileEnum.Mht Then
                        mReportHtml.AddBlankLines(1)
                    Else
                        mReportText.AddBlankLines(2)
                    End If
                End If
            Catch ExcepInvalidCast As InvalidCastException
                If LogErrors And LogExceptions Then
                    LogExceptionToErrorLog(ExcepInvalidCast, Me, "ReportBuildTextPart 1")
                End If
                Return False
            Catch Excep As Exception
                If LogErrors And LogExceptions Then
                    LogExceptionToErrorLog(Excep, Me, "ReportBuildTextPart 2")
                End If
                If ShowDialogOnError Then
                    MessageBox.Show(Excep.Message)
                End If
                Return False
            End Try
        Next i
        If mReportSettings.FileType = Report.ReportFileEnum.Mht Then
            mReportHtml.AddBlankLines(2)
        Else
            mReportText.AddBlankLines(2)
        End If
        Return True
    End Function

    ''' <summary>
    ''' A hook for derived panels to add screenshots of their settings tabs. The base adds nothing
    ''' and returns False.
    ''' </summary>
    Protected Overridable Function ReportBuildControlPanelGraphicPart() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' A hook for derived panels to write their settings as text. The base writes nothing and
    ''' returns False, a result the caller ignores.
    ''' </summary>
    Protected Overridable Function ReportBuildControlPanelTextPart() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Screenshots the ROI tab into the HTML temporary folder and adds it under key 0. If the tab
    ''' is absent or the capture fails, an empty list is still passed to AddImageList and three
    ''' blank lines follow. This method always returns True.
    ''' </summary>
    Protected Function ReportBuildRegionOfInterestGraphicPart() As Boolean
        Dim RegionOfInterestdescription As Report.strcImageDescription = New Report.strcImageDescription
        Dim DisplaySortedList As New SortedList
        Dim bInfoExists As Boolean
        Dim nCountSection As Integer
        nCountSection = 0
        ReportGetTabInfoGraphical(ControlPanel.TabPageType.RegionOfInterestTabPage, _
            bInfoExists, mReportHtml.GetTmpDirPath(), RegionOfInterestdescription)
        If bInfoExists Then
            DisplaySortedList.Add(nCountSection, RegionOfInterestdescription)
        End If
        mReportHtml.AddImageList(DisplaySortedList)
        DisplaySortedList.Clear()
        mReportHtml.AddBlankLines(3)
        Return True
    End Function

    ''' <summary>
    ''' Writes the ROI center and size from the boxes' displayed Text, so the numbers appear exactly
    ''' as formatted in the panel. The layout follows mReportSettings.ReportFormat: padded text
    ''' lines or an HTML table. This method always returns True.
    ''' </summary>
    Private Function ReportBuildRegionOfInterestTextPart() As Boolean

        Dim row As String
        Dim Font As String
        Dim arrayTextLines() As String
        Dim nLine As Integer
        Dim strLine As String
        Dim Separator As String = ControlChars.Quote
        Dim Space As String = "&nbsp;&nbsp;"
        Dim nMaxLength As Integer = 24
        Dim LineSeparator As Char = ControlChars.Cr
        Dim aperture_ As Aperture.ApertureBase = RegionOfInterest.GetAperture(Nothing)
        Dim left As Double = aperture_.Left
        Dim right As Double = aperture_.Left + aperture_.Width
        Dim top As Double = aperture_.Top
        Dim bottom As Double = aperture_.Top - aperture_.Height

        If mReportSettings.ReportFormat = Report.ReportFormatEnum.Text Then

            ' Each label is padded by Util.CompleteWithBlank to nMaxLength so that the values line
            ' up in a column. Every row ends in CR so the split below can separate them.
            row = Util.CompleteWithBlank("Center Location X (mm)", nMaxLength, True) + _
                ROICenterXDoubleTextBox.Text + ControlChars.Cr
            row = row + Util.CompleteWithBlank("Center Location Y (mm)", nMaxLength, True) + _
                ROICenterYDoubleTextBox.Text + ControlChars.Cr
            row = row + Util.CompleteWithBlank("Size X (mm)", nMaxLength, True) + _
                ROISizeXDoubleTextBox.Text + ControlChars.Cr
            row = row + Util.CompleteWithBlank("Size Y (mm)", nMaxLength, True) + _
                ROISizeYDoubleTextBox.Text + ControlChars.Cr
            ' The final CR leaves an empty last piece, which the blank test drops.
            arrayTextLines = row.Split(LineSeparator)
            For nLine = 0 To arrayTextLines.Length - 1
                row = arrayTextLines(nLine) 'Cut all the leading and trailing blank spaces
                row = row.Trim
                If row <> "" Then 'Only put on the file lines different from blank
                    mReportText.AddTextLine(arrayTextLines(nLine))
                End If
            Next
            mReportText.AddBlankLines(3)

        Else 'Format HTML
            ' Separator is a double quote, used to quote the attribute values. Space puts two
            ' non-breaking spaces between a label and its value.
            Font = "<font face=" & Separator & "Arial" & Separator & " size=" & Separator & "2" & Separator & ">"
            row = "<table border=" & Separator & "0" & Separator & ">" & ControlChars.Cr
            row = row & "  <tr>" & ControlChars.Cr
            row = row & "    <td>" & Font & "Center Location X (mm)" & Space & "</td>" & ControlChars.Cr
            row = row & "    <td>" & Font & ROICenterXDoubleTextBox.Text & "</td>" & ControlChars.Cr
            row = row & "  </tr>" & ControlChars.Cr
            row = row & "  <tr>" & ControlChars.Cr
            row = row & "    <td>" & Font & "Center Location Y (mm)" & Space & "</td>" & ControlChars.Cr
            row = row & "    <td>" & Font & ROICenterYDoubleTextBox.Text & "</td>" & ControlChars.Cr
            row = row & "  </tr>" & ControlChars.Cr
            row = row & "  <tr>" & ControlChars.Cr
            row = row & "    <td>" & Font & "Size X (mm)" & Space & "</td>" & ControlChars.Cr
            row = row & "    <td>" & Font & ROISizeXDoubleTextBox.Text & "</td>" & ControlChars.Cr
            row = row & "  </tr>" & ControlChars.Cr
            row = row & "  <tr>" & ControlChars.Cr
            row = row & "    <td>" & Font & "Size Y (mm)" & Space & "</td>" & ControlChars.Cr
            row = row & "    <td>" & Font & ROISizeYDoubleTextBox.Text & "</td>" & ControlChars.Cr
            row = row & "  </tr>" & ControlChars.Cr
            ' The table ends in CR LF. Splitting on CR leaves a piece holding only LF, which trims
            ' to empty and is dropped.
            row = row & "</table>" & ControlChars.Cr & ControlChars.Lf
            arrayTextLines = row.Split(LineSeparator)
            For nLine = 0 To arrayTextLines.Length - 1
                strLine = arrayTextLines(nLine) 'Cut all the leading and trailing blank spaces
                strLine = strLine.Trim
                If strLine <> "" Then 'Only put on the file lines different from blank
                    mReportHtml.AddFormatedTextLine(arrayTextLines(nLine))
                End If
            Next
            mReportHtml.AddBlankLines(3)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Turns the writer's zero failure code into False.
    ''' </summary>
    Private Function ReportBuildMhtFile() As Boolean
        If mReportHtml.CreateMhtFile() = 0 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Fills the header's camera name, title and version. Camera models not listed leave
    ''' strCameraType untouched, and report types other than the two listed leave strTitle
    ''' untouched. The version uses the running assembly's major number and a two-digit minor, so
    ''' version 3.5 becomes "BeamStar 3.05".
    ''' </summary>
    Protected Sub ReportFillHeaderInfo(ByRef HeaderInfo As Report.strcHeaderInfo, _
        ByVal ReportSettings As Report.strcReportSettings)

        If mVideoSource.Model = Global.CameraModel.BC101 Then
            HeaderInfo.strCameraType = "BC101"
        ElseIf mVideoSource.Model = Global.CameraModel.BC102 Then
            HeaderInfo.strCameraType = "BC102"
        ElseIf mVideoSource.Model = Global.CameraModel.BC103 Then
            HeaderInfo.strCameraType = "BC103"
        ElseIf mVideoSource.Model = Global.CameraModel.BC201 Then
            HeaderInfo.strCameraType = "BC201"
        ElseIf mVideoSource.Model = Global.CameraModel.SP503U Then
            HeaderInfo.strCameraType = "SP503U"
        ElseIf mVideoSource.Model = Global.CameraModel.SP620U Then
            HeaderInfo.strCameraType = "SP620U"
        End If

        If ReportSettings.ReportType = Report.ReportTypeEnum.Full Then
            HeaderInfo.strTitle = "Performance Report"
        ElseIf ReportSettings.ReportType = Report.ReportTypeEnum.Pass_Fail Then
            HeaderInfo.strTitle = "Pass/Fail Report"
        End If

        Dim executingAssembly As System.Reflection.Assembly = _
            System.Reflection.Assembly.GetExecutingAssembly()

        Dim assemblyName As System.Reflection.AssemblyName = _
            executingAssembly.GetName()

        Dim version As Version = assemblyName.Version

        HeaderInfo.strVersion = "BeamStar " & version.Major.ToString() & "." _
            & version.Minor.ToString("d2")
    End Sub

    ''' <summary>
    ''' Screenshots a settings tab as a PNG in strPath. The tab is captured only if TabControl1
    ''' currently holds it, and this call leaves that tab selected. A missing tab or an unknown type
    ''' returns True with both flags False. A failure returns False with both flags reset. The file
    ''' name is "Control_Panel " plus the tab text with spaces made underscores, so a tab titled
    ''' "Video" gives Control_Panel_Video.png.
    ''' </summary>
    Public Function ReportGetTabInfoGraphical(ByVal tabtype As TabPageType, _
        ByRef bInfoExists As Boolean, ByVal strPath As String, _
        ByRef PanelImageDescription As Report.strcImageDescription) As Boolean
        Dim tmp As Bitmap
        Dim imageFormat As System.Drawing.Imaging.ImageFormat = System.Drawing.Imaging.ImageFormat.Png
        Try
            bInfoExists = False
            PanelImageDescription.bExists = False

            If tabtype = TabPageType.CameraFormatTabPage Then
                If Me.TabControl1.Controls.Contains(Me.CameraFormatTabPage) Then
                    bInfoExists = True
                    PanelImageDescription.bExists = True
                    Me.TabControl1.SelectedTab = Me.CameraFormatTabPage
                End If
            ElseIf tabtype = TabPageType.CameraExposureTabPage Then
                If Me.TabControl1.Controls.Contains(Me.CameraExposureTabPage) Then
                    bInfoExists = True
                    PanelImageDescription.bExists = True
                    Me.TabControl1.SelectedTab = Me.CameraExposureTabPage
                End If
            ElseIf tabtype = TabPageType.RegionOfInterestTabPage Then
                If Me.TabControl1.Controls.Contains(Me.RegionOfInterestTabPage) Then
                    bInfoExists = True
                    PanelImageDescription.bExists = True
                    Me.TabControl1.SelectedTab = Me.RegionOfInterestTabPage
                End If
            ElseIf tabtype = TabPageType.VideoTabPage Then
                If Me.TabControl1.Controls.Contains(Me.VideoTabPage) Then
                    bInfoExists = True
                    PanelImageDescription.bExists = True
                    Me.TabControl1.SelectedTab = Me.VideoTabPage
                End If
            ElseIf tabtype = TabPageType.NoiseTabPage Then
                If Me.TabControl1.Controls.Contains(Me.NoiseTabPage) Then
                    bInfoExists = True
                    PanelImageDescription.bExists = True
                    Me.TabControl1.SelectedTab = Me.NoiseTabPage
                End If
            End If

            If bInfoExists = False Then Return True
            ' Focus and a synchronous Refresh make the newly selected page paint before its window
            ' is captured.
            Me.Focus()
            Me.Activate() ' to the front, as Focus does under Windows (see Util.CaptureWindowInside)
            Util.DoEventsWithDisplaysFrozen(Me.MdiParent)
            Me.TabControl1.Refresh()
            tmp = Util.CaptureWindow(Me.TabControl1.SelectedTab.Handle)
            Dim strFileName As String = "Control_Panel " & Me.TabControl1.SelectedTab.Text
            strFileName = strFileName.Replace(" ", "_")
            PanelImageDescription.strImageName = strFileName & ".png"
            PanelImageDescription.nWidth = tmp.Width
            PanelImageDescription.nHeight = tmp.Height
            ' Through a stream: a file name given to Save reaches Mono's native GDI+ without its
            ' path mapping, so the backslashes in the name would not separate folders.
            Using str As New IO.FileStream(strPath & "\" & strFileName & ".png", IO.FileMode.Create)
                tmp.Save(str, imageFormat)
            End Using
        Catch ExcepIO As System.IO.IOException
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ExcepIO, Me, "ReportGetTabInfoGraphical 1")
            End If
            bInfoExists = False
            PanelImageDescription.bExists = False
            Return False
        Catch Excep As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(Excep, Me, "ReportGetTabInfoGraphical 2")
            End If
            bInfoExists = False
            PanelImageDescription.bExists = False
            Return False
        End Try
        Return True
    End Function

#End Region ' Report functions

    ''' <summary>
    ''' Calls ApplyMasterSettings on the displays of five kinds; all others are left alone. The
    ''' first exception stops the loop for the remaining displays and is only logged.
    ''' </summary>
    Public Function ApplyMasterSettingsToAllDisplays( _
      Optional ByVal bStartup As Boolean = False)
        Try
            Dim i As Integer = 0
            Dim oDictEnum As System.Collections.IDictionaryEnumerator = _
                Me.mSControlObject.GetEnumerator
            While oDictEnum.MoveNext
                Dim o As Object = oDictEnum.Current
                ' Current is a DictionaryEntry. The late-bound .value picks out the display stored
                ' against the key.
                Dim TheDisplay As Display = o.value
                If TypeOf TheDisplay Is TwoDPicture Or _
                   TypeOf TheDisplay Is ResultsTable Or _
                   TypeOf TheDisplay Is CWAXGaussianFit Or _
                   TypeOf TheDisplay Is CWAXTopHatFit Or _
                   TypeOf TheDisplay Is CWAXProfileGraph Then
                    TheDisplay.ApplyMasterSettings(bStartup)
                End If
            End While
        Catch Excep As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(Excep, Me, _
                    "ApplyMasterSettingsToAllDisplays")
            End If
        End Try
    End Function

    ''' <summary>
    ''' Setting TopMost and then clearing it raises the MDI parent above other windows without
    ''' leaving it pinned on top. This throws NullReferenceException if the panel has no MdiParent.
    ''' </summary>
    Public Sub BringApplicationToFront()
        Me.MdiParent.TopMost = True
        Me.MdiParent.Activate()
        Me.MdiParent.TopMost = False
    End Sub


#End Region ' Methods

End Class
