Option Strict Off
Option Explicit On

Namespace com.fenbenex.updater
    
    ''' <summary>
    ''' One handler type per operation of ProductUpdater, in the order of its operations; each takes
    ''' that operation's CompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetDeviceFileListCompletedEventHandler(ByVal sender As Object, ByVal e As GetDeviceFileListCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetFileCompletedEventHandler(ByVal sender As Object, ByVal e As GetFileCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetUpdaterFileCompletedEventHandler(ByVal sender As Object, ByVal e As GetUpdaterFileCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ReturnBackupListCompletedEventHandler(ByVal sender As Object, ByVal e As ReturnBackupListCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetPointerCompletedEventHandler(ByVal sender As Object, ByVal e As GetPointerCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CreateFilesCompletedEventHandler(ByVal sender As Object, ByVal e As CreateFilesCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CreateFileCompletedEventHandler(ByVal sender As Object, ByVal e As CreateFileCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub RemoveGuidFolderCompletedEventHandler(ByVal sender As Object, ByVal e As RemoveGuidFolderCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ChunkFileCompletedEventHandler(ByVal sender As Object, ByVal e As ChunkFileCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetFileCompressedCompletedEventHandler(ByVal sender As Object, ByVal e As GetFileCompressedCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetFilewTypeCompletedEventHandler(ByVal sender As Object, ByVal e As GetFilewTypeCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetLicenseCompletedEventHandler(ByVal sender As Object, ByVal e As GetLicenseCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetLicenseNewCompletedEventHandler(ByVal sender As Object, ByVal e As GetLicenseNewCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetLicenseTypeCompletedEventHandler(ByVal sender As Object, ByVal e As GetLicenseTypeCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetServerFileListCompletedEventHandler(ByVal sender As Object, ByVal e As GetServerFileListCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetServerFileListNewCompletedEventHandler(ByVal sender As Object, ByVal e As GetServerFileListNewCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetServerFileListNewEnhancedCompletedEventHandler(ByVal sender As Object, ByVal e As GetServerFileListNewEnhancedCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetServerFileListwCheckCompletedEventHandler(ByVal sender As Object, ByVal e As GetServerFileListwCheckCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetServerFileListwCheckEnhancedCompletedEventHandler(ByVal sender As Object, ByVal e As GetServerFileListwCheckEnhancedCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetServerFileListwCheckEnhancedVersion2CompletedEventHandler(ByVal sender As Object, ByVal e As GetServerFileListwCheckEnhancedVersion2CompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CheckProlongationCompletedEventHandler(ByVal sender As Object, ByVal e As CheckProlongationCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetServerFileListwCheckEnhancedVersion3CompletedEventHandler(ByVal sender As Object, ByVal e As GetServerFileListwCheckEnhancedVersion3CompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetServerFileListwBackupCompletedEventHandler(ByVal sender As Object, ByVal e As GetServerFileListwBackupCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetServerFileListFromBackupCompletedEventHandler(ByVal sender As Object, ByVal e As GetServerFileListFromBackupCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ReportErrorCompletedEventHandler(ByVal sender As Object, ByVal e As ReportErrorCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ReportToWorkflowCompletedEventHandler(ByVal sender As Object, ByVal e As ReportToWorkflowCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ReportToWorkflowEnhancedCompletedEventHandler(ByVal sender As Object, ByVal e As ReportToWorkflowEnhancedCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ReportToWorkflowSurveyCompletedEventHandler(ByVal sender As Object, ByVal e As ReportToWorkflowSurveyCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetDevicesCompletedEventHandler(ByVal sender As Object, ByVal e As GetDevicesCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub AddDeviceCompletedEventHandler(ByVal sender As Object, ByVal e As AddDeviceCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CheckDeviceCompletedEventHandler(ByVal sender As Object, ByVal e As CheckDeviceCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CheckUpdaterRenewCompletedEventHandler(ByVal sender As Object, ByVal e As CheckUpdaterRenewCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetUpdaterRenewCompletedEventHandler(ByVal sender As Object, ByVal e As GetUpdaterRenewCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CheckSAPUpdaterRenewCompletedEventHandler(ByVal sender As Object, ByVal e As CheckSAPUpdaterRenewCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CheckSAPHANAUpdaterRenewCompletedEventHandler(ByVal sender As Object, ByVal e As CheckSAPHANAUpdaterRenewCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetSAPUpdaterRenewCompletedEventHandler(ByVal sender As Object, ByVal e As GetSAPUpdaterRenewCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetSAPHANAUpdaterRenewCompletedEventHandler(ByVal sender As Object, ByVal e As GetSAPHANAUpdaterRenewCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CheckUpdaterCompletedEventHandler(ByVal sender As Object, ByVal e As CheckUpdaterCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetUpdaterCompletedEventHandler(ByVal sender As Object, ByVal e As GetUpdaterCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CheckSAPUpdaterCompletedEventHandler(ByVal sender As Object, ByVal e As CheckSAPUpdaterCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CheckSAPHANAUpdaterCompletedEventHandler(ByVal sender As Object, ByVal e As CheckSAPHANAUpdaterCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetSAPUpdaterCompletedEventHandler(ByVal sender As Object, ByVal e As GetSAPUpdaterCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetSAPHANAUpdaterCompletedEventHandler(ByVal sender As Object, ByVal e As GetSAPHANAUpdaterCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetUploadFileListCompletedEventHandler(ByVal sender As Object, ByVal e As GetUploadFileListCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub UploadItemCompletedEventHandler(ByVal sender As Object, ByVal e As UploadItemCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetParentListCompletedEventHandler(ByVal sender As Object, ByVal e As GetParentListCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub UploadLocChangeCompletedEventHandler(ByVal sender As Object, ByVal e As UploadLocChangeCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub InsertNewItemCompletedEventHandler(ByVal sender As Object, ByVal e As InsertNewItemCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetItemReleaseFileCompletedEventHandler(ByVal sender As Object, ByVal e As GetItemReleaseFileCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CheckOutItemCompletedEventHandler(ByVal sender As Object, ByVal e As CheckOutItemCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetItemListCompletedEventHandler(ByVal sender As Object, ByVal e As GetItemListCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetVersionCompletedEventHandler(ByVal sender As Object, ByVal e As GetVersionCompletedEventArgs)
End Namespace
