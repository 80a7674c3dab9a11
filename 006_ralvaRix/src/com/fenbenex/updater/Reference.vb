' Calls a remote SOAP web service through one client proxy class and returns asynchronous results
' through a set of event-argument classes. Each remote operation follows the same pattern. A
' synchronous function passes its arguments in order to Invoke and unpacks the returned object
' array, where slot 0 is the return value and later slots hold ByRef values sent back by the
' service. An Async overload pair starts the same call through InvokeAsync, and a private handler
' turns the raw completion data into a typed event. The event-argument classes keep that raw array
' and expose each slot as a typed property that first rethrows any failure or cancellation.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace com.fenbenex.updater
    
    Partial Public Class ProductUpdater
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callback for GetParentList. It stays Nothing until the first asynchronous
        ''' call creates it, and that one instance is reused for every later call. The six other
        ''' OperationCompleted fields below follow the same lazy rule for their own operations.
        ''' </summary>
        Private GetParentListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UploadLocChangeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private InsertNewItemOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetItemReleaseFileOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CheckOutItemOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetItemListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetVersionOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Raised when an asynchronous GetParentList finishes, whether it succeeded, failed or was
        ''' cancelled. InvokeAsync posts the completion through the synchronization context captured
        ''' at the start, so a Windows Forms caller gets the event on its UI thread.
        ''' </summary>
        Public Event GetParentListCompleted As GetParentListCompletedEventHandler
        
        Public Event UploadLocChangeCompleted As UploadLocChangeCompletedEventHandler
        
        Public Event InsertNewItemCompleted As InsertNewItemCompletedEventHandler
        
        Public Event GetItemReleaseFileCompleted As GetItemReleaseFileCompletedEventHandler
        
        Public Event CheckOutItemCompleted As CheckOutItemCompletedEventHandler
        
        Public Event GetItemListCompleted As GetItemListCompletedEventHandler
        
        Public Event GetVersionCompleted As GetVersionCompletedEventHandler
        
        ''' <summary>
        ''' Starts GetParentList without blocking and returns at once. This operation has only this
        ''' one overload, so callers always supply a userState argument, which may be Nothing.
        ''' </summary>
        Public Overloads Sub GetParentListAsync(ByVal vErrDesc As String, ByVal userState As Object)
            ' Building the delegate once means every GetParentList call on this proxy shares a
            ' single callback instance instead of allocating a new one each time.
            If (Me.GetParentListOperationCompleted Is Nothing) Then
                Me.GetParentListOperationCompleted = AddressOf Me.OnGetParentListOperationCompleted
            End If
            ' The argument array is matched by position to the remote parameters, so its order
            ' must match the service's parameter list. The base class sends the request off the
            ' calling thread and calls the delegate when the response or an error arrives.
            Me.InvokeAsync("GetParentList", New Object() {vErrDesc}, Me.GetParentListOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives the base class's completion data typed as Object and republishes it as the
        ''' typed GetParentListCompleted event.
        ''' </summary>
        Private Sub OnGetParentListOperationCompleted(ByVal arg As Object)
            ' GetParentListCompletedEvent is the hidden backing field that VB creates for the
            ' event. It is Nothing while no handler is attached, and in that case the results are
            ' dropped without building an event-args object.
            If (Not (Me.GetParentListCompletedEvent) Is Nothing) Then
                ' InvokeAsync hands its callback an InvokeCompletedEventArgs, so this cast matches
                ' what arrives here.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results holds the return value followed by any ByRef values. Error and Cancelled
                ' travel with it, so the typed args can rethrow when a caller reads a result
                ' property.
                RaiseEvent GetParentListCompleted(Me, New GetParentListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Literal use with Wrapped parameter style puts each argument in an element named after
        ''' its parameter, inside an element named after the method. Renaming parameters therefore
        ''' changes the XML the service receives.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/UploadLocChange", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UploadLocChange(ByVal vUserName As String, ByVal vPassCode As String, ByVal vFileLoc As String, ByVal vItemCode As String, ByVal vRelease As String) As String
            ' Invoke blocks until the service answers. A SOAP fault surfaces as SoapException and
            ' a transport failure as WebException, and both propagate to the caller unchanged.
            Dim results() As Object = Me.Invoke("UploadLocChange", New Object() {vUserName, vPassCode, vFileLoc, vItemCode, vRelease})
            ' With no ByRef parameters, the response array has one slot: the String return value.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Starts UploadLocChange with Nothing as userState by delegating to the full overload
        ''' below.
        ''' </summary>
        Public Overloads Sub UploadLocChangeAsync(ByVal vUserName As String, ByVal vPassCode As String, ByVal vFileLoc As String, ByVal vItemCode As String, ByVal vRelease As String)
            Me.UploadLocChangeAsync(vUserName, vPassCode, vFileLoc, vItemCode, vRelease, Nothing)
        End Sub
        
        ''' <summary>
        ''' Takes the same arguments, in the same order, as the synchronous UploadLocChange. The
        ''' userState comes back unchanged in the completed event, which lets callers tell
        ''' overlapping calls apart.
        ''' </summary>
        Public Overloads Sub UploadLocChangeAsync(ByVal vUserName As String, ByVal vPassCode As String, ByVal vFileLoc As String, ByVal vItemCode As String, ByVal vRelease As String, ByVal userState As Object)
            If (Me.UploadLocChangeOperationCompleted Is Nothing) Then
                Me.UploadLocChangeOperationCompleted = AddressOf Me.OnUploadLocChangeOperationCompleted
            End If
            ' Posts the request and returns immediately. The result reaches callers only through
            ' UploadLocChangeCompleted, and only if a handler is attached by the time the call
            ' completes.
            Me.InvokeAsync("UploadLocChange", New Object() {vUserName, vPassCode, vFileLoc, vItemCode, vRelease}, Me.UploadLocChangeOperationCompleted, userState)
        End Sub
        
        Private Sub OnUploadLocChangeOperationCompleted(ByVal arg As Object)
            ' If no handler is attached, the completion is discarded; the call has still run on
            ' the service.
            If (Not (Me.UploadLocChangeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UploadLocChangeCompleted(Me, New UploadLocChangeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends 23 input values plus pStr_err. vAttachment is marked base64Binary, so it travels
        ''' as base64 text: a 3,000,000-byte file becomes 4,000,000 characters in the request body.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/InsertNewItem", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function InsertNewItem(ByVal vUserName As String, ByVal vPassCode As String, ByVal vParentCode As String, ByVal vItemCode As String, ByVal vDescription As String, ByVal vType As String, ByVal vCostPRiceCurrency As String, ByVal vwarehouse As String, ByVal vuserfield_08 As String, ByVal vuserfield_09 As String, ByVal vuserfield_10 As String, ByVal vsearchcode As String, ByVal vdescription_0 As String, ByVal vRelease As String, ByVal vFileName As String, ByVal vSecurityLevel As Long, ByVal vassortment As Long, ByVal vglAccountRevenue As String, ByVal vGlAccountCost As String, ByVal vGlAccountDistribution As String, ByVal vdivision As Long, ByVal vDateMod As Date, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal vAttachment() As Byte, ByRef pStr_err As String) As Long
            ' pStr_err is ByRef, so its current value goes out as the 24th element and the service
            ' sends its own value back in the response.
            Dim results() As Object = Me.Invoke("InsertNewItem", New Object() {vUserName, vPassCode, vParentCode, vItemCode, vDescription, vType, vCostPRiceCurrency, vwarehouse, vuserfield_08, vuserfield_09, vuserfield_10, vsearchcode, vdescription_0, vRelease, vFileName, vSecurityLevel, vassortment, vglAccountRevenue, vGlAccountCost, vGlAccountDistribution, vdivision, vDateMod, vAttachment, pStr_err})
            ' Slot 0 is the Long return value and slot 1 is the returned pStr_err. The caller's
            ' variable is overwritten with the service's text before the function returns.
            pStr_err = CType(results(1),String)
            ' The return value is a 64-bit Long. Under Option Strict Off, CType converts the boxed
            ' response value at run time.
            Return CType(results(0),Long)
        End Function
        
        ''' <summary>
        ''' In the async form pStr_err is ByVal. Its value is still sent, but the service's reply
        ''' for it stays in the results array passed to InsertNewItemCompleted instead of updating
        ''' the caller's variable.
        ''' </summary>
        Public Overloads Sub InsertNewItemAsync(ByVal vUserName As String, ByVal vPassCode As String, ByVal vParentCode As String, ByVal vItemCode As String, ByVal vDescription As String, ByVal vType As String, ByVal vCostPRiceCurrency As String, ByVal vwarehouse As String, ByVal vuserfield_08 As String, ByVal vuserfield_09 As String, ByVal vuserfield_10 As String, ByVal vsearchcode As String, ByVal vdescription_0 As String, ByVal vRelease As String, ByVal vFileName As String, ByVal vSecurityLevel As Long, ByVal vassortment As Long, ByVal vglAccountRevenue As String, ByVal vGlAccountCost As String, ByVal vGlAccountDistribution As String, ByVal vdivision As Long, ByVal vDateMod As Date, ByVal vAttachment() As Byte, ByVal pStr_err As String)
            Me.InsertNewItemAsync(vUserName, vPassCode, vParentCode, vItemCode, vDescription, vType, vCostPRiceCurrency, vwarehouse, vuserfield_08, vuserfield_09, vuserfield_10, vsearchcode, vdescription_0, vRelease, vFileName, vSecurityLevel, vassortment, vglAccountRevenue, vGlAccountCost, vGlAccountDistribution, vdivision, vDateMod, vAttachment, pStr_err, Nothing)
        End Sub
        
        ''' <summary>
        ''' Full overload that carries userState. The argument array below must list the same 24
        ''' values in the same order as the synchronous call.
        ''' </summary>
        Public Overloads Sub InsertNewItemAsync(ByVal vUserName As String, ByVal vPassCode As String, ByVal vParentCode As String, ByVal vItemCode As String, ByVal vDescription As String, ByVal vType As String, ByVal vCostPRiceCurrency As String, ByVal vwarehouse As String, ByVal vuserfield_08 As String, ByVal vuserfield_09 As String, ByVal vuserfield_10 As String, ByVal vsearchcode As String, ByVal vdescription_0 As String, ByVal vRelease As String, ByVal vFileName As String, ByVal vSecurityLevel As Long, ByVal vassortment As Long, ByVal vglAccountRevenue As String, ByVal vGlAccountCost As String, ByVal vGlAccountDistribution As String, ByVal vdivision As Long, ByVal vDateMod As Date, ByVal vAttachment() As Byte, ByVal pStr_err As String, ByVal userState As Object)
            If (Me.InsertNewItemOperationCompleted Is Nothing) Then
                Me.InsertNewItemOperationCompleted = AddressOf Me.OnInsertNewItemOperationCompleted
            End If
            ' A large attachment is held in memory in this array until the request has been
            ' serialized.
            Me.InvokeAsync("InsertNewItem", New Object() {vUserName, vPassCode, vParentCode, vItemCode, vDescription, vType, vCostPRiceCurrency, vwarehouse, vuserfield_08, vuserfield_09, vuserfield_10, vsearchcode, vdescription_0, vRelease, vFileName, vSecurityLevel, vassortment, vglAccountRevenue, vGlAccountCost, vGlAccountDistribution, vdivision, vDateMod, vAttachment, pStr_err}, Me.InsertNewItemOperationCompleted, userState)
        End Sub
        
        Private Sub OnInsertNewItemOperationCompleted(ByVal arg As Object)
            ' Skips building InsertNewItemCompletedEventArgs when no handler is listening.
            If (Not (Me.InsertNewItemCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event args receive the raw array: slot 0 is the Long result and slot 1 the
                ' returned pStr_err.
                RaiseEvent InsertNewItemCompleted(Me, New InsertNewItemCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The return value is marked base64Binary, so the file bytes arrive as base64 text and the
        ''' serializer turns them back into a Byte array.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/GetItemReleaseFile", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetItemReleaseFile(ByVal vUserName As String, ByVal vPassCode As String, ByVal vItemCode As String, ByVal vReleaseID As String, ByRef pStr_err As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' pStr_err is sent as the fifth argument and also comes back in the response because
            ' it is ByRef.
            Dim results() As Object = Me.Invoke("GetItemReleaseFile", New Object() {vUserName, vPassCode, vItemCode, vReleaseID, pStr_err})
            ' Copies the service's pStr_err into the caller's variable, even when the returned
            ' byte array is Nothing.
            pStr_err = CType(results(1),String)
            ' Slot 0 holds the decoded bytes; an absent value casts to Nothing rather than
            ' throwing.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Overload without userState; the ByVal pStr_err is sent but the caller's variable is not
        ''' updated.
        ''' </summary>
        Public Overloads Sub GetItemReleaseFileAsync(ByVal vUserName As String, ByVal vPassCode As String, ByVal vItemCode As String, ByVal vReleaseID As String, ByVal pStr_err As String)
            Me.GetItemReleaseFileAsync(vUserName, vPassCode, vItemCode, vReleaseID, pStr_err, Nothing)
        End Sub
        
        Public Overloads Sub GetItemReleaseFileAsync(ByVal vUserName As String, ByVal vPassCode As String, ByVal vItemCode As String, ByVal vReleaseID As String, ByVal pStr_err As String, ByVal userState As Object)
            If (Me.GetItemReleaseFileOperationCompleted Is Nothing) Then
                Me.GetItemReleaseFileOperationCompleted = AddressOf Me.OnGetItemReleaseFileOperationCompleted
            End If
            ' Same positional argument order as GetItemReleaseFile, followed by the callback and
            ' userState.
            Me.InvokeAsync("GetItemReleaseFile", New Object() {vUserName, vPassCode, vItemCode, vReleaseID, pStr_err}, Me.GetItemReleaseFileOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetItemReleaseFileOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetItemReleaseFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The byte array and the returned pStr_err reach the handler inside
                ' invokeArgs.Results.
                RaiseEvent GetItemReleaseFileCompleted(Me, New GetItemReleaseFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' vUserName is declared Long here, so it is serialized as a number, unlike the String user
        ''' names of the other operations in this class. vDate is a String and passes through
        ''' without date conversion.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/CheckOutItem", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckOutItem(ByVal vUserName As Long, ByVal vPassCode As String, ByVal vItemCode As String, ByVal vReleaseID As String, ByVal vDate As String, ByRef pStr_err As String) As Long
            ' Six values go out positionally, with pStr_err last because it is ByRef.
            Dim results() As Object = Me.Invoke("CheckOutItem", New Object() {vUserName, vPassCode, vItemCode, vReleaseID, vDate, pStr_err})
            ' Slot 1 is the returned pStr_err, written back into the caller's variable.
            pStr_err = CType(results(1),String)
            ' Slot 0 is the Long result produced by the service.
            Return CType(results(0),Long)
        End Function
        
        ''' <summary>
        ''' Convenience overload with no userState; vUserName stays a Long as in the synchronous
        ''' form.
        ''' </summary>
        Public Overloads Sub CheckOutItemAsync(ByVal vUserName As Long, ByVal vPassCode As String, ByVal vItemCode As String, ByVal vReleaseID As String, ByVal vDate As String, ByVal pStr_err As String)
            Me.CheckOutItemAsync(vUserName, vPassCode, vItemCode, vReleaseID, vDate, pStr_err, Nothing)
        End Sub
        
        Public Overloads Sub CheckOutItemAsync(ByVal vUserName As Long, ByVal vPassCode As String, ByVal vItemCode As String, ByVal vReleaseID As String, ByVal vDate As String, ByVal pStr_err As String, ByVal userState As Object)
            If (Me.CheckOutItemOperationCompleted Is Nothing) Then
                Me.CheckOutItemOperationCompleted = AddressOf Me.OnCheckOutItemOperationCompleted
            End If
            ' Starts CheckOutItem without blocking; the result is delivered through
            ' CheckOutItemCompleted.
            Me.InvokeAsync("CheckOutItem", New Object() {vUserName, vPassCode, vItemCode, vReleaseID, vDate, pStr_err}, Me.CheckOutItemOperationCompleted, userState)
        End Sub
        
        Private Sub OnCheckOutItemOperationCompleted(ByVal arg As Object)
            If (Not (Me.CheckOutItemCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CheckOutItemCompleted(Me, New CheckOutItemCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns a DataSet, which the serializer rebuilds from the schema and rows that the
        ''' service sends inline. vErrDesc is ByRef.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/GetItemList", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetItemList(ByVal vItemSearch As String, ByVal vText1 As String, ByVal vText2 As String, ByVal vText3 As String, ByVal vSearchType As Integer, ByVal vCount As Integer, ByRef vErrDesc As String) As System.Data.DataSet
            ' vSearchType and vCount go out as Integers. How they shape the search is decided by
            ' the service, not by this proxy.
            Dim results() As Object = Me.Invoke("GetItemList", New Object() {vItemSearch, vText1, vText2, vText3, vSearchType, vCount, vErrDesc})
            ' Slot 1 is the returned vErrDesc, written back into the caller's variable.
            vErrDesc = CType(results(1),String)
            ' If slot 0 is Nothing, the cast yields Nothing instead of throwing, so callers must
            ' handle a missing DataSet.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub GetItemListAsync(ByVal vItemSearch As String, ByVal vText1 As String, ByVal vText2 As String, ByVal vText3 As String, ByVal vSearchType As Integer, ByVal vCount As Integer, ByVal vErrDesc As String)
            Me.GetItemListAsync(vItemSearch, vText1, vText2, vText3, vSearchType, vCount, vErrDesc, Nothing)
        End Sub
        
        ''' <summary>
        ''' Full overload: the seven search arguments are followed by userState, which identifies
        ''' this call in the completed event and in CancelAsync.
        ''' </summary>
        Public Overloads Sub GetItemListAsync(ByVal vItemSearch As String, ByVal vText1 As String, ByVal vText2 As String, ByVal vText3 As String, ByVal vSearchType As Integer, ByVal vCount As Integer, ByVal vErrDesc As String, ByVal userState As Object)
            If (Me.GetItemListOperationCompleted Is Nothing) Then
                Me.GetItemListOperationCompleted = AddressOf Me.OnGetItemListOperationCompleted
            End If
            ' The DataSet and vErrDesc come back only through GetItemListCompleted, in slots 0 and
            ' 1 of the results.
            Me.InvokeAsync("GetItemList", New Object() {vItemSearch, vText1, vText2, vText3, vSearchType, vCount, vErrDesc}, Me.GetItemListOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetItemListOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetItemListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetItemListCompleted(Me, New GetItemListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes no parameters, so the request body contains only the wrapper element named after
        ''' the method.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/GetVersion", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetVersion() As String
            ' New Object(-1) {} is an empty array: an upper bound of -1 means zero elements, which
            ' matches zero remote parameters.
            Dim results() As Object = Me.Invoke("GetVersion", New Object(-1) {})
            ' The single response slot is the String that the service returns.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetVersionAsync()
            ' Passes Nothing as userState to the full overload.
            Me.GetVersionAsync(Nothing)
        End Sub
        
        Public Overloads Sub GetVersionAsync(ByVal userState As Object)
            If (Me.GetVersionOperationCompleted Is Nothing) Then
                Me.GetVersionOperationCompleted = AddressOf Me.OnGetVersionOperationCompleted
            End If
            ' Sends the same empty argument array as the synchronous GetVersion.
            Me.InvokeAsync("GetVersion", New Object(-1) {}, Me.GetVersionOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetVersionOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetVersionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The version string is slot 0 of the results array carried by the event args.
                RaiseEvent GetVersionCompleted(Me, New GetVersionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The base CancelAsync is Protected, so this Public shadow is what lets callers cancel. It
        ''' targets the pending call started with this same userState, whose completion then reports
        ''' Cancelled.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancelling does not undo work the service may already have done for the request.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' url Is String.Empty compares references, so it matches only the shared empty-string
            ' instance. Another empty string falls through to the Uri constructor.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' The Uri constructor throws UriFormatException for text that is not an absolute URI,
            ' so malformed input raises an exception instead of returning False.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Typed completion data for an asynchronous call whose return value is a DataSet. The debugger
    ''' steps over its members, and the Friend constructor means only code in this assembly can
    ''' create instances.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetDeviceFileListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The raw response array from InvokeCompletedEventArgs.Results, kept as given. Slot
        ''' positions follow the remote method's return value and then its ByRef parameters in
        ''' order.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The exception, cancelled flag and userState go to AsyncCompletedEventArgs, which exposes
        ''' them as Error, Cancelled and UserState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                ' RaiseExceptionIfNecessary throws a TargetInvocationException wrapping Error when
                ' the call failed, and an InvalidOperationException when it was cancelled, so
                ' Result never hands out data from a failed call.
                Me.RaiseExceptionIfNecessary
                ' Slot 0 is the remote method's return value, cast to DataSet; Nothing stays
                ' Nothing.
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same shape as the DataSet variant above, but slot 0 is read as a Byte array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetFileCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Byte()
            Get
                ' Check Error before reading Result to avoid the rethrow after a failure or
                ' cancellation.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Carries a Short return value and four values returned by the service. Slots 0 to 4 map in
    ''' order to Result, sMacVersion, Attachment, dAttachmentDateTime and sRtnErr.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetUpdaterFileCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Short
            Get
                Me.RaiseExceptionIfNecessary
                ' In VB, CType of Nothing to Short gives 0, so an empty slot 0 reads as zero
                ' rather than throwing.
                Return CType(Me.results(0),Short)
            End Get
        End Property
        
        Public ReadOnly Property sMacVersion() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Slot 1, the first value returned after the result, is read as a String.
                Return CType(Me.results(1),String)
            End Get
        End Property
        
        Public ReadOnly Property Attachment() As Byte()
            Get
                Me.RaiseExceptionIfNecessary
                ' Slot 2 is read as a Byte array; it is Nothing when the slot is empty.
                Return CType(Me.results(2),Byte())
            End Get
        End Property
        
        Public ReadOnly Property dAttachmentDateTime() As Date
            Get
                Me.RaiseExceptionIfNecessary
                ' A Nothing slot converts to the default Date, so an absent value cannot be told
                ' apart from that default here.
                Return CType(Me.results(3),Date)
            End Get
        End Property
        
        Public ReadOnly Property sRtnErr() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Reading sRtnErr requires a Results array of at least five elements; a shorter
                ' one throws IndexOutOfRangeException here.
                Return CType(Me.results(4),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Carries a Short return value, a DataTable in slot 1 and an error string in slot 2.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ReturnBackupListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Short
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Short)
            End Get
        End Property
        
        Public ReadOnly Property dtList() As System.Data.DataTable
            Get
                Me.RaiseExceptionIfNecessary
                ' dtList reads slot 1 as a DataTable, so the service must return the table itself
                ' in that position.
                Return CType(Me.results(1),System.Data.DataTable)
            End Get
        End Property
        
        Public ReadOnly Property sRtnErr() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Like every property here, this one rethrows a stored failure or cancellation
                ' before reading its slot.
                Return CType(Me.results(2),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Exposes slot 0 as a Byte array through a property named pointer instead of Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetPointerCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property pointer() As Byte()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Carries a Boolean return value in slot 0 and an error string in slot 1.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CreateFilesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' CType of Nothing to Boolean yields False, so an empty slot reads as False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        Public ReadOnly Property sRtnErr() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Result returns slot 0 as an uncast Object, so the handler must convert it to whatever the
    ''' service actually sent.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CreateFileCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Object
            Get
                Me.RaiseExceptionIfNecessary
                ' No conversion happens here; a Nothing slot is returned as Nothing.
                Return Me.results(0)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same untyped shape as CreateFileCompletedEventArgs: slot 0 is handed back as Object.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RemoveGuidFolderCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Object
            Get
                Me.RaiseExceptionIfNecessary
                Return Me.results(0)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Carries a Byte array result in slot 0 and six returned values in slots 1 to 6: OffSet, Size,
    ''' Buffer, iLoop, sItem and sTargetDir. Reading sTargetDir therefore needs a Results array of
    ''' at least seven elements.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ChunkFileCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Byte()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Byte())
            End Get
        End Property
        
        Public ReadOnly Property OffSet() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' Integer casts turn an empty slot into 0, so an OffSet of 0 may also mean the
                ' value was absent.
                Return CType(Me.results(1),Integer)
            End Get
        End Property
        
        Public ReadOnly Property Size() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(2),Integer)
            End Get
        End Property
        
        Public ReadOnly Property Buffer() As Byte()
            Get
                Me.RaiseExceptionIfNecessary
                ' Buffer (slot 3) and Result (slot 0) are separate slots and may hold different
                ' arrays.
                Return CType(Me.results(3),Byte())
            End Get
        End Property
        
        Public ReadOnly Property iLoop() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(4),Integer)
            End Get
        End Property
        
        Public ReadOnly Property sItem() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(5),String)
            End Get
        End Property
        
        Public ReadOnly Property sTargetDir() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' The last slot, index 6, is read as a String.
                Return CType(Me.results(6),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Pairs a Byte array in slot 0 with a Boolean in slot 1, read through bCompressed.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetFileCompressedCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Byte()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Byte())
            End Get
        End Property
        
        Public ReadOnly Property bCompressed() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' An empty slot 1 reads as False because CType of Nothing to Boolean gives False.
                Return CType(Me.results(1),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Exposes a single Byte array from slot 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetFilewTypeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Byte()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Exposes a DataSet from slot 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetLicenseCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same single-slot DataSet shape as GetLicenseCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetLicenseNewCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Exposes slot 0 as an Integer, so an empty slot reads as 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetLicenseTypeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Exposes a DataSet from slot 0, rethrowing first on failure or cancellation.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetServerFileListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same DataSet shape as GetServerFileListCompletedEventArgs; the caller gets whatever DataSet
    ''' the serializer rebuilt, or Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetServerFileListNewCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
End Namespace
