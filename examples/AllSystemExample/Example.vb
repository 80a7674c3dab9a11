''' <summary>
''' An example caller of Fenbenex.AllSystem (003). It opens the Fenbenex database on SAP HANA through
''' ConnectionInfo, reads the server's version through the connection's cSqlProcessor, writes what it
''' did to a log through LogFile, and then shows the library's screens with it: frmAbout (server version
''' and build), frmLogFile (the log) and, where the open or the licence read reported an error,
''' frmErrorMessage through ShowErrorScreen.
''' Start: AllSystemExample.exe [host [port]]; without them the HANA server is localhost, port 30015.
''' The library logs in to the Fenbenex database with its own user; the host and port are all it needs.
''' </summary>
Module Example

    Private Const TITLE As String = "AllSystem Example"
    Private Const LOG_NAME As String = "AllSystemExample.log"

    Sub Main(asArgs As String())
        Application.EnableVisualStyles()
        Dim sServer As String = If(asArgs.Length > 0, asArgs(0), "localhost")
        Dim sPort As String = If(asArgs.Length > 1, asArgs(1), "30015")
        Dim oConnection As New ConnectionInfo
        Dim oLog As New LogFile
        Dim sErr As String = ""

        oLog.DeleteLogFile(LOG_NAME)
        oLog.WriteToLogFile(LOG_NAME, Now & "  Opening the Fenbenex database on " & sServer & ":" & sPort)
        If oConnection.OpenConnectionForFenbenexDbHANA(sServer, sPort, sPort, False, sErr) <> 0 Then
            oLog.WriteToLogFile(LOG_NAME, Now & "  " & sErr)
            oConnection.ErrorObject.UserFriendlyErrorMessage = "The Fenbenex database on " & sServer & ":" & sPort & " could not be opened."
            oConnection.ShowErrorScreen(sErr, TITLE)
            Return
        End If
        ' An open that succeeds still reports what the licence read found wrong.
        Dim sLicenceErr As String = sErr
        oLog.WriteToLogFile(LOG_NAME, Now & "  Opened " & oConnection.Database & " on " & oConnection.Server)
        If sLicenceErr <> "" Then oLog.WriteToLogFile(LOG_NAME, Now & "  Licence: " & sLicenceErr)

        ' HANA gives its version as version.build, e.g. 2.00.059.00.1636014262.
        Dim oVersion As Object = Nothing
        Using oCmd As New SqlCommand("SELECT VERSION FROM SYS.M_DATABASE")
            If oConnection.SqlProcessor.ReturnSingleValue(oCmd, False, oVersion, sErr) <> 0 Then oVersion = ""
        End Using
        Dim sVersion As String = If(oVersion, "").ToString()
        Dim iDot As Integer = sVersion.LastIndexOf("."c)
        oLog.WriteToLogFile(LOG_NAME, Now & "  Server version: " & If(sVersion = "", sErr, sVersion))

        Using fAbout As New frmAbout
            fAbout.Connection(oConnection)
            fAbout.ServerVersion = If(iDot > 0, sVersion.Substring(0, iDot), sVersion)
            fAbout.ServerBuild = If(iDot > 0, sVersion.Substring(iDot + 1), "")
            fAbout.SetFormValues(TITLE, Application.ExecutablePath)
            fAbout.ShowDialog()
        End Using
        oLog.ShowLogFile(LOG_NAME, TITLE & " log")
        If sLicenceErr <> "" Then
            oConnection.ErrorObject.UserFriendlyErrorMessage = "No Fenbenex licence was found on this server."
            oConnection.ShowErrorScreen(sLicenceErr, TITLE)
        End If
        oConnection.CloseFenbenexConnection(TrxEnums.TransactionAction.Commit, sErr)
    End Sub

End Module
