Partial Friend Class ResultsTable
    Inherits CALVATRA.Display

    'Automation controllable ResultsTable

    Protected Overrides Sub Startup()
        ' Implicit conversion of the base class's property page to the concrete tab page, so its
        ' TotalPowerCheckBox can be read below.
        Dim ResultsTablePp As ResultsTableTabPage = mPropertyPage
        Dim i As Integer
        Dim j As Integer

        ' Layout is suspended while about a hundred controls are positioned and added, and resumed
        ' with False so no immediate layout pass is forced.
        Me.SuspendLayout()

        mTotalPowerTB.Width = 52
        mTotalPowerTB.MinValue = 0.000000000001
        ' Added before any grid label, so the text box gets the lowest index in Controls and
        ' therefore sits in front of the labels when shown over cell (1,2).
        Me.Controls.AddRange(New Control() {mTotalPowerTB})
        mTotalPowerTB.Hide()

        ' setup each measurement/result
        For j = mGrid.GetLowerBound(0) To mGrid.GetUpperBound(0)
            For i = mGrid.GetLowerBound(1) To mGrid.GetUpperBound(1)
                mGrid(j, i) = New Label
            Next
        Next

        mTotalPowerTB.TabIndex = 0
        mGrid(0, 0).TabIndex = 1
        'Locate and size labels:
        For j = 0 To mGridHeight
            mGrid(j, 0).Location = New System.Drawing.Point(mTableLeft, mTableTop + j * mCellHeight)
            mGrid(j, 0).Size = New System.Drawing.Size(mColumn1Width, mCellHeight)

            For i = 1 To 5
                mGrid(j, i).Location = New System.Drawing.Point(mTableLeft + mColumn1Width + ((i - 1) * mCellWidth), mTableTop + (j * mCellHeight))
                mGrid(j, i).Size = New System.Drawing.Size(mCellWidth, mCellHeight)
            Next

            ' Column 5 keeps the location set in the loop above and is only given its own width
            ' here, which is why columns 6 and later use the (i - 2) offset.
            mGrid(j, 5).Size = New System.Drawing.Size(m5CellWidth, mCellHeight)

            For i = 6 To mGridWidth
                mGrid(j, i).Location = New System.Drawing.Point(mTableLeft + mColumn1Width + m5CellWidth + ((i - 2) * mCellWidth), mTableTop + (j * mCellHeight))
                mGrid(j, i).Size = New System.Drawing.Size(mCellWidth, mCellHeight)
            Next i
        Next j
        'Add to controls array:
        Dim ControlArray(mGrid.GetLength(0) * mGrid.GetLength(1)) As Label
        For j = mGrid.GetLowerBound(0) To mGrid.GetUpperBound(0)
            For i = mGrid.GetLowerBound(1) To mGrid.GetUpperBound(1)
                ControlArray(mGrid.GetLength(1) * j + i) = mGrid(j, i)
            Next i
        Next j
        Me.Controls.AddRange(ControlArray)

        'Save array size
        i = mGrid.GetLowerBound(1)
        j = mGrid.GetLowerBound(0)

        ' totalpower state
        mTotalPowerState = ResultsTablePp.TotalPowerCheckBox.Checked
        ' total power overdrive by for sign clicks (Camera only)
        If mTotalPowerState Then
            ' Only camera sources get the click handler, so for other video sources the
            ' total-power cell cannot be edited.
            If TypeOf mVideoSource Is CALVATRA.Video.Camera Then
                ' enable total power reading
                AddHandler mGrid(1, 2).Click, AddressOf TotalPowerClicked
            End If
        End If

        Me.ResumeLayout(False)

        ' When the display runs on its own thread, Cycle runs on a background, lowest-priority
        ' thread; the continue flag is set before Start so it is already true when the thread
        ' first runs.
        If mIndependentThread Then
            'Create a new thread and start it
            Me.mContinueThread = True
            mStart = New Threading.ThreadStart(AddressOf Cycle)
            mThread = New Threading.Thread(mStart)
            mThread.Name = "calvatraResultsTableUpdate"
            mThread.IsBackground = True
            mThread.Priority = Threading.ThreadPriority.Lowest
            If LogErrors And LogThreadInfo Then LogEventToErrorLog("Next line starts thread ""calvatraResultsTableUpdate""", Me, "ResultsTable_Load")
            mThread.Start()
            If LogErrors And LogThreadInfo Then LogEventToErrorLog("Previous line started thread ""calvatraResultsTableUpdate""", Me, "ResultsTable_Load")
        End If

        ' Must follow label creation; each label then forwards its MouseDown to the form's handler
        ' so a click anywhere in the grid focuses the table.
        AddMouseDownEventHandlerToGrid()

        'Start thread to activate this window
        mActivateMe = New Threading.Thread(AddressOf ActivateMe)
        mActivateMe.Name = "calvatraResultsTableActivate"
        mActivateMe.IsBackground = True
        If LogErrors And LogThreadInfo Then LogEventToErrorLog("Next line starts thread ""calvatraResultsTableActivate""", Me, "ResultsTable_Load")
        mActivateMe.Start()
        If LogErrors And LogThreadInfo Then LogEventToErrorLog("Previous line started thread ""calvatraResultsTableActivate""", Me, "ResultsTable_Load")
        ' Queues the first refresh of the grid after all controls and threads are in place.
        StartDelayedUpdate()
    End Sub

    Private Sub mPp_CheckboxChecked() Handles mPp.CheckboxChecked
        mnCheckboxChanged = mnCheckboxChanged + 1
        'Reset logdata flag
        Me.LogData = False
        StartDelayedUpdate()
    End Sub

    Private Sub mSupervisor_RegionOfInterestChangedEvent() Handles mSupervisor.RegionOfInterestChangedEvent
        StartDelayedUpdate()
    End Sub

    ''' <summary>
    ''' Clears a cell's text and restores the default colour, leaving the label in place.
    ''' </summary>
    Private Sub RestoreToDefault(ByVal l As Label)
        l.Text = ""
        l.ForeColor = mDefContCol
    End Sub

    ''' <summary>
    ''' Places the editor exactly over cell (1,2) with the cell's current number, then focuses it so
    ''' typing goes straight into it.
    ''' </summary>
    Private Sub TotalPowerClicked(ByVal sender As Object, ByVal e As EventArgs)
        'Total power selected update location of textbox and its value
        mTotalPowerTB.Location = mGrid(1, 2).Location
        ' The editor is not shown when the cell text is empty or not a number in the current
        ' culture, such as before the first reading is shown.
        Dim cellValue As Double
        If Not Double.TryParse(mGrid(1, 2).Text, cellValue) Then Return  'cells seem to be a string
        mTotalPowerTB.Value = cellValue
        mTotalPowerTB.Show()
        mTotalPowerTB.Focus()
    End Sub

    Private Sub mTotalPowerTB_ValueChanged(ByVal value As Double) Handles mTotalPowerTB.ValueChanged
        'CalibrateTotalPower expects mW as input 
        If Not IsNothing(mCamera) Then mCamera.CalibrateTotalPower(value / 1000, 0.007)
        mTotalPowerTB.Hide()
    End Sub

    ''' <summary>
    ''' Losing focus hides the editor without calibrating, so only a committed ValueChanged reaches
    ''' the camera.
    ''' </summary>
    Private Sub mTotalPowerTB_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTotalPowerTB.LostFocus
        mTotalPowerTB.Hide()
    End Sub

    ''' <summary>
    ''' Also wired to every grid label; taking focus here pulls it off the total-power editor, whose
    ''' LostFocus then hides it.
    ''' </summary>
    Private Sub ResultsTable_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Same focus behaviour for clicks on this label.
    ''' </summary>
    Private Sub ZeroBackgroundLabel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ZeroBackgroundLabel.MouseDown
        Me.Focus()
    End Sub

