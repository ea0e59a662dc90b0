''' <summary>
''' A remotable object whose behaviour comes entirely from seven shared delegates that SetDisplay
''' installs, so SetDisplay must run before any instance is constructed. Each new instance registers
''' its OnResultsData with the installed register delegate and unregisters it in Disconnect. Results
''' strings pushed through that callback are wrapped in ResultsDataEventArgs and raised as
''' ResultsDataEvent. The public reflection-style methods pass their arguments straight to the
''' matching shared delegate. EventShim and SystemEventShim wrap a handler in a MarshalByRefObject
''' and hand back a delegate that raises it either on the caller's thread or asynchronously.
''' </summary>
Public Class Application
    Inherits MarshalByRefObject
    Public Const Name As String = "SoldeRiaServer"
    Public Const Port As Integer = 15113

    ''' <summary>
    ''' Carries a single results string and derives from MarshalByRefObject, so across a remoting
    ''' boundary the receiver gets a proxy rather than a copy.
    ''' </summary>
    Public Class ResultsDataEventArgs
        Inherits MarshalByRefObject
        ''' <summary>
        ''' Built with the parameterless constructor, so its ResultsData is Nothing.
        ''' </summary>
        Public Shared ReadOnly Empty As ResultsDataEventArgs = New ResultsDataEventArgs

        Private mresults As String
        Public Sub New()

        End Sub

        Public ReadOnly Property ResultsData() As String
            Get
                Return mresults
            End Get
        End Property

        Public Sub New(ByVal results As String)
            MyBase.New()
            mresults = results
        End Sub
    End Class

    Public Delegate Sub ResultsDataEventHandler(ByVal sender As Object, ByVal e As ResultsDataEventArgs)
    Public Event ResultsDataEvent As ResultsDataEventHandler

    Public Delegate Sub ResultsDataDelegate(ByVal results As String)
    Public Delegate Sub PrintDelegate(ByVal Text As String)

    Public Delegate Sub RegisterDelegate(ByVal rh As ResultsDataDelegate, ByVal add As Boolean)
    ''' <summary>
    ''' Shared by every instance and Nothing until SetDisplay runs, so constructing an Application
    ''' earlier throws NullReferenceException in New.
    ''' </summary>
    Private Shared mRegister As RegisterDelegate

    Public Delegate Function InvokeMethodDelegate(ByVal obj As Object, ByVal Text As String, ByVal parms() As Object) As Object
    Private Shared mInvokeMethod As InvokeMethodDelegate

    Public Delegate Function GetFieldDelegate(ByVal obj As Object, ByVal propertyName As String) As Object
    Private Shared mGetField As GetFieldDelegate

    Public Delegate Function GetPropertyDelegate(ByVal obj As Object, ByVal propertyName As String, ByVal parms() As Object) As Object
    Private Shared mGetProperty As GetPropertyDelegate
    Public Delegate Sub SetPropertyDelegate(ByVal obj As Object, ByVal propertyName As String, ByVal value As Object)
    Private Shared mSetProperty As SetPropertyDelegate

    ''' <summary>
    ''' The add and remove delegates reuse SetPropertyDelegate, with the event name in the name slot
    ''' and the handler in the value slot.
    ''' </summary>
    Private Shared mAddEventHandler As SetPropertyDelegate
    Private Shared mRemoveEventHandler As SetPropertyDelegate

    ''' <summary>
    ''' Replaces all seven delegates at once, which affects existing instances as well as future
    ''' ones because every forwarding method reads the shared fields at call time.
    ''' </summary>
    Public Shared Sub SetDisplay(ByVal register As RegisterDelegate, ByVal invokeMethod As InvokeMethodDelegate, ByVal getField As GetFieldDelegate, ByVal getProperty As GetPropertyDelegate, ByVal setProperty As SetPropertyDelegate, ByVal addEventHandler As SetPropertyDelegate, ByVal removeEventHandler As SetPropertyDelegate)
        mRegister = register
        mInvokeMethod = invokeMethod
        mGetField = getField
        mGetProperty = getProperty
        mSetProperty = setProperty
        mAddEventHandler = addEventHandler
        mRemoveEventHandler = removeEventHandler
    End Sub

    Public Sub New()
        ' Passes a delegate bound to this instance with add True, so the registrar can call back
        ' into this object until Disconnect sends the same method with False.
        mRegister.Invoke(AddressOf OnResultsData, True)
    End Sub

    ''' <summary>
    ''' A new args object is created for every callback, and when nothing has subscribed, RaiseEvent
    ''' does nothing.
    ''' </summary>
    Private Sub OnResultsData(ByVal results As String)
        Dim args As New ResultsDataEventArgs(results)
        RaiseEvent ResultsDataEvent(Me, args)
    End Sub

    Public Sub Disconnect()
        mRegister.Invoke(AddressOf OnResultsData, False)
    End Sub

    'the default lifetime for an object is only five minutes, this makes sure it never expires
    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function

    'the methods defined in this MBR object are actually just relayed calls to the methods of the object defined in the client
    Public Function InvokeMethod(ByVal obj As Object, ByVal Text As String, ByVal ParamArray parms() As Object) As Object
        ' ParamArray collects any trailing arguments into parms, and a call with none passes an
        ' empty array rather than Nothing.
        Return mInvokeMethod.Invoke(obj, Text, parms)
    End Function

    Public Function GetField(ByVal obj As Object, ByVal Text As String) As Object
        Return mGetField.Invoke(obj, Text)
    End Function

    Public Function GetProperty(ByVal obj As Object, ByVal propertyName As String, ByVal ParamArray parms() As Object) As Object
        Return mGetProperty.Invoke(obj, propertyName, parms)
    End Function

    Public Sub SetProperty(ByVal obj As Object, ByVal propertyName As String, ByVal value As Object)
        mSetProperty.Invoke(obj, propertyName, value)
    End Sub

    ''' <summary>
    ''' The handler is typed Object and travels as the third argument of the shared
    ''' SetPropertyDelegate.
    ''' </summary>
    Public Sub AddEventHandler(ByVal obj As Object, ByVal eventName As String, ByVal handler As Object)
        mAddEventHandler.Invoke(obj, eventName, handler)
    End Sub

    Public Sub RemoveEventHandler(ByVal obj As Object, ByVal eventName As String, ByVal handler As Object)
        mRemoveEventHandler.Invoke(obj, eventName, handler)
    End Sub
