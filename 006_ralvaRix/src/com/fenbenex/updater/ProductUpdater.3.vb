' Client-side SOAP proxy methods for a remote updater service. Most operations here come as a set
' of three: a blocking method that calls Invoke and unpacks the returned object array, and a pair
' of Async overloads that start the same call through InvokeAsync. A private handler then raises
' the operation's Completed event. The blocking methods map the response by position: index 0
' holds the return value, or the first ByRef value for a Sub, and later indices hold the ByRef
' parameters in declared order. Each Async overload creates its completion delegate on first use
' and caches it in a per-operation field. Apart from those cached delegates and the base protocol
' class's own settings, the methods share no state, and none needs another to have run first.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


Namespace com.fenbenex.updater
    
    Partial Public Class ProductUpdater
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Runs when an asynchronous GetUpdaterFile call finishes. The base class passes the
        ''' InvokeCompletedEventArgs it built as an Object, so the method fits the
        ''' SendOrPostCallback signature that InvokeAsync expects.
        ''' </summary>
        Private Sub OnGetUpdaterFileOperationCompleted(ByVal arg As Object)
            ' GetUpdaterFileCompletedEvent is the hidden delegate field behind the
            ' GetUpdaterFileCompleted event. Is binds tighter than Not, so the body runs only when
            ' a handler is attached. With no subscriber, the finished call is dropped, including
            ' any error it carried.
            If (Not (Me.GetUpdaterFileCompletedEvent) Is Nothing) Then
                ' The cast assumes arg came from InvokeAsync; any other object reaching this
                ' handler would raise InvalidCastException.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState pass through unchanged, so a handler
                ' sees the same userState given to the Async overload. A failed call reaches the
                ' handler through Error rather than as an exception thrown here.
                RaiseEvent GetUpdaterFileCompleted(Me, New GetUpdaterFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Blocking call to ReturnBackupList, sent as a document/literal wrapped message, so each
        ''' parameter becomes a child element of one request element in the service namespace.
        ''' Invoke throws on a SOAP fault or transport failure before the assignments below run,
        ''' which leaves dtList and sRtnErr as the caller passed them.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/ReturnBackupList", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ReturnBackupList(ByVal sContract As String, ByRef dtList As System.Data.DataTable, ByRef sRtnErr As String) As Short
            ' The current dtList and sRtnErr travel in the request too, because ByRef parameters
            ' are sent in both directions. The response array starts with the Short result at
            ' index 0.
            Dim results() As Object = Me.Invoke("ReturnBackupList", New Object() {sContract, dtList, sRtnErr})
            ' Index 1 is dtList, not sContract, because ByVal parameters do not come back. With
            ' one ByVal and two ByRef parameters the array has three slots: 0 for the Short, 1 for
            ' dtList and 2 for sRtnErr.
            dtList = CType(results(1),System.Data.DataTable)
            sRtnErr = CType(results(2),String)
            ' If slot 0 held Nothing, CType would turn it into 0 rather than throw.
            Return CType(results(0),Short)
        End Function
        
        ''' <summary>
        ''' Starts the call with no user state, so a handler cannot tell two such calls apart by
        ''' UserState. dtList and sRtnErr are ByVal here, so the server's values for them reach the
        ''' caller only through the ReturnBackupListCompleted event args.
        ''' </summary>
        Public Overloads Sub ReturnBackupListAsync(ByVal sContract As String, ByVal dtList As System.Data.DataTable, ByVal sRtnErr As String)
            Me.ReturnBackupListAsync(sContract, dtList, sRtnErr, Nothing)
        End Sub
        
        Public Overloads Sub ReturnBackupListAsync(ByVal sContract As String, ByVal dtList As System.Data.DataTable, ByVal sRtnErr As String, ByVal userState As Object)
            ' The delegate is built only on the first asynchronous call; later calls reuse the
            ' same instance from the field.
            If (Me.ReturnBackupListOperationCompleted Is Nothing) Then
                Me.ReturnBackupListOperationCompleted = AddressOf Me.OnReturnBackupListOperationCompleted
            End If
            ' InvokeAsync returns at once. When the response or an error arrives, the cached
            ' delegate is posted with userState attached.
            Me.InvokeAsync("ReturnBackupList", New Object() {sContract, dtList, sRtnErr}, Me.ReturnBackupListOperationCompleted, userState)
        End Sub
        
        Private Sub OnReturnBackupListOperationCompleted(ByVal arg As Object)
            ' Same guard as for GetUpdaterFile: without a ReturnBackupListCompleted subscriber,
            ' the result and any error are discarded.
            If (Not (Me.ReturnBackupListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The whole Results array goes to ReturnBackupListCompletedEventArgs, so the Short
                ' result, dtList and sRtnErr sit at indices 0, 1 and 2 within it, matching the
                ' synchronous mapping.
                RaiseEvent ReturnBackupListCompleted(Me, New ReturnBackupListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' A Sub with one ByRef byte array. The XmlElement attribute gives pointer base64Binary
        ''' encoding, so its bytes travel as base64 text in the request and in the response.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/GetPointer", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub GetPointer(ByVal sFileName As String, ByVal sRelease As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByRef pointer() As Byte)
            ' GetPointer has no return value of its own, so the first out value, pointer, occupies
            ' index 0 of results.
            Dim results() As Object = Me.Invoke("GetPointer", New Object() {sFileName, sRelease, pointer})
            ' The caller's variable is pointed at the server's array rather than filled in place,
            ' so other references to the old array still see the old bytes.
            pointer = CType(results(0),Byte())
        End Sub
        
        ''' <summary>
        ''' The pointer bytes are sent, but being ByVal here they cannot receive the server's array;
        ''' that comes only through GetPointerCompletedEventArgs.
        ''' </summary>
        Public Overloads Sub GetPointerAsync(ByVal sFileName As String, ByVal sRelease As String, ByVal pointer() As Byte)
            Me.GetPointerAsync(sFileName, sRelease, pointer, Nothing)
        End Sub
        
        Public Overloads Sub GetPointerAsync(ByVal sFileName As String, ByVal sRelease As String, ByVal pointer() As Byte, ByVal userState As Object)
            ' The delegate is cached on first use, as with the other operations.
            If (Me.GetPointerOperationCompleted Is Nothing) Then
                Me.GetPointerOperationCompleted = AddressOf Me.OnGetPointerOperationCompleted
            End If
            Me.InvokeAsync("GetPointer", New Object() {sFileName, sRelease, pointer}, Me.GetPointerOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetPointerOperationCompleted(ByVal arg As Object)
            ' The event is raised through the synchronization context captured when InvokeAsync
            ' started the call. For a caller on a UI thread, handlers therefore run back on that
            ' thread.
            If (Not (Me.GetPointerCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetPointerCompleted(Me, New GetPointerCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends four ByVal strings plus sRtnErr and returns a Boolean. sContract, sCompany,
        ''' sRelease is the order here, while GetServerFileList takes sContract, sRelease, sCompany.
        ''' All are strings, so a swap compiles without warning.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/CreateFiles", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateFiles(ByVal sGuid As String, ByVal sContract As String, ByVal sCompany As String, ByVal sRelease As String, ByRef sRtnErr As String) As Boolean
            ' The request carries sRtnErr's current value as well as the four inputs.
            Dim results() As Object = Me.Invoke("CreateFiles", New Object() {sGuid, sContract, sCompany, sRelease, sRtnErr})
            ' sRtnErr is the only out value, so it sits at index 1, right after the Boolean.
            sRtnErr = CType(results(1),String)
            ' A Nothing in slot 0 would convert to False.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' The Boolean result and sRtnErr reach the caller only through
        ''' CreateFilesCompletedEventArgs.
        ''' </summary>
        Public Overloads Sub CreateFilesAsync(ByVal sGuid As String, ByVal sContract As String, ByVal sCompany As String, ByVal sRelease As String, ByVal sRtnErr As String)
            Me.CreateFilesAsync(sGuid, sContract, sCompany, sRelease, sRtnErr, Nothing)
        End Sub
        
        Public Overloads Sub CreateFilesAsync(ByVal sGuid As String, ByVal sContract As String, ByVal sCompany As String, ByVal sRelease As String, ByVal sRtnErr As String, ByVal userState As Object)
            ' The completion delegate is cached here on first use.
            If (Me.CreateFilesOperationCompleted Is Nothing) Then
                Me.CreateFilesOperationCompleted = AddressOf Me.OnCreateFilesOperationCompleted
            End If
            Me.InvokeAsync("CreateFiles", New Object() {sGuid, sContract, sCompany, sRelease, sRtnErr}, Me.CreateFilesOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateFilesOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateFilesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' CreateFilesCompletedEventArgs receives the full Results array, with the Boolean
                ' at index 0 and sRtnErr at index 1.
                RaiseEvent CreateFilesCompleted(Me, New CreateFilesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Declared As Object, so the result is whatever type the XML deserializer produced for the
        ''' response element. No CType is applied, and callers must test or convert the value
        ''' themselves.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/CreateFile", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateFile(ByVal sGuid As String, ByVal sItemCode As String, ByVal sRelease As String) As Object
            Dim results() As Object = Me.Invoke("CreateFile", New Object() {sGuid, sItemCode, sRelease})
            ' With no ByRef parameters, the response array only needs slot 0.
            Return results(0)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as user state and forwards to the four-argument overload.
        ''' </summary>
        Public Overloads Sub CreateFileAsync(ByVal sGuid As String, ByVal sItemCode As String, ByVal sRelease As String)
            Me.CreateFileAsync(sGuid, sItemCode, sRelease, Nothing)
        End Sub
        
        Public Overloads Sub CreateFileAsync(ByVal sGuid As String, ByVal sItemCode As String, ByVal sRelease As String, ByVal userState As Object)
            ' The completion delegate is cached here on first use.
            If (Me.CreateFileOperationCompleted Is Nothing) Then
                Me.CreateFileOperationCompleted = AddressOf Me.OnCreateFileOperationCompleted
            End If
            Me.InvokeAsync("CreateFile", New Object() {sGuid, sItemCode, sRelease}, Me.CreateFileOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateFileOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' invokeArgs.Error is set when the call failed; in that case the handler should
                ' not rely on Results.
                RaiseEvent CreateFileCompleted(Me, New CreateFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes a single string and returns an untyped Object, like CreateFile, so callers get the
        ''' deserialized value without conversion.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/RemoveGuidFolder", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RemoveGuidFolder(ByVal sGuid As String) As Object
            Dim results() As Object = Me.Invoke("RemoveGuidFolder", New Object() {sGuid})
            ' Slot 0 is returned exactly as the deserializer produced it.
            Return results(0)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as user state.
        ''' </summary>
        Public Overloads Sub RemoveGuidFolderAsync(ByVal sGuid As String)
            Me.RemoveGuidFolderAsync(sGuid, Nothing)
        End Sub
        
        Public Overloads Sub RemoveGuidFolderAsync(ByVal sGuid As String, ByVal userState As Object)
            ' The delegate is created once and kept for every later asynchronous call to this
            ' operation.
            If (Me.RemoveGuidFolderOperationCompleted Is Nothing) Then
                Me.RemoveGuidFolderOperationCompleted = AddressOf Me.OnRemoveGuidFolderOperationCompleted
            End If
            Me.InvokeAsync("RemoveGuidFolder", New Object() {sGuid}, Me.RemoveGuidFolderOperationCompleted, userState)
        End Sub
        
        Private Sub OnRemoveGuidFolderOperationCompleted(ByVal arg As Object)
            ' Handlers attached after a call has started still receive its completion, because the
            ' guard reads the delegate field only when the call finishes.
            If (Not (Me.RemoveGuidFolderCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RemoveGuidFolderCompleted(Me, New RemoveGuidFolderCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The widest signature here: three ByVal inputs, six ByRef values and a byte-array result.
        ''' The return value, pointer and Buffer all use base64Binary encoding.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/ChunkFile", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ChunkFile(<System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal pointer() As Byte, ByVal BUFFER_LENGTH As Integer, ByVal TotalLength As Long, ByRef OffSet As Integer, ByRef Size As Integer, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByRef Buffer() As Byte, ByRef iLoop As Integer, ByRef sItem As String, ByRef sTargetDir As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' All nine parameters are serialized into the request, so the server sees the current
            ' OffSet, Size, Buffer, iLoop, sItem and sTargetDir as well as pointer, BUFFER_LENGTH
            ' and TotalLength.
            Dim results() As Object = Me.Invoke("ChunkFile", New Object() {pointer, BUFFER_LENGTH, TotalLength, OffSet, Size, Buffer, iLoop, sItem, sTargetDir})
            ' Index 0 is the returned array. The ByRef values follow in declared order: 1 OffSet,
            ' 2 Size, 3 Buffer, 4 iLoop, 5 sItem, 6 sTargetDir. Adding, removing or reordering a
            ' ByRef parameter shifts every one of these indices, while changing a ByVal one does
            ' not.
            OffSet = CType(results(1),Integer)
            Size = CType(results(2),Integer)
            ' Buffer and the return value come from separate slots, so one call can hand back two
            ' different byte arrays.
            Buffer = CType(results(3),Byte())
            iLoop = CType(results(4),Integer)
            sItem = CType(results(5),String)
            sTargetDir = CType(results(6),String)
            ' The returned array is a new reference from the response, not a view of Buffer.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Every ByRef value becomes ByVal in the Async signatures. The server's updated OffSet,
        ''' Size, Buffer, iLoop, sItem and sTargetDir arrive only in ChunkFileCompletedEventArgs.
        ''' </summary>
        Public Overloads Sub ChunkFileAsync(ByVal pointer() As Byte, ByVal BUFFER_LENGTH As Integer, ByVal TotalLength As Long, ByVal OffSet As Integer, ByVal Size As Integer, ByVal Buffer() As Byte, ByVal iLoop As Integer, ByVal sItem As String, ByVal sTargetDir As String)
            Me.ChunkFileAsync(pointer, BUFFER_LENGTH, TotalLength, OffSet, Size, Buffer, iLoop, sItem, sTargetDir, Nothing)
        End Sub
        
        Public Overloads Sub ChunkFileAsync(ByVal pointer() As Byte, ByVal BUFFER_LENGTH As Integer, ByVal TotalLength As Long, ByVal OffSet As Integer, ByVal Size As Integer, ByVal Buffer() As Byte, ByVal iLoop As Integer, ByVal sItem As String, ByVal sTargetDir As String, ByVal userState As Object)
            ' The completion delegate is cached here on first use.
            If (Me.ChunkFileOperationCompleted Is Nothing) Then
                Me.ChunkFileOperationCompleted = AddressOf Me.OnChunkFileOperationCompleted
            End If
            Me.InvokeAsync("ChunkFile", New Object() {pointer, BUFFER_LENGTH, TotalLength, OffSet, Size, Buffer, iLoop, sItem, sTargetDir}, Me.ChunkFileOperationCompleted, userState)
        End Sub
        
        Private Sub OnChunkFileOperationCompleted(ByVal arg As Object)
            If (Not (Me.ChunkFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' ChunkFileCompletedEventArgs receives the seven-slot Results array, laid out like
                ' the synchronous mapping.
                RaiseEvent ChunkFileCompleted(Me, New ChunkFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' bCompressed is sent with its current value and overwritten from the response. The bytes
        ''' returned at index 0 are base64Binary-encoded on the wire.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/GetFileCompressed", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetFileCompressed(ByVal sContract As String, ByVal sRelease As String, ByVal sItem As String, ByRef bCompressed As Boolean) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            Dim results() As Object = Me.Invoke("GetFileCompressed", New Object() {sContract, sRelease, sItem, bCompressed})
            ' If this slot were Nothing, CType would give False.
            bCompressed = CType(results(1),Boolean)
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' bCompressed is ByVal here, so the server's flag is available only from
        ''' GetFileCompressedCompletedEventArgs.
        ''' </summary>
        Public Overloads Sub GetFileCompressedAsync(ByVal sContract As String, ByVal sRelease As String, ByVal sItem As String, ByVal bCompressed As Boolean)
            Me.GetFileCompressedAsync(sContract, sRelease, sItem, bCompressed, Nothing)
        End Sub
        
        Public Overloads Sub GetFileCompressedAsync(ByVal sContract As String, ByVal sRelease As String, ByVal sItem As String, ByVal bCompressed As Boolean, ByVal userState As Object)
            ' The completion delegate is cached here on first use.
            If (Me.GetFileCompressedOperationCompleted Is Nothing) Then
                Me.GetFileCompressedOperationCompleted = AddressOf Me.OnGetFileCompressedOperationCompleted
            End If
            Me.InvokeAsync("GetFileCompressed", New Object() {sContract, sRelease, sItem, bCompressed}, Me.GetFileCompressedOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFileCompressedOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetFileCompressedCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetFileCompressedCompleted(Me, New GetFileCompressedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' sFileType is an input only, and the single output is the base64Binary byte array at
        ''' index 0.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/GetFilewType", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetFilewType(ByVal sContract As String, ByVal sRelease As String, ByVal sItem As String, ByVal sFileType As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            Dim results() As Object = Me.Invoke("GetFilewType", New Object() {sContract, sRelease, sItem, sFileType})
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as user state.
        ''' </summary>
        Public Overloads Sub GetFilewTypeAsync(ByVal sContract As String, ByVal sRelease As String, ByVal sItem As String, ByVal sFileType As String)
            Me.GetFilewTypeAsync(sContract, sRelease, sItem, sFileType, Nothing)
        End Sub
        
        Public Overloads Sub GetFilewTypeAsync(ByVal sContract As String, ByVal sRelease As String, ByVal sItem As String, ByVal sFileType As String, ByVal userState As Object)
            ' The completion delegate is cached here on first use.
            If (Me.GetFilewTypeOperationCompleted Is Nothing) Then
                Me.GetFilewTypeOperationCompleted = AddressOf Me.OnGetFilewTypeOperationCompleted
            End If
            Me.InvokeAsync("GetFilewType", New Object() {sContract, sRelease, sItem, sFileType}, Me.GetFilewTypeOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFilewTypeOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetFilewTypeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetFilewTypeCompleted(Me, New GetFilewTypeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns the DataSet read from the response. Its tables and schema are whatever the
        ''' response describes, as nothing here checks them.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/GetLicense", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLicense(ByVal sCompany As String, ByVal sContract As String) As System.Data.DataSet
            Dim results() As Object = Me.Invoke("GetLicense", New Object() {sCompany, sContract})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as user state.
        ''' </summary>
        Public Overloads Sub GetLicenseAsync(ByVal sCompany As String, ByVal sContract As String)
            Me.GetLicenseAsync(sCompany, sContract, Nothing)
        End Sub
        
        Public Overloads Sub GetLicenseAsync(ByVal sCompany As String, ByVal sContract As String, ByVal userState As Object)
            ' The completion delegate is cached here on first use.
            If (Me.GetLicenseOperationCompleted Is Nothing) Then
                Me.GetLicenseOperationCompleted = AddressOf Me.OnGetLicenseOperationCompleted
            End If
            Me.InvokeAsync("GetLicense", New Object() {sCompany, sContract}, Me.GetLicenseOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetLicenseOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetLicenseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetLicenseCompleted(Me, New GetLicenseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' A separate operation from GetLicense, with its own SOAP action and its own cached
        ''' completion delegate. It takes only sContract, whereas GetLicense also sends sCompany.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/GetLicenseNew", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLicenseNew(ByVal sContract As String) As System.Data.DataSet
            Dim results() As Object = Me.Invoke("GetLicenseNew", New Object() {sContract})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as user state.
        ''' </summary>
        Public Overloads Sub GetLicenseNewAsync(ByVal sContract As String)
            Me.GetLicenseNewAsync(sContract, Nothing)
        End Sub
        
        Public Overloads Sub GetLicenseNewAsync(ByVal sContract As String, ByVal userState As Object)
            ' The completion delegate is cached here on first use.
            If (Me.GetLicenseNewOperationCompleted Is Nothing) Then
                Me.GetLicenseNewOperationCompleted = AddressOf Me.OnGetLicenseNewOperationCompleted
            End If
            Me.InvokeAsync("GetLicenseNew", New Object() {sContract}, Me.GetLicenseNewOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetLicenseNewOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetLicenseNewCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetLicenseNewCompleted(Me, New GetLicenseNewCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns an Integer; a Nothing in slot 0 would convert to 0.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/GetLicenseType", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLicenseType(ByVal sContract As String) As Integer
            Dim results() As Object = Me.Invoke("GetLicenseType", New Object() {sContract})
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as user state.
        ''' </summary>
        Public Overloads Sub GetLicenseTypeAsync(ByVal sContract As String)
            Me.GetLicenseTypeAsync(sContract, Nothing)
        End Sub
        
        Public Overloads Sub GetLicenseTypeAsync(ByVal sContract As String, ByVal userState As Object)
            ' The completion delegate is cached here on first use.
            If (Me.GetLicenseTypeOperationCompleted Is Nothing) Then
                Me.GetLicenseTypeOperationCompleted = AddressOf Me.OnGetLicenseTypeOperationCompleted
            End If
            Me.InvokeAsync("GetLicenseType", New Object() {sContract}, Me.GetLicenseTypeOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetLicenseTypeOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetLicenseTypeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetLicenseTypeCompleted(Me, New GetLicenseTypeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Three string inputs in the order sContract, sRelease, sCompany, and a DataSet result.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/GetServerFileList", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetServerFileList(ByVal sContract As String, ByVal sRelease As String, ByVal sCompany As String) As System.Data.DataSet
            Dim results() As Object = Me.Invoke("GetServerFileList", New Object() {sContract, sRelease, sCompany})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as user state.
        ''' </summary>
        Public Overloads Sub GetServerFileListAsync(ByVal sContract As String, ByVal sRelease As String, ByVal sCompany As String)
            Me.GetServerFileListAsync(sContract, sRelease, sCompany, Nothing)
        End Sub
        
        Public Overloads Sub GetServerFileListAsync(ByVal sContract As String, ByVal sRelease As String, ByVal sCompany As String, ByVal userState As Object)
            ' The completion delegate is cached here on first use.
            If (Me.GetServerFileListOperationCompleted Is Nothing) Then
                Me.GetServerFileListOperationCompleted = AddressOf Me.OnGetServerFileListOperationCompleted
            End If
            Me.InvokeAsync("GetServerFileList", New Object() {sContract, sRelease, sCompany}, Me.GetServerFileListOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetServerFileListOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetServerFileListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetServerFileListCompleted(Me, New GetServerFileListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same inputs and order as GetServerFileList but a separate SOAP action, so the two can
        ''' return different data.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/GetServerFileListNew", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetServerFileListNew(ByVal sContract As String, ByVal sRelease As String, ByVal sCompany As String) As System.Data.DataSet
            Dim results() As Object = Me.Invoke("GetServerFileListNew", New Object() {sContract, sRelease, sCompany})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as user state.
        ''' </summary>
        Public Overloads Sub GetServerFileListNewAsync(ByVal sContract As String, ByVal sRelease As String, ByVal sCompany As String)
            Me.GetServerFileListNewAsync(sContract, sRelease, sCompany, Nothing)
        End Sub
        
        Public Overloads Sub GetServerFileListNewAsync(ByVal sContract As String, ByVal sRelease As String, ByVal sCompany As String, ByVal userState As Object)
            ' The completion delegate is cached here on first use.
            If (Me.GetServerFileListNewOperationCompleted Is Nothing) Then
                Me.GetServerFileListNewOperationCompleted = AddressOf Me.OnGetServerFileListNewOperationCompleted
            End If
            Me.InvokeAsync("GetServerFileListNew", New Object() {sContract, sRelease, sCompany}, Me.GetServerFileListNewOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetServerFileListNewOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetServerFileListNewCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetServerFileListNewCompleted(Me, New GetServerFileListNewCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Adds sEnhancedFeedback as a fourth input after the three used by GetServerFileListNew;
        ''' it is sent only, never returned.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/GetServerFileListNewEnhanced", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetServerFileListNewEnhanced(ByVal sContract As String, ByVal sRelease As String, ByVal sCompany As String, ByVal sEnhancedFeedback As String) As System.Data.DataSet
            Dim results() As Object = Me.Invoke("GetServerFileListNewEnhanced", New Object() {sContract, sRelease, sCompany, sEnhancedFeedback})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as user state.
        ''' </summary>
        Public Overloads Sub GetServerFileListNewEnhancedAsync(ByVal sContract As String, ByVal sRelease As String, ByVal sCompany As String, ByVal sEnhancedFeedback As String)
            Me.GetServerFileListNewEnhancedAsync(sContract, sRelease, sCompany, sEnhancedFeedback, Nothing)
        End Sub
        
        Public Overloads Sub GetServerFileListNewEnhancedAsync(ByVal sContract As String, ByVal sRelease As String, ByVal sCompany As String, ByVal sEnhancedFeedback As String, ByVal userState As Object)
            ' The completion delegate is cached here on first use.
            If (Me.GetServerFileListNewEnhancedOperationCompleted Is Nothing) Then
                Me.GetServerFileListNewEnhancedOperationCompleted = AddressOf Me.OnGetServerFileListNewEnhancedOperationCompleted
            End If
            Me.InvokeAsync("GetServerFileListNewEnhanced", New Object() {sContract, sRelease, sCompany, sEnhancedFeedback}, Me.GetServerFileListNewEnhancedOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetServerFileListNewEnhancedOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetServerFileListNewEnhancedCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetServerFileListNewEnhancedCompleted(Me, New GetServerFileListNewEnhancedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends sGuid and the current sMsg along with the usual three strings. The returned
        ''' DataSet comes from index 0 and sMsg from index 1.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/GetServerFileListwCheck", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetServerFileListwCheck(ByVal sContract As String, ByVal sRelease As String, ByVal sCompany As String, ByVal sGuid As String, ByRef sMsg As String) As System.Data.DataSet
            Dim results() As Object = Me.Invoke("GetServerFileListwCheck", New Object() {sContract, sRelease, sCompany, sGuid, sMsg})
            ' sMsg is overwritten only after Invoke succeeds; on a fault it keeps the caller's
            ' value.
            sMsg = CType(results(1),String)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as user state. sMsg is ByVal here, so the server's message cannot come
        ''' back through this parameter.
        ''' </summary>
        Public Overloads Sub GetServerFileListwCheckAsync(ByVal sContract As String, ByVal sRelease As String, ByVal sCompany As String, ByVal sGuid As String, ByVal sMsg As String)
            Me.GetServerFileListwCheckAsync(sContract, sRelease, sCompany, sGuid, sMsg, Nothing)
        End Sub
        
    End Class
    
End Namespace
