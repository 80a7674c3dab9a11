''' <summary>
''' FSConversion under the name the version 5 project conversion (frmMain.10) and FSExportFormHANA
''' use for SAP HANA companies: its reads and writes go to the company's HANA schema, and its
''' backups are exported by FSExportFormHANA.
''' </summary>
Public Class FSConversionHANA
    Inherits FSConversion

    Public Sub New(ByVal sDatabase As String, ByVal eERPSystemType As ERPSystemType)
        MyBase.New(sDatabase, eERPSystemType)
    End Sub

    Protected Overrides Function GetOneValuewDB(ByVal sSQL As String, ByVal sCatalog As String) As String
        Return SQLControl.GetOneValuewDBODBC(sSQL, sCatalog)
    End Function

    Protected Overrides Function GetDataSetwDB(ByVal sSQL As String, ByVal sCatalog As String) As DataSet
        Return SQLControl.GetDataSetwDBODBC(sSQL, sCatalog)
    End Function

    Protected Overrides Function ExecuteSQLwDB(ByVal CMD As SqlClient.SqlCommand, ByVal sCatalog As String, ByVal vFileName As String) As String
        Return SQLControl.ExecuteSQLwDBODBC(CMD, sCatalog, vFileName)
    End Function

    Protected Overrides Function ExportForm(ByVal sFilename As String, ByVal oWsProcessForm As WsProcessForm, ByRef sRtnErrMsg As String) As Integer
        Return New FSExportFormHANA(c_sDatabase, c_eERPSystemType).ExportForm(sFilename, oWsProcessForm, sRtnErrMsg)
    End Function
End Class
