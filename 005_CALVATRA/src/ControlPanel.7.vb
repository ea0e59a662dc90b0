Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO

Partial Friend Class ControlPanel
	Inherits System.Windows.Forms.Form
	
	
	''' <summary>
	''' Returns the automation object's own result, or -900000 if the call throws. Callers tell
	''' success from failure only by checking for that value.
	''' </summary>
	Public Function AutomGaussSetAlignTo(ByVal nValue As Integer) As Integer
        Try
            AutomGaussSetAlignTo = mAutomationObject.GaussSetAlignTo(nValue)
        Catch ex As Exception
            AutomGaussSetAlignTo = -900000
        End Try
    End Function
    ''' <summary>
    ''' Uses the same pattern as AutomGaussSetAlignTo. A getter returns the current setting, and
    ''' -900000 means the call failed.
    ''' </summary>
    Public Function AutomGaussGetAutoSubtractBaseline() As Integer
        Try
            AutomGaussGetAutoSubtractBaseline = mAutomationObject.GaussGetAutoSubtractBaseline()
        Catch ex As Exception
            AutomGaussGetAutoSubtractBaseline = -900000
        End Try
    End Function
    Public Function AutomGaussSetAutoSubtractBaseline(ByVal nValue As Integer) As Integer
        Try
            AutomGaussSetAutoSubtractBaseline = mAutomationObject.GaussSetAutoSubtractBaseline(nValue)
        Catch ex As Exception
            AutomGaussSetAutoSubtractBaseline = -900000
        End Try
    End Function
    Public Function AutomGaussGetAxis() As Integer
        Try
            AutomGaussGetAxis = mAutomationObject.GaussGetAxis()
        Catch ex As Exception
            AutomGaussGetAxis = -900000
        End Try
    End Function
    Public Function AutomGaussSetAxis(ByVal nValue As Integer) As Integer
        Try
            AutomGaussSetAxis = mAutomationObject.GaussSetAxis(nValue)
        Catch ex As Exception
            AutomGaussSetAxis = -900000
        End Try
    End Function
    ''' <summary>
    ''' The result is a Double here, so a failure comes back as -900000.0 instead of an Integer
    ''' code.
    ''' </summary>
    Public Function AutomGaussGetManualAlignment(ByVal nAxis As Integer) As Double
        Try
            AutomGaussGetManualAlignment = mAutomationObject.GaussGetManualAlignment(nAxis)
        Catch ex As Exception
            AutomGaussGetManualAlignment = -900000
        End Try
    End Function
    ''' <summary>
    ''' nAxis picks which alignment value dValue is written to. The Integer result is the automation
    ''' object's status, or -900000 if it threw.
    ''' </summary>
    Public Function AutomGaussSetManualAlignment(ByVal nAxis As Integer, ByVal dValue As Double) As Integer
        Try
            AutomGaussSetManualAlignment = mAutomationObject.GaussSetManualAlignment(nAxis, dValue)
        Catch ex As Exception
            AutomGaussSetManualAlignment = -900000
        End Try
    End Function
    Public Function AutomGaussGetProfileType() As Integer
        Try
            AutomGaussGetProfileType = mAutomationObject.GaussGetProfileType()
        Catch ex As Exception
            AutomGaussGetProfileType = -900000
        End Try
    End Function
    Public Function AutomGaussSetProfileType(ByVal nValue As Integer) As Integer
        Try
            AutomGaussSetProfileType = mAutomationObject.GaussSetProfileType(nValue)
        Catch ex As Exception
            AutomGaussSetProfileType = -900000
        End Try
    End Function
    Public Function AutomGaussGetMeasurementLimits() As Integer
        Try
            AutomGaussGetMeasurementLimits = mAutomationObject.GaussGetMeasurementLimits()
        Catch ex As Exception
            AutomGaussGetMeasurementLimits = -900000
        End Try
    End Function
    Public Function AutomGaussSetMeasurementLimits(ByVal nValue As Integer) As Integer
        Try
            AutomGaussSetMeasurementLimits = mAutomationObject.GaussSetMeasurementLimits(nValue)
        Catch ex As Exception
            AutomGaussSetMeasurementLimits = -900000
        End Try
    End Function
    Public Function AutomGaussGetModulationMode() As Integer
        Try
            AutomGaussGetModulationMode = mAutomationObject.GaussGetModulationMode()
        Catch ex As Exception
            AutomGaussGetModulationMode = -900000
        End Try
    End Function
    Public Function AutomGaussSetModulationMode(ByVal nValue As Integer) As Integer
        Try
            AutomGaussSetModulationMode = mAutomationObject.GaussSetModulationMode(nValue)
        Catch ex As Exception
            AutomGaussSetModulationMode = -900000
        End Try
    End Function
    
	''' <summary>
	''' nReadout picks which fit readout is returned. As with the other wrappers, -900000 marks a
	''' failure, and here it arrives as a Double.
	''' </summary>
	Public Function AutomGaussGetReadout(ByVal nReadout As Integer) As Double
        Try
            AutomGaussGetReadout = mAutomationObject.GaussGetReadout(nReadout)
        Catch ex As Exception
            AutomGaussGetReadout = -900000
        End Try
    End Function
	''' <summary>
	''' If there is no "0" key, Item returns Nothing and reading c.x throws. This method has no
	''' handler, so that exception reaches the caller.
	''' </summary>
	Public Sub GetDefaultCursors(ByRef dx As Double, ByRef dy As Double)
		Dim c As XYCursor
		
		c = CType(mCursor.Item("0"), XYCursor)
		dx = c.x
		dy = c.y
	End Sub
	
	''' <summary>
	''' Only TwoDPicture displays receive Value; every other display is skipped. The inner Try lets
	''' one failing display be logged without stopping the rest. The outer Try catches failures of
	''' the enumerator itself, such as the list changing while it is being walked, and that ends the
	''' loop.
	''' </summary>
	Friend Sub SetAllTwoDPictureCursorAlignedTo(ByVal Value As Integer)
		Dim o As Object
		Dim D As Display
		Try
			Dim de As IDictionaryEnumerator
			de = mSControlObject.GetEnumerator
			While de.MoveNext
				o = de.Current
				Try
					' de.Current is a boxed DictionaryEntry. With Option Strict Off, o.value is
					' resolved late-bound to its Value, and that value is cast to Display when it
					' is assigned.
					D = o.value
					If TypeOf D Is TwoDPicture Then
						CType(D, TwoDPicture).SetCursorAlignedToBySupervisor(Value)
					End If
				Catch ex As System.Exception
					If Globals.LogErrors And Globals.LogExceptions Then Globals.LogExceptionToErrorLog(ex, Me, "SetTwoDPictureCursorAlignedTo 0")
				End Try
			End While
		Catch ex As System.Exception
			If Globals.LogErrors And Globals.LogExceptions Then Globals.LogExceptionToErrorLog(ex, Me, "SetTwoDPictureCursorAlignedTo 1")
		End Try
	End Sub
	
	''' <summary>
	''' Uses the same two-level error handling as SetAllTwoDPictureCursorAlignedTo, but only
	''' ResultsTable displays receive the default percent-of-peak value.
	''' </summary>
	Friend Sub SetAllResultsTablesDefaultPercOfPeak(ByVal Value As Double)
		Dim o As Object
		Dim D As Display
		Try
			Dim de As IDictionaryEnumerator
			de = mSControlObject.GetEnumerator
			While de.MoveNext
				o = de.Current
				Try
					D = o.value
					If TypeOf D Is ResultsTable Then
						CType(D, ResultsTable).SetDefaultPercOfPeakBySupervisor(Value)
					End If
				Catch ex As System.Exception
					If Globals.LogErrors And Globals.LogExceptions Then Globals.LogExceptionToErrorLog(ex, Me, "SetAllResultsTablesDefaultPercOfPeak 0")
				End Try
			End While
		Catch ex As System.Exception
			If Globals.LogErrors And Globals.LogExceptions Then Globals.LogExceptionToErrorLog(ex, Me, "SetAllResultsTablesDefaultPercOfPeak 1")
		End Try
	End Sub
	
	
	
	''' <summary>
	''' Applies to every entry with no type filter. A value that is not a Display fails the cast
	''' inside the inner Try and is logged, and the loop continues with the next entry.
	''' </summary>
	Friend Sub SetUnzoom()
		Dim o As Object
		Dim D As Display
		Try
			Dim de As IDictionaryEnumerator
			de = mSControlObject.GetEnumerator
			While de.MoveNext
				o = de.Current
				Try
					D = o.value
					D.MakeUnzoom()
				Catch ex As System.Exception
					If Globals.LogErrors And Globals.LogExceptions Then Globals.LogExceptionToErrorLog(ex, Me, "SetUnzoom 0")
				End Try
			End While
		Catch ex As System.Exception
			If Globals.LogErrors And Globals.LogExceptions Then Globals.LogExceptionToErrorLog(ex, Me, "SetUnzoom 1")
		End Try
	End Sub
	''' <summary>
	''' Only moves focus to the form. Because MyBase.OnClick is not called, handlers attached to the
	''' form's own Click event are not raised.
	''' </summary>
	Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
		Me.Focus()
	End Sub
	
	''' <summary>
	''' Also wired to the tab pages and their child controls by TabControl1_ControlAdded, so
	''' clicking anywhere inside the tabs gives the form focus.
	''' </summary>
	Private Sub TabControl1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.Click
		Me.Focus()
	End Sub
	
	''' <summary>
	''' Runs each time a control, normally a tab page, is added to TabControl1. It hooks the new
	''' control's Resize event, then walks all controls in tab order from the first page until
	''' GetNextControl returns Nothing.
	''' </summary>
	Private Sub TabControl1_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles TabControl1.ControlAdded
		Dim c As System.Windows.Forms.Control
		
		AddHandler e.Control.Resize, AddressOf TabPage_Resize
		
		c = TabControl1.GetControl(0)
		While Not c Is Nothing
			' Controls that were present at an earlier addition get one more Click subscription
			' each time this runs. For example, after three pages are added, controls on the first
			' page call Focus three times per click.
			AddHandler c.Click, AddressOf TabControl1_Click
			c = TabControl1.GetNextControl(c, True)
		End While
	End Sub
	
    ''' <summary>
    ''' By default nothing is stopped and no restart is requested. An override can set
    ''' bNeedToRestart to True, and then CreateReport calls ReportStart on every exit path after
    ''' this point.
    ''' </summary>
    Protected Overridable Sub ReportStop(ByRef bNeedToRestart As Boolean, ByRef bReportTriggerOn As Boolean)
        bNeedToRestart = False
    End Sub
	
	''' <summary>
	''' Does nothing by default. CreateReport calls it only when ReportStop asked for a restart.
	''' </summary>
	Protected Overridable Sub ReportStart()
	End Sub
	
	''' <summary>
	''' Runs the whole report flow: prepare the scratch folder, snapshot the camera image, call
	''' ReportStop, show the settings dialog, then the save dialog, then build the file and
	''' optionally open it. Cancelling either dialog deletes the scratch folder, restarts if needed
	''' and leaves without writing anything.
	''' </summary>
	Friend Sub CreateReport()
		Dim pstrImageName As String
        Dim ReportMht As ReportDialog
		Dim bNeedToRestart As Boolean
		Dim ViewGeneratedReport As Boolean
		Dim sSaveReport As SaveFileDialog
		Dim strFileNotesPath As String
		Dim HeaderInfo As Report.strcHeaderInfo
		
		bNeedToRestart = False
		
		HeaderInfo = New Report.strcHeaderInfo
		ReportMht = New ReportDialog
		
		' The scratch folder sits under the application's startup folder. A failure to create it
		' is only logged, and the later file copies then fail and are logged on their own.
		mstrTmpDir27 = System.Windows.Forms.Application.StartupPath & "\\" & "tmp027" & "\\"
		
		If System.IO.Directory.Exists(mstrTmpDir27) = False Then
			Try
				System.IO.Directory.CreateDirectory(mstrTmpDir27)
			Catch ex As Exception
				If Globals.LogErrors And Globals.LogExceptions Then Globals.LogExceptionToErrorLog(ex, Me, "CreateReport 0")
			End Try
		End If
		
		' The next block reads mbCameraFormatExist and the image name in
		' mCameraFormatImageDescription once this call returns.
		Call ReportGetTabInfoGraphical(TabPageType.CameraFormatTabPage, mbCameraFormatExist, mstrTmpDir27, mCameraFormatImageDescription)

		If mbCameraFormatExist = True Then
			pstrImageName = mstrTmpDir27 & mCameraFormatImageDescription.strImageName
			Try
				' Keeps a "Before_" copy of the camera-format image taken before any dialog is
				' shown. BuildReportFile copies it back over the original name before the MHT file
				' is packed.
				FileCopy(pstrImageName, mstrTmpDir27 & "Before_" & mCameraFormatImageDescription.strImageName)
			Catch ex As Exception
				If Globals.LogErrors And Globals.LogExceptions Then Globals.LogExceptionToErrorLog(ex, Me, "CreateReport 1")
			End Try
		End If
		
		' Called after the snapshot and before any dialog, so nothing is restarted until the
		' dialogs are finished.
		Call ReportStop(bNeedToRestart, mbReportTriggerOn)
		
        ' Fills the saved report settings, the view-after-build flag and the last folder a report
        ' was saved to.
        Call Common.GetReportSettingsFromReg(mReportSettings, ViewGeneratedReport, strFileNotesPath)
		
		ReportMht.ReportSettings = mReportSettings
		ReportMht.ViewGeneratedReport = ViewGeneratedReport
		Try
			' Ensures the default "Reports" folder exists, because it is used as the save dialog's
			' starting folder whenever the remembered folder is empty or missing.
			If Directory.Exists(System.Windows.Forms.Application.StartupPath & "\Reports") = False Then
				Directory.CreateDirectory(System.Windows.Forms.Application.StartupPath & "\Reports")
			End If
		Catch ex As Exception
			If Globals.LogErrors And Globals.LogExceptions Then Globals.LogExceptionToErrorLog(ex, Me, "CreateReport 2")
		End Try
		
		If ReportMht.ShowDialog = DialogResult.OK Then
			mReportSettings = ReportMht.ReportSettings
			ViewGeneratedReport = ReportMht.ViewGeneratedReport
			
			HeaderInfo.strNotes = ReportMht.Notes
            ' The dialog's choices are written to the registry before FileType is derived. Only
            ' the two HTML formats lead to the HTML writer; every other format uses the text
            ' writer.
            Call Common.SetReportSettingsToReg(mReportSettings, ViewGeneratedReport)
            If mReportSettings.ReportFormat = Report.ReportFormatEnum.Graphic Or mReportSettings.ReportFormat = Report.ReportFormatEnum.Mixed Then
                mReportSettings.FileType = Report.ReportFileEnum.Mht
            Else
                mReportSettings.FileType = Report.ReportFileEnum.Text
            End If
		Else
			If System.IO.Directory.Exists(mstrTmpDir27) Then
				Try
					System.IO.Directory.Delete(mstrTmpDir27, True)
				Catch ex As Exception
					If Globals.LogErrors And Globals.LogExceptions Then Globals.LogExceptionToErrorLog(ex, Me, "CreateReport 3")
					
				End Try
			End If
			If bNeedToRestart Then
				ReportStart()
			End If
			ReportMht.Dispose()
			Exit Sub
		End If
		ReportMht.Dispose()
        sSaveReport = New SaveFileDialog
		' Only RF_TEXT_NUMBERS offers a .txt file. Every other format is saved as a single-file
		' .mht web archive.
		If mReportSettings.ReportFormat = Report.ReportFormatEnum.Text Then
			sSaveReport.Filter = "Text Files (*.txt)|*.txt"
            sSaveReport.FileName = "Report.txt"
		Else
			sSaveReport.Filter = "Web Archive, Single File(*.mht)|*.mht"
            sSaveReport.FileName = "Report.mht"
		End If
		
        sSaveReport.FilterIndex = 1
		If strFileNotesPath <> "" Then
			Try
                If Directory.Exists(strFileNotesPath) = False Then
                    sSaveReport.InitialDirectory = System.Windows.Forms.Application.StartupPath & "\Reports"
                Else
                    sSaveReport.InitialDirectory = strFileNotesPath
                End If
			Catch ex As Exception
				If Globals.LogErrors And Globals.LogExceptions Then Globals.LogExceptionToErrorLog(ex, Me, "CreateReport 4")
			End Try
		Else
			sSaveReport.InitialDirectory = System.Windows.Forms.Application.StartupPath & "\Reports"
		End If
        If sSaveReport.ShowDialog = DialogResult.OK Then
            Dim reportfile As String
            Dim reportdirectory As String
            ' The chosen folder is remembered for next time only if the path could be split into a
            ' folder and a file name.
            If Util.GetPathAndFileName(sSaveReport.FileName, reportdirectory, reportfile) = True Then
                Common.SetReportPathSettingsToReg(reportdirectory)
            End If
            If mReportSettings.FileType = Report.ReportFileEnum.Mht Then
                mReportHtml.SetReportFileName(sSaveReport.FileName)
            Else
                mReportText.SetReportFileName(sSaveReport.FileName)
            End If
        Else
			If System.IO.Directory.Exists(mstrTmpDir27) Then
				Try
					System.IO.Directory.Delete(mstrTmpDir27, True)
				Catch ex As Exception
					If Globals.LogErrors And Globals.LogExceptions Then Globals.LogExceptionToErrorLog(ex, Me, "CreateReport 5")
				End Try
			End If
			If bNeedToRestart Then
				ReportStart()
			End If
			Exit Sub
		End If
		
		ReportFillHeaderInfo(HeaderInfo, mReportSettings)
		
		' On failure a message box owned by MdiParent is shown and the file is not opened. Success
		' opens the report with the program Windows associates with its extension.
		If Not BuildReportFile(HeaderInfo) Then
            System.Windows.Forms.MessageBox.Show(MdiParent, "Could not generate report")
		Else
			If ViewGeneratedReport Then
                Dim proc As Process
                Dim FileName As String
                If mReportSettings.FileType = Report.ReportFileEnum.Mht Then
                    FileName = mReportHtml.GetReportFileName()
                Else
                    FileName = mReportText.GetReportFileName()
                End If
                proc = Process.Start(FileName)
            End If
		End If
        ' This runs after both a successful and a failed build, so a stopped acquisition is always
        ' resumed.
        If bNeedToRestart Then
            ReportStart()
        End If
        sSaveReport.Dispose()
	End Sub
	
    ''' <summary>
    ''' HTML path: build the HTML, restore the camera image from its "Before_" copy, pack the MHT
    ''' file, then have mReportHtml delete its temporary directory. A 0 from that delete counts as
    ''' failure. The text path only builds the text file.
    ''' </summary>
    Private Function BuildReportFile(ByVal HeaderInfo As Report.strcHeaderInfo) As Boolean
        If mReportSettings.FileType = Report.ReportFileEnum.Mht Then
            If ReportBuildHtmlFile(HeaderInfo) = False Then
                Return False
            End If
            If mbCameraFormatExist = True Then
                Try
                    FileCopy(mstrTmpDir27 & "Before_" & mCameraFormatImageDescription.strImageName, mstrTmpDir27 & mCameraFormatImageDescription.strImageName)
                Catch ex As Exception
                    If Globals.LogErrors And Globals.LogExceptions Then Globals.LogExceptionToErrorLog(ex, Me, "BuildReportFile 0")
                End Try
            End If
            If ReportBuildMhtFile() = False Then
                Return False
            End If
            If mReportHtml.DeleteTempDirectory() = 0 Then
                Return False
            End If
        Else
            If ReportBuildTextFile(HeaderInfo) = False Then
                Return False
            End If
        End If
        Return True
    End Function
	
	''' <summary>
	''' Opens the HTML report and writes its header. It then sorts the displays into one SortedList
	''' per type, keyed by window caption with the position in mSControlObject as the value. Graphic
	''' sections follow in a fixed order, then optional text sections, and finally the file is
	''' closed. Any step that returns 0 or False ends the build with False.
	''' </summary>
	Private Function ReportBuildHtmlFile(ByVal HeaderInfo As Report.strcHeaderInfo) As Boolean
		Dim ReportText As Report.strcReportGetInfoText
		
		Dim rc As Integer
		Dim bWindowPutInside As Boolean
		Dim OriginalPos As BSWindowPos
		Dim OriginalPos2 As BSWindowPos
		
		Dim ControlD As Display
		
		Dim ControlObject As Object
		Dim nIndexControlD As Integer
		Dim bValid As Boolean
		Dim nUserSelected As Integer
		
		Dim scTwoDClass As System.Collections.SortedList
		Dim scThreeDClass As System.Collections.SortedList
		Dim scTextClass As System.Collections.SortedList
		Dim scGaussianClasses As System.Collections.SortedList
		Dim scTopHatClasses As System.Collections.SortedList
		Dim scLineProfileClasses As System.Collections.SortedList
		Dim scBeamWanderClass As System.Collections.SortedList
		Dim scMSquareClass As System.Collections.SortedList
		
		ReportText = New Report.strcReportGetInfoText
		
		OriginalPos = New BSWindowPos
		OriginalPos2 = New BSWindowPos
		
		bWindowPutInside = False
		
		scTwoDClass = New System.Collections.SortedList
		scThreeDClass = New System.Collections.SortedList
		scTextClass = New System.Collections.SortedList
		scGaussianClasses = New System.Collections.SortedList
		scTopHatClasses = New System.Collections.SortedList
		scLineProfileClasses = New System.Collections.SortedList
		scBeamWanderClass = New System.Collections.SortedList
		scMSquareClass = New System.Collections.SortedList
		
		rc = mReportHtml.InitReport
		If rc = 0 Then
			Return False
		End If
		
		rc = mReportHtml.CreateHeader(HeaderInfo)
		If rc = 0 Then
			Return False
		End If
		
		' Saved here so the tab the user had selected can be put back once all sections are
		' written; -1 means no tab was selected.
		nUserSelected = TabControl1.SelectedIndex
		
		nIndexControlD = 0
		While nIndexControlD <= mSControlObject.Count - 1
			Try
				ControlObject = mSControlObject.GetByIndex(nIndexControlD)
				ControlD = CType(ControlObject, Display)
				' With a Full report every display of a known type is listed. Otherwise a display is
				' listed only if ReportGetInfoText returns True for the current settings. Displays
				' of other types are never reported.
				If mReportSettings.ReportType = Report.ReportTypeEnum.Full Then
					If TypeOf ControlD Is TwoDPicture Then
						' SortedList.Add throws on a duplicate key. If two 2D displays are both
						' captioned "Image 1", the second Add throws, the general Catch logs it
						' and the whole report returns False. Sections list displays in
						' alphabetical order of their captions.
						scTwoDClass.Add(ControlD.Text, nIndexControlD)
					ElseIf TypeOf ControlD Is CWAX3DGraph Then 
						scThreeDClass.Add(ControlD.Text, nIndexControlD)
					ElseIf TypeOf ControlD Is ResultsTable Then 
						scTextClass.Add(ControlD.Text, nIndexControlD)
					ElseIf TypeOf ControlD Is CWAXGaussianFit Then 
						scGaussianClasses.Add(ControlD.Text, nIndexControlD)
					ElseIf TypeOf ControlD Is CWAXTopHatFit Then 
						scTopHatClasses.Add(ControlD.Text, nIndexControlD)
					ElseIf TypeOf ControlD Is CWAXProfileGraph Then 
						scLineProfileClasses.Add(ControlD.Text, nIndexControlD)
					ElseIf TypeOf ControlD Is BeamWander Then 
						scBeamWanderClass.Add(ControlD.Text, nIndexControlD)
					ElseIf TypeOf ControlD Is MSquare Then 
						scMSquareClass.Add(ControlD.Text, nIndexControlD)
					End If
				Else
                    bValid = ControlD.ReportGetInfoText(mReportSettings, ReportText)
					If bValid Then
						If TypeOf ControlD Is TwoDPicture Then
							scTwoDClass.Add(ControlD.Text, nIndexControlD)
						ElseIf TypeOf ControlD Is CWAX3DGraph Then 
							scThreeDClass.Add(ControlD.Text, nIndexControlD)
						ElseIf TypeOf ControlD Is ResultsTable Then 
							scTextClass.Add(ControlD.Text, nIndexControlD)
						ElseIf TypeOf ControlD Is CWAXGaussianFit Then 
							scGaussianClasses.Add(ControlD.Text, nIndexControlD)
						ElseIf TypeOf ControlD Is CWAXTopHatFit Then 
							scTopHatClasses.Add(ControlD.Text, nIndexControlD)
						ElseIf TypeOf ControlD Is CWAXProfileGraph Then 
							scLineProfileClasses.Add(ControlD.Text, nIndexControlD)
						ElseIf TypeOf ControlD Is BeamWander Then 
							scBeamWanderClass.Add(ControlD.Text, nIndexControlD)
						ElseIf TypeOf ControlD Is MSquare Then 
							scMSquareClass.Add(ControlD.Text, nIndexControlD)
						End If
					End If
				End If
			Catch ex As System.InvalidCastException
				If Globals.LogErrors And Globals.LogExceptions Then Globals.LogExceptionToErrorLog(ex, Me, "ReportBuildHtmlFile 1")
				Return False
			Catch ex As Exception
				If Globals.LogErrors And Globals.LogExceptions Then Globals.LogExceptionToErrorLog(ex, Me, "ReportBuildHtmlFile 2")
				If Globals.ShowDialogOnError Then
					MessageBox.Show(ex.Message)
				End If
				Return False
			End Try
			nIndexControlD = nIndexControlD + 1
		End While
		
		' If PutWindowInsideMain returns True, the form sits at OriginalPos2 while the graphic
		' sections are built and moves back to OriginalPos afterwards.
		bWindowPutInside = Util.PutWindowInsideMain(Me, OriginalPos, OriginalPos2)
		If bWindowPutInside Then
			Me.Left = OriginalPos2.Left
			Me.Top = OriginalPos2.Top
		End If
		
		If Not ReportBuildSectionGraphicPart("2D Displays", scTwoDClass) Then
			Return False
		End If
		If Not ReportBuildSectionGraphicPart("3D Displays", scThreeDClass) Then
			Return False
		End If
		If Not ReportBuildSectionGraphicPart("Numeric Data", scTextClass) Then
			Return False
		End If
		If Not ReportBuildSectionGraphicPart("Gaussian Fits", scGaussianClasses) Then
			Return False
		End If
		If Not ReportBuildSectionGraphicPart("Top Hat Fits", scTopHatClasses) Then
			Return False
		End If
		If Not ReportBuildSectionGraphicPart("Line Profiles", scLineProfileClasses) Then
			Return False
		End If
		If Not ReportBuildSectionGraphicPart("Beam Wander", scBeamWanderClass) Then
			Return False
		End If
		If Not ReportBuildSectionGraphicPart("MSquare", scMSquareClass) Then
			Return False
		End If
		' The section heading is added here, and the result of the helper that fills it is not
		' checked.
		If RegionOfInterest.Enabled Then
			If mReportHtml.AddSection("Region of Interest") = 0 Then
				Return False
			End If
			Call ReportBuildRegionOfInterestGraphicPart()
		End If
		If mReportSettings.bIncludeCameraSettings Then
			If mReportHtml.AddSection("Camera Settings") = 0 Then
				Return False
			End If
			Call ReportBuildControlPanelGraphicPart()
		End If
		
		If bWindowPutInside Then
			Me.Left = OriginalPos.Left
			Me.Top = OriginalPos.Top
		End If
		
        ' Text sections are written only for RF_HTML_IMAGES_NUMBERS. 3D displays and line profiles
        ' have graphic sections but no text section.
        If (mReportSettings.ReportFormat = Report.ReportFormatEnum.Mixed) Then
			If Not ReportBuildSectionTextPart("2D Displays", scTwoDClass) Then
				Return False
			End If
			If Not ReportBuildSectionTextPart("Numeric Data", scTextClass) Then
				Return False
			End If
			If Not ReportBuildSectionTextPart("Gaussian Fits", scGaussianClasses) Then
				Return False
			End If
			If Not ReportBuildSectionTextPart("Top Hat Fits", scTopHatClasses) Then
				Return False
			End If
			If Not ReportBuildSectionTextPart("Beam Wander", scBeamWanderClass) Then
				Return False
			End If
			If Not ReportBuildSectionTextPart("MSquare", scMSquareClass) Then
				Return False
			End If
			If RegionOfInterest.Enabled Then
				If mReportHtml.AddSection("Region of Interest") = 0 Then
					Return False
				End If
				Call ReportBuildRegionOfInterestTextPart()
			End If
			If mReportSettings.bIncludeCameraSettings Then
				If mReportHtml.AddSection("Camera Settings") = 0 Then
					Return False
				End If
				Call ReportBuildControlPanelTextPart()
			End If
		End If
		
		If nUserSelected <> -1 Then
			TabControl1.SelectedIndex = nUserSelected
		End If
		
		' Closing the HTML file is the last step, and a 0 result fails the build even though every
		' section was written.
		rc = mReportHtml.CloseHtmlFile
		If rc = 0 Then
			Return False
		End If
		Return True
	End Function
	
End Class
