Public Class MSquareFitTests
    ' Widths on a caustic of known waist (0.5 mm), full divergence (2 mrad) and waist position
    ' (600 mm) come back from MSquareStats.MSquare.Calculate, and M² = pi W theta / (4 lambda).
    <Fact>
    Public Sub CalculateRecoversTheCausticItWasGiven()
        Dim m As Object = Activator.CreateInstance(Type.GetType("CALVATRA.MSquareStats+MSquare, valsalio", True))
        For z As Double = 400 To 800 Step 25
            Dim w As Double = Math.Sqrt(0.5 ^ 2 + 0.002 ^ 2 * (z - 600) ^ 2)
            m.AddSample(w, 1.5 * w, z)
        Next
        m.Calculate()
        Assert.Equal(0.5, CDbl(m.ArtificialWaist(Axis.X)), 4)
        Assert.Equal(0.75, CDbl(m.ArtificialWaist(Axis.Y)), 4)
        Assert.Equal(600, CDbl(m.ArtificialWaistLoc(Axis.X)), 2)
        Assert.Equal(250, CDbl(m.ArtificialRayleigh(Axis.X)), 1)
        Assert.Equal(Math.PI * 0.5 * 0.002 / 4 / 632.8 * 1000000.0, CDbl(m.M2(Axis.X)), 3)
        Assert.Equal(2.25 * CDbl(m.M2(Axis.X)), CDbl(m.M2(Axis.Y)), 3)
    End Sub
End Class

<Collection("Program")>
Public Class ToolsProgramTests
    Private ReadOnly mProgram As RunningProgram
    Private ReadOnly c As CALVATRAComClass
    ' The stand-in frame is centred on column 639.5, so the spot's centroid lies 60.5 pixels to the right.
    Private Const CentroidXMicrons As Double = (RunningProgram.SpotColumn - 639.5) * RunningProgram.PixelMM * 1000

    Public Sub New(ByVal program As RunningProgram)
        mProgram = program
        c = program.Client
    End Sub

    ' Calls a parameterless method of the panel (an empty argument list would be taken as an event handler's).
    Private Function Launch(ByVal method As String, ByVal title As String) As Object
        c.InvokeMethod(mProgram.Panel(), method, Nothing)
        Dim window As Object = mProgram.Child(title)
        Assert.NotNull(window)
        Return window
    End Function

    ' Waits for a measured value: not empty, not zero, nor the designer's placeholder "+9.999".
    Private Function WaitForText(ByVal label As Object) As String
        RunningProgram.WaitUntil(Function() Array.IndexOf({"", "0.0", "+9.999"}, c.GetProperty(label, "Text")) < 0)
        Return c.GetProperty(label, "Text")
    End Function

    ' The beam wander window tracks the spot's centroid.
    <Fact>
    Public Sub BeamWanderShowsTheSpotCentroid()
        Dim bw As Object = Launch("LaunchBeamWander", "Beam Wander 1")
        Try
            Assert.Equal(CentroidXMicrons, CDbl(WaitForText(c.GetField(bw, "_CentroidXLabel"))), 0)
        Finally
            c.InvokeMethod(bw, "Close", Nothing)
        End Try
    End Sub

    ' The Log check box writes WL<serial>_0001.csv with the samples and ends it with "Log Ended".
    <Fact>
    Public Sub BeamWanderLogWritesSamplesAndEnds()
        Dim bw As Object = Launch("LaunchBeamWander", "Beam Wander 1")
        Try
            WaitForText(c.GetField(bw, "_CentroidXLabel"))
            Dim check As Object = c.GetField(c.GetField(bw, "mPp"), "_LogDataCheckBox")
            c.SetProperty(check, "Checked", True)
            Threading.Thread.Sleep(3500)
            c.SetProperty(check, "Checked", False)
        Finally
            c.InvokeMethod(bw, "Close", Nothing)
        End Try
        Dim lines() As String = IO.File.ReadAllLines(IO.Path.Combine(mProgram.Folder, "Logs", "WL62001_0001.csv"))
        Assert.StartsWith("Time,,Centroid", lines(0))
        Assert.Equal(CentroidXMicrons, CDbl(lines(3).Split(","c)(2)), 0)
        Assert.EndsWith(",Log Ended", lines(lines.Length - 1))
    End Sub

    ' A log period holding the one sample taken since the log started (rate 30 s) is summarised
    ' with values when Clear ends it, not as "Empty Data".
    <Fact>
    Public Sub BeamWanderSummarisesAOneRowPeriod()
        Dim bw As Object = Launch("LaunchBeamWander", "Beam Wander 1")
        Try
            WaitForText(c.GetField(bw, "_CentroidXLabel"))
            c.SetProperty(bw, "RateValue", 30)
            Dim check As Object = c.GetField(c.GetField(bw, "mPp"), "_LogDataCheckBox")
            c.SetProperty(check, "Checked", True)
            Threading.Thread.Sleep(2000)
            c.InvokeMethod(bw, "Clear", True)
            c.SetProperty(check, "Checked", False)
        Finally
            c.InvokeMethod(bw, "Close", Nothing)
        End Try
        Dim logs() As String = IO.Directory.GetFiles(IO.Path.Combine(mProgram.Folder, "Logs"), "WL*.csv")
        Array.Sort(logs)
        Dim summary As String = Array.Find(IO.File.ReadAllLines(logs(logs.Length - 1)), Function(l) l.Contains(",Summary"))
        Assert.DoesNotContain("Empty Data", summary)
    End Sub

    ' The double peak window measures both beams of the frame (here the one spot twice).
    <Fact>
    Public Sub DoublePeakMeasuresTheBeams()
        Dim dp As Object = Launch("LaunchDoublepeak", "Double Peak")
        Try
            Assert.Equal(CentroidXMicrons / 1000, CDbl(WaitForText(c.GetField(c.GetField(dp, "_Beam1ResultsPanel"), "_CentroidXLabel"))), 1)
        Finally
            c.InvokeMethod(dp, "Close", Nothing)
        End Try
    End Sub

    ' Master alignment to the beam axis reaches the open results table, and back.
    <Fact>
    Public Sub MasterAlignmentReachesTheResultsTable()
        Dim label As Object = c.GetField(c.GetField(mProgram.Child("Numerical Values 1"), "_mPp"), "_AxisAlignedLabel")
        c.SetProperty(mProgram.MainForm(), "MasterAlignment", CALVATRA.AlignmentType.BeamAxis)
        Try
            Assert.Equal("Beam Axis", c.GetProperty(label, "Text"))
        Finally
            c.SetProperty(mProgram.MainForm(), "MasterAlignment", CALVATRA.AlignmentType.DefaultXY)
        End Try
        Assert.Equal("Default XY", c.GetProperty(label, "Text"))
    End Sub

    ' Each start of the error log writes the next Logs\ErrNNNN.log with its diagnostic header.
    <Fact>
    Public Sub ErrorLogStartsANumberedLog()
        Dim logs As String = IO.Path.Combine(mProgram.Folder, "Logs")
        Dim before As Integer = If(IO.Directory.Exists(logs), IO.Directory.GetFiles(logs, "Err*.log").Length, 0)
        For k As Integer = 1 To 2
            c.InvokeMethod(mProgram.MainForm(), "StartErrorLogging", Nothing)
            c.InvokeMethod(mProgram.MainForm(), "StopErrorLogging", Nothing)
            Dim log As String = IO.Path.Combine(logs, "Err" & (before + k).ToString("d4") & ".log")
            Assert.StartsWith("MachineName: ", IO.File.ReadAllLines(log)(0))
        Next
    End Sub
