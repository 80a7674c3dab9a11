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
    End Class
End Namespace
