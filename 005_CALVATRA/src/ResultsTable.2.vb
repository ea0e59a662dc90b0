Partial Friend Class ResultsTable
    Inherits Display

    ''' <summary>
    ''' Restores this display's state from tbl one key at a time. Every key is optional: a missing
    ''' key leaves its field or control as it already was, so the same call works on a full or a
    ''' partial table. Each read sits in its own Try, so a value that fails to convert is logged
    ''' under its tag and skipped while the rest of the table still loads. Only the statements
    ''' outside any Try can end the method early.
    ''' </summary>
    Protected Overrides Sub InitUnpack(ByVal tbl As Hashtable)
        Try
            ' The base class unpacks its own part of the table first. If that throws, the error is
            ' logged and this class still restores its own settings.
            MyBase.InitUnpack(tbl)
        Catch ex As Exception
            ' The exception is written only when LogErrors And LogExceptions evaluates true.
            ' Otherwise it is dropped and loading simply carries on with the next setting.
            If (LogErrors And LogExceptions) Then
                ' The tag text marks the step that failed, so an entry in the error log can be
                ' traced back to the setting being read.
                LogExceptionToErrorLog(ex, Me, "InitUnpack 0")
            End If
        End Try
        Try
            ' The Contains guard means a table saved without this key keeps the current
            ' orientation rather than reaching ExtractSettingFromHashtable with an absent key.
            If tbl.Contains("AxisAligned") Then
                ' The stored text is turned back into the enum with Enum.Parse, which accepts a
                ' member name or its numeric value and is case sensitive in this overload. Text
                ' that matches neither throws, and mAxisAligned then keeps its previous value.
                mAxisAligned = CType([Enum].Parse(GetType(AxisAligned), ExtractSettingFromHashtable(tbl, "AxisAligned")), AxisAligned)
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 0a")
            End If
        End Try
        ' This runs outside any Try and whether or not the key was found, so the menu is always
        ' brought in line with mAxisAligned, and an exception here ends the whole method. Only the
        ' Default member selects DefaultXYMenuItem; every other member selects BeamAxisMenuItem.
        If mAxisAligned = AxisAligned.DefaultXY Then
            ' PerformClick raises the item's Click event, so whatever the handlers do for a user's
            ' menu choice also happens while loading.
            mPp.DefaultXYMenuItem.PerformClick()
        Else
            mPp.BeamAxisMenuItem.PerformClick()
        End If
        Try
            ' The visibility boxes all follow one pattern: the stored value goes straight to
            ' Checked. Setting Checked to a different value raises CheckedChanged, so any handlers
            ' on these boxes run one by one in the order the keys are read here.
            If tbl.Contains("X") Then
                ' The value from ExtractSettingFromHashtable must convert to Boolean. If it can't,
                ' the assignment throws and the box keeps its current state.
                mPp.XCheckBox.Checked = ExtractSettingFromHashtable(tbl, "X")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 1")
            End If
        End Try
        Try
            If tbl.Contains("Y") Then
                mPp.YCheckBox.Checked = ExtractSettingFromHashtable(tbl, "Y")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 2")
            End If
        End Try
        Try
            ' The ellipse keys "Major" and "Minor" map to EllipseMajorCheckBox and
            ' EllipseMinorCheckBox, so the saved key and the control name are not the same string.
            If tbl.Contains("Major") Then
                mPp.EllipseMajorCheckBox.Checked = ExtractSettingFromHashtable(tbl, "Major")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 2a")
            End If
        End Try
        Try
            If tbl.Contains("Minor") Then
                mPp.EllipseMinorCheckBox.Checked = ExtractSettingFromHashtable(tbl, "Minor")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 2b")
            End If
        End Try
        Try
            If tbl.Contains("Ellipticity") Then
                mPp.EllipticityCheckBox.Checked = ExtractSettingFromHashtable(tbl, "Ellipticity")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 2c")
            End If
        End Try
        Try
            ' The saved key "Azimuth" drives RotationCheckBox. Renaming either the key or the
            ' control means keeping this pairing by hand.
            If tbl.Contains("Azimuth") Then
                mPp.RotationCheckBox.Checked = ExtractSettingFromHashtable(tbl, "Azimuth")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 2d")
            End If
        End Try
        Try
            ' The power measurements come next. As with the other boxes, a value that is already
            ' equal to the saved one raises no CheckedChanged.
            If tbl.Contains("TotalPower") Then
                mPp.TotalPowerCheckBox.Checked = ExtractSettingFromHashtable(tbl, "TotalPower")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 3")
            End If
        End Try
        Try
            If tbl.Contains("PeakPowerDensity") Then
                mPp.PeakPowerDensityCheckBox.Checked = ExtractSettingFromHashtable(tbl, "PeakPowerDensity")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 4")
            End If
        End Try
        Try
            If tbl.Contains("PeakToAverage") Then
                mPp.PeakToAverageCheckBox.Checked = ExtractSettingFromHashtable(tbl, "PeakToAverage")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 4a")
            End If
        End Try
        Try
            ' Centroid and Peak each have their own box, separate from the LocationX and LocationY
            ' boxes that follow.
            If tbl.Contains("Centroid") Then
                mPp.CentroidCheckBox.Checked = ExtractSettingFromHashtable(tbl, "Centroid")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 5")
            End If
        End Try
        Try
            If tbl.Contains("Peak") Then
                mPp.PeakCheckBox.Checked = ExtractSettingFromHashtable(tbl, "Peak")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 5")
            End If
        End Try
        Try
            If tbl.Contains("LocationX") Then
                mPp.LocationXCheckBox.Checked = ExtractSettingFromHashtable(tbl, "LocationX")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 5a")
            End If
        End Try
        Try
            If tbl.Contains("LocationY") Then
                mPp.LocationYCheckBox.Checked = ExtractSettingFromHashtable(tbl, "LocationY")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 5b")
            End If
        End Try
        Try
            ' Key strings must match the ones in the saved table exactly, because Contains does an
            ' exact lookup. For example, "4Sigma" feeds FourSigmaCheckBox, and "4sigma" would be
            ' treated as absent.
            If tbl.Contains("4Sigma") Then
                mPp.FourSigmaCheckBox.Checked = ExtractSettingFromHashtable(tbl, "4Sigma")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 6")
            End If
        End Try
        Try
            If tbl.Contains("KnifeEdge") Then
                mPp.KnifeEdgeCheckBox.Checked = ExtractSettingFromHashtable(tbl, "KnifeEdge")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 7")
            End If
        End Try
        Try
            If tbl.Contains("PercentOfPeak") Then
                mPp.PercentOfPeakCheckBox.Checked = ExtractSettingFromHashtable(tbl, "PercentOfPeak")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 8")
            End If
        End Try
        Try
            ' This Boolean key and the numeric "SettablePercentOfPeakValue" key read below are
            ' separate table entries, so the box state and the percentage are restored
            ' independently.
            If tbl.Contains("SettablePercentOfPeak") Then
                mPp.SettablePercentOfPeakCheckBox.Checked = ExtractSettingFromHashtable(tbl, "SettablePercentOfPeak")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 9")
            End If
        End Try
        Try
            If tbl.Contains("Gaussian") Then
                mPp.GaussianCheckBox.Checked = ExtractSettingFromHashtable(tbl, "Gaussian")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 10")
            End If
        End Try
        Try
            If tbl.Contains("2DGaussian") Then
                mPp.TopHatCheckBox.Checked = ExtractSettingFromHashtable(tbl, "2DGaussian")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 11a")
            End If
        End Try
        Try
            If tbl.Contains("2DTopHat") Then
                mPp.TopHatCheckBox.Checked = ExtractSettingFromHashtable(tbl, "2DTopHat")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 11")
            End If
        End Try
        Try
            ' Only the number is taken from the table here. The label line after it runs whether
            ' or not the key was present.
            If tbl.Contains("SettablePercentOfPeakValue") Then
                SettablePercentOfPeak = ExtractSettingFromHashtable(tbl, "SettablePercentOfPeakValue")
            End If
            ' The label always shows the current value with one decimal place. For example, 50
            ' shows as "50.0" and 33.333 as "33.3".
            mPp.SettablePercentOfPeakLabel.Text = SettablePercentOfPeak.ToString("f1")
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 13")
            End If
        End Try
        Try
            If tbl.Contains("LogInterval") Then
                ' The Select below both sets the label text and normalises mLogInterval, so the
                ' stored value can change even when the key was absent.
                mLogInterval = ExtractSettingFromHashtable(tbl, "LogInterval")
            End If
            ' Cases are tested top to bottom and the first match wins, so a boundary value belongs
            ' to the earliest case that contains it.
            Select Case mLogInterval
                ' Values of 59.5 and above are stored back as 60 and read "Every minute". For
                ' example, 75 becomes 60, so a saved interval longer than a minute does not
                ' survive a reload.
                Case Is >= 59.5
                    mPp.LogIntervalLabel.Text = "Every minute"
                    mLogInterval = 60
                ' The top bound 59.5 is already taken by the first case. For example, 5 reads
                ' "Every 5 seconds" and 30.5 reads "Every 30.5 seconds", and the number is kept as
                ' saved.
                Case 1.000001 To 59.5
                    mPp.LogIntervalLabel.Text = "Every " & mLogInterval & " seconds"
                ' The singular wording covers the whole range. For example, 1 reads "Every 1
                ' second" and 0.5 reads "Every 0.5 second".
                Case 0.03 To 1
                    mPp.LogIntervalLabel.Text = "Every " & mLogInterval & " second"
                ' Anything that matched no range above, including 0, negative numbers and values
                ' below 0.03, becomes -1 with the text "Every update". Because -1 lands back in
                ' this branch on the next load, the choice stays the same across a save and
                ' reload.
                Case Else
                    mPp.LogIntervalLabel.Text = "Every update"
                    mLogInterval = -1
            End Select
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 14")
            End If
        End Try
        Try
            If tbl.Contains("LogFileFullPathName") Then
                ' A saved path sets mbLogPathInitialized, and nothing in this method clears it.
                ' Later calls without the key therefore keep the path already held; only an
                ' instance that never received a path falls to the empty string.
                mstrLogFileFullPathName = ExtractSettingFromHashtable(tbl, "LogFileFullPathName")
                mbLogPathInitialized = True
            ElseIf (Not mbLogPathInitialized) Then
                mstrLogFileFullPathName = ""
            End If
            If (Not System.IO.Directory.Exists(LogPath)) Then
                'If we are here is a good indication the user deleted the log file folder
                'so recreate it.
                System.IO.Directory.CreateDirectory(LogPath)
            End If
            Dim strLogFileFullPathName As String
            ' LogFileNameIncrement receives the current path together with the numeric prefix and
            ' the CSV suffix. Only when it returns True is the value left in
            ' strLogFileFullPathName adopted. Otherwise the stored path stays as it was and the
            ' display label is not touched.
            If LogFileNameIncrement(mstrLogFileFullPathName, LogNumericFilePrefixStr, gl_LogCsvFileSuffixStr, strLogFileFullPathName) Then
                mstrLogFileFullPathName = strLogFileFullPathName
                Dim strLogPath As String
                Dim strLogName As String
                ' Only the file-name part goes to LogDisplayNameLabel. If GetPathAndFileName
                ' reports failure, the label keeps its old text even though
                ' mstrLogFileFullPathName has already been replaced, and strLogPath is not used
                ' afterwards.
                If (GetPathAndFileName(mstrLogFileFullPathName, strLogPath, strLogName)) Then
                    mPp.LogDisplayNameLabel.Text = strLogName
                End If
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 15")
            End If
        End Try
        Try
            ' From here on, values go into mNumericPFData only. No control changes until the
            ' enable box at the end, so these reads have no visible effect while loading.
            If tbl.Contains("PassFailTestEnabled") Then
                ' bEnabled is stored now but copied to CBPassFailEnable only after every limit
                ' below has been read.
                mNumericPFData.bEnabled = ExtractSettingFromHashtable(tbl, "PassFailTestEnabled")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 16")
            End If
        End Try
        Try
            If tbl.Contains("PassFailTotalPowerActive") Then
                mNumericPFData.bTotalPowerActive = ExtractSettingFromHashtable(tbl, "PassFailTotalPowerActive")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 17")
            End If
        End Try
        Try
            If tbl.Contains("PassFailPeakPowerDensityActive") Then
                mNumericPFData.bPeakPowerDensityActive = ExtractSettingFromHashtable(tbl, "PassFailPeakPowerDensityActive")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 18")
            End If
        End Try
        Try
            If tbl.Contains("PassFailPeakToAverageActive") Then
                mNumericPFData.bPeakToAverageActive = ExtractSettingFromHashtable(tbl, "PassFailPeakToAverageActive")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 18a")
            End If
        End Try
        Try
            ' The ellipticity and rotation flag keys lack the "Active" ending the other flag keys
            ' carry, yet they feed the same kind of b...Active field. The strings must stay
            ' exactly as written to be found in saved tables.
            If tbl.Contains("PassFailEllipticity") Then
                mNumericPFData.bEllipticityActive = ExtractSettingFromHashtable(tbl, "PassFailEllipticity")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 18a")
            End If
        End Try
        Try
            If tbl.Contains("PassFailRotation") Then
                mNumericPFData.bRotationActive = ExtractSettingFromHashtable(tbl, "PassFailRotation")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 18a")
            End If
        End Try
        Try
            If tbl.Contains("PassFailCentroidLocationActive") Then
                mNumericPFData.bCentroidLocationActive = ExtractSettingFromHashtable(tbl, "PassFailCentroidLocationActive")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 19")
            End If
        End Try
        Try
            If tbl.Contains("PassFailPeakLocationActive") Then
                mNumericPFData.bPeakLocationActive = ExtractSettingFromHashtable(tbl, "PassFailPeakLocationActive")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 20")
            End If
        End Try
        Try
            If tbl.Contains("PassFail4SigmaActive") Then
                mNumericPFData.b4SigmaActive = ExtractSettingFromHashtable(tbl, "PassFail4SigmaActive")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 21")
            End If
        End Try
        Try
            If tbl.Contains("PassFailKnifeEdgeActive") Then
                mNumericPFData.bKnifeEdgeActive = ExtractSettingFromHashtable(tbl, "PassFailKnifeEdgeActive")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 22")
            End If
        End Try
        Try
            ' The "13_5Per" keys are their own flag and limit set, distinct from the user-percent
            ' keys read after them.
            If tbl.Contains("PassFail13_5PerActive") Then
                mNumericPFData.b13_5PerActive = ExtractSettingFromHashtable(tbl, "PassFail13_5PerActive")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 23")
            End If
        End Try
        Try
            If tbl.Contains("PassFailUserPerActive") Then
                mNumericPFData.bUserPerActive = ExtractSettingFromHashtable(tbl, "PassFailUserPerActive")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 24")
            End If
        End Try
        Try
            ' dUserPercent is read from its own key, not from "SettablePercentOfPeakValue", so the
            ' pass/fail percentage and the displayed settable percentage can differ after loading.
            If tbl.Contains("PassFailUserPercent") Then
                mNumericPFData.dUserPercent = ExtractSettingFromHashtable(tbl, "PassFailUserPercent")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 25")
            End If
        End Try
        Try
            ' Each limit of a minimum/maximum pair is read on its own. A table holding only one of
            ' the pair changes that bound and leaves the other at its current value.
            If tbl.Contains("PassFailMinTotalPower") Then
                mNumericPFData.dMinTotalPower = ExtractSettingFromHashtable(tbl, "PassFailMinTotalPower")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 26")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMaxTotalPower") Then
                mNumericPFData.dMaxTotalPower = ExtractSettingFromHashtable(tbl, "PassFailMaxTotalPower")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 27")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMinPeakPowerDensity") Then
                mNumericPFData.dMinPeakPowerDensity = ExtractSettingFromHashtable(tbl, "PassFailMinPeakPowerDensity")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 28")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMaxPeakPowerDensity") Then
                mNumericPFData.dMaxPeakPowerDensity = ExtractSettingFromHashtable(tbl, "PassFailMaxPeakPowerDensity")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 29")
            End If
        End Try
        Try
            ' Peak-to-average, ellipticity and rotation each have a single minimum and maximum,
            ' unlike the location and width measurements further down, which carry separate X and
            ' Y bounds.
            If tbl.Contains("PassFailMinPeakToAverage") Then
                mNumericPFData.dMinPeakToAverage = ExtractSettingFromHashtable(tbl, "PassFailMinPeakToAverage")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 29a")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMaxPeakToAverage") Then
                mNumericPFData.dMaxPeakToAverage = ExtractSettingFromHashtable(tbl, "PassFailMaxPeakToAverage")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 29b")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMinEllipticity") Then
                mNumericPFData.dMinEllipticity = ExtractSettingFromHashtable(tbl, "PassFailMinEllipticity")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 29c")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMaxEllipticity") Then
                mNumericPFData.dMaxEllipticity = ExtractSettingFromHashtable(tbl, "PassFailMaxEllipticity")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 29d")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMinRotation") Then
                mNumericPFData.dMinRotation = ExtractSettingFromHashtable(tbl, "PassFailMinRotation")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 29e")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMaxRotation") Then
                mNumericPFData.dMaxRotation = ExtractSettingFromHashtable(tbl, "PassFailMaxRotation")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 29f")
            End If
        End Try
        Try
            ' Centroid location limits take four keys, a minimum and a maximum for each of X and
            ' Y. The peak location limits after them use the same layout.
            If tbl.Contains("PassFailMinCentroidLocationX") Then
                mNumericPFData.dMinCentroidLocationX = ExtractSettingFromHashtable(tbl, "PassFailMinCentroidLocationX")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 30")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMaxCentroidLocationX") Then
                mNumericPFData.dMaxCentroidLocationX = ExtractSettingFromHashtable(tbl, "PassFailMaxCentroidLocationX")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 31")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMinCentroidLocationY") Then
                mNumericPFData.dMinCentroidLocationY = ExtractSettingFromHashtable(tbl, "PassFailMinCentroidLocationY")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 32")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMaxCentroidLocationY") Then
                mNumericPFData.dMaxCentroidLocationY = ExtractSettingFromHashtable(tbl, "PassFailMaxCentroidLocationY")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 33")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMinPeakLocationX") Then
                mNumericPFData.dMinPeakLocationX = ExtractSettingFromHashtable(tbl, "PassFailMinPeakLocationX")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 34")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMaxPeakLocationX") Then
                mNumericPFData.dMaxPeakLocationX = ExtractSettingFromHashtable(tbl, "PassFailMaxPeakLocationX")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 35")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMinPeakLocationY") Then
                mNumericPFData.dMinPeakLocationY = ExtractSettingFromHashtable(tbl, "PassFailMinPeakLocationY")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 36")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMaxPeakLocationY") Then
                mNumericPFData.dMaxPeakLocationY = ExtractSettingFromHashtable(tbl, "PassFailMaxPeakLocationY")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 37")
            End If
        End Try
        Try
            ' The 4Sigma width limits use the same four-key X/Y layout. A failure on one key
            ' leaves the other three still loaded.
            If tbl.Contains("PassFailMin4SigmaX") Then
                mNumericPFData.dMin4SigmaX = ExtractSettingFromHashtable(tbl, "PassFailMin4SigmaX")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 38")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMax4SigmaX") Then
                mNumericPFData.dMax4SigmaX = ExtractSettingFromHashtable(tbl, "PassFailMax4SigmaX")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 39")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMin4SigmaY") Then
                mNumericPFData.dMin4SigmaY = ExtractSettingFromHashtable(tbl, "PassFailMin4SigmaY")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 40")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMax4SigmaY") Then
                mNumericPFData.dMax4SigmaY = ExtractSettingFromHashtable(tbl, "PassFailMax4SigmaY")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 41")
            End If
        End Try
        Try
            ' The knife-edge limits follow the same X/Y minimum and maximum layout as the widths
            ' above.
            If tbl.Contains("PassFailMinKnifeEdgeX") Then
                mNumericPFData.dMinKnifeEdgeX = ExtractSettingFromHashtable(tbl, "PassFailMinKnifeEdgeX")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 42")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMaxKnifeEdgeX") Then
                mNumericPFData.dMaxKnifeEdgeX = ExtractSettingFromHashtable(tbl, "PassFailMaxKnifeEdgeX")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 43")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMinKnifeEdgeY") Then
                mNumericPFData.dMinKnifeEdgeY = ExtractSettingFromHashtable(tbl, "PassFailMinKnifeEdgeY")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 44")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMaxKnifeEdgeY") Then
                mNumericPFData.dMaxKnifeEdgeY = ExtractSettingFromHashtable(tbl, "PassFailMaxKnifeEdgeY")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 45")
            End If
        End Try
        Try
            ' The 13_5Per limits pair with the b13_5PerActive flag restored earlier.
            If tbl.Contains("PassFailMin13_5PerX") Then
                mNumericPFData.dMin13_5PerX = ExtractSettingFromHashtable(tbl, "PassFailMin13_5PerX")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 46")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMax13_5PerX") Then
                mNumericPFData.dMax13_5PerX = ExtractSettingFromHashtable(tbl, "PassFailMax13_5PerX")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 47")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMin13_5PerY") Then
                mNumericPFData.dMin13_5PerY = ExtractSettingFromHashtable(tbl, "PassFailMin13_5PerY")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 48")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMax13_5PerY") Then
                mNumericPFData.dMax13_5PerY = ExtractSettingFromHashtable(tbl, "PassFailMax13_5PerY")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 49")
            End If
        End Try
        Try
            ' The user-percent limits pair with bUserPerActive and dUserPercent restored earlier.
            ' They are the last values taken from the table.
            If tbl.Contains("PassFailMinUserPerX") Then
                mNumericPFData.dMinUserPerX = ExtractSettingFromHashtable(tbl, "PassFailMinUserPerX")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 50")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMaxUserPerX") Then
                mNumericPFData.dMaxUserPerX = ExtractSettingFromHashtable(tbl, "PassFailMaxUserPerX")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 51")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMinUserPerY") Then
                mNumericPFData.dMinUserPerY = ExtractSettingFromHashtable(tbl, "PassFailMinUserPerY")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 52")
            End If
        End Try
        Try
            If tbl.Contains("PassFailMaxUserPerY") Then
                mNumericPFData.dMaxUserPerY = ExtractSettingFromHashtable(tbl, "PassFailMaxUserPerY")
            End If
        Catch ex As Exception
            If (LogErrors And LogExceptions) Then
                LogExceptionToErrorLog(ex, Me, "InitUnpack 53")
            End If
        End Try

        ' This runs outside any Try and after every limit is in mNumericPFData, so a
        ' CheckedChanged handler on the box would see the full restored pass/fail data. Checked
        ' raises that event only when the value actually changes.
        mPp.CBPassFailEnable.Checked = mNumericPFData.bEnabled
        ' ApplyMasterSettings runs last, once every control and field holds its restored value. It
        ' is outside any Try, so an exception from it passes out of InitUnpack to the caller.
        ApplyMasterSettings(False)
    End Sub

End Class 'ResultsTable
