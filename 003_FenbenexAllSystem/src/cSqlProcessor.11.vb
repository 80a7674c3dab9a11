' Runs one non-query SQL statement against the backend this instance is configured for, returning
' 0 on success and a nonzero code plus a message in a ByRef string on failure. Each ProcessSQL
' overload branches first on SystemType, then on the database type and SAPDBType, to build a
' SqlClient or late-bound HANA command. It binds that command either to the shared transaction
' connection and transaction or to the shared non-transaction connection, opening the connection
' only when needed. Both overloads share class state: the current connection string, a pending
' database name used up on open, the timeout filled by GetTimeoutValue or GetSAPTimeoutValue, the
' last SQL Server error number, and the flag that decides whether the non-transaction connection
' is closed afterwards. SAPProcessSQL instead sends the statement through a company-object
' recordset once SAPConnect succeeds, and Option Strict Off is what allows the Object-typed HANA
' commands to be used through late binding.
Option Strict Off
Option Explicit On

Imports System
Imports System.Data
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.DirectoryServices
Imports System.Security
Imports System.Security.Permissions
Imports Fenbenex.Common

Partial Public Class cSqlProcessor
    Implements IDisposable

    ''' <summary>
    ''' Executes one statement and discards the affected-row count. Returns 0 on success and -1 on
    ''' any caught exception or failed transaction check. It can also return the nonzero code
    ''' HANAProvider reports when a HANA command cannot be created. A SystemType that is not SQL,
    ''' SAP or HANA matches no branch, so the function ends with the Integer default of 0 without
    ''' running anything.
    ''' </summary>
    Public Function ProcessSQL(
                                    ByVal sSqlStatement As String,
                                    ByVal bInTransaction As Boolean,
                                    ByRef sRtnErrMsg As String) As Integer

        ' Reset so that a value read after the call belongs to this call; only a SqlException sets
        ' it again, so any other failure leaves it at 0.
        c_iSQLErrorNumber = 0

        Dim oSqlCmd As SqlClient.SqlCommand

        ' Stays 0 until a HANA provider call reports an error, and seeds the ByRef Short passed to
        ' GetNewHANACommand.
        Dim iRtnValue As Integer

        If Me.SystemType = TrxEnums.SystemType.SQL Then
            ' Fills c_iDefaultTimeout, which is applied to the command just before it executes.
            GetTimeoutValue()

            oSqlCmd = New SqlClient.SqlCommand

            Try
                ' A database type not listed falls to Case Else and leaves Connection unset. The
                ' State check below then throws, and the general handler returns -1 with that
                ' exception's message.
                Select Case c_eDatabaseType
                    Case TrxEnums.DatabaseType.CompanyData
                        ' When a transaction is requested, SqlTransactionInUse must confirm one is
                        ' active; otherwise the method returns -1 with whatever message it put in
                        ' sRtnErrMsg. The command then joins the shared transaction, so its work
                        ' commits or rolls back with everything else in it.
                        If bInTransaction Then
                            If Not SqlTransactionInUse(sRtnErrMsg) Then Return -1
                            oSqlCmd.Connection = g_oSQLConnection
                            oSqlCmd.Transaction = g_oSQLTransaction
                        Else
                            ' The non-transaction connection gets the current connection string
                            ' only when it has none, so a string set by an earlier call is kept
                            ' even if c_sCurrentConnString has changed since.
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            oSqlCmd.Connection = g_oSQLConnection2
                        End If
                    Case TrxEnums.DatabaseType.Maclock
                        ' Maclock commands use their own connection whatever bInTransaction is;
                        ' that connection may be opened below but is never closed by this method.
                        If g_oSQLConnection2.ConnectionString.Trim = "" Then g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                        oSqlCmd.Connection = g_oSQLMacLockConnection
                    Case TrxEnums.DatabaseType.Fenbenex
                        If bInTransaction Then
                            If Not SqlTransactionInUse(sRtnErrMsg) Then Return -1
                            oSqlCmd.Connection = g_oSQLConnection
                            oSqlCmd.Transaction = g_oSQLTransaction
                        Else
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            oSqlCmd.Connection = g_oSQLConnection2
                        End If
                    Case Else
                End Select

                ' Opening only when needed means a connection left open by an earlier call is
                ' reused in whatever state it was left.
                If Not (oSqlCmd.Connection.State = ConnectionState.Open) Then
                    oSqlCmd.Connection.Open()
                    ' Isolation level is a session setting, so it is sent only on the shared
                    ' non-transaction connection and only when that connection is kept open,
                    ' letting every later statement on it read uncommitted data.
                    If c_bReadUncommitted And c_bLeaveNonTrxConnectionOpen And oSqlCmd.Connection Is g_oSQLConnection2 Then
                        Dim l_oSQLCommand As New SqlClient.SqlCommand("set transaction isolation level READ UNCOMMITTED")
                        l_oSQLCommand.Connection = g_oSQLConnection2
                        l_oSQLCommand.ExecuteNonQuery()
                    End If

                    ' A pending database switch is applied only right after an open and then
                    ' cleared. If the connection was already open, the name stays pending for the
                    ' next call that opens one.
                    If Not c_sNewDatabase.Trim = "" Then oSqlCmd.Connection.ChangeDatabase(c_sNewDatabase)
                    c_sNewDatabase = ""
                End If

                oSqlCmd.CommandText = sSqlStatement
                oSqlCmd.CommandTimeout = c_iDefaultTimeout
                oSqlCmd.ExecuteNonQuery()
                Return 0
            Catch e As SqlException
                ' The server error number is kept for callers that need to tell errors apart,
                ' while the message goes back through sRtnErrMsg with a ProcessSQL prefix.
                c_iSQLErrorNumber = e.Number
                sRtnErrMsg = "ProcessSQL :" & e.Message
                Return -1
            Catch e As Exception
                sRtnErrMsg = "ProcessSQL :" & e.Message
                Return -1
            Finally
                ' Runs after every Return above as well. With bInTransaction False and
                ' c_bLeaveNonTrxConnectionOpen False, Not (False Or False) is True and the
                ' non-transaction connection closes; either flag True keeps it open. The
                ' transaction and Maclock connections are not closed here.
                If Not (bInTransaction Or c_bLeaveNonTrxConnectionOpen) Then g_oSQLConnection2.Close()
            End Try

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ''' HANA SECTION START HERE '''''''''''''''''''''''''''''''''''''''''''''''''
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ElseIf (Me.SystemType = TrxEnums.SystemType.SAP) Or (Me.SystemType = TrxEnums.SystemType.HANA) Then
            Try
                ' For the Fenbenex database, SAPDBType picks HANA or SQL Server. Other database
                ' types are routed by SystemType: HANA uses the company schema, and anything else
                ' goes through SqlClient.
                If c_eDatabaseType = TrxEnums.DatabaseType.Fenbenex Then
                    ' Fenbenex on HANA always uses the non-transaction HANA connection and ignores
                    ' bInTransaction. No timeout lookup or CommandTimeout is applied on this path.
                    If Me.SAPDBType = TrxEnums.SAPDBType.HANA Then
                        Dim l_oHANACmd As Object
                        Dim l_iHANAErrNum As Short

                        ' Only a Closed connection is given the current string and opened; in any
                        ' other state it passes through unchanged.
                        If (g_oHANAConnection2.State = ConnectionState.Closed) Then
                            g_oHANAConnection2.ConnectionString = c_sCurrentConnString
                            g_oHANAConnection2.Open()
                        End If

                        ' The provider reports its error code through this ByRef Short, so it
                        ' starts at 0, and any nonzero value it sets is returned as the result
                        ' before the command is used.
                        l_iHANAErrNum = iRtnValue

                        l_oHANACmd = HANAProvider.GetNewHANACommand(l_iHANAErrNum, sRtnErrMsg)
                        iRtnValue = l_iHANAErrNum
                        If Not (iRtnValue = 0) Then Return iRtnValue
                        l_oHANACmd.Connection = g_oHANAConnection2

                        ' Setting the schema on each call makes unqualified names resolve in
                        ' FENBENEX, whatever schema a previous call left on this shared
                        ' connection.
                        l_oHANACmd.CommandText = "SET SCHEMA FENBENEX"
                        l_oHANACmd.ExecuteNonQuery()
                        l_oHANACmd.CommandText = sSqlStatement
                        l_oHANACmd.ExecuteNonQuery()
                    Else
                        ' Fenbenex on SQL Server under SAP follows the same transaction and open
                        ' rules as the SQL branch. It differs in checking SAPSqlTransactionInUse,
                        ' reading the SAP timeout and never applying READ UNCOMMITTED.
                        GetSAPTimeoutValue()
                        Dim l_sqlCmd As New SqlClient.SqlCommand
                        If bInTransaction Then
                            If Not SAPSqlTransactionInUse(sRtnErrMsg) Then
                                Return -1
                            End If
                            l_sqlCmd.Connection = g_oSQLConnection
                            l_sqlCmd.Transaction = g_oSQLTransaction
                        Else
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            l_sqlCmd.Connection = g_oSQLConnection2
                        End If

                        If Not (l_sqlCmd.Connection.State = ConnectionState.Open) Then
                            l_sqlCmd.Connection.Open()
                            If Not c_sNewDatabase.Trim = "" Then l_sqlCmd.Connection.ChangeDatabase(c_sNewDatabase)
                            c_sNewDatabase = ""
                        End If

                        l_sqlCmd.CommandText = sSqlStatement
                        l_sqlCmd.CommandTimeout = c_iDefaultTimeout
                        l_sqlCmd.ExecuteNonQuery()
                    End If
                ElseIf Me.SystemType = TrxEnums.SystemType.HANA Then
                    Dim l_iHANAErrNum As Short

                    GetSAPTimeoutValue()

                    l_iHANAErrNum = iRtnValue
                    ' Created before the transaction check, so a provider failure is returned even
                    ' when no transaction is active.
                    Dim l_oHANACmd As Object = HANAProvider.GetNewHANACommand(l_iHANAErrNum, sRtnErrMsg)
                    iRtnValue = l_iHANAErrNum

                    If iRtnValue <> 0 Then
                        Return iRtnValue
                    End If

                    ' Inside a transaction the command runs on the HANA transaction connection and
                    ' transaction; outside it, on the shared non-transaction HANA connection.
                    If bInTransaction Then
                        If Not SAPSqlTransactionInUse(sRtnErrMsg) Then
                            Return -1
                        End If
                        l_oHANACmd.Connection = g_oHANAConnection
                        l_oHANACmd.Transaction = g_oHANATransaction
                    Else
                        ' The string is refreshed from c_sCurrentConnString only while the
                        ' connection is not open, so an already open connection keeps pointing
                        ' where it did.
                        If (g_oHANAConnection2.State <> ConnectionState.Open) Then
                            g_oHANAConnection2.ConnectionString = c_sCurrentConnString
                        End If
                        l_oHANACmd.Connection = g_oHANAConnection2
                    End If

                    If (l_oHANACmd.Connection.State <> ConnectionState.Open) Then
                        l_oHANACmd.Connection.Open()
                    End If

                    ' Sent on every call for the same reason as the Fenbenex path: the shared
                    ' non-transaction connection may still be on the FENBENEX schema.
                    l_oHANACmd.CommandText = "SET SCHEMA " & g_sSAPCompanyDB
                    l_oHANACmd.ExecuteNonQuery()
                    l_oHANACmd.CommandText = sSqlStatement
                    l_oHANACmd.CommandTimeout = c_iDefaultTimeout
                    l_oHANACmd.ExecuteNonQuery()
                Else
                    ' SAP systems that are not HANA, for non-Fenbenex databases, go through
                    ' SqlClient with the same rules as the Fenbenex SQL Server path above.
                    GetSAPTimeoutValue()
                    Dim l_sqlCmd As New SqlClient.SqlCommand
                    If bInTransaction Then
                        If Not SAPSqlTransactionInUse(sRtnErrMsg) Then
                            Return -1
                        End If
                        l_sqlCmd.Connection = g_oSQLConnection
                        l_sqlCmd.Transaction = g_oSQLTransaction
                    Else
                        If g_oSQLConnection2.ConnectionString.Trim = "" Then g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                        l_sqlCmd.Connection = g_oSQLConnection2
                    End If

                    If Not (l_sqlCmd.Connection.State = ConnectionState.Open) Then
                        l_sqlCmd.Connection.Open()
                        If Not c_sNewDatabase.Trim = "" Then l_sqlCmd.Connection.ChangeDatabase(c_sNewDatabase)
                        c_sNewDatabase = ""
                    End If

                    l_sqlCmd.CommandText = sSqlStatement
                    l_sqlCmd.CommandTimeout = c_iDefaultTimeout
                    l_sqlCmd.ExecuteNonQuery()

                End If

                ' Reached by all three SAP and HANA paths once their statement has run without
                ' throwing.
                Return 0
            Catch e As SqlException
                c_iSQLErrorNumber = e.Number
                sRtnErrMsg = "ProcessSQL :" & e.Message
                Return -1
            Catch e As Exception
                sRtnErrMsg = "ProcessSQL :" & e.Message
                Return -1
            Finally
                ' Which non-transaction connection is closed depends on SAPDBType and the
                ' keep-open flag alone, not on bInTransaction or on which path ran. A transaction
                ' is not closed here because it lives on a separate connection.
                If Me.SAPDBType = TrxEnums.SAPDBType.HANA Then
                    If Not (c_bLeaveNonTrxConnectionOpen) Then
                        g_oHANAConnection2.Close()
                    End If
                ElseIf Not (c_bLeaveNonTrxConnectionOpen) Then
                    g_oSQLConnection2.Close()
                End If
            End Try
        End If

    End Function

    ''' <summary>
    ''' Sends the statement through an SAPbobsCOM recordset on the shared company object instead of
    ''' an ADO.NET connection. Returns SAPConnect's nonzero code unchanged if connecting fails, -1
    ''' with a prefixed message on an exception, and otherwise 0 with sRtnErr cleared.
    ''' </summary>
    Public Function SAPProcessSQL(ByVal sSQL As String, ByRef sRtnErr As String) As Integer
        Dim iRtnVal As Integer = 0
        Dim l_oRecordset As SAPbobsCOM.Recordset = Nothing

        Try
            iRtnVal = SAPConnect(sRtnErr)
            ' This early Return still runs Finally, where the recordset is still Nothing, so
            ' nothing is released.
            If (iRtnVal <> 0) Then Return (iRtnVal)

            l_oRecordset = g_oSAPCompany.GetBusinessObject(SAPbobsCOM.BoObjectTypes.BoRecordset)
            l_oRecordset.DoQuery(sSQL)
            sRtnErr = ""
        Catch e As Exception
            sRtnErr = "SAPProcessSQL:" & e.Message
            iRtnVal = -1
        Finally
            ' The recordset is a COM object, so it is released explicitly on both success and
            ' failure rather than left to the garbage collector.
            If (l_oRecordset Is Nothing) = False Then Fenbenex.Common.ComHelper.ReleaseObject(l_oRecordset)
        End Try

        Return (iRtnVal)
    End Function

    ''' <summary>
    ''' Same routing, connection and closing rules as the first overload, but it also hands back the
    ''' count ExecuteNonQuery returns, through iRtnRecordAffected.
    ''' </summary>
    Public Function ProcessSQL(
                                    ByVal sSqlStatement As String,
                                    ByVal bInTransaction As Boolean,
                                    ByRef iRtnRecordAffected As Integer,
                                    ByRef sRtnErrMsg As String) As Integer

        c_iSQLErrorNumber = 0
        ' Zeroed first so that any failure or early return leaves 0 rather than a value the caller
        ' passed in.
        iRtnRecordAffected = 0
        Dim oSQLCmd As SqlClient.SqlCommand

        Dim iRtnValue As Integer

        If Me.SystemType = TrxEnums.SystemType.SQL Then
            GetTimeoutValue()

            oSQLCmd = New SqlClient.SqlCommand

            Try
                Select Case c_eDatabaseType
                    Case TrxEnums.DatabaseType.CompanyData
                        If bInTransaction Then
                            If Not SqlTransactionInUse(sRtnErrMsg) Then Return -1
                            oSQLCmd.Connection = g_oSQLConnection
                            oSQLCmd.Transaction = g_oSQLTransaction
                        Else
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            oSQLCmd.Connection = g_oSQLConnection2
                        End If
                    Case TrxEnums.DatabaseType.Maclock
                        If g_oSQLConnection2.ConnectionString.Trim = "" Then g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                        oSQLCmd.Connection = g_oSQLMacLockConnection
                    Case TrxEnums.DatabaseType.Fenbenex
                        If bInTransaction Then
                            If Not SqlTransactionInUse(sRtnErrMsg) Then Return -1
                            oSQLCmd.Connection = g_oSQLConnection
                            oSQLCmd.Transaction = g_oSQLTransaction
                        Else
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            oSQLCmd.Connection = g_oSQLConnection2
                        End If
                    Case Else
                End Select

                If Not (oSQLCmd.Connection.State = ConnectionState.Open) Then
                    oSQLCmd.Connection.Open()
                    If c_bReadUncommitted And c_bLeaveNonTrxConnectionOpen And oSQLCmd.Connection Is g_oSQLConnection2 Then
                        Dim l_oSQLCommand As New SqlClient.SqlCommand("set transaction isolation level READ UNCOMMITTED")
                        l_oSQLCommand.Connection = g_oSQLConnection2
                        l_oSQLCommand.ExecuteNonQuery()
                    End If
                    If Not c_sNewDatabase.Trim = "" Then oSQLCmd.Connection.ChangeDatabase(c_sNewDatabase)
                    c_sNewDatabase = ""
                End If
                oSQLCmd.CommandText = sSqlStatement
                oSQLCmd.CommandTimeout = c_iDefaultTimeout
                ' For SqlClient, the count is rows changed by UPDATE, INSERT or DELETE, and -1 for
                ' other statement kinds.
                iRtnRecordAffected = oSQLCmd.ExecuteNonQuery()
                Return 0
            Catch e As SqlException
                c_iSQLErrorNumber = e.Number
                sRtnErrMsg = "ProcessSQL :" & e.Message
                Return -1
            Catch e As Exception
                sRtnErrMsg = "ProcessSQL :" & e.Message
                Return -1
            Finally
                If Not (bInTransaction Or c_bLeaveNonTrxConnectionOpen) Then g_oSQLConnection2.Close()
            End Try
        ElseIf (Me.SystemType = TrxEnums.SystemType.SAP) Or (Me.SystemType = TrxEnums.SystemType.HANA) Then
            Try
                If c_eDatabaseType = TrxEnums.DatabaseType.Fenbenex Then
                    If Me.SAPDBType = TrxEnums.SAPDBType.HANA Then
                        Dim l_oHANACmd As Object
                        Dim l_iHANAErrNum As Short

                        If (g_oHANAConnection2.State = ConnectionState.Closed) Then
                            g_oHANAConnection2.ConnectionString = c_sCurrentConnString
                            g_oHANAConnection2.Open()
                        End If

                        l_iHANAErrNum = iRtnValue

                        l_oHANACmd = HANAProvider.GetNewHANACommand(l_iHANAErrNum, sRtnErrMsg)
                        iRtnValue = l_iHANAErrNum
                        If Not (iRtnValue = 0) Then Return iRtnValue
                        l_oHANACmd.Connection = g_oHANAConnection2

                        l_oHANACmd.CommandText = "SET SCHEMA FENBENEX"
                        l_oHANACmd.ExecuteNonQuery()
                        l_oHANACmd.CommandText = sSqlStatement
                        ' The result of SET SCHEMA is discarded; only the caller's statement
                        ' supplies the count.
                        iRtnRecordAffected = l_oHANACmd.ExecuteNonQuery()
                    Else
                        GetSAPTimeoutValue()
                        Dim l_sqlCmd As New SqlClient.SqlCommand
                        If bInTransaction Then
                            If Not SAPSqlTransactionInUse(sRtnErrMsg) Then
                                Return -1
                            End If
                            l_sqlCmd.Connection = g_oSQLConnection
                            l_sqlCmd.Transaction = g_oSQLTransaction
                        Else
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            l_sqlCmd.Connection = g_oSQLConnection2
                        End If

                        If Not (l_sqlCmd.Connection.State = ConnectionState.Open) Then
                            l_sqlCmd.Connection.Open()
                            If Not c_sNewDatabase.Trim = "" Then l_sqlCmd.Connection.ChangeDatabase(c_sNewDatabase)
                            c_sNewDatabase = ""
                        End If

                        l_sqlCmd.CommandText = sSqlStatement
                        l_sqlCmd.CommandTimeout = c_iDefaultTimeout
                        iRtnRecordAffected = l_sqlCmd.ExecuteNonQuery()
                    End If
                ElseIf Me.SystemType = TrxEnums.SystemType.HANA Then
                    Dim l_iHANAErrNum As Short

                    l_iHANAErrNum = iRtnValue
                    ' In this overload a data adapter is requested before the command, and a
                    ' nonzero code from either request is returned before any connection work.
                    ' GetSAPTimeoutValue runs only after both requests succeed.
                    Dim l_oHANADataAdp As Object = HANAProvider.GetNewHANADataAdapter(l_iHANAErrNum, sRtnErrMsg)
                    iRtnValue = l_iHANAErrNum
                    If iRtnValue <> 0 Then
                        Return iRtnValue
                    End If

                    l_iHANAErrNum = iRtnValue
                    Dim l_oHANACmd As Object = HANAProvider.GetNewHANACommand(l_iHANAErrNum, sRtnErrMsg)
                    iRtnValue = l_iHANAErrNum
                    If iRtnValue <> 0 Then
                        Return iRtnValue
                    End If

                    GetSAPTimeoutValue()

                    If bInTransaction Then
                        If Not SAPSqlTransactionInUse(sRtnErrMsg) Then Return -1
                        l_oHANACmd.Connection = g_oHANAConnection
                        l_oHANACmd.Transaction = g_oHANATransaction
                    Else
                        If Not (g_oHANAConnection2.State = ConnectionState.Open) Then
                            g_oHANAConnection2.ConnectionString = c_sCurrentConnString
                        End If
                        l_oHANACmd.Connection = g_oHANAConnection2
                    End If

                    If Not (l_oHANACmd.Connection.State = ConnectionState.Open) Then
                        l_oHANACmd.Connection.Open()
                    End If

                    ' The schema is switched to the SAP company database before every statement,
                    ' and only the statement's own count is kept.
                    l_oHANACmd.CommandText = "SET SCHEMA " & g_sSAPCompanyDB
                    l_oHANACmd.ExecuteNonQuery()
                    l_oHANACmd.CommandText = sSqlStatement
                    l_oHANACmd.CommandTimeout = c_iDefaultTimeout
                    iRtnRecordAffected = l_oHANACmd.ExecuteNonQuery()

                Else
                    GetSAPTimeoutValue()
                    Dim l_sqlCmd As New SqlClient.SqlCommand
                    If bInTransaction Then
                        If Not SAPSqlTransactionInUse(sRtnErrMsg) Then Return -1
                        l_sqlCmd.Connection = g_oSQLConnection
                        l_sqlCmd.Transaction = g_oSQLTransaction
                    Else
                        If g_oSQLConnection2.ConnectionString.Trim = "" Then g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                        l_sqlCmd.Connection = g_oSQLConnection2
                    End If
                    If Not (l_sqlCmd.Connection.State = ConnectionState.Open) Then
                        l_sqlCmd.Connection.Open()
                        If Not c_sNewDatabase.Trim = "" Then l_sqlCmd.Connection.ChangeDatabase(c_sNewDatabase)
                        c_sNewDatabase = ""
                    End If

                    l_sqlCmd.CommandText = sSqlStatement
                    l_sqlCmd.CommandTimeout = c_iDefaultTimeout
                    iRtnRecordAffected = l_sqlCmd.ExecuteNonQuery()

                End If

                Return 0
            Catch e As SqlException
                c_iSQLErrorNumber = e.Number
                sRtnErrMsg = "ProcessSQL :" & e.Message
                Return -1
            Catch e As Exception
                sRtnErrMsg = "ProcessSQL :" & e.Message
                Return -1
            Finally
                ' As in the first overload, the connection to close is chosen by SAPDBType and
                ' c_bLeaveNonTrxConnectionOpen only.
                If Me.SAPDBType = TrxEnums.SAPDBType.HANA Then
                    If Not (c_bLeaveNonTrxConnectionOpen) Then
                        g_oHANAConnection2.Close()
                    End If
                ElseIf Not (c_bLeaveNonTrxConnectionOpen) Then
                    g_oSQLConnection2.Close()
                End If
            End Try
        End If
    End Function

End Class
