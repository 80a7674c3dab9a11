''' <summary>
''' Holds the text settings that identify a HANA server, its tenant and their ports.
''' </summary>
Public Class HANAServerParameters

    Public Property ServerName() As String
    Public Property ServerPort() As String
    Public Property SLDPort() As String
    Public Property TenantName() As String
    Public Property TenantPort() As String

End Class
