Public Class ClientConnectionTests
    ' J-48: with no program listening on the automation port the low-level client fails to connect and stays disconnected.
    <Fact>
    Public Sub ConnectWithoutServerFailsAndStaysDisconnected()
        Dim client As New CALVATRAComClass()
        Assert.ThrowsAny(Of Exception)(Sub() client.Connect("localhost"))
        Assert.False(client.IsConnected())
    End Sub
End Class
