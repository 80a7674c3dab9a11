' A SOAP client proxy that derives from SoapHttpClientProtocol and exposes the remote updater
' service's operations as calls and completion events. The constructor takes the endpoint address
' from application settings and assigns it through the shadowed Url property, so the credential
' logic runs from the first assignment. Url and UseDefaultCredentials both shadow the base
' properties and share the useDefaultCredentialsSetExplicitly flag. Together they keep default
' credentials on for a local file system endpoint, and drop them again when the endpoint later
' moves elsewhere, unless a caller chose the credential setting itself.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace com.fenbenex.updater
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ProductUpdaterSoap", [Namespace]:="http://tempuri.org/WSProductUpdater/Service1")>  _
    Partial Public Class ProductUpdater
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each of these SendOrPostCallback fields is named after one remote operation.
        ''' SendOrPostCallback is the delegate type used to post a completion back to a
        ''' synchronization context. The code shown here declares these fields but never assigns
        ''' them.
        ''' </summary>
        Private GetDeviceFileListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetFileOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetUpdaterFileOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ReturnBackupListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetPointerOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CreateFilesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CreateFileOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RemoveGuidFolderOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ChunkFileOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetFileCompressedOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetFilewTypeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetLicenseOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetLicenseNewOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetLicenseTypeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetServerFileListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetServerFileListNewOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetServerFileListNewEnhancedOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetServerFileListwCheckOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetServerFileListwCheckEnhancedOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetServerFileListwCheckEnhancedVersion2OperationCompleted As System.Threading.SendOrPostCallback
        
        Private CheckProlongationOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetServerFileListwCheckEnhancedVersion3OperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetServerFileListwBackupOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetServerFileListFromBackupOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ReportErrorOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ReportToWorkflowOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ReportToWorkflowEnhancedOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ReportToWorkflowSurveyOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetDevicesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AddDeviceOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CheckDeviceOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CheckUpdaterRenewOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetUpdaterRenewOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CheckSAPUpdaterRenewOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CheckSAPHANAUpdaterRenewOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetSAPUpdaterRenewOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetSAPHANAUpdaterRenewOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CheckUpdaterOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetUpdaterOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CheckSAPUpdaterOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CheckSAPHANAUpdaterOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetSAPUpdaterOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetSAPHANAUpdaterOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetUploadFileListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UploadItemOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This flag is True once a caller has decided the credential setting, or once the endpoint
        ''' was not local at construction. While it is False, the Url setter may switch default
        ''' credentials off on its own.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            ' The base constructor runs first so that the Url assignment below goes through the
            ' shadowed setter with the base state already set up.
            MyBase.New
            ' This assignment uses Me.Url rather than MyBase.Url, so the local-to-remote
            ' credential check also applies to this first address.
            Me.Url = Global.ralvaRix.My.MySettings.Default.ralvaRix_com_fenbenex_updater_ProductUpdater
            ' For a local file system endpoint, default credentials are turned on, but the flag is
            ' left False. A later move to a remote Url can then undo the setting automatically.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For any other endpoint, the setting is treated as already decided. After this,
                ' the Url setter never clears default credentials for this instance.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so that changing the endpoint can also reset the credential mode;
        ''' reads pass straight through to the base value.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three tests must hold. For example, with a local old address, the flag still
                ' False, and a new address that is not local, the result is UseDefaultCredentials
                ' = False. If the caller had set UseDefaultCredentials, or the old address was not
                ' local, the credentials are left untouched.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' The write goes to MyBase on purpose. Going through Me.UseDefaultCredentials
                    ' would set the flag to True and disable this automatic reset for all later
                    ' Url changes.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The base Url is replaced only after the check, because the check must read the
                ' old address in MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property so that any caller assignment is recorded as an explicit
        ''' choice.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Any assignment counts as explicit, including False. From then on, the Url setter
                ' no longer changes the credential mode, whatever addresses follow.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event GetDeviceFileListCompleted As GetDeviceFileListCompletedEventHandler
        
        '''<remarks/>
        Public Event GetFileCompleted As GetFileCompletedEventHandler
        
        '''<remarks/>
        Public Event GetUpdaterFileCompleted As GetUpdaterFileCompletedEventHandler
        
        '''<remarks/>
        Public Event ReturnBackupListCompleted As ReturnBackupListCompletedEventHandler
        
        '''<remarks/>
        Public Event GetPointerCompleted As GetPointerCompletedEventHandler
        
        '''<remarks/>
        Public Event CreateFilesCompleted As CreateFilesCompletedEventHandler
        
        '''<remarks/>
        Public Event CreateFileCompleted As CreateFileCompletedEventHandler
        
        '''<remarks/>
        Public Event RemoveGuidFolderCompleted As RemoveGuidFolderCompletedEventHandler
        
        '''<remarks/>
        Public Event ChunkFileCompleted As ChunkFileCompletedEventHandler
        
        '''<remarks/>
        Public Event GetFileCompressedCompleted As GetFileCompressedCompletedEventHandler
        
        '''<remarks/>
        Public Event GetFilewTypeCompleted As GetFilewTypeCompletedEventHandler
        
        '''<remarks/>
        Public Event GetLicenseCompleted As GetLicenseCompletedEventHandler
        
        '''<remarks/>
        Public Event GetLicenseNewCompleted As GetLicenseNewCompletedEventHandler
        
    End Class
    
End Namespace
