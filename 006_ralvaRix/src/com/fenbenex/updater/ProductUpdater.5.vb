' Client proxy for a SOAP web service, built on SoapHttpClientProtocol, that checks devices, asks
' whether updater packages are available, downloads them as byte arrays, lists files for upload
' and uploads items. Each remote operation has three parts. A blocking function packs its
' arguments into an object array, calls Invoke and casts the first returned element. Two async
' overloads cache a callback delegate once and call InvokeAsync. A private completion handler
' wraps the framework's InvokeCompletedEventArgs in an operation-specific args type and raises the
' matching event. Callers must subscribe to that event before starting an async call, because a
' call made while the event has no handlers finishes without reporting anything.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace com.fenbenex.updater
    
    Partial Public Class ProductUpdater
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callback for the AddDevice async call, which InvokeAsync runs once the
        ''' request finishes. It turns the framework's generic completion data into the typed event
        ''' for that operation.
        ''' </summary>
        Private Sub OnAddDeviceOperationCompleted(ByVal arg As Object)
            ' AddDeviceCompletedEvent is the backing field Visual Basic creates for the
            ' AddDeviceCompleted event. It is Nothing while no handler is attached, and in that
            ' case the result, including any error, is dropped.
            If (Not (Me.AddDeviceCompletedEvent) Is Nothing) Then
                ' InvokeAsync hands its callback a plain Object, so the cast recovers Results,
                ' Error, Cancelled and UserState. Any other argument type would throw
                ' InvalidCastException here.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are passed through unchanged. Handlers
                ' should read Error and Cancelled before reading the result, because Results may
                ' not hold a value when the call failed or was cancelled.
                RaiseEvent AddDeviceCompleted(Me, New AddDeviceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/CheckDevice", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckDevice(ByVal sDeviceName As String, ByVal sDeviceID As String, ByVal sCompany As String, ByVal scontract As String) As Boolean
            ' Invoke blocks until the SOAP response arrives. The array order must match the
            ' parameter order declared for the method, because Invoke maps its elements onto those
            ' parameters. A SOAP fault is raised here as an exception rather than returned.
            Dim results() As Object = Me.Invoke("CheckDevice", New Object() {sDeviceName, sDeviceID, sCompany, scontract})
            ' Invoke returns the return value at index 0, followed by any ByRef parameters. This
            ' operation has none, so only index 0 is read and cast to Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CheckDeviceAsync(ByVal sDeviceName As String, ByVal sDeviceID As String, ByVal sCompany As String, ByVal scontract As String)
            ' Passes Nothing as userState. Handlers then cannot tell overlapping CheckDevice calls
            ' apart by their state object.
            Me.CheckDeviceAsync(sDeviceName, sDeviceID, sCompany, scontract, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CheckDeviceAsync(ByVal sDeviceName As String, ByVal sDeviceID As String, ByVal sCompany As String, ByVal scontract As String, ByVal userState As Object)
            ' The delegate is created on the first async call and reused afterwards, so every
            ' CheckDevice call on this instance shares one callback.
            If (Me.CheckDeviceOperationCompleted Is Nothing) Then
                Me.CheckDeviceOperationCompleted = AddressOf Me.OnCheckDeviceOperationCompleted
            End If
            ' Returns at once. The response is delivered later through
            ' OnCheckDeviceOperationCompleted, and userState comes back unchanged in the event
            ' args so the caller can match responses to requests.
            Me.InvokeAsync("CheckDevice", New Object() {sDeviceName, sDeviceID, sCompany, scontract}, Me.CheckDeviceOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises CheckDeviceCompleted from the completion data of a CheckDevice async call. The
        ''' Boolean result stays inside the event args and is not cast here.
        ''' </summary>
        Private Sub OnCheckDeviceOperationCompleted(ByVal arg As Object)
            ' When no handler is subscribed, the completed call is silently ignored and any server
            ' error is lost.
            If (Not (Me.CheckDeviceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CheckDeviceCompleted(Me, New CheckDeviceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/CheckUpdaterRenew", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckUpdaterRenew() As System.Data.DataSet
            ' New Object(-1) {} is a zero-length array, because the bound given is the upper index
            ' and -1 leaves no elements. It is sent because this operation takes no arguments.
            Dim results() As Object = Me.Invoke("CheckUpdaterRenew", New Object(-1) {})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CheckUpdaterRenewAsync()
            ' Convenience overload that passes a Nothing userState to the overload below.
            Me.CheckUpdaterRenewAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CheckUpdaterRenewAsync(ByVal userState As Object)
            ' Lazily binds the completion delegate. Later calls skip this allocation and reuse the
            ' cached field.
            If (Me.CheckUpdaterRenewOperationCompleted Is Nothing) Then
                Me.CheckUpdaterRenewOperationCompleted = AddressOf Me.OnCheckUpdaterRenewOperationCompleted
            End If
            ' Sends an empty argument array, like the blocking version. The resulting DataSet
            ' reaches the caller only through the CheckUpdaterRenewCompleted event args.
            Me.InvokeAsync("CheckUpdaterRenew", New Object(-1) {}, Me.CheckUpdaterRenewOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Converts the framework completion data into CheckUpdaterRenewCompletedEventArgs and
        ''' raises the event, but only when a handler is attached.
        ''' </summary>
        Private Sub OnCheckUpdaterRenewOperationCompleted(ByVal arg As Object)
            If (Not (Me.CheckUpdaterRenewCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CheckUpdaterRenewCompleted(Me, New CheckUpdaterRenewCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/GetUpdaterRenew", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUpdaterRenew() As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The return value is marked base64Binary, so the XML serializer decodes the base64
            ' text in the response into the byte array that Invoke places at index 0.
            Dim results() As Object = Me.Invoke("GetUpdaterRenew", New Object(-1) {})
            Return CType(results(0),Byte())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetUpdaterRenewAsync()
            ' Delegates with Nothing as userState. Overlapping downloads are then
            ' indistinguishable in the completed handler except by order.
            Me.GetUpdaterRenewAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetUpdaterRenewAsync(ByVal userState As Object)
            ' Cached completion delegate, created on the first async download and kept for the
            ' life of this proxy instance.
            If (Me.GetUpdaterRenewOperationCompleted Is Nothing) Then
                Me.GetUpdaterRenewOperationCompleted = AddressOf Me.OnGetUpdaterRenewOperationCompleted
            End If
            Me.InvokeAsync("GetUpdaterRenew", New Object(-1) {}, Me.GetUpdaterRenewOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for the async binary download. The decoded bytes travel inside
        ''' GetUpdaterRenewCompletedEventArgs and are not touched here.
        ''' </summary>
        Private Sub OnGetUpdaterRenewOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetUpdaterRenewCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetUpdaterRenewCompleted(Me, New GetUpdaterRenewCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/CheckSAPUpdaterRenew", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckSAPUpdaterRenew() As System.Data.DataSet
            ' Same empty-argument pattern as CheckUpdaterRenew, sent under a different SOAP action
            ' name. The response is deserialized into a DataSet.
            Dim results() As Object = Me.Invoke("CheckSAPUpdaterRenew", New Object(-1) {})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CheckSAPUpdaterRenewAsync()
            ' Forwards with a Nothing userState.
            Me.CheckSAPUpdaterRenewAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CheckSAPUpdaterRenewAsync(ByVal userState As Object)
            ' Creates the callback only once. Resetting this field would simply make the next call
            ' create it again.
            If (Me.CheckSAPUpdaterRenewOperationCompleted Is Nothing) Then
                Me.CheckSAPUpdaterRenewOperationCompleted = AddressOf Me.OnCheckSAPUpdaterRenewOperationCompleted
            End If
            Me.InvokeAsync("CheckSAPUpdaterRenew", New Object(-1) {}, Me.CheckSAPUpdaterRenewOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises CheckSAPUpdaterRenewCompleted with the outcome of the async request, or does
        ''' nothing when no handler is registered.
        ''' </summary>
        Private Sub OnCheckSAPUpdaterRenewOperationCompleted(ByVal arg As Object)
            If (Not (Me.CheckSAPUpdaterRenewCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CheckSAPUpdaterRenewCompleted(Me, New CheckSAPUpdaterRenewCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/CheckSAPHANAUpdaterRenew", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckSAPHANAUpdaterRenew() As System.Data.DataSet
            ' Parameterless query returning a DataSet. The string passed to Invoke must equal the
            ' method name that carries the SOAP attribute, or the proxy cannot find the method's
            ' metadata.
            Dim results() As Object = Me.Invoke("CheckSAPHANAUpdaterRenew", New Object(-1) {})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CheckSAPHANAUpdaterRenewAsync()
            ' Nothing is supplied as userState.
            Me.CheckSAPHANAUpdaterRenewAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CheckSAPHANAUpdaterRenewAsync(ByVal userState As Object)
            ' Lazily creates and caches the delegate that InvokeAsync calls on completion.
            If (Me.CheckSAPHANAUpdaterRenewOperationCompleted Is Nothing) Then
                Me.CheckSAPHANAUpdaterRenewOperationCompleted = AddressOf Me.OnCheckSAPHANAUpdaterRenewOperationCompleted
            End If
            Me.InvokeAsync("CheckSAPHANAUpdaterRenew", New Object(-1) {}, Me.CheckSAPHANAUpdaterRenewOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Turns the generic completion data into the typed CheckSAPHANAUpdaterRenewCompleted
        ''' event, but only when a handler is attached.
        ''' </summary>
        Private Sub OnCheckSAPHANAUpdaterRenewOperationCompleted(ByVal arg As Object)
            If (Not (Me.CheckSAPHANAUpdaterRenewCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CheckSAPHANAUpdaterRenewCompleted(Me, New CheckSAPHANAUpdaterRenewCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/GetSAPUpdaterRenew", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSAPUpdaterRenew() As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Blocking download of a base64-encoded payload. The cast at index 0 yields the raw
            ' decoded bytes.
            Dim results() As Object = Me.Invoke("GetSAPUpdaterRenew", New Object(-1) {})
            Return CType(results(0),Byte())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetSAPUpdaterRenewAsync()
            ' Overload without userState, which passes Nothing.
            Me.GetSAPUpdaterRenewAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetSAPUpdaterRenewAsync(ByVal userState As Object)
            ' The delegate is built once per proxy instance and shared by all GetSAPUpdaterRenew
            ' async calls.
            If (Me.GetSAPUpdaterRenewOperationCompleted Is Nothing) Then
                Me.GetSAPUpdaterRenewOperationCompleted = AddressOf Me.OnGetSAPUpdaterRenewOperationCompleted
            End If
            Me.InvokeAsync("GetSAPUpdaterRenew", New Object(-1) {}, Me.GetSAPUpdaterRenewOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetSAPUpdaterRenewCompleted after a download finishes. Errors arrive in the event
        ''' args rather than as exceptions here.
        ''' </summary>
        Private Sub OnGetSAPUpdaterRenewOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSAPUpdaterRenewCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetSAPUpdaterRenewCompleted(Me, New GetSAPUpdaterRenewCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/GetSAPHANAUpdaterRenew", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSAPHANAUpdaterRenew() As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Same download pattern as the other base64 operations, sent under its own SOAP action
            ' name.
            Dim results() As Object = Me.Invoke("GetSAPHANAUpdaterRenew", New Object(-1) {})
            Return CType(results(0),Byte())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetSAPHANAUpdaterRenewAsync()
            ' Passes Nothing as userState to the full overload.
            Me.GetSAPHANAUpdaterRenewAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetSAPHANAUpdaterRenewAsync(ByVal userState As Object)
            ' First use creates the callback, and later calls reuse the cached field.
            If (Me.GetSAPHANAUpdaterRenewOperationCompleted Is Nothing) Then
                Me.GetSAPHANAUpdaterRenewOperationCompleted = AddressOf Me.OnGetSAPHANAUpdaterRenewOperationCompleted
            End If
            Me.InvokeAsync("GetSAPHANAUpdaterRenew", New Object(-1) {}, Me.GetSAPHANAUpdaterRenewOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Dispatches the completion of GetSAPHANAUpdaterRenew to its typed event when someone
        ''' listens.
        ''' </summary>
        Private Sub OnGetSAPHANAUpdaterRenewOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSAPHANAUpdaterRenewCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetSAPHANAUpdaterRenewCompleted(Me, New GetSAPHANAUpdaterRenewCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/CheckUpdater", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckUpdater() As System.Data.DataSet
            ' Parameterless call whose DataSet result is read from index 0 of the response array.
            Dim results() As Object = Me.Invoke("CheckUpdater", New Object(-1) {})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CheckUpdaterAsync()
            ' Forwards with no caller state.
            Me.CheckUpdaterAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CheckUpdaterAsync(ByVal userState As Object)
            ' Lazily assigns the shared completion delegate for CheckUpdater.
            If (Me.CheckUpdaterOperationCompleted Is Nothing) Then
                Me.CheckUpdaterOperationCompleted = AddressOf Me.OnCheckUpdaterOperationCompleted
            End If
            Me.InvokeAsync("CheckUpdater", New Object(-1) {}, Me.CheckUpdaterOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises CheckUpdaterCompleted, wrapping Results, Error, Cancelled and UserState from the
        ''' framework.
        ''' </summary>
        Private Sub OnCheckUpdaterOperationCompleted(ByVal arg As Object)
            If (Not (Me.CheckUpdaterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CheckUpdaterCompleted(Me, New CheckUpdaterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/GetUpdater", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUpdater() As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Downloads a byte payload. The base64Binary marking on the return type makes the
            ' serializer decode the XML text into a byte array.
            Dim results() As Object = Me.Invoke("GetUpdater", New Object(-1) {})
            Return CType(results(0),Byte())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetUpdaterAsync()
            ' Nothing is passed as userState.
            Me.GetUpdaterAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetUpdaterAsync(ByVal userState As Object)
            ' The callback is created on the first async GetUpdater call and kept for all later
            ' calls.
            If (Me.GetUpdaterOperationCompleted Is Nothing) Then
                Me.GetUpdaterOperationCompleted = AddressOf Me.OnGetUpdaterOperationCompleted
            End If
            Me.InvokeAsync("GetUpdater", New Object(-1) {}, Me.GetUpdaterOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetUpdaterCompleted only when a handler is attached. Otherwise the downloaded
        ''' bytes are discarded.
        ''' </summary>
        Private Sub OnGetUpdaterOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetUpdaterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetUpdaterCompleted(Me, New GetUpdaterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/CheckSAPUpdater", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckSAPUpdater() As System.Data.DataSet
            ' Blocking query returning a DataSet, with the empty argument array allowed because
            ' the operation takes no parameters.
            Dim results() As Object = Me.Invoke("CheckSAPUpdater", New Object(-1) {})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CheckSAPUpdaterAsync()
            ' Forwards with a Nothing userState.
            Me.CheckSAPUpdaterAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CheckSAPUpdaterAsync(ByVal userState As Object)
            ' Lazily creates the cached completion delegate for CheckSAPUpdater.
            If (Me.CheckSAPUpdaterOperationCompleted Is Nothing) Then
                Me.CheckSAPUpdaterOperationCompleted = AddressOf Me.OnCheckSAPUpdaterOperationCompleted
            End If
            Me.InvokeAsync("CheckSAPUpdater", New Object(-1) {}, Me.CheckSAPUpdaterOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Converts the completion data of CheckSAPUpdater into its typed event.
        ''' </summary>
        Private Sub OnCheckSAPUpdaterOperationCompleted(ByVal arg As Object)
            If (Not (Me.CheckSAPUpdaterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CheckSAPUpdaterCompleted(Me, New CheckSAPUpdaterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/CheckSAPHANAUpdater", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckSAPHANAUpdater() As System.Data.DataSet
            ' Same parameterless DataSet query pattern, under its own SOAP action name.
            Dim results() As Object = Me.Invoke("CheckSAPHANAUpdater", New Object(-1) {})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CheckSAPHANAUpdaterAsync()
            ' Calls the full overload with Nothing as userState.
            Me.CheckSAPHANAUpdaterAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CheckSAPHANAUpdaterAsync(ByVal userState As Object)
            ' The delegate is allocated on the first call only.
            If (Me.CheckSAPHANAUpdaterOperationCompleted Is Nothing) Then
                Me.CheckSAPHANAUpdaterOperationCompleted = AddressOf Me.OnCheckSAPHANAUpdaterOperationCompleted
            End If
            Me.InvokeAsync("CheckSAPHANAUpdater", New Object(-1) {}, Me.CheckSAPHANAUpdaterOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises CheckSAPHANAUpdaterCompleted when handlers are present.
        ''' </summary>
        Private Sub OnCheckSAPHANAUpdaterOperationCompleted(ByVal arg As Object)
            If (Not (Me.CheckSAPHANAUpdaterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CheckSAPHANAUpdaterCompleted(Me, New CheckSAPHANAUpdaterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/GetSAPUpdater", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSAPUpdater() As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Blocking download returning decoded bytes from index 0.
            Dim results() As Object = Me.Invoke("GetSAPUpdater", New Object(-1) {})
            Return CType(results(0),Byte())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetSAPUpdaterAsync()
            ' Delegates with a Nothing userState.
            Me.GetSAPUpdaterAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetSAPUpdaterAsync(ByVal userState As Object)
            ' Caches the completion callback the first time it is needed.
            If (Me.GetSAPUpdaterOperationCompleted Is Nothing) Then
                Me.GetSAPUpdaterOperationCompleted = AddressOf Me.OnGetSAPUpdaterOperationCompleted
            End If
            Me.InvokeAsync("GetSAPUpdater", New Object(-1) {}, Me.GetSAPUpdaterOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetSAPUpdaterCompleted with the async download outcome, or drops it when nobody
        ''' listens.
        ''' </summary>
        Private Sub OnGetSAPUpdaterOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSAPUpdaterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetSAPUpdaterCompleted(Me, New GetSAPUpdaterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/GetSAPHANAUpdater", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSAPHANAUpdater() As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Blocking base64 download, which throws on a SOAP fault or transport failure instead
            ' of returning.
            Dim results() As Object = Me.Invoke("GetSAPHANAUpdater", New Object(-1) {})
            Return CType(results(0),Byte())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetSAPHANAUpdaterAsync()
            ' Forwards with Nothing as userState.
            Me.GetSAPHANAUpdaterAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetSAPHANAUpdaterAsync(ByVal userState As Object)
            ' Creates the shared callback once per proxy instance.
            If (Me.GetSAPHANAUpdaterOperationCompleted Is Nothing) Then
                Me.GetSAPHANAUpdaterOperationCompleted = AddressOf Me.OnGetSAPHANAUpdaterOperationCompleted
            End If
            Me.InvokeAsync("GetSAPHANAUpdater", New Object(-1) {}, Me.GetSAPHANAUpdaterOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetSAPHANAUpdaterCompleted, if any handler is subscribed.
        ''' </summary>
        Private Sub OnGetSAPHANAUpdaterOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSAPHANAUpdaterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetSAPHANAUpdaterCompleted(Me, New GetSAPHANAUpdaterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/GetUploadFileList", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUploadFileList(ByVal vUserName As String, ByVal vPassCode As String, ByVal vItemCode As String, ByVal vRelease As String, ByVal vCheck As Integer, ByRef vRes_id As Long, ByRef vErrDesc As String) As System.Data.DataSet
            ' The ByRef values vRes_id and vErrDesc are also sent in the request, so whatever the
            ' caller holds in them is transmitted before the server's values replace them.
            Dim results() As Object = Me.Invoke("GetUploadFileList", New Object() {vUserName, vPassCode, vItemCode, vRelease, vCheck, vRes_id, vErrDesc})
            ' Invoke places ByRef outputs after the return value, in declaration order. For
            ' example, with results = {dataSet, 42, ""}, vRes_id becomes 42 here and vErrDesc
            ' becomes the empty string on the next line.
            vRes_id = CType(results(1),Long)
            ' Index 2 is the second ByRef parameter. Its position depends on vRes_id being
            ' declared before vErrDesc.
            vErrDesc = CType(results(2),String)
            ' The DataSet is read last, from index 0, after both output parameters have been
            ' written back.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetUploadFileListAsync(ByVal vUserName As String, ByVal vPassCode As String, ByVal vItemCode As String, ByVal vRelease As String, ByVal vCheck As Integer, ByVal vRes_id As Long, ByVal vErrDesc As String)
            ' The async overloads take vRes_id and vErrDesc ByVal, so the caller's variables are
            ' never updated. The server's values are only available from the completed event args.
            Me.GetUploadFileListAsync(vUserName, vPassCode, vItemCode, vRelease, vCheck, vRes_id, vErrDesc, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetUploadFileListAsync(ByVal vUserName As String, ByVal vPassCode As String, ByVal vItemCode As String, ByVal vRelease As String, ByVal vCheck As Integer, ByVal vRes_id As Long, ByVal vErrDesc As String, ByVal userState As Object)
            ' Lazily creates the completion delegate shared by all GetUploadFileList async calls
            ' on this instance.
            If (Me.GetUploadFileListOperationCompleted Is Nothing) Then
                Me.GetUploadFileListOperationCompleted = AddressOf Me.OnGetUploadFileListOperationCompleted
            End If
            ' Sends the same seven values, in the same order, as the blocking version, so the
            ' server sees an identical request.
            Me.InvokeAsync("GetUploadFileList", New Object() {vUserName, vPassCode, vItemCode, vRelease, vCheck, vRes_id, vErrDesc}, Me.GetUploadFileListOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetUploadFileListCompleted. The full Results array, including the output
        ''' parameter values at indexes 1 and 2, is passed on to the event args.
        ''' </summary>
        Private Sub OnGetUploadFileListOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetUploadFileListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The framework's Results array is forwarded whole, so the typed args can read
                ' both the DataSet and the returned id and error text.
                RaiseEvent GetUploadFileListCompleted(Me, New GetUploadFileListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/UploadItem", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UploadItem(ByVal vUserName As String, ByVal vPassCode As String, ByVal vFileName As String, ByVal vLastMod As String, ByVal vFileMod As String, ByVal vItemCode As String, ByVal vReleaseID As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal bAttachment() As Byte) As String
            ' bAttachment carries the base64Binary marking, so the XML serializer encodes the byte
            ' array as base64 text in the request. The remaining values travel as strings, in
            ' declaration order.
            Dim results() As Object = Me.Invoke("UploadItem", New Object() {vUserName, vPassCode, vFileName, vLastMod, vFileMod, vItemCode, vReleaseID, bAttachment})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UploadItemAsync(ByVal vUserName As String, ByVal vPassCode As String, ByVal vFileName As String, ByVal vLastMod As String, ByVal vFileMod As String, ByVal vItemCode As String, ByVal vReleaseID As String, ByVal bAttachment() As Byte)
            ' Forwards all eight upload values with a Nothing userState.
            Me.UploadItemAsync(vUserName, vPassCode, vFileName, vLastMod, vFileMod, vItemCode, vReleaseID, bAttachment, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UploadItemAsync(ByVal vUserName As String, ByVal vPassCode As String, ByVal vFileName As String, ByVal vLastMod As String, ByVal vFileMod As String, ByVal vItemCode As String, ByVal vReleaseID As String, ByVal bAttachment() As Byte, ByVal userState As Object)
            ' The upload callback is created once and reused for all later async uploads.
            If (Me.UploadItemOperationCompleted Is Nothing) Then
                Me.UploadItemOperationCompleted = AddressOf Me.OnUploadItemOperationCompleted
            End If
            ' Starts the upload without blocking. The string reply is delivered through
            ' UploadItemCompleted, and only while a handler is attached.
            Me.InvokeAsync("UploadItem", New Object() {vUserName, vPassCode, vFileName, vLastMod, vFileMod, vItemCode, vReleaseID, bAttachment}, Me.UploadItemOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Turns the async upload's completion data into UploadItemCompletedEventArgs and raises
        ''' the event.
        ''' </summary>
        Private Sub OnUploadItemOperationCompleted(ByVal arg As Object)
            If (Not (Me.UploadItemCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UploadItemCompleted(Me, New UploadItemCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/GetParentList", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetParentList(ByRef vErrDesc As String) As System.Data.DataSet
            ' vErrDesc is both sent in the request and received back, following the same ByRef
            ' pattern as GetUploadFileList.
            Dim results() As Object = Me.Invoke("GetParentList", New Object() {vErrDesc})
            ' The single ByRef output sits right after the return value, at index 1.
            vErrDesc = CType(results(1),String)
            ' Returns the DataSet from index 0 after vErrDesc has been overwritten with the
            ' server's text.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetParentListAsync(ByVal vErrDesc As String)
            ' ByVal overload passing Nothing as userState. The caller's vErrDesc is not updated;
            ' the returned text is available only through the completion event args.
            Me.GetParentListAsync(vErrDesc, Nothing)
        End Sub
        
    End Class
    
End Namespace