#Region "Public Settable(R/W) Automation Methods/Properties/Functions for ResultsTable  "

    ''' <summary>
    ''' Unknown keys return False. Per-axis keys need both the measurement checkbox and the axis
    ''' checkbox: FourSigmaXCheckBox with four-sigma checked and mAxisAligned not XY returns the
    ''' ellipse-major checkbox state.
    ''' </summary>
    Public Function AutomGetControlIsChecked(ByVal strCheckBox As String) As Boolean
        Dim bVar As Boolean = False

        Select Case strCheckBox
            Case "CentroidCheckBox"
                bVar = mPp.CentroidCheckBox.Checked
            Case "PeakCheckBox"
                bVar = mPp.PeakCheckBox.Checked
            Case "LocationXCheckBox"
                bVar = mPp.LocationXCheckBox.Checked
            Case "LocationYCheckBox"
                bVar = mPp.LocationYCheckBox.Checked
            Case "TotalPowerCheckBox"
                bVar = mPp.TotalPowerCheckBox.Checked
            Case "PeakPowerDensityCheckBox"
                bVar = mPp.PeakPowerDensityCheckBox.Checked
            Case "PeakToAverageCheckBox"
                bVar = mPp.PeakToAverageCheckBox.Checked
            Case "FourSigmaXCheckBox"
                If mPp.FourSigmaCheckBox.Checked = True Then
                    If mAxisAligned = AxisAligned.DefaultXY Then
                        bVar = mPp.XCheckBox.Checked
                    Else
                        bVar = mPp.EllipseMajorCheckBox.Checked
                    End If
                End If
            Case "FourSigmaYCheckBox"
                If mPp.FourSigmaCheckBox.Checked = True Then
                    If mAxisAligned = AxisAligned.DefaultXY Then
                        bVar = mPp.YCheckBox.Checked
                    Else
                        bVar = mPp.EllipseMinorCheckBox.Checked
                    End If
                End If
            Case "KnifeEdgeXCheckBox"
                If mPp.KnifeEdgeCheckBox.Checked = True Then
                    If mAxisAligned = AxisAligned.DefaultXY Then
                        bVar = mPp.XCheckBox.Checked
                    Else
                        bVar = mPp.EllipseMajorCheckBox.Checked
                    End If
                End If
            Case "KnifeEdgeYCheckBox"
                If mPp.KnifeEdgeCheckBox.Checked = True Then
                    If mAxisAligned = AxisAligned.DefaultXY Then
                        bVar = mPp.YCheckBox.Checked
                    Else
                        bVar = mPp.EllipseMinorCheckBox.Checked
                    End If
                End If
            Case "PercentOfPeakXCheckBox"
                If mPp.PercentOfPeakCheckBox.Checked = True Then
                    If mAxisAligned = AxisAligned.DefaultXY Then
                        bVar = mPp.XCheckBox.Checked
                    Else
                        bVar = mPp.EllipseMajorCheckBox.Checked
                    End If
                End If
            Case "PercentOfPeakYCheckBox"
                If mPp.PercentOfPeakCheckBox.Checked = True Then
                    If mAxisAligned = AxisAligned.DefaultXY Then
                        bVar = mPp.YCheckBox.Checked
                    Else
                        bVar = mPp.EllipseMinorCheckBox.Checked
                    End If
                End If
            Case "SettablePercentOfPeakXCheckBox"
                If mPp.SettablePercentOfPeakCheckBox.Checked = True Then
                    If mAxisAligned = AxisAligned.DefaultXY Then
                        bVar = mPp.XCheckBox.Checked
                    Else
                        bVar = mPp.EllipseMajorCheckBox.Checked
                    End If
                End If
            Case "SettablePercentOfPeakYCheckBox"
                If mPp.SettablePercentOfPeakCheckBox.Checked = True Then
                    If mAxisAligned = AxisAligned.DefaultXY Then
                        bVar = mPp.YCheckBox.Checked
                    Else
                        bVar = mPp.EllipseMinorCheckBox.Checked
                    End If
                End If
            Case "SettablePercentOfPeakCheckBox"
                bVar = mPp.SettablePercentOfPeakCheckBox.Checked
            Case "RotationCheckBox"
                ' Rotation reports False in XY mode even when its checkbox is checked.
                bVar = mPp.RotationCheckBox.Checked And (mAxisAligned = AxisAligned.MajorMinor)
        End Select

        Return bVar
    End Function

    ''' <summary>
    ''' Keys differ from AutomGetControlIsChecked for centroid and peak, which are split into X and
    ''' Y location keys here. Unknown keys return 0, which cannot be told apart from a real zero
    ''' result.
    ''' </summary>
    Public Function AutomGetResult(ByVal strCheckBox As String) As Double
        Dim dblResult As Double = 0

        Select Case strCheckBox
            Case "CentroidLocationXCheckBox"
                dblResult = mAutomCentroidLocationX

            Case "CentroidLocationYCheckBox"
                dblResult = mAutomCentroidLocationY

            Case "PeakLocationXCheckBox"
                dblResult = mAutomPeakLocationX

            Case "PeakLocationYCheckBox"
                dblResult = mAutomPeakLocationY

            Case "TotalPowerCheckBox"
                dblResult = mAutomTotalPower

            Case "PeakPowerDensityCheckBox"
                dblResult = mAutomPeakPowerDensity

            Case "FourSigmaXCheckBox"
                dblResult = mAutom4SigmaX

            Case "FourSigmaYCheckBox"
                dblResult = mAutom4SigmaY

            Case "KnifeEdgeXCheckBox"
                dblResult = mAutomKnifeEdgeX

            Case "KnifeEdgeYCheckBox"
                dblResult = mAutomKnifeEdgeY

            Case "PercentOfPeakXCheckBox"
                dblResult = mAutomPercentOfPeakX

            Case "PercentOfPeakYCheckBox"
                dblResult = mAutomPercentOfPeakY

            Case "SettablePercentOfPeakXCheckBox"
                dblResult = mAutomSettablePercentOfPeakX

            Case "SettablePercentOfPeakYCheckBox"
                dblResult = mAutomSettablePercentOfPeakY

            Case "SettablePercentOfPeakCheckBox"
                ' Returns the live property rather than a cached automation field, so it reflects
                ' AutomSetSettablePercentOfPeak at once.
                dblResult = SettablePercentOfPeak

            Case "RotationCheckBox"
                dblResult = mAutomAzimuth
        End Select

        Return dblResult
    End Function

    ''' <summary>
    ''' Sets the property and shows it with one decimal, so 13.53 displays as 13.5; the return value
    ''' is always 1.
    ''' </summary>
    Public Function AutomSetSettablePercentOfPeak(ByVal dValue As Double) As Integer
        Me.SettablePercentOfPeak = dValue
        mPp.SettablePercentOfPeakLabel.Text = dValue.ToString("f1")
        AutomSetSettablePercentOfPeak = 1
    End Function

