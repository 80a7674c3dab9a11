''' <summary>
''' Wraps the SAP Business One DI API general service so a caller can write one record to a
''' user-defined object table. The calls go in this order: set SAPCompany, call TableName, call
''' SetProperty once per field, then call AddRecord or UpdateRecord. The company service, general
''' service and general data objects stay in fields between calls, so each step works on the object
''' the step before it prepared. Every method returns 0 on success, which is the unassigned Integer
''' function default, and returns -1 on an exception, with the message passed back through sRtnErr.
''' </summary>
Public Class cSAPUserTables
    Private c_oGeneralService As SAPbobsCOM.GeneralService
    Private c_oGeneralData As SAPbobsCOM.GeneralData
    Private c_oGeneralParams As SAPbobsCOM.GeneralDataParams

    Private c_oSAPCompany As SAPbobsCOM.Company
    Private c_oCompanyService As SAPbobsCOM.CompanyService

    Public Property SAPCompany As SAPbobsCOM.Company
        Get
            Return c_oSAPCompany
        End Get
        Set(value As SAPbobsCOM.Company)
            c_oSAPCompany = value
            ' The company service is cached here, so SAPCompany must be set before TableName can
            ' resolve a service.
            c_oCompanyService = c_oSAPCompany.GetCompanyService
        End Set
    End Property

    Public Function TableName(ByVal sTableName As String, ByRef sRtnErr As String) As Integer
        Try
            c_oGeneralService = c_oCompanyService.GetGeneralService(sTableName)
            ' Each call builds a fresh GeneralData, so any fields set before switching tables are
            ' dropped and must be set again.
            c_oGeneralData = c_oGeneralService.GetDataInterface(SAPbobsCOM.GeneralServiceDataInterfaces.gsGeneralData)
        Catch ex As Exception
            TableName = -1
            sRtnErr = ex.Message
        End Try
    End Function

    Public Function SetProperty(ByVal sPropertyName As String, ByVal sValue As String, ByRef sRtnErr As String) As Integer
        Try
            c_oGeneralData.SetProperty(sPropertyName, sValue)
        Catch ex As Exception
            SetProperty = -1
            sRtnErr = ex.Message
        End Try
    End Function

    Public Function AddRecord(ByRef sDocEntry As String, ByRef sRtnErr As String) As Integer
        Try
            System.Diagnostics.Debug.WriteLine(c_oGeneralData.ToXMLString)
            c_oGeneralParams = c_oGeneralService.Add(c_oGeneralData)
            sDocEntry = c_oGeneralParams.GetProperty("DocEntry")
        Catch ex As Exception
            AddRecord = -1
            sRtnErr = ex.Message
        End Try
    End Function
    Public Function UpdateRecord(ByRef sDocEntry As String, ByRef sRtnErr As String) As Integer
        Try
            c_oGeneralService.Update(c_oGeneralData)
        Catch ex As Exception
            UpdateRecord = -1
            sRtnErr = ex.Message
        End Try
    End Function

End Class
