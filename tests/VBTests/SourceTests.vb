''' <summary>
''' Closing the source and the master alignment through the client library, on the started program.
''' </summary>
<Collection("Program")>
Public Class SourceTests
    Private ReadOnly mProgram As RunningProgram
    Private ReadOnly c As CALVATRAComClass

    Public Sub New(ByVal program As RunningProgram)
        mProgram = program
        c = program.Client
    End Sub

    ' Source > Close closes the camera panel with its displays and disables Close; the camera is opened again after.
    <Fact>
    Public Sub SourceCloseClosesTheCamera()
        Dim main As Object = mProgram.MainForm()
        Dim p As Object = mProgram.Panel()
        c.InvokeMethod(main, "MenuClose_Click")
        RunningProgram.WaitUntil(Function() c.GetField(p, "mClosedAlready"), 10)
        Assert.True(c.GetField(p, "mClosedAlready"))
        Try
            Assert.Null(mProgram.Child("Numerical Values 1"))
            Assert.False(c.GetProperty(c.GetProperty(main, "MenuClose"), "Enabled"))
        Finally
            mProgram.OpenCamera()
        End Try
    End Sub

    ' The master alignment set through the client library reads back and reaches the main window.
    <Fact>
    Public Sub ClientSetsTheMasterAlignment()
        Dim client As New CALVATRAClientHLL()
        Dim value As Integer
        Assert.Equal(0, client.SetAlignAxis(CALVATRA.AlignmentType.BeamAxis))
        Try
            Assert.Equal(0, client.GetAlignAxis(value))
            Assert.Equal(CInt(CALVATRA.AlignmentType.BeamAxis), value)
            Assert.Equal(CInt(CALVATRA.AlignmentType.BeamAxis), CInt(c.GetProperty(mProgram.MainForm(), "MasterAlignment")))
        Finally
            client.SetAlignAxis(CALVATRA.AlignmentType.DefaultXY)
        End Try
    End Sub
End Class
