' Holds process-wide settings in public module fields and builds SQL Server and HANA connection
' strings that embed a fixed database login. The fields are plain globals with no locking,
' readable and writable from any code in the project.
Imports System.Data.SqlClient

Module ModGlbVars
    Public g_sPassedInLicensePassword As String = ""
    Public g_sFenbenexInternalPassword As String = "<internal-password>"
    Public c_bDebugMode As Boolean = False
    ' Precision
    Public g_bUseCustomPrecision As Boolean = False
    Public g_iDecimalPlacesForQtyTrx As Short = 4
    ' Save program folder path for external software to udpdate cloud url
    Public g_sLocalPath As String = ""
    ' Write exception to error log
    Public g_bWriteErrorLog As Boolean = True
    ''' <summary>
    ''' Example: server "srv", database "db", blank application and host names, and pooling on give
    ''' data source, initial catalog, the fixed user and password, persist security info and
    ''' LANGUAGE=us_english, then pooling=true. A blank name drops its whole key.
    ''' </summary>
    Public Function BuildConnectionString(ByVal sServer As String, ByVal sDatabase As String, ByVal sApplicationName As String, ByVal sHostName As String, ByVal bUsePooling As Boolean) As String
        Dim sConnectionString As String = "data source=" & sServer & ";initial catalog=" & sDatabase
        sConnectionString &= ";user id=FenbeNexUser;password=<password>"
        If sApplicationName.Trim <> "" Then
            sConnectionString &= ";Application Name=" & sApplicationName
        End If

        sConnectionString &= ";persist security info = true;LANGUAGE=us_english"

        If sHostName.Trim <> "" Then
            sConnectionString &= ";Workstation ID =" & sHostName
        End If

        ' Enable or disable Connection Pooling
        If bUsePooling = True Then
            sConnectionString &= ";pooling=true"
        Else
            sConnectionString &= ";pooling=false"
        End If
        Return sConnectionString
    End Function
    ''' <summary>
    ''' Only the server name and the fixed login go into this string; the database, application,
    ''' host and pooling arguments do not affect it.
    ''' </summary>
    Public Function BuildConnectionStringHANA(ByVal sServer As String, ByVal sDatabase As String, ByVal sApplicationName As String, ByVal sHostName As String, ByVal bUsePooling As Boolean) As String
        Dim sConnectionString As String = "Server=" & sServer
        sConnectionString &= ";UserID=FenbeNexUser;Password=<password>"

        Return sConnectionString
    End Function
    Public Function CallAppRoleSecurityConnection_NotUsed(ByRef coAdoConnection As SqlConnection, ByRef sRtnErrMsg As String) As Integer
        Try
            ' ClearPool discards pooled connections for this connection's string, and the
            ' close-then-open forces a fresh connection. Success falls through with the Integer
            ' default 0.
            SqlConnection.ClearPool(coAdoConnection)
            If coAdoConnection.State = ConnectionState.Closed Then
                coAdoConnection.Open()
            Else
                coAdoConnection.Close()
                coAdoConnection.Open()
            End If
        Catch err As Exception
            sRtnErrMsg = err.Message
            Return -1
        End Try
    End Function

End Module
