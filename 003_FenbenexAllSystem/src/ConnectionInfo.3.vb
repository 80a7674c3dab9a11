' Keeps the connection state for an SAP Business One company and the local database. The
' SAPParameters and SAPHanaParameters overloads store server, database, credentials and system
' type in the c_ fields. They also detect the SQL Server version or open HANA connections, and
' reset the shared g_oSAPCompany object. CloseFenbenexConnection then ends whatever transaction is
' open, on the DI API side and on the SQL or HANA side, and writes a log row for it. DisconnectSAP
' drops the DI API session only when no DI API transaction remains, and shared helpers map between
' the DI API server-type enum and the local SAPDBType enum.
Imports DevExpress.XtraEditors
Imports SAPbobsCOM
Imports System.Data.SqlClient
Imports System.DirectoryServices
Imports Fenbenex.AllSystem.TrxEnums
Imports Fenbenex.Common

Partial Public Class ConnectionInfo
    Implements IDisposable


    ''' <summary>
    ''' Replaces the single wsCompaniesUpdater row whose contract is 'AUTO' with one holding
    ''' sNewValue as text, so 3 is stored as "3". Returns -1 when either statement fails. On success
    ''' it reaches End Function without a Return, which gives the Integer default 0.
    ''' </summary>
    Public Function SetWSCompaniesUpdater(ByVal sNewValue As Short, ByRef sRtnErrMsg As String) As Integer
        Dim sSQL As String

        ' One command object serves both statements: it first runs the delete, then its text is
        ' swapped for the insert.
        Using oSqlCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand("delete from wsCompaniesUpdater where Contract = 'AUTO'")
            Dim intRtnValue As Integer = 0

            ' The delete and the insert are separate ProcessSQL calls, so the delete stays in
            ' effect even when the insert then returns an error.
            intRtnValue = g_oSQLMacLockProcessor.ProcessSQL(oSqlCommand, False, sRtnErrMsg)
            If intRtnValue <> 0 Then
                Return -1
            End If

            sSQL = "Insert into wsCompaniesUpdater (contract, CompanyDB) " &
                    "values('AUTO',  @CompanyDB)"

            oSqlCommand.CommandText = sSQL
            ' The parameter is added only after the delete has run, so the parameterless delete
            ' never carries it.
            oSqlCommand.Parameters.AddWithValue("@CompanyDB", sNewValue.ToString.Trim)
            intRtnValue = g_oSQLMacLockProcessor.ProcessSQL(oSqlCommand, False, sRtnErrMsg)
            If intRtnValue <> 0 Then
                Return -1
            End If
        End Using
    End Function

    ''' <summary>
    ''' Fetches the 'AUTO' row through ReturnSingleRow, which fills drRtnDataRow and bRtnFound
    ''' through the ByRef arguments. Returns -1 on a failed lookup, or the Integer default 0 when
    ''' the end of the function is reached.
    ''' </summary>
    Public Function GetWSCompaniesUpdater(ByRef bRtnFound As Boolean, ByRef drRtnDataRow As DataRow, ByRef sRtnErrMsg As String) As Integer
        Using oSqlCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand("Select * from wsCompaniesUpdater where contract = 'AUTO'")
            Dim intRtnValue As Integer = 0

            intRtnValue = g_oSQLMacLockProcessor.ReturnSingleRow(oSqlCommand, False, drRtnDataRow, bRtnFound, sRtnErrMsg)
            If intRtnValue <> 0 Then
                Return -1
            End If
        End Using
    End Function

    ''' <summary>
    ''' Called from CloseFenbenexConnection before the main transaction is ended.
    ''' </summary>
    Private Function CleanUpMacLock(ByRef sRtnErrMsg As String) As Integer
        '************************************************************************************************************************
        'Return values:
        'Returns the number of deleted mac locks
        '-1 = An error occurred, check sRtnErrMsg for the error message
        '************************************************************************************************************************
        Dim intNumOfDeletedMacLocks As Integer = 0

        Try

            ' Hands this ConnectionInfo to the mac-lock item before the delete, so the delete has
            ' a connection to work with.
            g_oMacLockItem.Connection(Me)
            intNumOfDeletedMacLocks = g_oMacLockItem.DeleteAllForUsedSessionId(sRtnErrMsg)

            'Close the mac lock connection.
            Try
                ' Errors from closing are swallowed so that a count already obtained is still
                ' returned. CloseFenbenexConnection closes this connection a second time, likewise
                ' ignoring errors.
                g_oSQLMacLockConnection.Close()
            Catch ex As Exception

            End Try

            Return intNumOfDeletedMacLocks

        Catch ex As Exception
            sRtnErrMsg = "CleanUpMacLock:" & ex.Message
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Each branch runs only for its system type, and any other system type falls through to return
    ''' 0. The Finally block runs on every path, including the early return when SAP is not
    ''' connected, so HANA resources are released even then.
    ''' </summary>
    Public Function CloseFenbenexConnection(ByVal TransactionAction As TrxEnums.TransactionAction, ByRef sRtnErrMsg As String) As Integer
        '*************************************************************************************************************************
        'Purpose:   Close any open db connections to the fenbenex db.
        '           Also close any connections to SAP and tie off any open transactions to SAP.
        'Inputs:    TransactionAction - Commit or Rollback (to commit or rollback a transaction that was opened earlier to SAP
        'Outputs:   sRtnErrMsg (the return error message)
        'Returns:
        '   0  - Success
        '   -1 - an error occurred
        '*************************************************************************************************************************
        Dim trCommon As New TrxCommon

        Try

            ' Only the SqlCompact system type uses the local fenbenex connection, the mac lock
            ' cleanup and the commit/rollback of g_oSQLTransaction here.
            If c_SystemType = TrxEnums.SystemType.SqlCompact Then

                Dim sSQLError As String = ""

                'Close all connections.
                'If they did a begin trans... do a rollback.
                If g_oSQLConnection.State = ConnectionState.Closed Then
                Else
                    ' The flag is cleared before any closing step, so it reads False even if a
                    ' later step fails.
                    c_bFullyQualifiedConnectionOpen = False

                    'close all local SQL Connections to the fenbenex db.
                    Dim intRtnValue As Integer = 0

                    'Close the mac lock connection.
                    'Let's first do a roll cleanup on all stale mac locks.
                    intRtnValue = CleanUpMacLock(sRtnErrMsg)
                    ' A failed cleanup is reported as -1 only after the transaction has been
                    ' ended and g_oSQLConnection closed below.

                    Try
                        ' Any error from this close is ignored so that the transaction is still
                        ' ended below.
                        g_oSQLMacLockConnection.Close()
                    Catch ex As Exception

                    End Try

                    'close/end the trans.
                    Try
                        'Only close the transaction and not a non-dispensed transaction
                        If g_oSQLTransaction IsNot Nothing AndAlso g_oSQLTransaction.Connection IsNot DBNull.Value AndAlso g_oSQLTransaction.Connection IsNot Nothing Then
                            ' Commit and Rollback each write a log row through ErrorLog, so a
                            ' successful commit is recorded too.
                            Select Case TransactionAction
                                Case TrxEnums.TransactionAction.Commit
                                    g_oSQLTransaction.Commit()
                                    g_oSQLTransaction.Dispose()
                                    With ErrorLog
                                        .ClassName = "ConnectionInfo"
                                        .ErrorMessage = ""
                                        .ExtraInfo = "Transaction committed"
                                        .ObjectName = "AllSystem"
                                        .OrderNo = ""
                                        .ItemNo = ""
                                        .ProcedureName = "CloseFenbenexConnection"
                                        .SqlStatement = ""
                                        .TrxDate = Now
                                        .TrxQty = 0
                                        .Line_no = 0
                                        .Insert(sSQLError)
                                    End With

                                Case TrxEnums.TransactionAction.Rollback
                                    g_oSQLTransaction.Rollback()
                                    g_oSQLTransaction.Dispose()
                                    With ErrorLog
                                        .ClassName = "ConnectionInfo"
                                        .ErrorMessage = ""
                                        .ExtraInfo = "Transaction ROLLED BACK!!"
                                        .ObjectName = "AllSystem"
                                        .OrderNo = ""
                                        .ItemNo = ""
                                        .ProcedureName = "CloseFenbenexConnection"
                                        .SqlStatement = ""
                                        .TrxDate = Now
                                        .TrxQty = 0
                                        .Line_no = 0
                                        .Insert(sSQLError)
                                    End With
                                ' Any action other than Commit or Rollback is treated as a
                                ' rollback.
                                Case Else
                                    g_oSQLTransaction.Rollback()
                                    g_oSQLTransaction.Dispose()
                                    With ErrorLog
                                        .ClassName = "ConnectionInfo"
                                        .ErrorMessage = ""
                                        .ExtraInfo = "Transaction ROLLED BACK!!"
                                        .ObjectName = "AllSystem"
                                        .OrderNo = ""
                                        .ItemNo = ""
                                        .ProcedureName = "CloseFenbenexConnection"
                                        .SqlStatement = ""
                                        .TrxDate = Now
                                        .TrxQty = 0
                                        .Line_no = 0
                                        .Insert(sSQLError)
                                    End With
                            End Select
                        End If

                    Catch ex As Exception
                        ' This replaces any message left by CleanUpMacLock, so when both steps
                        ' fail only the transaction error is reported.
                        sRtnErrMsg = "CloseFenbenexConnection:" & ex.Message
                        intRtnValue = -1
                    End Try

                    'close the connection.
                    Try
                        ' Runs whether or not the transaction step failed, so the connection is
                        ' closed before an error result is returned.
                        g_oSQLConnection.Close()
                    Catch ex As Exception

                    End Try
                    ' A negative value is either -1 from CleanUpMacLock or -1 from the transaction
                    ' catch. A non-negative cleanup count, for example 3 deleted locks, is not an
                    ' error, so the method goes on to return 0.
                    If intRtnValue < 0 Then
                        Return -1
                    End If

                End If

            ElseIf c_SystemType = TrxEnums.SystemType.SAP _
            Or c_SystemType = TrxEnums.SystemType.HANA Then
                ' Without a connected company there is nothing to end, so no transaction is
                ' touched and no log row is written, although Finally still runs.
                If g_oSAPCompany Is Nothing OrElse g_oSAPCompany.Connected = False Then
                    Return 0
                End If

                Select Case TransactionAction
                    Case TrxEnums.TransactionAction.Commit
                        ' The DI API transaction is ended first, then the SQL or HANA transaction.
                        ' Each step is guarded, so a Commit with nothing open only writes the log
                        ' row.
                        If g_oSAPCompany.InTransaction Then
                            g_oSAPCompany.EndTransaction(BoWfTransOpt.wf_Commit)
                        End If
                        If SqlTransactionInUse() Then
                            ' c_SAPDBType decides which transaction object applies: HANADB uses
                            ' g_oHANATransaction and every SQL Server type uses g_oSQLTransaction.
                            If c_SAPDBType = TrxEnums.SAPDBType.HANADB Then
                                g_oHANATransaction.Commit()
                                g_oHANATransaction.Dispose()
                            Else
                                g_oSQLTransaction.Commit()
                                g_oSQLTransaction.Dispose()
                            End If
                        End If

                        ' The log row is written whether or not a transaction was actually open.
                        With ErrorLog
                            .ClassName = "ConnectionInfo"
                            .ErrorMessage = ""
                            .ExtraInfo = "Transaction committed"
                            .ObjectName = "AllSystem"
                            .OrderNo = ""
                            .ItemNo = ""
                            .ProcedureName = "CloseFenbenexConnection"
                            .SqlStatement = ""
                            .TrxDate = Now
                            .TrxQty = 0
                            .Line_no = 0
                            .SystemType = c_SystemType
                            .Insert()
                        End With
                    Case TrxEnums.TransactionAction.Rollback

                        If g_oSAPCompany.InTransaction Then
                            g_oSAPCompany.EndTransaction(BoWfTransOpt.wf_RollBack)
                        End If
                        If SqlTransactionInUse() Then
                            If c_SAPDBType = TrxEnums.SAPDBType.HANADB Then
                                g_oHANATransaction.Rollback()
                                g_oHANATransaction.Dispose()
                            Else
                                g_oSQLTransaction.Rollback()
                                g_oSQLTransaction.Dispose()
                            End If
                        End If

                        With ErrorLog
                            .ClassName = "ConnectionInfo"
                            .ErrorMessage = ""
                            .ExtraInfo = "Transaction ROLLED BACK!!"
                            .ObjectName = "AllSystem"
                            .OrderNo = ""
                            .ItemNo = ""
                            .ProcedureName = "CloseFenbenexConnection"
                            .SqlStatement = ""
                            .TrxDate = Now
                            .TrxQty = 0
                            .Line_no = 0
                            .SystemType = c_SystemType
                            .Insert()
                        End With
                End Select

                ' Reached only after a connected company was processed. The early return above
                ' leaves this flag as it was.
                c_bFullyQualifiedConnectionOpen = False
            End If

            Return 0

        Catch ex As Exception
            sRtnErrMsg = ex.Message
            Return -1
        Finally

            ' HANA resources are released only when c_SAPDBType is HANADB, so SQL Server SAP
            ' setups keep their connections here. Each release has its own Try, so one failure
            ' does not skip the rest.
            If c_SAPDBType = TrxEnums.SAPDBType.HANADB Then
                Try
                    If Not g_oHANATransaction Is Nothing Then
                        g_oHANATransaction.Dispose()
                    End If
                Catch ex As Exception
                End Try
                Try
                    If Not g_oSQLFenbenexDbConnectionHANA Is Nothing Then
                        g_oSQLFenbenexDbConnectionHANA.Close()
                        g_oSQLFenbenexDbConnectionHANA.Dispose()
                    End If
                Catch ex As Exception
                End Try
                Try
                    If Not g_oHANAConnection Is Nothing Then
                        g_oHANAConnection.Close()
                        g_oHANAConnection.Dispose()
                    End If
                Catch ex As Exception
                End Try
                Try

                    If Not g_oHANAConnection2 Is Nothing Then
                        g_oHANAConnection2.Close()
                        g_oHANAConnection2.Dispose()
                    End If
                Catch ex As Exception
                End Try
            End If
            trCommon.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Returns 0 when already disconnected and -1 on failure. After a successful Disconnect it
    ''' reaches End Function without a Return, which yields the Integer default 0.
    ''' </summary>
    Public Function DisconnectSAP(ByRef sRtnErr As String) As Integer
        If g_oSAPCompany Is Nothing OrElse g_oSAPCompany.Connected = False Then
            Return 0
        End If

        ' Disconnecting is refused while a DI API transaction is open. That transaction must first
        ' be ended, for example through CloseFenbenexConnection.
        If g_oSAPCompany.InTransaction Then
            sRtnErr = "The attempt to disconnect from Business One failed because there is a transaction still open. " & vbCrLf & vbCrLf &
                    "The current open connection needs to be closed before it can be disconected."
            Return -1
        End If

        ' An exception from Disconnect is turned into -1 with its message rather than being raised
        ' to the caller.
        Try
            g_oSAPCompany.Disconnect()
        Catch ex As Exception
            sRtnErr = ex.Message
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Ends every session attached to the database named in the batch, using a separate connection
    ''' built from g_oSQLConnection's connection string. All errors are swallowed, and the
    ''' connection is closed in Finally.
    ''' </summary>
    Private Sub ClearUserConnections()
        'Purpose:   Kill all user connections (except for sa user connections)
        Dim oConn As New System.Data.SqlClient.SqlConnection
        Dim oCmd As SqlClient.SqlCommand
        Dim sSQL As String

        Try
            'We are using pooling. We do not want to kill a SQL connection string.
            ' Thus disabling the ClearUserConnections() function if we are using pooling.
            ' Adding it would literally destroy the entire purpose of SQL Server Connection Pooling.
            If c_bUsePooling = True Then
                Exit Sub
            End If

            sSQL = ""
            ' The batch switches to master first, so the session that runs it is not counted among
            ' the target database's sessions. It then walks sysprocesses with a cursor and issues
            ' KILL for each spid found.
            sSQL = "use master "
            sSQL += "declare @vcdbname varchar(50) "
            sSQL += "Set @vcdbname = '001' "
            sSQL += "set nocount on "
            sSQL += "declare Users cursor for "
            sSQL += " select spid "
            sSQL += " from master..sysprocesses "
            sSQL += " where db_name(dbid) = @vcdbname "
            sSQL += "declare @spid int, @str varchar(255) "
            sSQL += "open users "
            sSQL += "fetch next from users into @spid "
            sSQL += "while @@fetch_status <> -1 "
            sSQL += "begin "
            sSQL += "   if @@fetch_status = 0 "
            sSQL += "   begin "
            sSQL += "      set @str = 'kill ' + convert(varchar, @spid) "
            sSQL += "      exec (@str) "
            sSQL += "   end "
            sSQL += "   fetch next from users into @spid "
            sSQL += "end "
            sSQL += "deallocate users  "

            oCmd = New System.Data.SqlClient.SqlCommand(sSQL)
            ' A new connection is opened instead of reusing g_oSQLConnection, so that connection's
            ' own state is left untouched.
            oConn = New System.Data.SqlClient.SqlConnection(g_oSQLConnection.ConnectionString)
            oConn.Open()

            oCmd.Connection = oConn
            oCmd.ExecuteNonQuery()

        Catch ex As Exception
        Finally
            ' Finally runs even after the pooling Exit Sub, so an unopened connection is closed as
            ' well.
            oConn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Asks the server for its major version number and maps it to the DI API server-type enum. It
    ''' throws when the version cannot be read or is not in the table.
    ''' </summary>
    Public Shared Function GetSAPSQLVersion(ByVal sServer As String, ByVal sDatabase As String, ByVal sApplicationName As String) As BoDataServerTypes
        Dim sSQL As String = ""
        Dim sVersion As String = ""
        ' Keeps the text before the first dot of the product version, so "15.0.2000.5" becomes
        ' "15".
        sSQL = "SELECT substring(cast(SERVERPROPERTY('productversion') as varchar(20)),1,charindex('.',cast(SERVERPROPERTY('productversion') as varchar(20)))-1)"

        Dim inner As String = "data source=" & sServer & ";initial catalog=" & sDatabase & ";user id=dbuser;password=YOUR_PASSWORD;Application Name=" & sApplicationName & ";persist security info = true;LANGUAGE=us_english;pooling=true"
        Using sqlConnection As SqlConnection = New SqlConnection(inner)
            Using cmd As New SqlCommand(sSQL, sqlConnection)
                Try
                    sqlConnection.Open()
                    ' A failure to open or query is only written to the console, which leaves
                    ' sVersion as "". That value then falls through to Case Else and throws.
                    sVersion = cmd.ExecuteScalar()

                Catch ex As Exception
                    Console.WriteLine(ex.Message)
                End Try
            End Using
        End Using

        If IsNothing(sVersion) Then
            Throw New Exception("Failed to get SQL version")
        End If


        ' Example: "13" maps to dst_MSSQL2016. Any major version outside 8 to 15 throws.
        Select Case sVersion
            Case "8" : Return BoDataServerTypes.dst_MSSQL
            Case "9" : Return BoDataServerTypes.dst_MSSQL2005
            Case "10" : Return BoDataServerTypes.dst_MSSQL2008
            Case "11" : Return BoDataServerTypes.dst_MSSQL2012
            Case "12" : Return BoDataServerTypes.dst_MSSQL2014
            Case "13" : Return BoDataServerTypes.dst_MSSQL2016
            Case "14" : Return BoDataServerTypes.dst_MSSQL2017
            Case "15" : Return BoDataServerTypes.dst_MSSQL2019
            Case Else
                Throw New Exception("Failed to get SQL version")
        End Select
    End Function

    ''' <summary>
    ''' Maps only the eight SQL Server data-server types. HANA settings are set directly by
    ''' SAPHanaParameters instead.
    ''' </summary>
    Public Shared Function GetSQLSAPDBType(ByVal oSQLVersion As SAPbobsCOM.BoDataServerTypes) As TrxEnums.SAPDBType
        Select Case oSQLVersion
            Case BoDataServerTypes.dst_MSSQL
                Return TrxEnums.SAPDBType.MSSQL
            Case BoDataServerTypes.dst_MSSQL2005
                Return TrxEnums.SAPDBType.MSSQL2005
            Case BoDataServerTypes.dst_MSSQL2008
                Return TrxEnums.SAPDBType.MSSQL2008
            Case BoDataServerTypes.dst_MSSQL2012
                Return TrxEnums.SAPDBType.MSSQL2012
            Case BoDataServerTypes.dst_MSSQL2014
                Return TrxEnums.SAPDBType.MSSQL2014
            Case BoDataServerTypes.dst_MSSQL2016
                Return TrxEnums.SAPDBType.MSSQL2016
            Case BoDataServerTypes.dst_MSSQL2017
                Return TrxEnums.SAPDBType.MSSQL2017
            Case BoDataServerTypes.dst_MSSQL2019
                Return TrxEnums.SAPDBType.MSSQL2019
        End Select
    End Function

    ''' <summary>
    ''' The reverse of GetSQLSAPDBType, with HANADB added.
    ''' </summary>
    Public Shared Function GetBoDataServerType(ByVal eDatabaseType As TrxEnums.SAPDBType) As BoDataServerTypes
        Select Case eDatabaseType
            Case TrxEnums.SAPDBType.HANADB
                Return BoDataServerTypes.dst_HANADB
            Case TrxEnums.SAPDBType.MSSQL
                Return BoDataServerTypes.dst_MSSQL
            Case TrxEnums.SAPDBType.MSSQL2005
                Return BoDataServerTypes.dst_MSSQL2005
            Case TrxEnums.SAPDBType.MSSQL2008
                Return BoDataServerTypes.dst_MSSQL2008
            Case TrxEnums.SAPDBType.MSSQL2012
                Return BoDataServerTypes.dst_MSSQL2012
            Case TrxEnums.SAPDBType.MSSQL2014
                Return BoDataServerTypes.dst_MSSQL2014
            Case TrxEnums.SAPDBType.MSSQL2016
                Return BoDataServerTypes.dst_MSSQL2016
            Case TrxEnums.SAPDBType.MSSQL2017
                Return BoDataServerTypes.dst_MSSQL2017
            Case TrxEnums.SAPDBType.MSSQL2019
                Return BoDataServerTypes.dst_MSSQL2019
            ' Any value not listed, including ones not mapped above, becomes dst_HANADB.
            Case Else
                Return BoDataServerTypes.dst_HANADB
        End Select
    End Function

    ''' <summary>
    ''' Instance wrapper that reads c_sServer, c_sDatabase and c_sApplicationName. These must
    ''' already be set, as SAPParameters does before calling it.
    ''' </summary>
    Public Function GetSQLVersion(ByRef oSQLVersion As SAPbobsCOM.BoDataServerTypes, ByRef sRtnErr As String) As Integer
        Dim intRtnValue As Integer = 0
        Try
            oSQLVersion = GetSAPSQLVersion(c_sServer, c_sDatabase, c_sApplicationName)
        Catch ex As Exception
            intRtnValue = -1
            sRtnErr = "GetSQLVersion: " & ex.Message
        End Try

        Return intRtnValue
    End Function

    ''' <summary>
    ''' Works out the HANA server address from a late-bound Company object, then hands it to the
    ''' String overload.
    ''' </summary>
    Public Function SAPHanaParameters(ByVal oCompany As Object, ByVal UserName As String, ByVal Password As String, ByVal ApplicationName As String, ByRef sRtnErr As String) As Integer
        Dim lRetcode As Integer
        Dim strServer As String = ""

        lRetcode = 0

        ' A missing Company object or one with an empty Server fails this check, and the call
        ' returns -1 before oCompany is stored.
        If oCompany Is Nothing OrElse String.IsNullOrWhiteSpace(oCompany.Server) Then
            sRtnErr = "HANA Company is not defined"
            Return -1
        Else
            ' The company is stored before the format check below, so a badly formatted Server
            ' still leaves g_oSAPCompany set to oCompany.
            g_oSAPCompany = oCompany
        End If

        If g_oSAPCompany.Server.Contains("@") Then
            'Tenant@Server:Port
            'Defect #1845
            Dim strArray() As String = g_oSAPCompany.Server.Split({"@"c, ":"c})
            ' The address must split into exactly three parts. "T1@hanahost:30013" gives {"T1",
            ' "hanahost", "30013"}, whereas a form with no port gives two parts and fails.
            If strArray.Length <> 3 Then
                sRtnErr = "An issue occurred getting the tenant server information"
                Return -1
            Else
                Dim strPort As String = ""
                Dim oStartupXml As New StartupXml
                ' Only the host part is used. The port comes from GetHANAServerPortFromStartupXML,
                ' and the port in the string is ignored.
                lRetcode = oStartupXml.GetHANAServerPortFromStartupXML(strArray(1), strPort, sRtnErr)
                If lRetcode <> 0 Then
                    Return lRetcode
                End If
                ' With the example above this yields "hanahost:" followed by the port read from
                ' the XML.
                strServer = String.Format("{0}:{1}", strArray(1), strPort)
            End If
        Else
            strServer = g_oSAPCompany.Server
        End If

        ' Because g_oSAPCompany now refers to oCompany, the overload's disconnect step acts on
        ' that same object, so a connected company passed in here gets disconnected.
        Return SAPHanaParameters(strServer, oCompany.CompanyDB, UserName, Password, ApplicationName, sRtnErr)

    End Function

    ''' <summary>
    ''' Sets the class fields for a HANA system, then replaces both HANA connections. The fields are
    ''' updated before any step that can fail, so an error return still leaves them changed.
    ''' </summary>
    Public Function SAPHanaParameters(ByVal Server As String, ByVal CompanyDB As String, ByVal UserName As String, ByVal Password As String, ByVal ApplicationName As String, ByRef sRtnErr As String) As Integer
        Dim intRtnValue As Integer = 0
        Try
            c_sServer = Server
            c_sDatabase = CompanyDB
            c_bUserAndPasswordPassedIn = True
            c_bFullyQualifiedConnectionOpen = False
            c_SystemType = TrxEnums.SystemType.HANA

            'SAP parameters
            c_sSAPUser = UserName
            c_sSAPPassword = Password

            'HANA specific case.
            c_SAPDBType = TrxEnums.SAPDBType.HANADB
            ' The tenant fields are always cleared. The tenant found by the Object overload is not
            ' kept.
            c_sWISYSDB = "FENBENEX"
            c_sTenantServer = ""
            c_sTenantName = ""
            c_sTenantPort = ""

            'Default the app name to FenbeNex.
            c_sApplicationName = IIf(ApplicationName.Trim = "", "FenbeNex", ApplicationName)

            ' When the DI API is in use, an existing company is reused but disconnected first.
            ' That fails with -1 if a DI API transaction is still open.
            If Me.NonDIAPIConnection = False Then
                If IsNothing(g_oSAPCompany) Then
                    g_oSAPCompany = New SAPbobsCOM.Company
                Else
                    intRtnValue = DisconnectSAP(sRtnErr)
                    If intRtnValue <> 0 Then
                        Return intRtnValue
                    End If
                End If
            End If

            ' Two separate HANA connections are created on every call. CloseFenbenexConnection
            ' closes them only when c_SAPDBType is HANADB, which this method always sets.
            Try
                ' The old connections are closed and disposed before being replaced, so earlier
                ' ones are not left open. Errors while closing are ignored.
                If Not g_oHANAConnection Is Nothing Then
                    g_oHANAConnection.Close()
                    g_oHANAConnection.Dispose()
                End If
            Catch ex As Exception
            End Try
            Try
                If Not g_oHANAConnection2 Is Nothing Then
                    g_oHANAConnection2.Close()
                    g_oHANAConnection2.Dispose()
                End If
            Catch ex As Exception
            End Try
            ' GetNewHANAConnection reports failure through intRtnValue, which is checked after
            ' each call.
            g_oHANAConnection = HANAProvider.GetNewHANAConnection(intRtnValue, sRtnErr)
            If intRtnValue <> 0 Then
                Return intRtnValue
            End If

            g_oHANAConnection2 = HANAProvider.GetNewHANAConnection(intRtnValue, sRtnErr)
            If intRtnValue <> 0 Then
                Return intRtnValue
            End If

        Catch ex As Exception
            intRtnValue = -1
            sRtnErr = ex.Message
        End Try
        Return intRtnValue
    End Function

    ''' <summary>
    ''' Stores oCompany and reads Server and CompanyDB from it late-bound. There is no Nothing check
    ''' here, so a missing object surfaces as an exception rather than a -1.
    ''' </summary>
    Public Function SAPParameters(ByVal oCompany As Object, ByVal UserName As String, ByVal Password As String, ByVal ApplicationName As String, ByRef sRtnErr As String) As Integer
        g_oSAPCompany = oCompany
        Return SAPParameters(oCompany.Server,
                                    oCompany.CompanyDB,
                                    UserName,
                                    Password,
                                    ApplicationName,
                                    sRtnErr)
    End Function

    ''' <summary>
    ''' The SQL Server counterpart of the HANA setup. It stores the fields, detects the server
    ''' version to set c_SAPDBType, then reuses or creates the DI API company.
    ''' </summary>
    Public Function SAPParameters(ByVal Server As String, ByVal CompanyDB As String, ByVal UserName As String, ByVal Password As String, ByVal ApplicationName As String, ByRef sRtnErr As String) As Integer
        Dim oSQLServerType As SAPbobsCOM.BoDataServerTypes
        Dim intRtnValue As Integer = 0

        Try
            c_sServer = Server
            c_sDatabase = CompanyDB
            c_bUserAndPasswordPassedIn = True
            c_bFullyQualifiedConnectionOpen = False

            'Default the app name to FenbeNex.
            c_sApplicationName = If(String.IsNullOrWhiteSpace(ApplicationName), "FenbeNex", ApplicationName)

            'SAP parameters
            c_SystemType = TrxEnums.SystemType.SAP
            c_sSAPUser = UserName
            c_sSAPPassword = Password

            'Get the SQL version from SQL and set the SAP type variable.
            intRtnValue = GetSQLVersion(oSQLServerType, sRtnErr)
            ' The version lookup opens its own connection using the fields just set. If it fails,
            ' the method returns before c_SAPDBType or the company object is touched.
            If intRtnValue <> 0 Then
                Return intRtnValue
            End If
            ' For example, a version of "14" gives dst_MSSQL2017, which maps to
            ' SAPDBType.MSSQL2017.
            c_SAPDBType = GetSQLSAPDBType(oSQLServerType)


            If Me.NonDIAPIConnection = False Then
                If IsNothing(g_oSAPCompany) Then
                    g_oSAPCompany = New SAPbobsCOM.Company
                Else
                    ' As in the HANA overload, a company passed through the Object overload is the
                    ' one disconnected here.
                    intRtnValue = DisconnectSAP(sRtnErr)
                    If intRtnValue <> 0 Then
                        Return intRtnValue
                    End If
                End If
            End If

        Catch ex As Exception
            intRtnValue = -1
            sRtnErr = ex.Message
        End Try
        Return intRtnValue

    End Function

End Class
