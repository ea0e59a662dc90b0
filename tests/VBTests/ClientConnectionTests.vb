Public Class ClientConnectionTests
    ' With no program listening on the automation port the client is built unconnected.
    <Fact>
    Public Sub ClientWithoutServerIsBuiltUnconnected()
        Dim client As New CALVATRAClientHLL()
        Assert.False(client.LowLevelClient.IsConnected())
    End Sub
End Class
