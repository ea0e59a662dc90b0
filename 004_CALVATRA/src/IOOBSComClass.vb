' Defines the COM-visible dual interface for a connection that raises results and system events,
' supports connecting to a host and disconnecting, and offers reflection-style calls on a form or
' any given object.
Imports System.Runtime.InteropServices

<Guid("CC39EFF9-D8C7-4721-AF1F-79AE98F83BC2")> _
<ComVisible(True)> _
<InterfaceType(ComInterfaceType.InterfaceIsDual)> _
Public Interface IOOBSComClass
    'request results
    Event LocalComResultsEvent As Application.ResultsDataDelegate
    Event LocalComSystemEvent As EventHandler

    ''' <summary>
    ''' Host defaults to localhost when omitted.
    ''' </summary>
    Sub Connect(Optional ByVal host As String = "localhost")
    Sub Disconnect()
    Function IsConnected() As Boolean

    'invoking methods
    Sub InvokeFormMethod(ByVal methodName As String)
    Sub InvokeMethod(ByVal obj As Object, ByVal methodName As String)
    Function GetFormField(ByVal methodName As String) As Object
    Function GetField(ByVal obj As Object, ByVal methodName As String) As Object
    Function GetProperty(ByVal obj As Object, ByVal propertyName As String) As Object
    Sub SetProperty(ByVal obj As Object, ByVal propertyName As String, ByVal value As Object)
    ''' <summary>
    ''' Handler and sync are both optional, and the returned EventHandler is the delegate actually
    ''' attached.
    ''' </summary>
    Function AddEventHandler(ByVal obj As Object, ByVal eventName As String, Optional ByVal handler As EventHandler = Nothing, Optional ByVal sync As Boolean = False) As EventHandler
    Sub OnLocalComResultsEvent(ByVal results As String)
    ''' <summary>
    ''' The returned handler is the value to pass later to UnsubscribetoResults.
    ''' </summary>
    Function SubscribetoResults(Optional ByVal handler As Application.ResultsDataEventHandler = Nothing, Optional ByVal sync As Boolean = False) As Application.ResultsDataEventHandler
    Sub UnsubscribetoResults(ByVal handler As Application.ResultsDataEventHandler)
End Interface
