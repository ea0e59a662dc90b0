Option Strict Off
Option Explicit On

Imports System
Imports System.Threading
Imports System.Drawing
Imports System.IO
Imports CALVATRA.Globals
Imports CALVATRA.CGlobals
Imports CALVATRA.TypeSupport.Pp_PassFail_DataStruct
Imports CALVATRA.TypeSupport.Results_DataStruct
Imports CALVATRA.TypeSupport.Plot_DataStruct
Imports System.Globalization

Partial Friend Class ResultsTable
	Inherits Display

    ' Display Options Variables


#Region "Private Data"
    'Up-Down values for PercentOfPeak
    ' Data for Logging the Results
    ''' <summary>
    ''' Prefix of numbered log file names; the fallback name is this prefix, then "0001", then the
    ''' CSV suffix.
    ''' </summary>
    Private Const LogNumericFilePrefixStr As String = "DataLog"
    'Colors 
#End Region

#Region " Events Handling Code"
    ''' <summary>
    ''' Restores the scroll position saved in mInitTable; a missing key leaves that coordinate at 0,
    ''' because a new Point starts at (0, 0), so with no saved keys the view scrolls to the origin.
    ''' </summary>
    Private Sub InitUnpackAfterUpdate()
        Dim AnAutoScrollPosition As Drawing.Point
        ' With Option Strict Off the value returned by ExtractSettingFromHashtable is converted
        ' implicitly to the Integer coordinate.
        If mInitTable.Contains("AutoScrollX") Then AnAutoScrollPosition.X = ExtractSettingFromHashtable(mInitTable, "AutoScrollX")
        If mInitTable.Contains("AutoScrollY") Then AnAutoScrollPosition.Y = ExtractSettingFromHashtable(mInitTable, "AutoScrollY")
        Me.AutoScrollPosition = AnAutoScrollPosition

    End Sub

    ''' <summary>
    ''' Stops logging and closes the log stream before handing the close over to Display_Closing.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        If Not (IsNothing(mLogDataStream)) Then
            Try
                ' WaitOne(1000, False) returns False after one second without the mutex; the flag
                ' is cleared anyway, and ReleaseMutex is called only when the mutex was acquired,
                ' because releasing a mutex the thread does not own throws.
                Dim bHaveMutex As Boolean = mLogDataMutex.WaitOne(1000, False)
                mLogData = False
                If bHaveMutex Then mLogDataMutex.ReleaseMutex()
                ' Closing the writer flushes any buffered header text to the file.
                mLogDataStream.Close()
            Catch ex As Exception
                ' Errors are swallowed so that the form still closes; they are recorded only when
                ' both LogErrors and LogExceptions are set.
                If LogErrors And LogExceptions Then LogExceptionToErrorLog(ex, Me, "Closing LogData")
            End Try
        End If
        ' Runs on every close, including when closing the stream threw.
        Display_Closing(Me, e)
    End Sub

    'SettablePercentOfPeak needs to have a Property Set so that changes to it 
    'are picked up and propagted to the ReportTable
    Friend Property SettablePercentOfPeak() As Double
        Get
            SettablePercentOfPeak = mSettablePercentOfPeak
        End Get
        Set(ByVal Value As Double)
            ' Stores the user percentage both here, where the log header reads it, and in the
            ' pass/fail data, then schedules a delayed refresh of the table.
            mSettablePercentOfPeak = Value
            ' The header of a log that is already open keeps the percentage that was current when
            ' logging started.
            mNumericPFData.dUserPercent = Value ' enables changing of Settable % of Peak
            StartDelayedUpdate()
        End Set
    End Property

    'Log the Printed Table to a File
    '===============================
    Friend Property LogData() As Boolean
        Get
            LogData = mLogData
        End Get
        Set(ByVal Value As Boolean)
            ' Acts only on a real change, so setting True twice does not create a second file, and
            ' setting False while already stopped does nothing.
            If mLogData <> Value Then  ' Only if the Value Changes
                If Value Then
                    Try
                        ' make sure the log directory exists
                        If Not Directory.Exists(Globals.LogPath) Then Directory.CreateDirectory(Globals.LogPath)
                        ' get the name of the log file to use
                        Dim strLogFilePathAndName As String
                        ' LogFileNameIncrement derives the next file name from the previous full
                        ' path; on success that name becomes the current path and its file-name
                        ' part is shown in the label.
                        If LogFileNameIncrement(mstrLogFileFullPathName, LogNumericFilePrefixStr, gl_LogCsvFileSuffixStr, strLogFilePathAndName) Then
                            mstrLogFileFullPathName = strLogFilePathAndName
                            Dim srtDirPath As String = vbNullString
                            Dim srtFileName As String = vbNullString
                            If GetPathAndFileName(mstrLogFileFullPathName, srtDirPath, srtFileName) Then mPp.LogDisplayNameLabel.Text = srtFileName
                        Else
                            ' Fallback when no incremented name is available: the first numbered
                            ' file directly under Globals.LogPath.
                            mstrLogFileFullPathName = Globals.LogPath & "\" & LogNumericFilePrefixStr & "0001" & gl_LogCsvFileSuffixStr
                            mPp.LogDisplayNameLabel.Text = LogNumericFilePrefixStr & "0001" & gl_LogCsvFileSuffixStr
                        End If
                        ' CREATE THE LOG FILE
                        Dim ofs As System.IO.FileStream = File.Create(mstrLogFileFullPathName)
                        ' Allocate a StreamWriter to output text versions of the data
                        mLogDataStream = New StreamWriter(ofs)
                        ' copy the object reference for the stream writer into a local variable
                        ' for shorthand convenience
                        Dim sw As StreamWriter = mLogDataStream


                        ' set up to write appropriate format to log file depending on Local Culture and separator type
                        If Common.gl_bCsvLocalCulture Then
                            ' In a culture that uses a decimal comma, such as de-DE, the list
                            ' separator is ";", so the columns stay apart from the numbers.
                            mCsvCulture = CultureInfo.CurrentCulture
                        Else
                            ' en-US gives "," as the list separator and "." as the decimal point,
                            ' whatever the machine's settings are.
                            mCsvCulture = New CultureInfo("en-US")
                        End If

                        ' Now iterate through, creating modified title string Line 1
                        ' and also the axis strings.

                        Dim AxisStr1 As String = "X"
                        Dim AxisStr2 As String = "Y"

                        If mAxisAligned = AxisAligned.MajorMinor Then
                            AxisStr1 = "Major"
                            AxisStr2 = "Minor"
                        End If

                        ' there are 3 possible states for logical variable bShowAxis1:
                        '  i)   not elliptical, but X is checked    (no distinction X and Major)
                        '  ii)  elliptical and Major is checked     (no distinction X and Major)
                        '  iii) anything else (bShowAxis1 = False)  (distinction Y and Minor)
                        ' thus the or function is the conjunction of two and terms
                        Dim bShowAxis1 As Boolean = (mAxisAligned = AxisAligned.MajorMinor And mPp.EllipseMajorCheckBox.Checked) Or (mAxisAligned = AxisAligned.DefaultXY And mPp.XCheckBox.Checked)
                        ' there are 2 possible states for logical variable bShowAxis2:
                        '  i)   not elliptical, but Y is checked    (no distinction Y and Minor)
                        '  ii)  elliptical and Minor is checked     (no distinction Y and Minor)
                        ' thus the or function is the conjunction of two and terms
                        Dim bShowAxis2 As Boolean = (mAxisAligned = AxisAligned.MajorMinor And mPp.EllipseMinorCheckBox.Checked) Or (mAxisAligned = AxisAligned.DefaultXY And mPp.YCheckBox.Checked)

                        ' The separator must be taken from the culture before any header text is
                        ' built, because every field below is joined with it.
                        mCsvSep = mCsvCulture.TextInfo.ListSeparator

                        ' Start line 1:
                        Dim FileTitleStr As String = "Time" & mCsvSep & "Frame Number"

                        ' start line 2:
                        Dim FileTitleStr2 As String = mCsvSep
                        ' start line 3:
                        Dim FileTitleStr3 As String = mCsvSep

                        ' Every single-column measurement adds exactly one field to each of the
                        ' three lines, keeping titles, axis names and units in the same column.
                        ' Example with only Total Power in en-US: "Time,Frame Number,Total Power",
                        ' then ",,", then ",,mW".
                        If mPp.TotalPowerCheckBox.Checked Then
                            FileTitleStr &= mCsvSep & "Total Power"
                            FileTitleStr2 &= mCsvSep
                            FileTitleStr3 &= mCsvSep & "mW"
                        End If
                        If mPp.PeakPowerDensityCheckBox.Checked Then
                            FileTitleStr &= mCsvSep & "Peak Power Density"
                            FileTitleStr2 &= mCsvSep
                            FileTitleStr3 &= mCsvSep & "W/cm^2"
                        End If
                        If mPp.PeakToAverageCheckBox.Checked Then
                            FileTitleStr &= mCsvSep & "Peak To Average"
                            FileTitleStr2 &= mCsvSep
                            FileTitleStr3 &= mCsvSep & ""
                        End If
                        If mPp.EllipticityCheckBox.Checked Then
                            FileTitleStr &= mCsvSep & "Ellipticity"
                            FileTitleStr2 &= mCsvSep
                            FileTitleStr3 &= mCsvSep & ""
                        End If


                        ' Azimuth is written only in elliptical mode, even when its checkbox is
                        ' ticked.
                        If (mPp.RotationCheckBox.Checked And (mAxisAligned = AxisAligned.MajorMinor)) Then
                            FileTitleStr &= mCsvSep & "Azimuth"
                            FileTitleStr2 &= mCsvSep
                            FileTitleStr3 &= mCsvSep & "deg."
                        End If
                        ' Centroid columns follow the LocationX/LocationY checkboxes, not
                        ' bShowAxis1/2. The title appears once, over the first column written.
                        ' With X and Y both ticked: ",Centroid Location,", ",X,Y", ",mm,mm"; with
                        ' only Y: the title sits over the Y column.
                        If mPp.CentroidCheckBox.Checked Then
                            Dim bNeedSeparator As Boolean = False

                            If mPp.LocationXCheckBox.Checked Then
                                FileTitleStr &= mCsvSep & "Centroid Location"
                                FileTitleStr2 &= mCsvSep & "X"
                                FileTitleStr3 &= mCsvSep & "mm"
                                bNeedSeparator = True
                            End If
                            If mPp.LocationYCheckBox.Checked Then
                                If bNeedSeparator = True Then
                                    FileTitleStr &= mCsvSep
                                Else
                                    FileTitleStr &= mCsvSep & "Centroid Location"
                                End If
                                FileTitleStr2 &= mCsvSep & "Y"
                                FileTitleStr3 &= mCsvSep & "mm"
                            End If
                        End If
                        ' Peak location uses the same LocationX/LocationY checkboxes as Centroid,
                        ' so both blocks always have the same number of columns.
                        If mPp.PeakCheckBox.Checked Then
                            Dim bNeedSeparator As Boolean = False
                            If mPp.LocationXCheckBox.Checked Then
                                FileTitleStr &= mCsvSep & "Peak Location"
                                FileTitleStr2 &= mCsvSep & "X"
                                FileTitleStr3 &= mCsvSep & "mm"
                                bNeedSeparator = True
                            End If
                            If mPp.LocationYCheckBox.Checked Then
                                If bNeedSeparator = True Then
                                    FileTitleStr &= mCsvSep
                                Else
                                    FileTitleStr &= mCsvSep & "Peak Location"
                                End If
                                FileTitleStr2 &= mCsvSep & "Y"
                                FileTitleStr3 &= mCsvSep & "mm"
                            End If
                        End If

                        If mPp.FourSigmaCheckBox.Checked Then
                            Dim bNeedSeparator As Boolean = False
                            If bShowAxis1 Then
                                FileTitleStr &= mCsvSep & "4 Sigma"
                                FileTitleStr2 &= mCsvSep & AxisStr1
                                FileTitleStr3 &= mCsvSep & "mm"
                                bNeedSeparator = True
                            End If
                            If bShowAxis2 Then
                                If bNeedSeparator = True Then
                                    FileTitleStr &= mCsvSep
                                Else
                                    FileTitleStr &= mCsvSep & "4 Sigma"
                                End If
                                FileTitleStr2 &= mCsvSep & AxisStr2
                                FileTitleStr3 &= mCsvSep & "mm"
                            End If
                        End If
                        ' Same two-column title pattern as 4 Sigma: the title goes over the first
                        ' axis column written, and an empty field over the second.
                        If mPp.KnifeEdgeCheckBox.Checked Then
                            Dim bNeedSeparator As Boolean = False
                            If bShowAxis1 Then
                                FileTitleStr &= mCsvSep & "90/10 Knife Edge"
                                FileTitleStr2 &= mCsvSep & AxisStr1
                                FileTitleStr3 &= mCsvSep & "mm"
                                bNeedSeparator = True
                            End If
                            If bShowAxis2 Then
                                If bNeedSeparator = True Then
                                    FileTitleStr &= mCsvSep
                                Else
                                    FileTitleStr &= mCsvSep & "90/10 Knife Edge"
                                End If
                                FileTitleStr2 &= mCsvSep & AxisStr2
                                FileTitleStr3 &= mCsvSep & "mm"
                            End If
                        End If
                        ' Fixed-level width; unlike the settable percentage below, its title text
                        ' never changes.
                        If mPp.PercentOfPeakCheckBox.Checked Then
                            Dim bNeedSeparator As Boolean = False
                            If bShowAxis1 Then
                                FileTitleStr &= mCsvSep & "13.5% of Peak"
                                FileTitleStr2 &= mCsvSep & AxisStr1
                                FileTitleStr3 &= mCsvSep & "mm"
                                bNeedSeparator = True
                            End If
                            If bShowAxis2 Then
                                If bNeedSeparator = True Then
                                    FileTitleStr &= mCsvSep
                                Else
                                    FileTitleStr &= mCsvSep & "13.5% of Peak"
                                End If
                                FileTitleStr2 &= mCsvSep & AxisStr2
                                FileTitleStr3 &= mCsvSep & "mm"
                            End If
                        End If
                        If mPp.SettablePercentOfPeakCheckBox.Checked Then
                            Dim bNeedSeparator As Boolean = False
                            If bShowAxis1 Then
                                ' The title carries the current percentage with one decimal in the
                                ' CSV culture, for example 50 gives "50.0% of Peak" in en-US and
                                ' "50,0% of Peak" with a decimal comma.
                                FileTitleStr &= mCsvSep & mSettablePercentOfPeak.ToString("f1", mCsvCulture) & "% of Peak"
                                FileTitleStr2 &= mCsvSep & AxisStr1
                                FileTitleStr3 &= mCsvSep & "mm"
                                bNeedSeparator = True
                            End If
                            If bShowAxis2 Then
                                If bNeedSeparator = True Then
                                    FileTitleStr &= mCsvSep
                                Else
                                    FileTitleStr &= mCsvSep & mSettablePercentOfPeak.ToString("f1", mCsvCulture) & "% of Peak"
                                End If
                                FileTitleStr2 &= mCsvSep & AxisStr2
                                FileTitleStr3 &= mCsvSep & "mm"
                            End If

                        End If

                        If mPp.GaussianCheckBox.Checked Then
                            FileTitleStr = FileTitleStr & mCsvSep & "2D Gaussian" & mCsvSep & mCsvSep & mCsvSep & mCsvSep & mCsvSep & mCsvSep & mCsvSep
                            FileTitleStr2 = FileTitleStr2 & mCsvSep & "Peak Height" & mCsvSep & "Center - X" & mCsvSep & "Center - Y" & mCsvSep & "Width" & mCsvSep & "Height" & mCsvSep & "Peak to Average" & mCsvSep & "Correlation" & mCsvSep & "Worst Modulation"
                            FileTitleStr3 = FileTitleStr3 & mCsvSep & "W/cm^2" & mCsvSep & "mm" & mCsvSep & "mm" & mCsvSep & "mm" & mCsvSep & "mm" & mCsvSep & mCsvSep & mCsvSep & "%"
                        End If
                        If mPp.TopHatCheckBox.Checked Then
                            FileTitleStr = FileTitleStr & mCsvSep & "2D Top Hat" & mCsvSep & mCsvSep & mCsvSep & mCsvSep & mCsvSep & mCsvSep & mCsvSep & mCsvSep
                            FileTitleStr2 = FileTitleStr2 & mCsvSep & "Width" & mCsvSep & "Height" & mCsvSep & "Mean" & mCsvSep & "Std Dev" & mCsvSep & "Std/Mean" & mCsvSep & "Min" & mCsvSep & "Max" & mCsvSep & "Eff Area" & mCsvSep & "EffDia"
                            FileTitleStr3 = FileTitleStr3 & mCsvSep & "mm" & mCsvSep & "mm" & mCsvSep & "W/cm^2" & mCsvSep & "W/cm^2" & mCsvSep & mCsvSep & "W/cm^2" & mCsvSep & "W/cm^2" & mCsvSep & "mm^2" & mCsvSep & "mm"
                        End If

                        ' Finally write the first 3 lines of the log file
                        sw.WriteLine(FileTitleStr)
                        ' Written in this order, the three lines give titles, axis or parameter
                        ' names, and units, all aligned column by column.
                        sw.WriteLine(FileTitleStr2)
                        sw.WriteLine(FileTitleStr3)

                        ' set the flag to start the logging
                        mLogData = True
                    Catch ex As Exception
                        ' On any failure mLogData stays False, and the button is set back to
                        ' "Start Log" so that the UI does not show logging as active.
                        If LogErrors And LogExceptions Then LogExceptionToErrorLog(ex, Me, "LogData 0")
                        mPp.LogDataButton.Text = "Start Log"
                    End Try
                Else
                    ' The stop path matches OnClosing: the flag is cleared under the mutex, with a
                    ' one-second wait, before the stream is closed.
                    If Not (IsNothing(mLogDataStream)) Then
                        Try
                            Dim bHaveMutex As Boolean = mLogDataMutex.WaitOne(1000, False)
                            mLogData = False
                            If bHaveMutex Then mLogDataMutex.ReleaseMutex()
                            mLogDataStream.Close()
                        Catch ex As Exception
                            If LogErrors And LogExceptions Then LogExceptionToErrorLog(ex, Me, "LogData 1")
                        End Try
                    End If
                End If
                ' Runs after both starting and stopping.
                mNextLog = Now
            End If
        End Set
    End Property

    Private Sub LogIntervalClicked(ByVal interval As Double) Handles mPp.LogIntervalClicked
        ' Stored as given by the tab page; nothing here checks its range.
        mLogInterval = interval
    End Sub

    ' output file name and path
    Friend Property LogFileFullPathName() As String
        Get
            LogFileFullPathName = mstrLogFileFullPathName
        End Get
        Set(ByVal Value As String)
            ' The path is stored without being checked; it is also the starting point from which
            ' LogFileNameIncrement derives the next name the next time logging starts.
            mstrLogFileFullPathName = Value
            Dim strLogFileName As String = vbNullString
            Dim strLogDirectoryPath As String = vbNullString
            ' The label changes only when GetPathAndFileName succeeds; otherwise it keeps the old
            ' name.
            If GetPathAndFileName(mstrLogFileFullPathName, strLogDirectoryPath, strLogFileName) Then mPp.LogDisplayNameLabel.Text = strLogFileName
        End Set
    End Property

    ''' <summary>
    ''' Chooses the colour for one value. The range is inclusive at both ends: with min 1 and max 2,
    ''' a value of 2 passes and 2.01 fails. A NaN value fails, because every comparison with NaN is
    ''' False.
    ''' </summary>
    Private Function PassFailColor(ByVal bActive As Boolean, ByVal dMin As Double, ByVal dMax As Double, ByVal dVal As Double) As Color

        ' Both pass/fail checking in general and this particular value must be enabled; otherwise
        ' the default colour is returned.
        If mNumericPFData.bEnabled And bActive Then
            If (dVal >= dMin) And (dVal <= dMax) Then
                PassFailColor = mPassCol
            Else
                PassFailColor = mFailCol
            End If

        Else
            PassFailColor = mDefContCol
        End If

    End Function

#End Region

End Class
