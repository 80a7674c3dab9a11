''' <summary>
''' ADConversion under the name the version 5 project conversion (frmMain.10) uses for SAP HANA
''' companies.
''' </summary>
Public Class ADConversionHANA
    Inherits ADConversion

    Public Sub New(ByVal sDatabase As String, ByVal eERPSystemType As ERPSystemType)
        MyBase.New(sDatabase, eERPSystemType)
    End Sub
End Class
