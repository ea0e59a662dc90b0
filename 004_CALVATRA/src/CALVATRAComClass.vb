Imports System.Runtime.InteropServices
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Activation
Imports System.Runtime.Remoting.Channels
Imports System
Imports System.IO
Imports System.Collections
Imports System.Reflection

''' <summary>
''' ClassInterfaceType.None means COM clients see only the implemented IOOBSComClass members, and
''' ComSourceInterfaces names the interface through which they receive the two events.
''' </summary>
<ComVisible(True), ClassInterface(ClassInterfaceType.None), _
 ComSourceInterfaces("CALVATRA.ILocalComEvents, CALVATRAAutomation"), _
 ProgId("CALVATRA.CALVATRAComClass"), _
 Guid(CALVATRAComClass.ClassId) > _
Public Class CALVATRAComClass
    Implements IOOBSComClass

    ''' <summary>
    ''' ClassId feeds the Guid attribute above, so it is the COM class identity that registered
    ''' clients look up.
    ''' </summary>
    Public Const ClassId As String = "83510AE0-EBFD-40ED-A172-5978D14ABBDF"
    Public Const InterfaceId As String = "74F98B87-A001-4110-8045-90A309C19C3E"
    Public Const EventsId As String = "6F8F2076-1C64-4F8C-BE17-484071F175E3"

    Public Event LocalComSystemEvent As EventHandler Implements IOOBSComClass.LocalComSystemEvent

    Public Event LocalComResultsEvent As Application.ResultsDataDelegate Implements IOOBSComClass.LocalComResultsEvent

    ''' <summary>
    ''' Nothing means not connected, and IsConnected reports exactly that test.
    ''' </summary>
    Private mApp As Application
    ' Keep track of any event handlers that we set up so we can remove
    ' them when disconnecting -- any handler that has not been removed
    ' will keep the app alive!
    Private mresultshandlers As New Collection
    ' See comments above - a struct is needed to store info about the
    ' target/event for which we are setting up handlers.
    Private msystemhandlers As New Collection
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Connects immediately, so any exception from Connect reaches whoever constructs the object.
    ''' </summary>
    Public Sub New(ByVal host As String)
        Me.New()
        Me.Connect(host)
    End Sub
    ' Used to set up event handlers in a strongly-typed fashion, by requiring
    ' the event name, target object, and handler as arguments.
    Public Structure EventInfoParms
        ''' <summary>
        ''' Holds the target object, the event name and the wrapped handler, which are the three
        ''' values RemoveEventHandler needs in Disconnect.
        ''' </summary>
        Public obj As Object
        Public name As String
        Public handler As EventHandler
        Public Sub New(ByVal o As Object, ByVal n As String, ByVal h As EventHandler)
            obj = o
            name = n
            handler = h
        End Sub
    End Structure

    ''' <summary>
    ''' When mApp is already Nothing the call does nothing, so it can be called repeatedly, and
    ''' Connect calls it before every new connection.
    ''' </summary>
    Public Sub Disconnect() Implements IOOBSComClass.Disconnect
        ' Be absolutely sure to remove any client event handlers -
        ' they tie the app to the client keeping it alive!
        If Not IsNothing(mApp) Then
            Try
                SyncLock CType(msystemhandlers, ICollection).SyncRoot
                    For Each info As EventInfoParms In msystemhandlers
                        ' Each removal has its own Try so that one failing handler does not stop
                        ' the rest from being detached.
                        Try
                            mApp.RemoveEventHandler(info.obj, info.name, info.handler)
                        Catch ex As Exception
                        End Try
                    Next
                    msystemhandlers.Clear()
                End SyncLock
                SyncLock CType(mresultshandlers, ICollection).SyncRoot
                    For Each handler As Application.ResultsDataEventHandler In mresultshandlers
                        Try
                            Me.UnsubscribetoResults(handler)
                        Catch ex As Exception
                        End Try
                    Next
                    mresultshandlers.Clear()
                End SyncLock
            Catch ex As Exception
            End Try
            ' This runs even if the handler cleanup above threw, because the outer Catch swallows
            ' the error.
            mApp.Disconnect()
            ' Clearing the reference makes IsConnected return False and makes later calls to
            ' Disconnect do nothing.
            mApp = Nothing
        End If
    End Sub

    Public Sub Connect(Optional ByVal host As String = "localhost") Implements IOOBSComClass.Connect
        Dim builder As New UriBuilder
        With builder
            .Host = host
            .Port = Application.Port
            .Scheme = "tcp"
            .Path = "CALVATRAAutomationServer"
        End With
        ' if some other shared channel already registered the same name, this will throw.
        ' If there is an update to the application for any reason it may be necessary to
        ' restart 
        Dim found As Boolean = False
        ' Registering a second channel with the same name would throw, so the channel is created
        ' only when the name is not already registered in this process.
        For Each chan As IChannel In ChannelServices.RegisteredChannels
            If chan.ChannelName = "TCPOOBS" Then
                found = True
            End If
        Next
        If Not found Then
            Dim serversink As New Channels.BinaryServerFormatterSinkProvider()
            ' Full filter level lets this channel's server side deserialize objects such as
            ' delegates and object references that the remote side sends back for event callbacks.
            serversink.TypeFilterLevel = Runtime.Serialization.Formatters.TypeFilterLevel.Full
            Dim properties As IDictionary = New Hashtable()
            properties("port") = 0 ' anonymous choice of port
            properties("name") = "TCPOOBS"
            ' The channel has both client and server sinks, so it can make outgoing calls and also
            ' receive callbacks from the remote app.
            Dim tcpchannel As New Channels.Tcp.TcpChannel(properties, New BinaryClientFormatterSinkProvider, serversink)
            ChannelServices.RegisterChannel(tcpchannel)
        End If
        ' Any handlers from a previous connection are detached before mApp is replaced, for
        ' example when reconnecting to a different host.
        Me.Disconnect()
        Dim constructorArgs(0) As Object
        ' With a UrlAttribute in the activation attributes, Activator creates the Application
        ' instance on the server at that URL rather than in this process.
        constructorArgs(0) = New UrlAttribute(builder.ToString)
        mApp = CType(Activator.CreateInstance(GetType(Application), Nothing, constructorArgs), Application)
    End Sub
    Public Function IsConnected() As Boolean Implements IOOBSComClass.IsConnected
        Return Not IsNothing(mApp)
    End Function
    Public Sub OnLocalComResultsEvent(ByVal results As String) Implements IOOBSComClass.OnLocalComResultsEvent
        RaiseEvent LocalComResultsEvent(results)
    End Sub

    ''' <summary>
    ''' Adapter that receives the remote event and passes only its ResultsData string to the
    ''' COM-facing event.
    ''' </summary>
    Private Sub OnResultsDataEvent(ByVal sender As Object, ByVal e As CALVATRA.Application.ResultsDataEventArgs)
        OnLocalComResultsEvent(e.ResultsData)
    End Sub

    Private Sub OnSystemEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent LocalComSystemEvent(sender, e)
    End Sub
    ''' <summary>
    ''' Returns the wrapped delegate, not the one passed in. Removal matches by delegate equality,
    ''' so callers must pass this return value to UnsubscribetoResults.
    ''' </summary>
    Public Function SubscribetoResults(Optional ByVal handler As CALVATRA.Application.ResultsDataEventHandler = Nothing, Optional ByVal sync As Boolean = False) As CALVATRA.Application.ResultsDataEventHandler Implements IOOBSComClass.SubscribetoResults
        If IsNothing(handler) Then
            handler = AddressOf OnResultsDataEvent
        End If
        ' The wrapper is what gets attached and stored; the sync flag is simply passed through to
        ' EventShim.Create.
        Dim tohandle As Application.ResultsDataEventHandler = EventShim.Create(handler, sync)
        ' If Connect has not been called, mApp is Nothing and this throws NullReferenceException
        ' before anything is recorded.
        AddHandler mApp.ResultsDataEvent, tohandle

        SyncLock CType(mresultshandlers, ICollection).SyncRoot
            mresultshandlers.Add(tohandle)
        End SyncLock
        Return tohandle
    End Function
    ''' <summary>
    ''' The handler stays in mresultshandlers, so Disconnect removes it again later and swallows any
    ''' resulting error.
    ''' </summary>
    Public Sub UnsubscribetoResults(ByVal handler As CALVATRA.Application.ResultsDataEventHandler) Implements IOOBSComClass.UnsubscribetoResults
        RemoveHandler mApp.ResultsDataEvent, handler
    End Sub
    ''' <summary>
    ''' Differs from InvokeMethod only by passing Nothing as the target; how that target is resolved
    ''' depends on Application.
    ''' </summary>
    Public Sub InvokeFormMethod(ByVal methodName As String) Implements IOOBSComClass.InvokeFormMethod
        mApp.InvokeMethod(Nothing, methodName, New Object() {})
    End Sub
    Public Sub InvokeMethod(ByVal obj As Object, ByVal methodName As String) Implements IOOBSComClass.InvokeMethod
        mApp.InvokeMethod(obj, methodName, New Object() {})
    End Sub
    ''' <summary>
    ''' This ParamArray overload is not on IOOBSComClass, so under ClassInterfaceType.None only .NET
    ''' callers can reach it.
    ''' </summary>
    Public Function InvokeMethod(ByVal obj As Object, ByVal methodName As String, ByVal ParamArray parms() As Object) As Object
        Return mApp.InvokeMethod(obj, methodName, parms)
    End Function
    Public Function GetFormField(ByVal fieldName As String) As Object Implements IOOBSComClass.GetFormField
        Return mApp.GetField(Nothing, fieldName)
    End Function
    Public Function GetField(ByVal obj As Object, ByVal fieldName As String) As Object Implements IOOBSComClass.GetField
        Return mApp.GetField(obj, fieldName)
    End Function
    Public Function GetProperty(ByVal obj As Object, ByVal propertyName As String) As Object Implements IOOBSComClass.GetProperty
        Return mApp.GetProperty(obj, propertyName, New Object() {})
    End Function
    Public Function GetProperty(ByVal obj As Object, ByVal propertyName As String, ByVal ParamArray params() As Object) As Object
        Return mApp.GetProperty(obj, propertyName, params)
    End Function
    Public Sub SetProperty(ByVal obj As Object, ByVal propertyName As String, ByVal value As Object) Implements IOOBSComClass.SetProperty
        mApp.SetProperty(obj, propertyName, value)
    End Sub
    ''' <summary>
    ''' The handler is attached remotely first and recorded afterwards, so if attaching throws,
    ''' Disconnect will not try to remove a handler that was never added.
    ''' </summary>
    Public Function AddEventHandler(ByVal obj As Object, ByVal eventName As String, Optional ByVal handler As EventHandler = Nothing, Optional ByVal sync As Boolean = False) As EventHandler Implements IOOBSComClass.AddEventHandler
        If IsNothing(handler) Then
            handler = AddressOf OnSystemEvent
        End If
        Dim tohandle As EventHandler = SystemEventShim.Create(handler, sync)
        mApp.AddEventHandler(obj, eventName, tohandle)
        SyncLock CType(msystemhandlers, ICollection).SyncRoot
            msystemhandlers.Add(New EventInfoParms(obj, eventName, tohandle))
        End SyncLock
        Return tohandle
    End Function
End Class
