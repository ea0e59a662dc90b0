' A pure IDispatch event interface with two callbacks at fixed dispatch IDs, named to match the
' events IOOBSComClass declares.
Imports System.Runtime.InteropServices

<Guid("D38FDE9F-0235-442b-B1DD-B40AD80F50C3"), ComVisible(True), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface ILocalComEvents
    <DispId(1610743808)> _
    Sub LocalComResultsEvent(ByVal results As String)
    <DispId(1610743809)> _
    Sub LocalComSystemEvent(ByVal sender As Object, ByVal e As EventArgs)
End Interface
