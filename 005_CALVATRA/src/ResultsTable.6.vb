Option Strict Off
Option Explicit On
Partial Friend Class ResultsTable
	Inherits Display
#Region "Variables"
#End Region
#Region "Internal Methods"

	''' <summary>
	''' Stores the value and shows it with one decimal through the "f1" format, so 13.46 is shown as
	''' "13.5".
	''' </summary>
	Friend Sub SetDefaultPercOfPeakBySupervisor(ByVal Value As Double)
		mSettablePercentOfPeak = Value
		mPp.SettablePercentOfPeakLabel.Text = mSettablePercentOfPeak.ToString("f1")
	End Sub
#End Region


#Region "Private Methods"

	''' <summary>
	''' Returns False with empty display text when no pass/fail measurement is both active and
	''' checked; otherwise fills DisplayInfo, which the caller sees because it is passed ByRef, and
	''' returns True.
	''' </summary>
	Private Function ReportGetInfoTextPassFail(ByVal ReportSettings As CALVATRA.Report.strcReportSettings, ByRef DisplayInfo As CALVATRA.Report.strcReportGetInfoText) As Boolean
		Dim blnNonePass_Fail_Data As Boolean
		Dim YesPass_Fail_Data As Boolean
		Dim intCol As Integer
		Dim intLengthColumn() As Integer
		Dim strDataFromTable, strDataHead As String
		Dim blnDataExists As Boolean
		Dim strPassFail As String
		Dim strPassFailSupervisor As String
		Dim strTextTag As String
		Dim strComplete As String
		Dim intIndex As Integer
		Dim PP As ResultsTableTabPage
		Dim intRowWithData As Integer
		Dim strDataRows As String
		Dim strHeaderRow As String
		'html strings
		Dim strQuot As String = """"
		Dim strNoBreakSpace As String = "&nbsp;"
		Dim strNoBreakSpace4 As String = "&nbsp;&nbsp;"
		Dim bDataAlways As Boolean
		Dim strDataRowHead As String
		Dim strDataRowAux As String
		bDataAlways = True 'For writing row
		' One width slot per grid column, filled by the utility call in the text branch.
		ReDim intLengthColumn(mGrid.GetUpperBound(1))
		YesPass_Fail_Data = False
		blnNonePass_Fail_Data = False
		' Six spaces set the result columns apart from the table columns in text output.
		strComplete = "      "
		DisplayInfo.strDisplayText = ""
		DisplayInfo.bDisplayInfoExist = False
		DisplayInfo.bWriteNoinfo = False


		' Checked before the title is set, so a False result leaves strTitle untouched.
		If Not CheckSomePassFailExist() Then
			'nothing to display, nothing to report, return false
			Return False
		End If

		PP = DirectCast(mPropertyPage, ResultsTableTabPage)

		DisplayInfo.strTitle = Me.Text

		If ReportSettings.ReportFormat = CALVATRA.Report.ReportFormatEnum.Text Then

			' Widths are worked out once from the whole grid before any row is built, so every row
			' and the header use the same column widths.
			Util.ReportFillArrayOfColumnLength(DirectCast(mGrid, Object(,)), 2, intLengthColumn)

			For intRowWithData = mGrid.GetLowerBound(0) To mGrid.GetUpperBound(0)
				blnDataExists = False
				strPassFail = "" : strPassFailSupervisor = ""
				For intCol = mGrid.GetLowerBound(1) To mGrid.GetUpperBound(1)
					' Starting a new row clears the text built for the previous one.
					If intCol = mGrid.GetLowerBound(1) Then strDataHead = ""
					If Not mGrid(intRowWithData, intCol) Is Nothing Then
						strDataFromTable = mGrid(intRowWithData, intCol).Text
						bDataAlways = True
						strTextTag = ""
						If (strDataFromTable.Length = 0) Then
							strTextTag = ""
						Else
							strTextTag = strDataFromTable
							blnDataExists = True
							' Column 2 holds the main result and column 3 the supervisor result;
							' their text is still written like any other cell, and only the colour
							' picks Pass or Fail.
							If (intCol = 2) Then
								If (mGrid(intRowWithData, intCol).ForeColor.ToArgb = mPassCol.ToArgb) Then
									strPassFail = "Pass"
									YesPass_Fail_Data = True
									blnNonePass_Fail_Data = True
								ElseIf (mGrid(intRowWithData, intCol).ForeColor.ToArgb = mFailCol.ToArgb) Then
									strPassFail = "Fail"
									YesPass_Fail_Data = True
									blnNonePass_Fail_Data = True
								End If
							ElseIf (intCol = 3) Then
								If (mGrid(intRowWithData, intCol).ForeColor.ToArgb = mPassCol.ToArgb) Then
									strPassFailSupervisor = "Pass"
									blnNonePass_Fail_Data = True
								ElseIf (mGrid(intRowWithData, intCol).ForeColor.ToArgb = mFailCol.ToArgb) Then
									strPassFailSupervisor = "Fail"
									blnNonePass_Fail_Data = True
								End If
							End If
						End If
						' A Nothing cell appends nothing, but an empty-text cell still appends a
						' blank field of its column's width.
						strDataHead &= Util.CompleteWithBlank(strTextTag, intLengthColumn(intCol), True)
					End If
					' After the last column, the row is kept only if it has text and at least one
					' recognised result; a row whose colours match neither pass nor fail is
					' dropped. Each result goes in a 10-character field.
					If (intCol = mGrid.GetUpperBound(1)) And blnDataExists Then
						If (strPassFail <> "") Then
							strDataHead &= strComplete & Util.CompleteWithBlank(strPassFail, 10, True)
						End If
						If (strPassFailSupervisor <> "") Then
							strDataHead &= Util.CompleteWithBlank(strPassFailSupervisor, 10, True)
						End If
						If (Not (strPassFail = "")) Or (Not (strPassFailSupervisor = "")) Then strDataRows &= strDataHead & vbCr
					End If
				Next intCol
				' Every row with text adds one more vbCr, even a dropped one, so a kept row ends
				' with two and is followed by a blank line.
				If blnDataExists Then strDataRows &= vbCr
			Next intRowWithData

			' The header is built only when column 2 matched; a supervisor-only result in column 3
			' does not trigger it. It is blank fields for every column, then "Results" after the
			' six-space gap.
			If YesPass_Fail_Data Then
				strHeaderRow = ""
				For intCol = mGrid.GetLowerBound(1) To mGrid.GetUpperBound(1)
					strHeaderRow &= Util.CompleteWithBlank("", intLengthColumn(intCol), True)
				Next intCol
				strHeaderRow &= strComplete & "Results" & vbCr
			End If
			DisplayInfo.strDisplayText &= strHeaderRow
			DisplayInfo.strDisplayText &= strDataRows
		Else ' HTML

			' In HTML mode strDataHead becomes the Arial size-2 font tag placed at the start of
			' every cell.
			strDataHead = "<font face=" & strQuot & "Arial" & strQuot & " size=" & strQuot & "2" & strQuot & ">"
			DisplayInfo.strDisplayText = "<table border=" & strQuot & "0" & strQuot & ">" & vbCr

			For intRowWithData = mGrid.GetLowerBound(0) To mGrid.GetUpperBound(0)
				blnDataExists = False
				strPassFail = "" : strPassFailSupervisor = ""
				For intCol = mGrid.GetLowerBound(1) To mGrid.GetUpperBound(1)
					' Each row starts a fresh <tr> block, which is added to the output only in the
					' check after the last column.
					If intCol = mGrid.GetLowerBound(1) Then strDataRowHead = "  <tr>" & vbCr
					If Not mGrid(intRowWithData, intCol) Is Nothing Then
						strDataFromTable = mGrid(intRowWithData, intCol).Text
						bDataAlways = True
						strDataRowAux = ""
						If (strDataFromTable.Length = 0) Then
							strDataRowAux = ""
						ElseIf strDataFromTable.Chars(0) <> " " Then
							strDataRowAux = strDataFromTable
							blnDataExists = True
							If (intCol = 2) Then
								If (mGrid(intRowWithData, intCol).ForeColor.ToArgb = mPassCol.ToArgb) Then
									strPassFail = "Pass"
									YesPass_Fail_Data = True
									blnNonePass_Fail_Data = True
								ElseIf (mGrid(intRowWithData, intCol).ForeColor.ToArgb = mFailCol.ToArgb) Then
									strPassFail = "Fail"
									YesPass_Fail_Data = True
									blnNonePass_Fail_Data = True
								End If
							ElseIf (intCol = 3) Then
								If (mGrid(intRowWithData, intCol).ForeColor.ToArgb = mPassCol.ToArgb) Then
									strPassFailSupervisor = "Pass"
									blnNonePass_Fail_Data = True
								ElseIf (mGrid(intRowWithData, intCol).ForeColor.ToArgb = mFailCol.ToArgb) Then
									strPassFailSupervisor = "Fail"
									blnNonePass_Fail_Data = True
								End If
							End If
						Else
							' Leading spaces become &nbsp; so HTML keeps the indent; once a
							' non-space character is met, bDataAlways goes False and the rest is
							' copied as is. For example "  ab c" becomes "&nbsp;&nbsp;ab c".
							' bDataAlways was reset to True for this cell above.
							For intIndex = 0 To mGrid(intRowWithData, intCol).Text.Length - 1
								If (strDataFromTable.Chars(intIndex) = " ") And bDataAlways Then
									strDataRowAux &= strNoBreakSpace
								Else
									bDataAlways = False
									strDataRowAux &= strDataFromTable.Chars(intIndex)
								End If
							Next intIndex
							blnDataExists = True
							If (intCol = 2) Then
								If (mGrid(intRowWithData, intCol).ForeColor.ToArgb = mPassCol.ToArgb) Then
									strPassFail = "Pass"
									YesPass_Fail_Data = True
									blnNonePass_Fail_Data = True
								ElseIf (mGrid(intRowWithData, intCol).ForeColor.ToArgb = mFailCol.ToArgb) Then
									strPassFail = "Fail"
									YesPass_Fail_Data = True
									blnNonePass_Fail_Data = True
								End If
							ElseIf (intCol = 3) Then
								If (mGrid(intRowWithData, intCol).ForeColor.ToArgb = mPassCol.ToArgb) Then
									strPassFailSupervisor = "Pass"
									blnNonePass_Fail_Data = True
								ElseIf (mGrid(intRowWithData, intCol).ForeColor.ToArgb = mFailCol.ToArgb) Then
									strPassFailSupervisor = "Fail"
									blnNonePass_Fail_Data = True
								End If
							End If

						End If

						' Every cell that is not Nothing gets its own td, even an empty one,
						' followed by two no-break spaces of padding.
						strDataRowHead &= "    <td" & ">" & strDataHead & strDataRowAux & strNoBreakSpace4 & "</td>" & vbCr

					End If
					' As in text mode, result cells are appended and the row is closed and kept
					' only when a Pass or Fail was recognised.
					If (intCol = mGrid.GetUpperBound(1)) And blnDataExists Then
						If (strPassFail <> "") Then strDataRowHead &= "    <td" & ">" & strDataHead & strPassFail & strNoBreakSpace4 & "</td>" & vbCr
						If (strPassFailSupervisor <> "") Then strDataRowHead &= "    <td" & ">" & strDataHead & strPassFailSupervisor & strNoBreakSpace4 & "</td>" & vbCr
						If (Not (strPassFail = "")) Or (Not (strPassFailSupervisor = "")) Then strDataRows &= strDataRowHead & "  </tr>" & vbCr
					End If
				Next

			Next

			' One empty cell per grid column, then a Results cell, built only when column 2
			' matched.
			If YesPass_Fail_Data Then
				strHeaderRow = "  <tr>" & vbCr
				For intCol = mGrid.GetLowerBound(1) To mGrid.GetUpperBound(1)
					strHeaderRow &= "    <td" & ">" & strDataHead & "" & strNoBreakSpace4 & "</td>" & vbCr
				Next intCol
				strHeaderRow &= "    <td" & ">" & strDataHead & "Results" & strNoBreakSpace4 & "</td>" & vbCr
				strHeaderRow &= "  </tr>" & vbCr
			End If
			DisplayInfo.strDisplayText &= strHeaderRow
			DisplayInfo.strDisplayText &= strDataRows
			' The table is always closed, even when it has no rows.
			DisplayInfo.strDisplayText &= "</table>" & vbCr & vbLf
		End If

		' True when a cell in column 2 or 3 matched a result colour.
		DisplayInfo.bDisplayInfoExist = blnNonePass_Fail_Data

		Return True


	End Function

	''' <summary>
	''' Returns True at the first measurement that is both active in mNumericPFData and checked on
	''' the tab page. Location measurements count only when the X or Y location box is ticked, and
	''' the width measurements (4 sigma, knife edge, percent of peak, settable percent) only when
	''' the X or Y box is ticked.
	''' </summary>
	Private Function CheckSomePassFailExist() As Boolean

		If (mNumericPFData.bEnabled = False) Then Return False

		If (mNumericPFData.bTotalPowerActive And mPp.TotalPowerCheckBox.Checked) Then Return True
		If (mNumericPFData.bPeakPowerDensityActive And mPp.PeakPowerDensityCheckBox.Checked) Then Return True
		If (mNumericPFData.bPeakToAverageActive And mPp.PeakToAverageCheckBox.Checked) Then Return True
		If (mNumericPFData.bEllipticityActive And mPp.EllipticityCheckBox.Checked) Then Return True
		If (mNumericPFData.bRotationActive And mPp.RotationCheckBox.Checked) Then Return True
		If (mPp.LocationXCheckBox.Checked Or mPp.LocationYCheckBox.Checked) Then
			If (mNumericPFData.bCentroidLocationActive And mPp.CentroidCheckBox.Checked) Then Return True
			If (mNumericPFData.bPeakLocationActive And mPp.PeakCheckBox.Checked) Then Return True
		End If
		If (mPp.XCheckBox.Checked Or mPp.YCheckBox.Checked) Then
			If (mNumericPFData.b4SigmaActive And mPp.FourSigmaCheckBox.Checked) Then Return True
			If (mNumericPFData.bKnifeEdgeActive And mPp.KnifeEdgeCheckBox.Checked) Then Return True
			If (mNumericPFData.b13_5PerActive And mPp.PercentOfPeakCheckBox.Checked) Then Return True
			If (mNumericPFData.bUserPerActive And mPp.SettablePercentOfPeakCheckBox.Checked) Then Return True
		End If
		Return False
	End Function
#End Region

#Region "Public Methods"

	''' <summary>
	''' Under master control, applies the global alignment by calling the tab page's menu handlers
	''' directly, as a click would, then disables AxisAlignedLabel; without master control the label
	''' is enabled again.
	''' </summary>
	Public Overrides Function ApplyMasterSettings(Optional ByVal bStartup As Boolean = False) As Object
		If gl_bMasterControl Then
            If (gl_MasterAlignment = AxisAligned.DefaultXY) Then
                mPp.DefaultXYMenuItem_Click(0, System.EventArgs.Empty)
            Else
                mPp.BeamAxisMenuItem_Click(0, System.EventArgs.Empty)
            End If
			mPp.AxisAlignedLabel.Enabled = False
		Else
			mPp.AxisAlignedLabel.Enabled = True
		End If
	End Function

#End Region

End Class
