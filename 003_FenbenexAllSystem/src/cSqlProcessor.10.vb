' Runs a single non-query SqlCommand against whichever backend the processor is set up for: SQL
' Server directly, or a SAP system on SQL Server or HANA. It returns 0 on success and -1 on
' failure, with a message. Both overloads follow the same route: pick the shared transactional
' connection or the shared non-transactional one, open it on demand, apply a pending database
' switch, set the timeout and execute; the second overload also returns the row count. For HANA,
' the SqlCommand is handed to HANAProvider together with a late-bound HANA command, and a SET
' SCHEMA statement runs on the same connection first. State lives in class-level fields: the error
' number, the pending database name, the timeout, and the leave-open flag that decides whether the
' Finally block closes the shared connection.
Imports Fenbenex.Common
Imports System.Data.SqlClient
Imports SAPbobsCOM
Imports System.Runtime.CompilerServices
Imports Microsoft.VisualBasic.CompilerServices
Imports DevExpress.Data


Partial Public Class cSqlProcessor


    ''' <summary>
    ''' Returns 0 when the statement runs and -1 on any failure, with sRtnErrMsg set. With a
    ''' SystemType that is neither SQL, SAP nor HANA, no branch runs and 0 is returned without
    ''' executing anything. In the HANA sub-paths the function name is the result variable and is
    ''' passed to HANAProvider, so a non-zero value set there is returned as is by Exit Function.
    ''' </summary>
    Public Function ProcessSQL(ByVal oCmdObject As SqlClient.SqlCommand, ByVal bInTransaction As Boolean, ByRef sRtnErrMsg As String) As Integer
        ' Cleared first so a number from an earlier call is not reported; only a SqlException sets
        ' it again, so other failures leave it at 0.
        c_iSQLErrorNumber = 0

        If SystemType = TrxEnums.SystemType.SQL Then
            Call GetTimeoutValue()
            Try
                Select Case c_eDatabaseType
                    Case TrxEnums.DatabaseType.CompanyData
                        If bInTransaction Then
                            ' With bInTransaction, the command joins the shared g_oSQLConnection
                            ' and g_oSQLTransaction; if SqlTransactionInUse reports none, the call
                            ' fails with -1 before anything runs. Because the Return sits inside
                            ' the Try, the Finally block still runs, but it closes nothing when
                            ' bInTransaction is true.
                            If SqlTransactionInUse(sRtnErrMsg) = False Then
                                Return -1
                            Else
                                oCmdObject.Connection = g_oSQLConnection
                                oCmdObject.Transaction = g_oSQLTransaction
                            End If
                        Else
                            ' The non-transactional connection gets the current connection string
                            ' lazily, only when it has none, so a string already set on it is
                            ' kept.
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            oCmdObject.Connection = g_oSQLConnection2
                        End If
                    ' The MacLock case uses its own connection whatever bInTransaction says, and
                    ' never attaches a transaction.
                    Case TrxEnums.DatabaseType.Maclock
                        If g_oSQLConnection2.ConnectionString.Trim = "" Then g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                        oCmdObject.Connection = g_oSQLMacLockConnection
                    Case TrxEnums.DatabaseType.Fenbenex
                        If bInTransaction Then
                            If SqlTransactionInUse(sRtnErrMsg) = False Then
                                Return -1
                            Else
                                oCmdObject.Connection = g_oSQLConnection
                                oCmdObject.Transaction = g_oSQLTransaction
                            End If
                        Else
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            oCmdObject.Connection = g_oSQLConnection2
                        End If
                End Select
                oCmdObject.CommandText = oCmdObject.CommandText
                ' Opening happens only when the assigned connection is not already open, so
                ' everything in this block runs once per open, not once per call.
                If oCmdObject.Connection.State <> ConnectionState.Open Then
                    oCmdObject.Connection.Open()
                    ' The isolation level is set right after opening, and only for the
                    ' non-transactional connection when that connection is kept open between
                    ' calls; all three conditions must hold.
                    If c_bReadUncommitted = True And c_bLeaveNonTrxConnectionOpen = True And oCmdObject.Connection Is g_oSQLConnection2 Then
                        Dim oOpenAdoCmd As New SqlCommand("set transaction isolation level READ UNCOMMITTED")
                        oOpenAdoCmd.Connection = g_oSQLConnection2
                        oOpenAdoCmd.ExecuteNonQuery()
                    End If
                    ' c_sNewDatabase is a one-shot request consumed on the next fresh open.
                    ' Example: with it set to a name and the connection closed, the connection
                    ' opens, switches database and the field is cleared; if the connection was
                    ' already open, this block is skipped and the name stays pending for a later
                    ' open.
                    If c_sNewDatabase.Trim <> "" Then oCmdObject.Connection.ChangeDatabase(c_sNewDatabase)
                    c_sNewDatabase = ""
                End If
                ' c_iDefaultTimeout is read here after GetTimeoutValue was called at the start of
                ' this branch.
                oCmdObject.CommandTimeout = c_iDefaultTimeout
                oCmdObject.ExecuteNonQuery()
            Catch SQLEx As SqlClient.SqlException
                ' Only the SqlException number is kept; both catch blocks prefix the message with
                ' the method name and return -1.
                c_iSQLErrorNumber = SQLEx.Number
                sRtnErrMsg = "ProcessSQL :" & SQLEx.Message
                Return -1
            Catch ex As Exception
                sRtnErrMsg = "ProcessSQL :" & ex.Message
                Return -1
            Finally
                ' Unless c_bLeaveNonTrxConnectionOpen is set, the shared non-transactional
                ' connection is closed after every non-transactional call, on success or failure.
                ' Transactional calls close nothing here, and the MacLock connection is not closed
                ' here.
                If bInTransaction = False Then
                    If c_bLeaveNonTrxConnectionOpen = False Then g_oSQLConnection2.Close()
                End If
            End Try
        ElseIf SystemType = TrxEnums.SystemType.SAP Or SystemType = TrxEnums.SystemType.HANA Then
            Try
                ' For the SAP and HANA systems, statements aimed at the Fenbenex database run on
                ' HANA when SAPDBType is HANA, and on SQL Server otherwise; statements for other
                ' database types go to the company database in the Else branch below.
                If c_eDatabaseType = TrxEnums.DatabaseType.Fenbenex Then
                    If SAPDBType = TrxEnums.SAPDBType.HANA Then
                        ' The HANA connection is opened only when it is fully Closed, taking the
                        ' current connection string at that point.
                        If g_oHANAConnection2.State = ConnectionState.Closed Then
                            g_oHANAConnection2.ConnectionString = c_sCurrentConnString
                            g_oHANAConnection2.Open()
                        End If
                        ' oHANACmd is typed as Object, so its members are bound at run time.
                        ' GetNewHANACommand receives the function's return value, and a non-zero
                        ' value after the call ends the method with that value as the result.
                        Dim oHANACmd As Object = HANAProvider.GetNewHANACommand(ProcessSQL, sRtnErrMsg)
                        If ProcessSQL <> 0 Then Exit Function
                        oHANACmd.Connection = g_oHANAConnection2
                        ' The same command object first runs the schema switch on the connection,
                        ' then runs the actual statement after ConvertHANACommandObject has been
                        ' given both commands. This order makes the statement run with FENBENEX as
                        ' the current schema.
                        oHANACmd.CommandText = "SET SCHEMA FENBENEX"
                        oHANACmd.ExecuteNonQuery()
                        HANAProvider.ConvertHANACommandObject(oCmdObject, oHANACmd)
                        If ProcessSQL <> 0 Then Exit Function
                        ' No CommandTimeout is set on this path, unlike the company-database HANA
                        ' path.
                        oHANACmd.ExecuteNonQuery()
                    Else
                        ' This SQL Server path mirrors the plain SQL path, but checks the
                        ' transaction with SAPSqlTransactionInUse, takes its timeout after
                        ' GetSAPTimeoutValue, and does not set READ UNCOMMITTED.
                        Call GetSAPTimeoutValue()
                        If bInTransaction Then
                            If SAPSqlTransactionInUse(sRtnErrMsg) = False Then
                                Return -1
                            Else
                                oCmdObject.Connection = g_oSQLConnection
                                oCmdObject.Transaction = g_oSQLTransaction
                            End If
                        Else
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            oCmdObject.Connection = g_oSQLConnection2
                        End If
                        If oCmdObject.Connection.State <> ConnectionState.Open Then
                            oCmdObject.Connection.Open()
                            If c_sNewDatabase.Trim <> "" Then oCmdObject.Connection.ChangeDatabase(c_sNewDatabase)
                            c_sNewDatabase = ""
                        End If
                        oCmdObject.CommandTimeout = c_iDefaultTimeout
                        oCmdObject.ExecuteNonQuery()
                    End If
                Else
                    If SystemType = TrxEnums.SystemType.HANA Then
                        ' The HANA command is created before the transaction check, so a failure
                        ' from HANAProvider returns its own code even when bInTransaction is set.
                        Dim oHANACmd As Object = HANAProvider.GetNewHANACommand(ProcessSQL, sRtnErrMsg)
                        If ProcessSQL <> 0 Then Exit Function
                        Call GetSAPTimeoutValue()
                        If bInTransaction Then
                            If SAPSqlTransactionInUse(sRtnErrMsg) = False Then
                                Return -1
                            Else
                                oHANACmd.Connection = g_oHANAConnection
                                oHANACmd.Transaction = g_oHANATransaction
                            End If
                        Else
                            ' The connection string is replaced only while the connection is not
                            ' open, so an open connection keeps its string and session.
                            If g_oHANAConnection2.State <> ConnectionState.Open Then
                                g_oHANAConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            oHANACmd.Connection = g_oHANAConnection2
                        End If
                        If oHANACmd.Connection.State <> ConnectionState.Open Then
                            oHANACmd.Connection.Open()
                            If c_sNewDatabase.Trim <> "" Then oHANACmd.Connection.ChangeDatabase(c_sNewDatabase)
                            c_sNewDatabase = ""
                        End If
                        ' The schema is set to the SAP company database name on every call, before
                        ' the converted statement runs on the same command and connection.
                        oHANACmd.CommandText = "SET SCHEMA " & g_sSAPCompanyDB
                        oHANACmd.ExecuteNonQuery()
                        HANAProvider.ConvertHANACommandObject(oCmdObject, oHANACmd)
                        ' The timeout is assigned after ConvertHANACommandObject, so it is the
                        ' last value applied before execution.
                        oHANACmd.CommandTimeout = c_iDefaultTimeout
                        oHANACmd.ExecuteNonQuery()
                    Else
                        Call GetSAPTimeoutValue()
                        If bInTransaction Then
                            If SAPSqlTransactionInUse(sRtnErrMsg) = False Then
                                Return -1
                            Else
                                oCmdObject.Connection = g_oSQLConnection
                                oCmdObject.Transaction = g_oSQLTransaction
                            End If
                        Else
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            oCmdObject.Connection = g_oSQLConnection2
                        End If
                        If oCmdObject.Connection.State <> ConnectionState.Open Then
                            oCmdObject.Connection.Open()
                            If c_sNewDatabase.Trim <> "" Then oCmdObject.Connection.ChangeDatabase(c_sNewDatabase)
                            c_sNewDatabase = ""
                        End If
                        oCmdObject.CommandTimeout = c_iDefaultTimeout
                        oCmdObject.ExecuteNonQuery()
                    End If
                End If
            Catch SQLEx As SqlClient.SqlException
                c_iSQLErrorNumber = SQLEx.Number
                sRtnErrMsg = "ProcessSQL :" & SQLEx.Message
                Return -1
            Catch ex As Exception
                sRtnErrMsg = "ProcessSQL :" & ex.Message
                Return -1
            Finally
                ' This Finally picks the connection to close by SAPDBType rather than by
                ' bInTransaction. It runs on every exit from the Try, including the early Return
                ' -1 and Exit Function lines.
                If SAPDBType = TrxEnums.SAPDBType.HANA Then
                    If c_bLeaveNonTrxConnectionOpen = False Then g_oHANAConnection2.Close()
                Else
                    If c_bLeaveNonTrxConnectionOpen = False Then g_oSQLConnection2.Close()
                End If
            End Try

        End If

    End Function
    ''' <summary>
    ''' Uses the same routing as the overload above, plus iRtnRecordAffected, which receives the
    ''' value from ExecuteNonQuery. For a SqlCommand that is the number of rows changed by INSERT,
    ''' UPDATE or DELETE, and -1 for other statements.
    ''' </summary>
    Public Function ProcessSQL(ByVal oCmdObject As SqlClient.SqlCommand, ByVal bInTransaction As Boolean, ByRef iRtnRecordAffected As Integer, ByRef sRtnErrMsg As String) As Integer
        c_iSQLErrorNumber = 0
        ' Reset so that any failure or early exit reports 0 rows.
        iRtnRecordAffected = 0

        If SystemType = TrxEnums.SystemType.SQL Then
            Call GetTimeoutValue()
            Try
                Select Case c_eDatabaseType
                    Case TrxEnums.DatabaseType.CompanyData
                        If bInTransaction Then
                            If SqlTransactionInUse(sRtnErrMsg) = False Then
                                Return -1
                            Else
                                oCmdObject.Connection = g_oSQLConnection
                                oCmdObject.Transaction = g_oSQLTransaction
                            End If
                        Else
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            oCmdObject.Connection = g_oSQLConnection2
                        End If
                    Case TrxEnums.DatabaseType.Maclock
                        If g_oSQLConnection2.ConnectionString.Trim = "" Then g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                        oCmdObject.Connection = g_oSQLMacLockConnection
                    Case TrxEnums.DatabaseType.Fenbenex
                        If bInTransaction Then
                            If SqlTransactionInUse(sRtnErrMsg) = False Then
                                Return -1
                            Else
                                oCmdObject.Connection = g_oSQLConnection
                                oCmdObject.Transaction = g_oSQLTransaction
                            End If
                        Else
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            oCmdObject.Connection = g_oSQLConnection2
                        End If
                End Select
                oCmdObject.CommandText = oCmdObject.CommandText
                If oCmdObject.Connection.State <> ConnectionState.Open Then
                    oCmdObject.Connection.Open()
                    ' Same READ UNCOMMITTED rule as the first overload: it applies only after a
                    ' fresh open of the kept-open non-transactional connection.
                    If c_bReadUncommitted = True And c_bLeaveNonTrxConnectionOpen = True And oCmdObject.Connection Is g_oSQLConnection2 Then
                        Dim oOpenAdoCmd As New SqlCommand("set transaction isolation level READ UNCOMMITTED")
                        oOpenAdoCmd.Connection = g_oSQLConnection2
                        oOpenAdoCmd.ExecuteNonQuery()
                    End If
                    If c_sNewDatabase.Trim <> "" Then oCmdObject.Connection.ChangeDatabase(c_sNewDatabase)
                    c_sNewDatabase = ""
                End If
                oCmdObject.CommandTimeout = c_iDefaultTimeout
                ' The row count is assigned only when ExecuteNonQuery returns normally; an
                ' exception leaves the 0 set at the start.
                iRtnRecordAffected = oCmdObject.ExecuteNonQuery()
            Catch SQLEx As SqlClient.SqlException
                c_iSQLErrorNumber = SQLEx.Number
                sRtnErrMsg = "ProcessSQL :" & SQLEx.Message
                Return -1
            Catch ex As Exception
                sRtnErrMsg = "ProcessSQL :" & ex.Message
                Return -1
            Finally
                If bInTransaction = False Then
                    If c_bLeaveNonTrxConnectionOpen = False Then g_oSQLConnection2.Close()
                End If
            End Try
        ElseIf SystemType = TrxEnums.SystemType.SAP Or SystemType = TrxEnums.SystemType.HANA Then
            Try
                If c_eDatabaseType = TrxEnums.DatabaseType.Fenbenex Then
                    If SAPDBType = TrxEnums.SAPDBType.HANA Then
                        If g_oHANAConnection2.State = ConnectionState.Closed Then
                            g_oHANAConnection2.ConnectionString = c_sCurrentConnString
                            g_oHANAConnection2.Open()
                        End If
                        Dim oHANACmd As Object = HANAProvider.GetNewHANACommand(ProcessSQL, sRtnErrMsg)
                        If ProcessSQL <> 0 Then Exit Function
                        oHANACmd.Connection = g_oHANAConnection2
                        oHANACmd.CommandText = "SET SCHEMA FENBENEX"
                        oHANACmd.ExecuteNonQuery()
                        HANAProvider.ConvertHANACommandObject(oCmdObject, oHANACmd)
                        If ProcessSQL <> 0 Then Exit Function
                        ' The row count comes from the late-bound HANA command, after the FENBENEX
                        ' schema switch; the schema statement's own result is not kept.
                        iRtnRecordAffected = oHANACmd.ExecuteNonQuery()
                    Else
                        Call GetSAPTimeoutValue()
                        If bInTransaction Then
                            If SAPSqlTransactionInUse(sRtnErrMsg) = False Then
                                Return -1
                            Else
                                oCmdObject.Connection = g_oSQLConnection
                                oCmdObject.Transaction = g_oSQLTransaction
                            End If
                        Else
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            oCmdObject.Connection = g_oSQLConnection2
                        End If
                        If oCmdObject.Connection.State <> ConnectionState.Open Then
                            oCmdObject.Connection.Open()
                            If c_sNewDatabase.Trim <> "" Then oCmdObject.Connection.ChangeDatabase(c_sNewDatabase)
                            c_sNewDatabase = ""
                        End If
                        oCmdObject.CommandTimeout = c_iDefaultTimeout
                        iRtnRecordAffected = oCmdObject.ExecuteNonQuery()
                    End If
                Else
                    If SystemType = TrxEnums.SystemType.HANA Then
                        ' The data adapter is created and its result checked, so an error from
                        ' GetNewHANADataAdapter ends the call before any command is made.
                        Dim oHANAAdaptor As Object = HANAProvider.GetNewHANADataAdapter(ProcessSQL, sRtnErrMsg)
                        If ProcessSQL <> 0 Then Exit Function
                        Dim oHANACmd As Object = HANAProvider.GetNewHANACommand(ProcessSQL, sRtnErrMsg)
                        If ProcessSQL <> 0 Then Exit Function
                        Call GetSAPTimeoutValue()
                        If bInTransaction Then
                            If SAPSqlTransactionInUse(sRtnErrMsg) = False Then
                                Return -1
                            Else
                                oHANACmd.Connection = g_oHANAConnection
                                oHANACmd.Transaction = g_oHANATransaction
                            End If
                        Else
                            If g_oHANAConnection2.State <> ConnectionState.Open Then
                                g_oHANAConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            oHANACmd.Connection = g_oHANAConnection2
                        End If
                        ' Unlike the first overload, this path does not consult c_sNewDatabase, so
                        ' a pending name stays set after the call.
                        If oHANACmd.Connection.State <> ConnectionState.Open Then
                            oHANACmd.Connection.Open()
                        End If
                        oHANACmd.CommandText = "SET SCHEMA " & g_sSAPCompanyDB
                        oHANACmd.ExecuteNonQuery()
                        HANAProvider.ConvertHANACommandObject(oCmdObject, oHANACmd)
                        oHANACmd.CommandTimeout = c_iDefaultTimeout
                        ' The count reflects only the converted statement; the SET SCHEMA run just
                        ' before it on the same command is not added.
                        iRtnRecordAffected = oHANACmd.ExecuteNonQuery()
                    Else
                        Call GetSAPTimeoutValue()
                        If bInTransaction Then
                            If SAPSqlTransactionInUse(sRtnErrMsg) = False Then
                                Return -1
                            Else
                                oCmdObject.Connection = g_oSQLConnection
                                oCmdObject.Transaction = g_oSQLTransaction
                            End If
                        Else
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            oCmdObject.Connection = g_oSQLConnection2
                        End If
                        If oCmdObject.Connection.State <> ConnectionState.Open Then
                            oCmdObject.Connection.Open()
                            If c_sNewDatabase.Trim <> "" Then oCmdObject.Connection.ChangeDatabase(c_sNewDatabase)
                            c_sNewDatabase = ""
                        End If
                        oCmdObject.CommandTimeout = c_iDefaultTimeout
                        ' On the SQL Server company path, the count is returned straight from the
                        ' SqlCommand after the same open, switch and timeout steps.
                        iRtnRecordAffected = oCmdObject.ExecuteNonQuery()
                    End If
                End If
            Catch SQLEx As SqlClient.SqlException
                c_iSQLErrorNumber = SQLEx.Number
                sRtnErrMsg = "ProcessSQL :" & SQLEx.Message
                Return -1
            Catch ex As Exception
                sRtnErrMsg = "ProcessSQL :" & ex.Message
                Return -1
            Finally
                ' Same closing rule as the first overload. When SAPDBType is not HANA, a
                ' transactional call still reaches this line and closes g_oSQLConnection2 if the
                ' flag is off; the transaction's own connection is not touched.
                If SAPDBType = TrxEnums.SAPDBType.HANA Then
                    If c_bLeaveNonTrxConnectionOpen = False Then g_oHANAConnection2.Close()
                Else
                    If c_bLeaveNonTrxConnectionOpen = False Then g_oSQLConnection2.Close()
                End If
            End Try

        End If

    End Function

End Class
