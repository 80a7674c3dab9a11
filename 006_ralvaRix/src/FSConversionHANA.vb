''' <summary>
''' FSConversion under the name the version 5 project conversion (frmMain.10) and FSExportFormHANA
''' use for SAP HANA companies.
''' </summary>
Public Class FSConversionHANA
    Inherits FSConversion

    Public Sub New(ByVal sDatabase As String, ByVal eERPSystemType As ERPSystemType)
        MyBase.New(sDatabase, eERPSystemType)
    End Sub
End Class
