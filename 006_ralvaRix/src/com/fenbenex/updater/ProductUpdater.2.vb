Option Strict Off
Option Explicit On

Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace com.fenbenex.updater
    
    Partial Public Class ProductUpdater
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each event has its own delegate type, so a handler attached to one variant, such as the
        ''' Enhanced or Version2 file list, is never raised for another. Removing or renaming any of
        ''' these public events breaks every Handles clause and AddHandler call that names it, at
        ''' compile time.
        ''' </summary>
        Public Event GetLicenseTypeCompleted As GetLicenseTypeCompletedEventHandler
        
        ''' <summary>
        ''' For each event, Visual Basic generates a hidden delegate field named after it with Event
        ''' appended, such as GetServerFileListCompletedEvent. That field stays Nothing until a
        ''' handler is attached, and the completion methods below test it before raising.
        ''' </summary>
        Public Event GetServerFileListCompleted As GetServerFileListCompletedEventHandler
        
        Public Event GetServerFileListNewCompleted As GetServerFileListNewCompletedEventHandler
        
        Public Event GetServerFileListNewEnhancedCompleted As GetServerFileListNewEnhancedCompletedEventHandler
        
        Public Event GetServerFileListwCheckCompleted As GetServerFileListwCheckCompletedEventHandler
        
        Public Event GetServerFileListwCheckEnhancedCompleted As GetServerFileListwCheckEnhancedCompletedEventHandler
        
        Public Event GetServerFileListwCheckEnhancedVersion2Completed As GetServerFileListwCheckEnhancedVersion2CompletedEventHandler
        
        Public Event CheckProlongationCompleted As CheckProlongationCompletedEventHandler
        
        Public Event GetServerFileListwCheckEnhancedVersion3Completed As GetServerFileListwCheckEnhancedVersion3CompletedEventHandler
        
        Public Event GetServerFileListwBackupCompleted As GetServerFileListwBackupCompletedEventHandler
        
        Public Event GetServerFileListFromBackupCompleted As GetServerFileListFromBackupCompletedEventHandler
        
        Public Event ReportErrorCompleted As ReportErrorCompletedEventHandler
        
        Public Event ReportToWorkflowCompleted As ReportToWorkflowCompletedEventHandler
        
        Public Event ReportToWorkflowEnhancedCompleted As ReportToWorkflowEnhancedCompletedEventHandler
        
        Public Event ReportToWorkflowSurveyCompleted As ReportToWorkflowSurveyCompletedEventHandler
        
        Public Event GetDevicesCompleted As GetDevicesCompletedEventHandler
        
        Public Event AddDeviceCompleted As AddDeviceCompletedEventHandler
        
        Public Event CheckDeviceCompleted As CheckDeviceCompletedEventHandler
        
        Public Event CheckUpdaterRenewCompleted As CheckUpdaterRenewCompletedEventHandler
        
        Public Event GetUpdaterRenewCompleted As GetUpdaterRenewCompletedEventHandler
        
        Public Event CheckSAPUpdaterRenewCompleted As CheckSAPUpdaterRenewCompletedEventHandler
        
        Public Event CheckSAPHANAUpdaterRenewCompleted As CheckSAPHANAUpdaterRenewCompletedEventHandler
        
        Public Event GetSAPUpdaterRenewCompleted As GetSAPUpdaterRenewCompletedEventHandler
        
        Public Event GetSAPHANAUpdaterRenewCompleted As GetSAPHANAUpdaterRenewCompletedEventHandler
        
        Public Event CheckUpdaterCompleted As CheckUpdaterCompletedEventHandler
        
        Public Event GetUpdaterCompleted As GetUpdaterCompletedEventHandler
        
        Public Event CheckSAPUpdaterCompleted As CheckSAPUpdaterCompletedEventHandler
        
        Public Event CheckSAPHANAUpdaterCompleted As CheckSAPHANAUpdaterCompletedEventHandler
        
        Public Event GetSAPUpdaterCompleted As GetSAPUpdaterCompletedEventHandler
        
        Public Event GetSAPHANAUpdaterCompleted As GetSAPHANAUpdaterCompletedEventHandler
        
        Public Event GetUploadFileListCompleted As GetUploadFileListCompletedEventHandler
        
        Public Event UploadItemCompleted As UploadItemCompletedEventHandler
        
        ''' <summary>
        ''' The action URI, the request and response namespaces and the literal, wrapped style must
        ''' match what the service publishes. Wrapped means the three arguments travel as child
        ''' elements of one element named after the operation, so a mismatch makes the server reject
        ''' or misread the message.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/GetDeviceFileList", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDeviceFileList(ByVal sContract As String, ByVal sRelease As String, ByVal sCompany As String) As System.Data.DataSet
            ' Invoke blocks until the reply arrives. It serializes the array against the
            ' parameters of the method it finds by the name GetDeviceFileList, so the values must
            ' stay in declaration order. A SOAP fault from the server is thrown here as an
            ' exception rather than returned.
            Dim results() As Object = Me.Invoke("GetDeviceFileList", New Object() {sContract, sRelease, sCompany})
            ' The operation's return value is always the first entry of results, so index 0 holds
            ' the DataSet deserialized from the reply.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' This shorthand passes Nothing as userState, so its completed event carries no state that
        ''' tells it apart from other GetDeviceFileList calls running at the same time.
        ''' </summary>
        Public Overloads Sub GetDeviceFileListAsync(ByVal sContract As String, ByVal sRelease As String, ByVal sCompany As String)
            Me.GetDeviceFileListAsync(sContract, sRelease, sCompany, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState comes back unchanged as UserState in the completed event args, and it is the
        ''' key for cancelling this particular call with CancelAsync.
        ''' </summary>
        Public Overloads Sub GetDeviceFileListAsync(ByVal sContract As String, ByVal sRelease As String, ByVal sCompany As String, ByVal userState As Object)
            ' The callback delegate is created on the first asynchronous call and kept in the
            ' field, so later calls reuse that instance instead of allocating a new one.
            If (Me.GetDeviceFileListOperationCompleted Is Nothing) Then
                Me.GetDeviceFileListOperationCompleted = AddressOf Me.OnGetDeviceFileListOperationCompleted
            End If
            ' InvokeAsync returns at once. When the reply, a fault or a cancellation arrives, the
            ' base class calls the cached delegate through the synchronization context captured
            ' here, so in a forms application the completion runs on the calling UI thread.
            Me.InvokeAsync("GetDeviceFileList", New Object() {sContract, sRelease, sCompany}, Me.GetDeviceFileListOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' arg is the InvokeCompletedEventArgs built by the base class.
        ''' </summary>
        Private Sub OnGetDeviceFileListOperationCompleted(ByVal arg As Object)
            ' When no handler is attached, the method skips allocating event args for a reply
            ' nobody listens to.
            If (Not (Me.GetDeviceFileListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are forwarded as they are, so a failed
                ' or cancelled call still raises the event, carrying its error or cancelled flag
                ' instead of a usable result.
                RaiseEvent GetDeviceFileListCompleted(Me, New GetDeviceFileListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The whole file comes back at index 0, as base64 text in the reply.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/GetFile", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetFile(ByVal sContract As String, ByVal sRelease As String, ByVal sItem As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' This call blocks like GetDeviceFileList and throws on a server fault. The
            ' XmlElementAttribute on the return type makes the serializer turn the base64 text
            ' back into bytes before the cast.
            Dim results() As Object = Me.Invoke("GetFile", New Object() {sContract, sRelease, sItem})
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub GetFileAsync(ByVal sContract As String, ByVal sRelease As String, ByVal sItem As String)
            Me.GetFileAsync(sContract, sRelease, sItem, Nothing)
        End Sub
        
        Public Overloads Sub GetFileAsync(ByVal sContract As String, ByVal sRelease As String, ByVal sItem As String, ByVal userState As Object)
            ' GetFile has its own cached delegate, separate from GetDeviceFileList's, so its
            ' completions are routed only to OnGetFileOperationCompleted and the GetFileCompleted
            ' event.
            If (Me.GetFileOperationCompleted Is Nothing) Then
                Me.GetFileOperationCompleted = AddressOf Me.OnGetFileOperationCompleted
            End If
            Me.InvokeAsync("GetFile", New Object() {sContract, sRelease, sItem}, Me.GetFileOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFileOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetFileCompleted(Me, New GetFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' results(0) is the Short return value, 0 on success; the four ByRef values follow at 1 to 4,
        ''' in the order GetUpdaterFileCompletedEventArgs reads them.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/GetUpdaterFile", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUpdaterFile(ByVal sContract As String, ByVal sRelease As String, ByVal sItem As String, ByRef sMacVersion As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByRef Attachment() As Byte, ByRef dAttachmentDateTime As Date, ByRef sRtnErr As String) As Short
            ' The ByRef arguments are sent with their current values as part of the request, so
            ' whatever the caller holds in sMacVersion, Attachment, dAttachmentDateTime and
            ' sRtnErr goes to the server before being overwritten.
            Dim results() As Object = Me.Invoke("GetUpdaterFile", New Object() {sContract, sRelease, sItem, sMacVersion, Attachment, dAttachmentDateTime, sRtnErr})
            ' results holds only the return value and the ByRef parameters, in declaration order,
            ' and leaves out the three ByVal strings. For example, sMacVersion, the fourth
            ' argument, comes back at index 1, and sRtnErr, the seventh, at index 4.
            sMacVersion = CType(results(1),String)
            Attachment = CType(results(2),Byte())
            dAttachmentDateTime = CType(results(3),Date)
            sRtnErr = CType(results(4),String)
            ' The status is returned only after all four outputs are written, so the caller's
            ' variables hold whatever the server sent back, whatever the status.
            Return CType(results(0),Short)
        End Function
        
        ''' <summary>
        ''' The asynchronous forms take these values ByVal, so the caller's variables are never
        ''' updated. The four outputs arrive only through the completed event args.
        ''' </summary>
        Public Overloads Sub GetUpdaterFileAsync(ByVal sContract As String, ByVal sRelease As String, ByVal sItem As String, ByVal sMacVersion As String, ByVal Attachment() As Byte, ByVal dAttachmentDateTime As Date, ByVal sRtnErr As String)
            Me.GetUpdaterFileAsync(sContract, sRelease, sItem, sMacVersion, Attachment, dAttachmentDateTime, sRtnErr, Nothing)
        End Sub
        
        Public Overloads Sub GetUpdaterFileAsync(ByVal sContract As String, ByVal sRelease As String, ByVal sItem As String, ByVal sMacVersion As String, ByVal Attachment() As Byte, ByVal dAttachmentDateTime As Date, ByVal sRtnErr As String, ByVal userState As Object)
            ' As with the other operations, the delegate is created once and then reused for every
            ' later GetUpdaterFile call.
            If (Me.GetUpdaterFileOperationCompleted Is Nothing) Then
                Me.GetUpdaterFileOperationCompleted = AddressOf Me.OnGetUpdaterFileOperationCompleted
            End If
            ' The same seven values go into the request in the same order as in the blocking call,
            ' and userState again identifies this call in its completed event and for CancelAsync.
            Me.InvokeAsync("GetUpdaterFile", New Object() {sContract, sRelease, sItem, sMacVersion, Attachment, dAttachmentDateTime, sRtnErr}, Me.GetUpdaterFileOperationCompleted, userState)
        End Sub
    End Class
End Namespace