End Class

Public Class ToolsDialogTests
    Private Const Flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic

    Private Shared Function Member(ByVal o As Object, ByVal name As String) As Object
        Dim p As Reflection.PropertyInfo = o.GetType().GetProperty(name, Flags)
        If p IsNot Nothing Then Return p.GetValue(o)
        Return o.GetType().GetField(name, Flags).GetValue(o)
    End Function

    Private Shared Sub Click(ByVal dialog As Object, ByVal handler As String)
        dialog.GetType().GetMethod(handler, Flags).Invoke(dialog, New Object() {Nothing, EventArgs.Empty})
    End Sub

    ' A pass/fail dialog (numeric, Gaussian or top-hat limits) loaded with fresh limits, one
    ' check ticked with the range 1.5..2.5 and OK pressed, as the "..." button beside a display's
    ' Pass/Fail box does, writes that check's limits.
    <Theory>
    <InlineData("Numeric", "TotalPower", "TotalPower")>
    <InlineData("Gaussian", "W", "W")>
    <InlineData("TopHat", "TopHatFit", "TopHatFitPer")>
    Public Sub PassFailDialogStoresTheLimits(ByVal kind As String, ByVal control As String, ByVal limit As String)
        Dim data As Object = Activator.CreateInstance(Type.GetType("CALVATRA.PassFailData+" & kind & "PassFailData, valsalio", True))
        Using dialog As Windows.Forms.Form = CType(Activator.CreateInstance(Type.GetType("CALVATRA." & kind & "PassFailDialog, valsalio", True)), Windows.Forms.Form)
            dialog.GetType().GetProperty(kind & "PFData", Flags).SetValue(dialog, data)
            dialog.GetType().GetMethod("OnLoad", Flags).Invoke(dialog, New Object() {EventArgs.Empty})
            Member(dialog, "CB" & control).Checked = True
            Member(dialog, "Min" & control).Value = 1.5D
            Member(dialog, "Max" & control).Value = 2.5D
            Click(dialog, "ok_Click")
            Assert.Equal(Windows.Forms.DialogResult.OK, dialog.DialogResult)
        End Using
        Assert.True(Member(data, "b" & limit & "Active"))
        Assert.Equal(1.5, Member(data, "dMin" & limit))
        Assert.Equal(2.5, Member(data, "dMax" & limit))
    End Sub

    ' OK in the options dialog stores the .csv culture choice in the program's settings.
    <Fact>
    Public Sub OptionsDialogStoresTheCsvCulture()
        Dim setting As Reflection.FieldInfo = Type.GetType("CALVATRA.Common, valsalio", True).GetField("gl_bCsvLocalCulture", Flags)
        Dim before As Boolean = setting.GetValue(Nothing)
        Try
            Using dialog As New CALVATRA.OptionsDialog
                Member(dialog, If(before, "EnglishRadioButton", "LocalRadioButton")).Checked = True
                Click(dialog, "OKButton_Click")
            End Using
            Assert.Equal(Not before, setting.GetValue(Nothing))
        Finally
            setting.SetValue(Nothing, before)
        End Try
    End Sub

    ' The about box names the program's version.
    <Fact>
    Public Sub AboutBoxShowsTheVersion()
        Using about As New CALVATRA.AboutBox
            Dim version As Version = GetType(CALVATRA.AboutBox).Assembly.GetName().Version
            Assert.Equal("BeamStar  Version " & version.Major & "." & version.Minor.ToString("d2") & "    Build " & version.Build, Member(about, "VersionLabel").Text)
        End Using
    End Sub
End Class