End Class

''' <summary>
''' The constructor is private, so instances come only from Create, and each one owns exactly one
''' target handler.
''' </summary>
Public Class EventShim
    Inherits MarshalByRefObject
    Private Event mTarget As Application.ResultsDataEventHandler
    Private Sub New(ByVal target As Application.ResultsDataEventHandler)
        AddHandler mTarget, target
    End Sub

    Public Sub ResultsDataEventHandlerShim(sender As Object, e As Application.ResultsDataEventArgs)
        RaiseEvent mTarget(sender, e)
    End Sub

    ''' <summary>
    ''' Starts ResultsDataEventHandlerShim on a thread-pool thread and returns at once; the handler
    ''' goes in as async state so the callback can end the call.
    ''' </summary>
    Public Sub ResultsDataEventHandlerAsyncShim(sender As Object, e As Application.ResultsDataEventArgs)
        Dim handler As Application.ResultsDataEventHandler = AddressOf ResultsDataEventHandlerShim
        Dim result = handler.BeginInvoke(sender, e, AddressOf CallbackMethod, handler)
    End Sub

    ''' <summary>
    ''' EndInvoke finishes the call and rethrows any exception that the target threw, on the
    ''' callback thread.
    ''' </summary>
    Private Sub CallbackMethod(ar As IAsyncResult)
        Dim handler As Application.ResultsDataEventHandler = ar.AsyncState
        handler.EndInvoke(ar)
    End Sub

    ''' <summary>
    ''' With sync True the returned delegate runs the target before returning; with False it returns
    ''' before the target has run.
    ''' </summary>
    Public Shared Function Create(target As Application.ResultsDataEventHandler, sync As Boolean) As Application.ResultsDataEventHandler
        Dim eventShim = New EventShim(target)
        If sync Then
            Return AddressOf eventShim.ResultsDataEventHandlerShim
        Else
            Return AddressOf eventShim.ResultsDataEventHandlerAsyncShim
        End If
    End Function

    'the default lifetime for an object is only five minutes, this makes sure it never expires
    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function
End Class

''' <summary>
''' Follows the same pattern as EventShim, but for the plain EventHandler signature.
''' </summary>
Public Class SystemEventShim
    Inherits MarshalByRefObject
    Private Event mTarget As EventHandler
    Private Sub New(ByVal target As EventHandler)
        AddHandler mTarget, target
    End Sub

    Public Sub EventHandlerShim(sender As Object, e As EventArgs)
        RaiseEvent mTarget(sender, e)
    End Sub

    Public Sub EventHandlerAsyncShim(sender As Object, e As EventArgs)
        Dim handler As EventHandler = AddressOf EventHandlerShim
        Dim result = handler.BeginInvoke(sender, e, AddressOf CallbackMethod, handler)
    End Sub

    Private Sub CallbackMethod(ar As IAsyncResult)
        Dim handler As EventHandler = ar.AsyncState
        handler.EndInvoke(ar)
    End Sub

    Public Shared Function Create(target As EventHandler, sync As Boolean) As EventHandler
        Dim eventShim = New SystemEventShim(target)
        If sync Then
            Return AddressOf eventShim.EventHandlerShim
        Else
            Return AddressOf eventShim.EventHandlerAsyncShim
        End If
    End Function

    'the default lifetime for an object is only five minutes, this makes sure it never expires
    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function
End Class
