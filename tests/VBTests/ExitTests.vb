''' <summary>
''' Ending the program. Each test starts a program of its own, as the shared one of the
''' "Program" collection must live on; test classes outside that collection run one at a time after or
''' before it (xunit.runner.json), so two programs never hold the automation port together.
''' </summary>
Public Class ExitTests
    ' File > Exit closes the camera, saving its settings to Init\Settings62001.ooi, writes the
    ' options to the registry (the master alignment as set before) and ends the program.
    <Fact>
    Public Sub FileExitSavesTheSettingsAndEnds()
        Using program As New RunningProgram
            Dim settings As String = Path.Combine(program.Folder, "Init", "Settings62001.ooi")
            Assert.False(File.Exists(settings))
            program.Client.SetProperty(program.MainForm(), "MasterAlignment", CALVATRA.AlignmentType.BeamAxis)
            program.Client.InvokeMethod(program.MainForm(), "MenuExit_Click")
            Assert.True(program.Ends())
            Assert.Equal("SerialNo 62001", File.ReadAllLines(settings)(3))
            Dim key As String = Path.Combine(program.Folder, "home", ".mono", "registry", "CurrentUser", "software", "mivelin optronics", "beamstar", "values.xml")
            Dim values As New Dictionary(Of String, String)
            For Each v As Xml.Linq.XElement In Xml.Linq.XDocument.Load(key).Root.Elements("value")
                values.Add(v.Attribute("name").Value, v.Value)
            Next
            Assert.Equal(New Dictionary(Of String, String) From {{"StartUpWithLast", "1"}, {"CsvLocalCulture", "1"}, {"MasterControl", "1"},
                {"MasterAlignment", "1"}, {"EnteringExtTrigger", "0"}, {"DefaultSettablePercentOfPeak", "50.0"}}, values)
        End Using
    End Sub

    ' CloseApp through the client library ends the program.
    <Fact>
    Public Sub ClientCloseAppEndsTheProgram()
        Using program As New RunningProgram
            Dim client As New CALVATRAClientHLL()
            client.CloseApp()
            Assert.True(program.Ends())
        End Using
    End Sub
End Class