#End Region
    ''' <summary>
    ''' RemoveHandler must name the same method AddMouseDownEventHandlerToGrid used, or the handler
    ''' stays attached; empty cells are skipped.
    ''' </summary>
    Private Sub RemoveMouseDownEventHandlerFromGrid()
        Dim i, j As Integer

        For i = mGrid.GetLowerBound(0) To mGrid.GetUpperBound(0)
            For j = mGrid.GetLowerBound(1) To mGrid.GetUpperBound(1)
                If Not mGrid(i, j) Is Nothing Then
                    RemoveHandler mGrid(i, j).MouseDown, AddressOf Me.ResultsTable_MouseDown
                End If
            Next
        Next
    End Sub

    Private Sub AddMouseDownEventHandlerToGrid()
        Dim i, j As Integer

        For i = mGrid.GetLowerBound(0) To mGrid.GetUpperBound(0)
            For j = mGrid.GetLowerBound(1) To mGrid.GetUpperBound(1)
                If Not mGrid(i, j) Is Nothing Then
                    AddHandler mGrid(i, j).MouseDown, AddressOf Me.ResultsTable_MouseDown
                End If
            Next
        Next
    End Sub

#Region "Report methods"
    ''' <summary>
    ''' Only the full report type gets the grid dump; every other report type goes to the pass/fail
    ''' variant.
    ''' </summary>
    Friend Overrides Function ReportGetInfoText(ByVal ReportSettings As Report.strcReportSettings, _
                ByRef DisplayInfo As Report.strcReportGetInfoText) As Boolean
        If ReportSettings.ReportType = Report.ReportTypeEnum.Full Then
            ReportGetInfoText = ReportGetInfoTextFull(ReportSettings, DisplayInfo)
        Else
            ReportGetInfoText = ReportGetInfoTextPassFail(ReportSettings, DisplayInfo)
        End If
    End Function

    Private Function ReportGetInfoTextFull(ByVal ReportSettings As Report.strcReportSettings, _
                ByRef DisplayInfo As Report.strcReportGetInfoText) As Boolean
        Dim SpaceInfo() As Integer
        Dim CompleteRowBlank As Boolean

        Dim vntTemp As String
        Dim strLine, strCap, strFont As String
        Dim nCol, nRow As Integer
        Dim quote As String
        Dim htmlNonBreakingSpace As String, htmlTab As String
        Dim bContinue As Boolean '1j17Sep02, 4Mar04
        Dim tabPage As ResultsTableTabPage  '1Jul03

        ReportGetInfoTextFull = False  'function defaults to failed
        quote = """"
        htmlNonBreakingSpace = "&nbsp;"
        htmlTab = "&nbsp;&nbsp;"
        bContinue = True  '4Mar04
        ' One entry per column, filled with the padded width each column takes in the text report.
        SpaceInfo = New Integer(mGrid.GetUpperBound(1)) {}

        DisplayInfo.strDisplayText = "" 'reset the output string
        ' Marks that this display contributes content to the report even when every row turns out
        ' empty.
        DisplayInfo.bDisplayInfoExist = True
        DisplayInfo.bWriteNoinfo = True  '1j17Sep02
        tabPage = mPropertyPage  '1Jul03

        DisplayInfo.strTitle = Me.Text

        If ReportSettings.ReportFormat = Report.ReportFormatEnum.Text Then
            ' Column widths are computed from the grid before any row is written, so every row
            ' pads each column to the same width.
            Util.ReportFillArrayOfColumnLength(mGrid, 2, SpaceInfo)
            For nRow = mGrid.GetLowerBound(0) To mGrid.GetUpperBound(0)
                ' Despite its name, this becomes True as soon as any cell in the row has text;
                ' rows with only empty cells are left out of the report.
                CompleteRowBlank = False
                For nCol = mGrid.GetLowerBound(1) To mGrid.GetUpperBound(1)
                    If nCol = mGrid.GetLowerBound(1) Then
                        strLine = ""
                    End If
                    If Not mGrid(nRow, nCol) Is Nothing Then
                        vntTemp = mGrid(nRow, nCol).Text
                        bContinue = True '4Mar04
                        'Assume we have blank and check for otherwise for line spaces
                        strCap = ""
                        If vntTemp.Length = 0 Then
                            strCap = ""
                        Else
                            strCap = vntTemp
                            CompleteRowBlank = True
                        End If
                        ' Each cell, empty or not, is padded to its column width, so text stays
                        ' aligned across rows.
                        strLine = strLine & Util.CompleteWithBlank(strCap, SpaceInfo(nCol), True)  '10Jul03
                    End If
                    If nCol = mGrid.GetUpperBound(1) And CompleteRowBlank Then
                        DisplayInfo.strDisplayText = DisplayInfo.strDisplayText & strLine & vbCr
                    End If
                Next nCol
                ' Every written text row is followed by a second line break, leaving a blank line
                ' between rows.
                If CompleteRowBlank Then
                    DisplayInfo.strDisplayText = DisplayInfo.strDisplayText & vbCr
                End If
            Next nRow
        Else
            'HTML format
            strFont = "<font face=" & quote & "Arial" & quote & " size=" & quote & "2" & quote & ">"
            ' The HTML output starts fresh here with a borderless table; rows are appended only if
            ' they contain text.
            DisplayInfo.strDisplayText = "<table border=" & quote & "0" & quote & ">" & vbCr
            For nRow = mGrid.GetLowerBound(0) To mGrid.GetUpperBound(0)
                CompleteRowBlank = False
                For nCol = mGrid.GetLowerBound(1) To mGrid.GetUpperBound(1)
                    If nCol = mGrid.GetLowerBound(1) Then
                        strLine = "  <tr>" & vbCr
                    End If
                    If Not mGrid(nRow, nCol) Is Nothing Then
                        vntTemp = mGrid(nRow, nCol).Text
                        bContinue = True '4Mar04
                        'Assume we have blank and check for otherwise for line spaces
                        strCap = ""
                        If vntTemp.Length = 0 Then
                            strCap = ""
                        ElseIf vntTemp.Chars(0) <> " " Then '4Mar04
                            strCap = vntTemp
                            CompleteRowBlank = True
                        Else
                            For k As Integer = 0 To mGrid(nRow, nCol).Text.Length - 1
                                If vntTemp.Chars(k) = " " And bContinue Then '4Mar04
                                    strCap = strCap & htmlNonBreakingSpace
                                Else
                                    ' After the first non-space character, bContinue stays False
                                    ' for the rest of this cell, so later spaces are copied as
                                    ' ordinary spaces.
                                    bContinue = False '4Mar04
                                    strCap = strCap & vntTemp.Chars(k)
                                End If
                            Next
                            CompleteRowBlank = True
                        End If
                        ' Each cell ends with two non-breaking spaces to keep neighbouring columns
                        ' apart in the rendered table.
                        strLine = strLine & _
                                "    <td>" & strFont & strCap & htmlTab & "</td>" & vbCr '2Jul03
                    End If
                    If nCol = mGrid.GetUpperBound(1) And CompleteRowBlank Then
                        DisplayInfo.strDisplayText = DisplayInfo.strDisplayText & strLine & _
                                "  </tr>" & vbCr
                    End If
                Next nCol
            Next nRow
            ' Closes the table after the last row, even when no row was written.
            DisplayInfo.strDisplayText = DisplayInfo.strDisplayText & "</table>" & vbCr & vbLf
        End If
        ' Any run that gets this far reports success, whichever format was written.
        ReportGetInfoTextFull = True
    End Function


#End Region
End Class
