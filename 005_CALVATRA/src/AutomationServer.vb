' Exposes the main form to out-of-process clients over .NET Remoting so they can call methods,
' read fields, get and set properties and attach event handlers by name. The constructor hands a
' set of wrapper delegates to CALVATRAAutomation.Application, then registers a TCP channel and
' that class as a client-activated type. Each Safe wrapper maps a Nothing target to the main form
' where it checks for it, marshals the reflection worker onto the form's UI thread with
' Control.Invoke, and swallows any failure so the client receives Nothing. Property values are
' converted both ways so that enums and combo box item lists cross the channel as plain values.
Imports System.Reflection
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp

Friend Class AutomationServer
    'constructor
    Friend Sub New(ByVal mainform As Form)
        'Set the form
        mMainForm = mainform
        'Set display
        CALVATRAAutomation.Application.SetDisplay(New CALVATRAAutomation.Application.RegisterDelegate(AddressOf RegisterRemotingEvent), _
                                       New CALVATRAAutomation.Application.InvokeMethodDelegate(AddressOf SafeInvokeMethod), _
                                       New CALVATRAAutomation.Application.GetFieldDelegate(AddressOf SafeGetField), _
                                       New CALVATRAAutomation.Application.GetPropertyDelegate(AddressOf SafeGetProperty), _
                                       New CALVATRAAutomation.Application.SetPropertyDelegate(AddressOf SafeSetProperty), _
                                       New CALVATRAAutomation.Application.SetPropertyDelegate(AddressOf SafeAddEventHandler), _
                                       New CALVATRAAutomation.Application.SetPropertyDelegate(AddressOf SafeRemoveEventHandler))

        'Setup server
        Dim props As Collections.IDictionary
        Dim provider As New  _
               BinaryServerFormatterSinkProvider()
        ' Full filter level lets the binary formatter accept types such as delegates and object
        ' references that the default Low level rejects, which the event-handler calls rely on.
        provider.TypeFilterLevel = _
          Runtime.Serialization.Formatters.TypeFilterLevel.Full
        'create prop bag
        props = New Collections.Hashtable()
        props("port") = CALVATRAAutomation.Application.Port
        'create channel
        RemotingConfiguration.ApplicationName = "CALVATRAAutomationServer"
        ' The TcpChannel takes its default name, so constructing a second server registers a
        ' duplicate channel name and RegisterChannel throws.
        ChannelServices.RegisterChannel(New TcpChannel(props, New BinaryClientFormatterSinkProvider, provider))
        'register client-activated service type in application
        RemotingConfiguration.RegisterActivatedServiceType(GetType(CALVATRAAutomation.Application))
    End Sub
    ''' <summary>
    ''' Serves as the default target when a client passes Nothing, and as the control whose Invoke
    ''' moves work onto the UI thread.
    ''' </summary>
    Private mMainForm As Form

    'remoting event
    Private Shared Event RemotingEvent As CALVATRAAutomation.Application.ResultsDataDelegate
    ''' <summary>
    ''' Raises the event to every registered client handler; with none registered, RaiseEvent does
    ''' nothing.
    ''' </summary>
    Friend Shared Sub OnRemotingEvent(ByVal [text] As String)
        RaiseEvent RemotingEvent([text])
    End Sub

    'register event
    Private Sub RegisterRemotingEvent(ByVal rh As CALVATRAAutomation.Application.ResultsDataDelegate, ByVal add As Boolean)
        'Add event handler to main form.
        If add = True Then
            AddHandler RemotingEvent, rh
        Else
            'Remove event handler from main form.
            RemoveHandler RemotingEvent, rh
        End If

    End Sub


    'safe invoke method
    Private Function SafeInvokeMethod(ByVal obj As Object, ByVal methodName As String, ByVal parms As Object()) As Object
        'Create the delegate
        Dim imd As New CALVATRAAutomation.Application.InvokeMethodDelegate(AddressOf InvokeMethod)
        ' An empty argument array becomes (main form, EventArgs), so a handler-style method such
        ' as Sub X(sender, e) can be called with no arguments; Nothing is passed through
        ' unchanged.
        Dim defaultParms As Object() = {mMainForm, New EventArgs}
        If Not IsNothing(parms) AndAlso parms.Length() = 0 Then
            parms = defaultParms
        End If

        'Check to see if obj is nothing, then use reflection on the application object.
        If IsNothing(obj) Then
            obj = mMainForm
        End If

        'invoke the method
        Dim rm As Object = Nothing
        Try
            ' Remoting calls arrive on worker threads, so Invoke runs the reflection synchronously
            ' on the form's thread; any exception, including a method that is not found, leaves rm
            ' as Nothing.
            rm = mMainForm.Invoke(imd, obj, methodName, parms)
        Catch ex As Exception
        End Try

        Return rm
    End Function

    'safe invoke method
    Private Function SafeGetField(ByVal obj As Object, ByVal methodName As String) As Object
        'Create the delegate
        Dim gfd As New  _
           CALVATRAAutomation.Application.GetFieldDelegate(AddressOf GetField)
        'Check to see if obj is nothing, then use reflection on the application object.
        If IsNothing(obj) Then
            obj = mMainForm
        End If

        'invoke the method
        Dim rm As Object = Nothing
        Try
            ' Same pattern as SafeInvokeMethod: runs GetField on the UI thread, and a failure
            ' yields Nothing.
            rm = mMainForm.Invoke(gfd, obj, methodName)
        Catch ex As Exception
        End Try

        Return rm
    End Function

    'safe get property
    Private Function SafeGetProperty(ByVal obj As Object, ByVal propertyName As String, ByVal parms As Object()) As Object
        'Create the delegate
        Dim pmd As New CALVATRAAutomation.Application.GetPropertyDelegate(AddressOf GetProperty)
        'Check to see if obj is nothing, then use reflection on the application object.
        If IsNothing(obj) Then
            obj = mMainForm
        End If
        'invoke the method
        Dim rm As Object = Nothing
        Try
            ' The returned value has already passed through Serialize, so enums come back as
            ' integers.
            rm = mMainForm.Invoke(pmd, obj, propertyName, parms)
        Catch ex As Exception

        End Try

        Return rm
    End Function

    'safe set property
    Private Sub SafeSetProperty(ByVal obj As Object, ByVal propertyName As String, ByVal value As Object)
        'Create the delegate
        Dim spd As New  _
           CALVATRAAutomation.Application.SetPropertyDelegate(AddressOf SetProperty)
        'Check to see if obj is nothing, then use reflection on the application object.
        If IsNothing(obj) Then
            obj = mMainForm
        End If
        'Invoke the method
        Try
            ' A failure in lookup, enum parsing or the setter is discarded silently.
            mMainForm.Invoke(spd, obj, propertyName, value)
        Catch ex As Exception

        End Try
    End Sub

    'safe add Event Handler.
    Private Sub SafeAddEventHandler(ByVal obj As Object, ByVal eventName As String, ByVal eventHandler As Object)
        'Create the delegate
        Dim spd As New  _
           CALVATRAAutomation.Application.SetPropertyDelegate(AddressOf AddEventHandler)
        'Invoke the method
        Try
            ' obj is passed as given; this wrapper does not map Nothing to the main form.
            mMainForm.Invoke(spd, obj, eventName, eventHandler)
        Catch ex As Exception

        End Try
    End Sub

    'safe remove Event Handler.
    Private Sub SafeRemoveEventHandler(ByVal obj As Object, ByVal eventName As String, ByVal eventHandler As Object)
        'Create the delegate
        Dim spd As New  _
           CALVATRAAutomation.Application.SetPropertyDelegate(AddressOf RemoveEventHandler)
        'Invoke the method
        Try
            mMainForm.Invoke(spd, obj, eventName, eventHandler)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' NonPublic and Static widen lookups so private and shared members can be reached by name.
    ''' </summary>
    Private flags As Reflection.BindingFlags = _
     BindingFlags.Instance Or BindingFlags.Static Or _
             BindingFlags.NonPublic Or BindingFlags.Public

    Private Function InvokeMethod(ByVal obj As Object, _
                              ByVal methodName As String, ByVal ParamArray parms As Object()) As Object

        Dim t As Type = obj.GetType
        Dim mi As MethodInfo = t.GetMethod(methodName, flags)
        ' If no method matches, mi is Nothing and the call throws, which the Safe wrapper catches;
        ' overloaded names raise an ambiguity exception instead.
        Return mi.Invoke(obj, parms)

    End Function

    Private Function GetField(ByVal obj As Object, _
                              ByVal fieldName As String) As Object

        Dim t As Type = obj.GetType
        Dim fi As FieldInfo = t.GetField(fieldName, flags)
        ' A missing field makes fi Nothing, and the resulting exception is caught by SafeGetField.
        Return fi.GetValue(obj)

    End Function

    Private Function GetProperty(ByVal obj As Object, _
                                  ByVal propertyName As String, ByVal ParamArray parms As Object()) As Object

        ' An empty array is treated as a non-indexed property, since GetValue expects Nothing
        ' there.
        If parms.Length = 0 Then parms = Nothing
        Dim t As Type = obj.GetType
        Dim pi As PropertyInfo = t.GetProperty(propertyName, flags)
        If IsNothing(pi) Then
            ' The base-type lookup can find private properties declared on the parent, which the
            ' lookup on the derived type does not return.
            pi = t.BaseType.GetProperty(propertyName, flags)
        End If
        Dim rv As Object = Nothing
        If IsNothing(pi) Then
            'Try using the get accessor
            Try
                ' Falls back to calling the accessor method directly; if that also fails, rv stays
                ' Nothing.
                rv = t.InvokeMember("get_" + propertyName, flags Or BindingFlags.InvokeMethod, Nothing, obj, parms)
            Catch ex As Exception
            End Try
        Else
            rv = pi.GetValue(obj, parms)
        End If
        ' A Nothing result makes Serialize throw on GetType, and SafeGetProperty then returns
        ' Nothing.
        Return Serialize(rv)

    End Function

    Private Function Serialize(ByVal obj As Object) As Object
        'Serialize dropdown item collection 
        If obj.GetType.Equals(GetType(ComboBox.ObjectCollection)) = True Then
            ' A collection of 3 items gives ary(2), an array of 3 slots; an empty collection gives
            ' ary(-1), a zero-length array.
            Dim coll As ComboBox.ObjectCollection = obj
            Dim ary(coll.Count - 1) As Object
            coll.CopyTo(ary, 0)
            Return ary
        End If

        If obj.GetType.IsEnum = True Then
            ' Enums go back as integers, so the client does not need the enum type to read the
            ' value.
            Return CInt(obj)
        End If

        Return obj

    End Function

    'set property
    Private Sub SetProperty(ByVal obj As Object, _
                                  ByVal propertyName As String, ByVal value As Object)

        Dim t As Type = obj.GetType
        Dim pi As PropertyInfo = t.GetProperty(propertyName, flags)
        ' Only non-indexed properties can be set, because the index argument is always Nothing.
        pi.SetValue(obj, Serialize(pi, value), Nothing)

    End Sub

    'serialize
    Private Function Serialize(ByVal pi As PropertyInfo, ByVal value As Object) As Object

        Dim t As Type = pi.PropertyType
        ' Parsing value.ToString accepts either a member name or a number, so the integer 2
        ' produced by the getter becomes "2" and maps back to the member whose value is 2.
        If t.IsEnum = True Then Return System.Enum.Parse(t, value.ToString)

        Return value

    End Function

    'add event handler
    Private Sub AddEventHandler(ByVal obj As Object, ByVal eventName As String, ByVal eventHandler As Object)
        Dim t As Type = obj.GetType
        Dim ei As EventInfo = t.GetEvent(eventName, flags)
        ' eventHandler must be a delegate of the event's handler type; if the event is not found,
        ' ei is Nothing and the wrapper discards the exception.
        ei.AddEventHandler(obj, eventHandler)
    End Sub

    'remove event handler
    Private Sub RemoveEventHandler(ByVal obj As Object, ByVal eventName As String, ByVal eventHandler As Object)
        Dim t As Type = obj.GetType
        Dim ei As EventInfo = t.GetEvent(eventName, flags)
        ei.RemoveEventHandler(obj, eventHandler)
    End Sub

End Class
