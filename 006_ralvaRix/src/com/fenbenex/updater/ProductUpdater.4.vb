' Calls operations of a remote SOAP update service, each offered as a blocking method and as a
' pair of event-based asynchronous overloads. A blocking method packs its arguments in declared
' order into an object array for the inherited Invoke, then unpacks the reply array: slot 0 holds
' the operation's return value and the later slots hold the ByRef outputs in parameter order. An
' asynchronous overload stores one completion callback per operation in a field the first time it
' runs, then passes that callback to InvokeAsync with the same argument array. When the call
' finishes, the callback wraps the outcome in a typed event args object and raises the matching
' Completed event. With Option Strict Off, late binding and implicit narrowing compile, but every
' reply slot here is still converted with an explicit CType.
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
        
        '''<remarks/>
        Public Overloads Sub GetServerFileListwCheckAsync(ByVal sContract As String, ByVal sRelease As String, ByVal sCompany As String, ByVal sGuid As String, ByVal sMsg As String, ByVal userState As Object)
            ' The callback field starts as Nothing and is filled on the first call, so every later
            ' call, including overlapping ones, reuses the same delegate.
            If (Me.GetServerFileListwCheckOperationCompleted Is Nothing) Then
                ' AddressOf creates a SendOrPostCallback bound to this instance, so the completion
                ' handler can reach this proxy's event.
                Me.GetServerFileListwCheckOperationCompleted = AddressOf Me.OnGetServerFileListwCheckOperationCompleted
            End If
            ' The argument order must match this method's own parameter list, because the base
            ' class serializes the array against that signature. sMsg is sent as an input here;
            ' any value the service returns for it arrives only in the event args.
            Me.InvokeAsync("GetServerFileListwCheck", New Object() {sContract, sRelease, sCompany, sGuid, sMsg}, Me.GetServerFileListwCheckOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when InvokeAsync finishes, whether the call succeeded, failed or was cancelled. arg
        ''' is the InvokeCompletedEventArgs that the base class built for this call.
        ''' </summary>
        Private Sub OnGetServerFileListwCheckOperationCompleted(ByVal arg As Object)
            ' VB keeps the handler list of the GetServerFileListwCheckCompleted event in this
            ' hidden field. If no handler is attached, the result, the error and the cancellation
            ' flag are all dropped silently.
            If (Not (Me.GetServerFileListwCheckCompletedEvent) Is Nothing) Then
                ' The cast cannot fail in normal use, because the base class always passes
                ' InvokeCompletedEventArgs to a callback registered through InvokeAsync.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' invokeArgs.Results keeps the same layout as the blocking call's reply: slot 0 is
                ' the return value and slot 1 is the returned sMsg. The typed args object reads
                ' from those slots, and it should not be read when Error is set or Cancelled is
                ' True.
                RaiseEvent GetServerFileListwCheckCompleted(Me, New GetServerFileListwCheckCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/GetServerFileListwCheckEnhanced", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetServerFileListwCheckEnhanced(ByVal sContract As String, ByVal sRelease As String, ByVal sCompany As String, ByVal sGuid As String, ByRef sMsg As String, ByVal sEnhancedFeedback As String) As System.Data.DataSet
            ' Blocks until the reply arrives. A SOAP fault or a transport failure is thrown from
            ' Invoke, so the lines below run only on success. sMsg is sent with its current value
            ' and then replaced with the service's value.
            Dim results() As Object = Me.Invoke("GetServerFileListwCheckEnhanced", New Object() {sContract, sRelease, sCompany, sGuid, sMsg, sEnhancedFeedback})
            ' Copying slot 1 back into sMsg is what makes the ByRef parameter carry the service's
            ' message to the caller. If the service sends no value, CType turns Nothing into a
            ' Nothing string.
            sMsg = CType(results(1),String)
            ' The DataSet is returned as deserialized. A missing value becomes Nothing, not an
            ' empty DataSet, so callers must check before they use Tables.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetServerFileListwCheckEnhancedAsync(ByVal sContract As String, ByVal sRelease As String, ByVal sCompany As String, ByVal sGuid As String, ByVal sMsg As String, ByVal sEnhancedFeedback As String)
            ' Passing Nothing as userState gives the completion event no token, so a caller with
            ' several of these calls pending cannot tell their completions apart.
            Me.GetServerFileListwCheckEnhancedAsync(sContract, sRelease, sCompany, sGuid, sMsg, sEnhancedFeedback, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetServerFileListwCheckEnhancedAsync(ByVal sContract As String, ByVal sRelease As String, ByVal sCompany As String, ByVal sGuid As String, ByVal sMsg As String, ByVal sEnhancedFeedback As String, ByVal userState As Object)
            ' The same lazy caching as in the other operations: one delegate per operation,
            ' created on demand.
            If (Me.GetServerFileListwCheckEnhancedOperationCompleted Is Nothing) Then
                ' Binds the completion handler for the enhanced variant. Each operation keeps its
                ' own field, so the events of different operations never cross.
                Me.GetServerFileListwCheckEnhancedOperationCompleted = AddressOf Me.OnGetServerFileListwCheckEnhancedOperationCompleted
            End If
            ' userState comes back unchanged in the event args, and it can also be passed to the
            ' inherited CancelAsync to cancel this pending call.
            Me.InvokeAsync("GetServerFileListwCheckEnhanced", New Object() {sContract, sRelease, sCompany, sGuid, sMsg, sEnhancedFeedback}, Me.GetServerFileListwCheckEnhancedOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Turns the untyped completion into GetServerFileListwCheckEnhancedCompleted. It runs only
        ''' after InvokeAsync has ended the call.
        ''' </summary>
        Private Sub OnGetServerFileListwCheckEnhancedOperationCompleted(ByVal arg As Object)
            ' Raising the event needs at least one subscriber, so handlers must be attached before
            ' the call starts, or its completion is lost.
            If (Not (Me.GetServerFileListwCheckEnhancedCompletedEvent) Is Nothing) Then
                ' The same cast pattern as the other completion handlers. Results is valid only
                ' when Error is Nothing and Cancelled is False.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The args object receives the whole Results array: index 0 is the DataSet and
                ' index 1 is the message string returned in place of sMsg.
                RaiseEvent GetServerFileListwCheckEnhancedCompleted(Me, New GetServerFileListwCheckEnhancedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/GetServerFileListwCheckEnhancedVersion2", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetServerFileListwCheckEnhancedVersion2(ByVal sContract As String, ByVal sRelease As String, ByVal sCompany As String, ByVal sGuid As String, ByRef sMsg As String, ByVal sEnhancedFeedback As String, ByVal sTitle As String, ByVal sHostname As String, ByVal sBuild As String) As System.Data.DataSet
            ' This variant sends nine values, adding sTitle, sHostname and sBuild after
            ' sEnhancedFeedback. Reordering the parameters would change how the request is built.
            Dim results() As Object = Me.Invoke("GetServerFileListwCheckEnhancedVersion2", New Object() {sContract, sRelease, sCompany, sGuid, sMsg, sEnhancedFeedback, sTitle, sHostname, sBuild})
            ' sMsg is the only ByRef parameter here, so the reply has two slots: the DataSet at 0
            ' and the message at 1.
            sMsg = CType(results(1),String)
            ' Returns Nothing when the service sends no DataSet, so the caller must test for it
            ' before use.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetServerFileListwCheckEnhancedVersion2Async(ByVal sContract As String, ByVal sRelease As String, ByVal sCompany As String, ByVal sGuid As String, ByVal sMsg As String, ByVal sEnhancedFeedback As String, ByVal sTitle As String, ByVal sHostname As String, ByVal sBuild As String)
            ' Forwards all nine inputs unchanged and adds a Nothing user state.
            Me.GetServerFileListwCheckEnhancedVersion2Async(sContract, sRelease, sCompany, sGuid, sMsg, sEnhancedFeedback, sTitle, sHostname, sBuild, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetServerFileListwCheckEnhancedVersion2Async(ByVal sContract As String, ByVal sRelease As String, ByVal sCompany As String, ByVal sGuid As String, ByVal sMsg As String, ByVal sEnhancedFeedback As String, ByVal sTitle As String, ByVal sHostname As String, ByVal sBuild As String, ByVal userState As Object)
            ' Lazily creates the Version2 completion delegate, once per proxy instance.
            If (Me.GetServerFileListwCheckEnhancedVersion2OperationCompleted Is Nothing) Then
                ' The handler bound here raises GetServerFileListwCheckEnhancedVersion2Completed,
                ' not either of the earlier file list events.
                Me.GetServerFileListwCheckEnhancedVersion2OperationCompleted = AddressOf Me.OnGetServerFileListwCheckEnhancedVersion2OperationCompleted
            End If
            ' The argument array matches the blocking Version2 call, so the service receives
            ' identical input from either form.
            Me.InvokeAsync("GetServerFileListwCheckEnhancedVersion2", New Object() {sContract, sRelease, sCompany, sGuid, sMsg, sEnhancedFeedback, sTitle, sHostname, sBuild}, Me.GetServerFileListwCheckEnhancedVersion2OperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Delivers the Version2 result through its own event args type.
        ''' </summary>
        Private Sub OnGetServerFileListwCheckEnhancedVersion2OperationCompleted(ByVal arg As Object)
            ' Nothing is raised unless a handler is attached. A failed call with no subscriber
            ' therefore goes unnoticed.
            If (Not (Me.GetServerFileListwCheckEnhancedVersion2CompletedEvent) Is Nothing) Then
                ' Reads Results, Error, Cancelled and UserState from the base class's completion
                ' object.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' As in the blocking form, Results holds the DataSet at index 0 and the returned
                ' message at index 1.
                RaiseEvent GetServerFileListwCheckEnhancedVersion2Completed(Me, New GetServerFileListwCheckEnhancedVersion2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/CheckProlongation", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckProlongation(ByVal sContract As String, ByVal sCompany As String, ByRef dProlongationDate As Date, ByRef sRtnErr As String) As Integer
            ' dProlongationDate and sRtnErr are sent with their current values, even though the
            ' service's replies for them overwrite both below.
            Dim results() As Object = Me.Invoke("CheckProlongation", New Object() {sContract, sCompany, dProlongationDate, sRtnErr})
            ' Slot 1 holds the date. If it were missing, CType would give the default Date value
            ' (00:00 on 1 January, year 1) rather than throwing, so a caller cannot tell "no date"
            ' from that value.
            dProlongationDate = CType(results(1),Date)
            ' Slot 2 holds the error text. The reply order is return value, then ByRef parameters
            ' in declared order: date, then string.
            sRtnErr = CType(results(2),String)
            ' The Integer status comes from slot 0. For example, a reply array {1, date, "text"}
            ' gives a return value of 1, the date and "text". A missing value would become 0.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CheckProlongationAsync(ByVal sContract As String, ByVal sCompany As String, ByVal dProlongationDate As Date, ByVal sRtnErr As String)
            ' Both outputs are passed ByVal here. Their returned values can be reached only
            ' through the completion event args.
            Me.CheckProlongationAsync(sContract, sCompany, dProlongationDate, sRtnErr, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CheckProlongationAsync(ByVal sContract As String, ByVal sCompany As String, ByVal dProlongationDate As Date, ByVal sRtnErr As String, ByVal userState As Object)
            ' Lazily creates the CheckProlongation completion delegate the first time any overload
            ' needs it.
            If (Me.CheckProlongationOperationCompleted Is Nothing) Then
                ' Binds OnCheckProlongationOperationCompleted, which raises
                ' CheckProlongationCompleted.
                Me.CheckProlongationOperationCompleted = AddressOf Me.OnCheckProlongationOperationCompleted
            End If
            ' A Date is a value type, so the array holds a boxed copy of dProlongationDate.
            ' Changing the caller's variable after this point does not affect the request.
            Me.InvokeAsync("CheckProlongation", New Object() {sContract, sCompany, dProlongationDate, sRtnErr}, Me.CheckProlongationOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Converts the base class completion into CheckProlongationCompleted.
        ''' </summary>
        Private Sub OnCheckProlongationOperationCompleted(ByVal arg As Object)
            ' If no handler is attached, the returned status, date and error text are dropped.
            If (Not (Me.CheckProlongationCompletedEvent) Is Nothing) Then
                ' The cast gives access to Results, which has three slots in the same order as the
                ' blocking reply.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results(0) is the Integer status, Results(1) the date and Results(2) the error
                ' text. Reading them is valid only when Error is Nothing.
                RaiseEvent CheckProlongationCompleted(Me, New CheckProlongationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/GetServerFileListwCheckEnhancedVersion3", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetServerFileListwCheckEnhancedVersion3(ByVal sContract As String, ByVal sRelease As String, ByVal sCompany As String, ByVal sGuid As String, ByRef sMsg As String, ByVal sEnhancedFeedback As String, ByVal sTitle As String, ByVal sHostname As String, ByVal sBuild As String, ByRef iRtn As Integer) As System.Data.DataSet
            ' This version has two ByRef parameters, sMsg and iRtn, so the reply has three slots.
            ' The initial value of iRtn is sent to the service as well.
            Dim results() As Object = Me.Invoke("GetServerFileListwCheckEnhancedVersion3", New Object() {sContract, sRelease, sCompany, sGuid, sMsg, sEnhancedFeedback, sTitle, sHostname, sBuild, iRtn})
            ' Slot 1 is sMsg, because sMsg comes before iRtn in the parameter list.
            sMsg = CType(results(1),String)
            ' Slot 2 is iRtn. CType turns a missing value into 0, and Option Strict Off would
            ' accept a narrowing conversion here if the slot held a wider type.
            iRtn = CType(results(2),Integer)
            ' The DataSet comes from slot 0. For example, with Results = {ds, "msg", 3}, the
            ' method returns ds, sets sMsg to "msg" and sets iRtn to 3.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetServerFileListwCheckEnhancedVersion3Async(ByVal sContract As String, ByVal sRelease As String, ByVal sCompany As String, ByVal sGuid As String, ByVal sMsg As String, ByVal sEnhancedFeedback As String, ByVal sTitle As String, ByVal sHostname As String, ByVal sBuild As String, ByVal iRtn As Integer)
            ' Forwards ten inputs, including iRtn as a plain input value, and sets no user state.
            Me.GetServerFileListwCheckEnhancedVersion3Async(sContract, sRelease, sCompany, sGuid, sMsg, sEnhancedFeedback, sTitle, sHostname, sBuild, iRtn, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetServerFileListwCheckEnhancedVersion3Async(ByVal sContract As String, ByVal sRelease As String, ByVal sCompany As String, ByVal sGuid As String, ByVal sMsg As String, ByVal sEnhancedFeedback As String, ByVal sTitle As String, ByVal sHostname As String, ByVal sBuild As String, ByVal iRtn As Integer, ByVal userState As Object)
            ' Lazily creates the Version3 completion delegate, once per proxy.
            If (Me.GetServerFileListwCheckEnhancedVersion3OperationCompleted Is Nothing) Then
                ' Bound to OnGetServerFileListwCheckEnhancedVersion3OperationCompleted, which
                ' raises the Version3 event.
                Me.GetServerFileListwCheckEnhancedVersion3OperationCompleted = AddressOf Me.OnGetServerFileListwCheckEnhancedVersion3OperationCompleted
            End If
            ' Sends the same ten-element array as the blocking Version3 method. The returned iRtn
            ' appears only in the event args.
            Me.InvokeAsync("GetServerFileListwCheckEnhancedVersion3", New Object() {sContract, sRelease, sCompany, sGuid, sMsg, sEnhancedFeedback, sTitle, sHostname, sBuild, iRtn}, Me.GetServerFileListwCheckEnhancedVersion3OperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetServerFileListwCheckEnhancedVersion3Completed with the outcome of the call.
        ''' </summary>
        Private Sub OnGetServerFileListwCheckEnhancedVersion3OperationCompleted(ByVal arg As Object)
            ' Without a subscriber, the result and any error are discarded.
            If (Not (Me.GetServerFileListwCheckEnhancedVersion3CompletedEvent) Is Nothing) Then
                ' The same typed cast as the other completion handlers.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results carries the DataSet, sMsg and iRtn at indices 0, 1 and 2.
                RaiseEvent GetServerFileListwCheckEnhancedVersion3Completed(Me, New GetServerFileListwCheckEnhancedVersion3CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/GetServerFileListwBackup", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetServerFileListwBackup(ByVal sContract As String, ByVal sRelease As String, ByVal sCompany As String, ByRef sMsg As String) As System.Data.DataSet
            ' This operation takes only four values, with sMsg as the single ByRef parameter. Its
            ' reply layout is the same as GetServerFileListwCheck.
            Dim results() As Object = Me.Invoke("GetServerFileListwBackup", New Object() {sContract, sRelease, sCompany, sMsg})
            ' Overwrites the caller's sMsg with slot 1 of the reply.
            sMsg = CType(results(1),String)
            ' Returns slot 0 as a DataSet, or Nothing if the service returned none.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetServerFileListwBackupAsync(ByVal sContract As String, ByVal sRelease As String, ByVal sCompany As String, ByVal sMsg As String)
            ' The convenience overload with no user state.
            Me.GetServerFileListwBackupAsync(sContract, sRelease, sCompany, sMsg, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetServerFileListwBackupAsync(ByVal sContract As String, ByVal sRelease As String, ByVal sCompany As String, ByVal sMsg As String, ByVal userState As Object)
            ' One cached delegate per operation, created on first use.
            If (Me.GetServerFileListwBackupOperationCompleted Is Nothing) Then
                ' Binds the handler that raises GetServerFileListwBackupCompleted.
                Me.GetServerFileListwBackupOperationCompleted = AddressOf Me.OnGetServerFileListwBackupOperationCompleted
            End If
            ' The argument order is contract, release, company, message, matching the blocking
            ' form.
            Me.InvokeAsync("GetServerFileListwBackup", New Object() {sContract, sRelease, sCompany, sMsg}, Me.GetServerFileListwBackupOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Wraps the completion for GetServerFileListwBackup.
        ''' </summary>
        Private Sub OnGetServerFileListwBackupOperationCompleted(ByVal arg As Object)
            ' If no handlers are attached, the event is skipped silently.
            If (Not (Me.GetServerFileListwBackupCompletedEvent) Is Nothing) Then
                ' Provides typed access to the Results, Error, Cancelled and UserState of the
                ' finished call.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results holds the DataSet at index 0 and the message at index 1.
                RaiseEvent GetServerFileListwBackupCompleted(Me, New GetServerFileListwBackupCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/GetServerFileListFromBackup", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetServerFileListFromBackup(ByVal sContract As String, ByVal sRelease As String, ByVal sCompany As String, ByVal dBackupDate As Date, ByRef sMsg As String) As System.Data.DataSet
            ' dBackupDate is sent by value and is not returned, so only sMsg is updated after the
            ' call.
            Dim results() As Object = Me.Invoke("GetServerFileListFromBackup", New Object() {sContract, sRelease, sCompany, dBackupDate, sMsg})
            ' Slot 1 is the message that replaces the caller's sMsg.
            sMsg = CType(results(1),String)
            ' Slot 0 is the DataSet. The service may return Nothing.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetServerFileListFromBackupAsync(ByVal sContract As String, ByVal sRelease As String, ByVal sCompany As String, ByVal dBackupDate As Date, ByVal sMsg As String)
            ' Forwards every argument and uses Nothing as the user state.
            Me.GetServerFileListFromBackupAsync(sContract, sRelease, sCompany, dBackupDate, sMsg, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetServerFileListFromBackupAsync(ByVal sContract As String, ByVal sRelease As String, ByVal sCompany As String, ByVal dBackupDate As Date, ByVal sMsg As String, ByVal userState As Object)
            ' Lazily creates the completion delegate for GetServerFileListFromBackup.
            If (Me.GetServerFileListFromBackupOperationCompleted Is Nothing) Then
                ' The handler bound here raises GetServerFileListFromBackupCompleted.
                Me.GetServerFileListFromBackupOperationCompleted = AddressOf Me.OnGetServerFileListFromBackupOperationCompleted
            End If
            ' The Date is boxed into the array when this line runs, so the request uses the value
            ' as it was at the call.
            Me.InvokeAsync("GetServerFileListFromBackup", New Object() {sContract, sRelease, sCompany, dBackupDate, sMsg}, Me.GetServerFileListFromBackupOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Delivers the result of the backup-dated file list call as an event.
        ''' </summary>
        Private Sub OnGetServerFileListFromBackupOperationCompleted(ByVal arg As Object)
            ' The event is raised only if a handler is subscribed.
            If (Not (Me.GetServerFileListFromBackupCompletedEvent) Is Nothing) Then
                ' The same cast as in every completion handler of this class.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event args expose the DataSet at index 0 and the message at index 1 of
                ' Results.
                RaiseEvent GetServerFileListFromBackupCompleted(Me, New GetServerFileListFromBackupCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/ReportError", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ReportError(ByVal sCompany As String, ByVal sContract As String, ByVal sRelease As String, ByVal sGuid As String, ByVal sErrorReported As String, ByRef sRtnErr As String) As Short
            ' Unlike the file list calls, the argument order starts with sCompany and then
            ' sContract. Swapping the values at a call site would not be caught, because both are
            ' strings.
            Dim results() As Object = Me.Invoke("ReportError", New Object() {sCompany, sContract, sRelease, sGuid, sErrorReported, sRtnErr})
            ' Slot 1 carries the error text returned by the service.
            sRtnErr = CType(results(1),String)
            ' The Short result comes from slot 0. Option Strict Off allows the conversion to
            ' narrow if the reply holds a wider integer, and a missing value becomes 0.
            Return CType(results(0),Short)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ReportErrorAsync(ByVal sCompany As String, ByVal sContract As String, ByVal sRelease As String, ByVal sGuid As String, ByVal sErrorReported As String, ByVal sRtnErr As String)
            ' The overload without a user state.
            Me.ReportErrorAsync(sCompany, sContract, sRelease, sGuid, sErrorReported, sRtnErr, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ReportErrorAsync(ByVal sCompany As String, ByVal sContract As String, ByVal sRelease As String, ByVal sGuid As String, ByVal sErrorReported As String, ByVal sRtnErr As String, ByVal userState As Object)
            ' Lazily creates the ReportError completion delegate.
            If (Me.ReportErrorOperationCompleted Is Nothing) Then
                ' Binds OnReportErrorOperationCompleted for this proxy instance.
                Me.ReportErrorOperationCompleted = AddressOf Me.OnReportErrorOperationCompleted
            End If
            ' sRtnErr travels as an input only. The text the service returns is read from the
            ' event args.
            Me.InvokeAsync("ReportError", New Object() {sCompany, sContract, sRelease, sGuid, sErrorReported, sRtnErr}, Me.ReportErrorOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises ReportErrorCompleted when the asynchronous report finishes.
        ''' </summary>
        Private Sub OnReportErrorOperationCompleted(ByVal arg As Object)
            ' Without handlers, failures of the report are not surfaced anywhere.
            If (Not (Me.ReportErrorCompletedEvent) Is Nothing) Then
                ' Provides typed access to the completion data.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results(0) is the Short status and Results(1) the returned error text.
                RaiseEvent ReportErrorCompleted(Me, New ReportErrorCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/ReportToWorkflow", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ReportToWorkflow(ByVal sCompany As String, ByVal sContract As String, ByVal sRelease As String, ByVal sGuid As String, ByVal sMessageReported As String, ByRef sRtnErr As String) As Short
            ' It has the same shape as ReportError: company first, then contract, release, guid,
            ' message and the ByRef error text.
            Dim results() As Object = Me.Invoke("ReportToWorkflow", New Object() {sCompany, sContract, sRelease, sGuid, sMessageReported, sRtnErr})
            ' Slot 1 replaces sRtnErr with the service's error text.
            sRtnErr = CType(results(1),String)
            ' Returns the Short status from slot 0, which is 0 if the service sends none.
            Return CType(results(0),Short)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ReportToWorkflowAsync(ByVal sCompany As String, ByVal sContract As String, ByVal sRelease As String, ByVal sGuid As String, ByVal sMessageReported As String, ByVal sRtnErr As String)
            ' Passes a Nothing user state to the full overload.
            Me.ReportToWorkflowAsync(sCompany, sContract, sRelease, sGuid, sMessageReported, sRtnErr, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ReportToWorkflowAsync(ByVal sCompany As String, ByVal sContract As String, ByVal sRelease As String, ByVal sGuid As String, ByVal sMessageReported As String, ByVal sRtnErr As String, ByVal userState As Object)
            ' Lazily creates the ReportToWorkflow completion delegate.
            If (Me.ReportToWorkflowOperationCompleted Is Nothing) Then
                ' Binds the handler that raises ReportToWorkflowCompleted.
                Me.ReportToWorkflowOperationCompleted = AddressOf Me.OnReportToWorkflowOperationCompleted
            End If
            ' Sends the same six-element array as the blocking ReportToWorkflow.
            Me.InvokeAsync("ReportToWorkflow", New Object() {sCompany, sContract, sRelease, sGuid, sMessageReported, sRtnErr}, Me.ReportToWorkflowOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Forwards the finished ReportToWorkflow call to its event.
        ''' </summary>
        Private Sub OnReportToWorkflowOperationCompleted(ByVal arg As Object)
            ' The event is skipped when no handler is attached.
            If (Not (Me.ReportToWorkflowCompletedEvent) Is Nothing) Then
                ' The same typed cast used by each completion handler.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results holds the Short status at index 0 and the error text at index 1.
                RaiseEvent ReportToWorkflowCompleted(Me, New ReportToWorkflowCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/ReportToWorkflowEnhanced", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ReportToWorkflowEnhanced(ByVal sCompany As String, ByVal sContract As String, ByVal sRelease As String, ByVal sGuid As String, ByVal sMessageReported As String, ByRef sRtnErr As String, ByVal sTitle As String, ByVal sHostname As String, ByVal sBuild As String) As Short
            ' sRtnErr sits between sMessageReported and sTitle, so the array must keep that
            ' position even though it is an output.
            Dim results() As Object = Me.Invoke("ReportToWorkflowEnhanced", New Object() {sCompany, sContract, sRelease, sGuid, sMessageReported, sRtnErr, sTitle, sHostname, sBuild})
            ' sRtnErr is still the only ByRef parameter, so it is read from slot 1 despite the
            ' extra inputs.
            sRtnErr = CType(results(1),String)
            ' Slot 0 holds the Short status.
            Return CType(results(0),Short)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ReportToWorkflowEnhancedAsync(ByVal sCompany As String, ByVal sContract As String, ByVal sRelease As String, ByVal sGuid As String, ByVal sMessageReported As String, ByVal sRtnErr As String, ByVal sTitle As String, ByVal sHostname As String, ByVal sBuild As String)
            ' Adds Nothing as the user state and forwards all nine values.
            Me.ReportToWorkflowEnhancedAsync(sCompany, sContract, sRelease, sGuid, sMessageReported, sRtnErr, sTitle, sHostname, sBuild, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ReportToWorkflowEnhancedAsync(ByVal sCompany As String, ByVal sContract As String, ByVal sRelease As String, ByVal sGuid As String, ByVal sMessageReported As String, ByVal sRtnErr As String, ByVal sTitle As String, ByVal sHostname As String, ByVal sBuild As String, ByVal userState As Object)
            ' Lazily creates the ReportToWorkflowEnhanced completion delegate.
            If (Me.ReportToWorkflowEnhancedOperationCompleted Is Nothing) Then
                ' Binds the handler that raises ReportToWorkflowEnhancedCompleted.
                Me.ReportToWorkflowEnhancedOperationCompleted = AddressOf Me.OnReportToWorkflowEnhancedOperationCompleted
            End If
            ' The order matches the blocking form, with sRtnErr sixth.
            Me.InvokeAsync("ReportToWorkflowEnhanced", New Object() {sCompany, sContract, sRelease, sGuid, sMessageReported, sRtnErr, sTitle, sHostname, sBuild}, Me.ReportToWorkflowEnhancedOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises ReportToWorkflowEnhancedCompleted with the call's outcome.
        ''' </summary>
        Private Sub OnReportToWorkflowEnhancedOperationCompleted(ByVal arg As Object)
            ' There is no subscriber check beyond this one, so a result with no handler is
            ' dropped.
            If (Not (Me.ReportToWorkflowEnhancedCompletedEvent) Is Nothing) Then
                ' Typed view of the completion data.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Short status is at Results(0) and the error text at Results(1).
                RaiseEvent ReportToWorkflowEnhancedCompleted(Me, New ReportToWorkflowEnhancedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/ReportToWorkflowSurvey", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ReportToWorkflowSurvey(ByVal sCompany As String, ByVal sContract As String, ByVal sRelease As String, ByVal sGuid As String, ByVal sMessageReported As String, ByRef sRtnErr As String, ByVal sTitle As String, ByVal sHostname As String, ByVal sBuild As String, ByVal iProductionServer As Integer) As Short
            ' Adds iProductionServer as the tenth value, after sBuild. It is an Integer input and
            ' is not returned.
            Dim results() As Object = Me.Invoke("ReportToWorkflowSurvey", New Object() {sCompany, sContract, sRelease, sGuid, sMessageReported, sRtnErr, sTitle, sHostname, sBuild, iProductionServer})
            ' The error text from slot 1 replaces sRtnErr.
            sRtnErr = CType(results(1),String)
            ' Returns the Short status from slot 0, or 0 if the service sends none.
            Return CType(results(0),Short)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ReportToWorkflowSurveyAsync(ByVal sCompany As String, ByVal sContract As String, ByVal sRelease As String, ByVal sGuid As String, ByVal sMessageReported As String, ByVal sRtnErr As String, ByVal sTitle As String, ByVal sHostname As String, ByVal sBuild As String, ByVal iProductionServer As Integer)
            ' Forwards ten values and no user state.
            Me.ReportToWorkflowSurveyAsync(sCompany, sContract, sRelease, sGuid, sMessageReported, sRtnErr, sTitle, sHostname, sBuild, iProductionServer, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ReportToWorkflowSurveyAsync(ByVal sCompany As String, ByVal sContract As String, ByVal sRelease As String, ByVal sGuid As String, ByVal sMessageReported As String, ByVal sRtnErr As String, ByVal sTitle As String, ByVal sHostname As String, ByVal sBuild As String, ByVal iProductionServer As Integer, ByVal userState As Object)
            ' Lazily creates the ReportToWorkflowSurvey completion delegate.
            If (Me.ReportToWorkflowSurveyOperationCompleted Is Nothing) Then
                ' Binds the handler that raises ReportToWorkflowSurveyCompleted.
                Me.ReportToWorkflowSurveyOperationCompleted = AddressOf Me.OnReportToWorkflowSurveyOperationCompleted
            End If
            ' Same argument array as the blocking survey call.
            Me.InvokeAsync("ReportToWorkflowSurvey", New Object() {sCompany, sContract, sRelease, sGuid, sMessageReported, sRtnErr, sTitle, sHostname, sBuild, iProductionServer}, Me.ReportToWorkflowSurveyOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Delivers the survey report result through its own event.
        ''' </summary>
        Private Sub OnReportToWorkflowSurveyOperationCompleted(ByVal arg As Object)
            ' The event is raised only when a handler exists.
            If (Not (Me.ReportToWorkflowSurveyCompletedEvent) Is Nothing) Then
                ' Typed access to the completion fields.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results(0) is the Short status and Results(1) the error text.
                RaiseEvent ReportToWorkflowSurveyCompleted(Me, New ReportToWorkflowSurveyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/GetDevices", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDevices(ByVal sCompany As String, ByVal scontract As String) As System.Data.DataSet
            ' No parameter is ByRef, so the reply has a single slot. The lowercase scontract is
            ' only a parameter name and does not change the order of values sent.
            Dim results() As Object = Me.Invoke("GetDevices", New Object() {sCompany, scontract})
            ' Returns the DataSet from slot 0, or Nothing if the service returns none.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetDevicesAsync(ByVal sCompany As String, ByVal scontract As String)
            ' The overload without a user state.
            Me.GetDevicesAsync(sCompany, scontract, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetDevicesAsync(ByVal sCompany As String, ByVal scontract As String, ByVal userState As Object)
            ' Lazily creates the GetDevices completion delegate.
            If (Me.GetDevicesOperationCompleted Is Nothing) Then
                ' Binds the handler that raises GetDevicesCompleted.
                Me.GetDevicesOperationCompleted = AddressOf Me.OnGetDevicesOperationCompleted
            End If
            ' Sends company, then contract, in the same order as the blocking form.
            Me.InvokeAsync("GetDevices", New Object() {sCompany, scontract}, Me.GetDevicesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetDevicesCompleted when the device list call finishes.
        ''' </summary>
        Private Sub OnGetDevicesOperationCompleted(ByVal arg As Object)
            ' Without a subscriber, the device list result is discarded.
            If (Not (Me.GetDevicesCompletedEvent) Is Nothing) Then
                ' The same cast pattern as the other completion handlers.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results has one slot, the DataSet at index 0.
                RaiseEvent GetDevicesCompleted(Me, New GetDevicesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WSProductUpdater/Service1/AddDevice", RequestNamespace:="http://tempuri.org/WSProductUpdater/Service1", ResponseNamespace:="http://tempuri.org/WSProductUpdater/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddDevice(ByVal sDevice As String, ByVal sCompany As String, ByVal scontract As String) As String
            ' The device value goes first, then company and contract. The reply has one slot
            ' because there are no ByRef parameters.
            Dim results() As Object = Me.Invoke("AddDevice", New Object() {sDevice, sCompany, scontract})
            ' Returns the service's string from slot 0. A missing value becomes Nothing.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub AddDeviceAsync(ByVal sDevice As String, ByVal sCompany As String, ByVal scontract As String)
            ' Forwards the three inputs with a Nothing user state.
            Me.AddDeviceAsync(sDevice, sCompany, scontract, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AddDeviceAsync(ByVal sDevice As String, ByVal sCompany As String, ByVal scontract As String, ByVal userState As Object)
            ' Lazily creates the AddDevice completion delegate on first use.
            If (Me.AddDeviceOperationCompleted Is Nothing) Then
                ' Binds OnAddDeviceOperationCompleted, which receives the result of the
                ' asynchronous AddDevice call.
                Me.AddDeviceOperationCompleted = AddressOf Me.OnAddDeviceOperationCompleted
            End If
            ' Sends the same three-value array as the blocking AddDevice. The resulting string is
            ' delivered through the completion callback.
            Me.InvokeAsync("AddDevice", New Object() {sDevice, sCompany, scontract}, Me.AddDeviceOperationCompleted, userState)
        End Sub
        
    End Class
    
End Namespace
