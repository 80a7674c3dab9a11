' Runs a caller-built select command and returns its rows in a DataTable, choosing the connection
' and database engine from SystemType, c_eDatabaseType and SAPDBType. For AllSystem, and for
' SAP/HANA setups whose SAPDBType is not SAP, the SqlCommand runs on SQL Server: g_oSQLConnection
' with g_oSQLTransaction inside a transaction, or g_oSQLConnection2 outside one. When SAPDBType is
' SAP, the SqlCommand is handed to HANAProvider to build a HANA command and adapter, after the
' connection's schema is set. Shared state links calls: c_sNewDatabase is consumed on the first
' open, and c_bLeaveNonTrxConnectionOpen decides whether the non-transactional connection survives
' between calls.
Imports Fenbenex.Common
Imports Fenbenex.AllSystem.TrxEnums

Partial Public Class cSqlProcessor

    ''' <summary>
    ''' Returns 0 on success and -1 after an exception or a failed transaction check. Nonzero codes
    ''' from HANAProvider are passed through unchanged. sRtnErrMsg is written only on failure or by
    ''' the provider calls. bRtnRecordsFound reports whether the returned table holds any row.
    ''' </summary>
    Public Function ReturnValues(ByVal oCmdObject As SqlClient.SqlCommand,
                                           ByVal bInTransaction As Boolean,
                                           ByRef oRtnDataTable As DataTable,
                                           ByRef bRtnRecordsFound As Boolean,
                                           ByRef sRtnErrMsg As String) As Integer

        Dim iRtn As Integer
        Dim oInternalDataAdapter As SqlClient.SqlDataAdapter
        ' Declared As Object, so the HANA adapter and command are late-bound and their members
        ' resolve only at run time.
        Dim oHANADataAdapter As Object
        Dim oHANACmdObject As Object

        ' Reset on every call, so c_iSQLErrorNumber reflects only this call. Any non-SQL exception
        ' leaves it at 0.
        c_iSQLErrorNumber = 0

        If (SystemType = SystemType.AllSystem) Then

            ' Runs before c_iDefaultTimeout is copied onto the command further down.
            GetTimeoutValue()


            oInternalDataAdapter = New SqlClient.SqlDataAdapter
            ' Cleared before the Try, so any failure reports no records.
            bRtnRecordsFound = False

            Try

                ' -- Get correct connection type
                Select Case c_eDatabaseType

                    Case DatabaseType.CompanyData
                        ' A SqlCommand run on a connection with a pending local transaction must
                        ' carry that transaction, so both are set together.
                        If (bInTransaction = True) Then
                            oCmdObject.Connection = g_oSQLConnection
                            oCmdObject.Transaction = g_oSQLTransaction
                        Else

                            ' -- Make sure connection string isn't blank!
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then g_oSQLConnection2.ConnectionString = c_sCurrentConnString

                            ' Reads outside a transaction go through the second connection, so
                            ' they never join the work pending on g_oSQLConnection.
                            oCmdObject.Connection = g_oSQLConnection2
                        End If
                    Case DatabaseType.Maclock
                        ' -- Make sure connection string isn't blank!
                        If g_oSQLConnection2.ConnectionString.Trim = "" Then g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                        ' Maclock reads use their own connection whatever bInTransaction says.
                        oCmdObject.Connection = g_oSQLMacLockConnection

                    Case DatabaseType.Fenbenex
                        If (bInTransaction = True) Then
                            oCmdObject.Connection = g_oSQLConnection
                            oCmdObject.Transaction = g_oSQLTransaction
                        Else

                            ' -- Make sure connection string isn't blank!
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then g_oSQLConnection2.ConnectionString = c_sCurrentConnString

                            oCmdObject.Connection = g_oSQLConnection2
                        End If
                End Select

                ' Session setup runs only when the connection is opened here. A connection left
                ' open by an earlier call keeps the isolation level and database it already has.
                If (oCmdObject.Connection.State <> ConnectionState.Open) Then

                    oCmdObject.Connection.Open()

                    ' -- Set isolation level
                    If ((c_bReadUncommitted = True) And (c_bLeaveNonTrxConnectionOpen = True)) And oCmdObject.Connection Is g_oSQLConnection2 Then

                        Dim oReadUncommittedCmd As New SqlClient.SqlCommand("set transaction isolation level READ UNCOMMITTED")

                        oReadUncommittedCmd.Connection = g_oSQLConnection2
                        oReadUncommittedCmd.ExecuteNonQuery()

                    End If

                    ' -- Set database
                    If c_sNewDatabase.Trim() <> "" Then oCmdObject.Connection.ChangeDatabase(c_sNewDatabase)
                    ' Cleared after the open, so a requested database switch applies once. If the
                    ' connection was already open, the request stays pending until the next open.
                    c_sNewDatabase = ""

                End If

                oCmdObject.CommandTimeout = c_iDefaultTimeout

                oInternalDataAdapter.SelectCommand = oCmdObject

                Dim oTempDT As New DataTable

                ' The connection is already open, so Fill runs the query without opening or
                ' closing it.
                oInternalDataAdapter.Fill(oTempDT)

                oRtnDataTable = New DataTable
                If (oTempDT IsNot Nothing) Then

                    oRtnDataTable = oTempDT

                    ' Example: 3 rows gives True; 0 rows gives an empty table and False, yet the
                    ' method still returns 0, so an empty result is not an error.
                    If (oRtnDataTable.Rows.Count > 0) Then
                        bRtnRecordsFound = True
                    End If

                End If

            Catch oSQLEx As SqlClient.SqlException

                ' Keeps the server's error number so callers can test the specific SQL Server
                ' error code.
                c_iSQLErrorNumber = oSQLEx.Number

                sRtnErrMsg = "ReturnValues :" & oSQLEx.Message
                iRtn = -1

            Catch oEx As Exception

                sRtnErrMsg = "ReturnValues :" & oEx.Message
                iRtn = -1

            Finally

                ' The transactional connection is never closed here; it is left for whatever code
                ' commits or rolls back.
                If (bInTransaction = False) Then
                    If (c_bLeaveNonTrxConnectionOpen = False) Then g_oSQLConnection2.Close()
                End If
            End Try

        End If

        ' SAP and HANA share this block; SAPDBType then picks the HANA provider or SQL Server.
        If ((SystemType = SystemType.SAP) Or (SystemType = SystemType.HANA)) Then

            Try
                ' Fenbenex data on SAP uses the fixed FENBENEX schema, and the Exit Try below skips
                ' the company-schema path.
                If c_eDatabaseType = DatabaseType.Fenbenex Then

                    ' A table passed in by the caller is kept, and Fill adds rows to it. Example:
                    ' a table already holding 2 rows plus a query returning 0 rows still sets
                    ' bRtnRecordsFound to True.
                    If IsNothing(oRtnDataTable) Then oRtnDataTable = New DataTable

                    bRtnRecordsFound = False

                    If (SAPDBType = TrxEnums.SAPDBType.SAP) Then

                        ' -- Convert SqlCommand object to HANACommand
                        If g_oHANAConnection2.State = ConnectionState.Closed Then
                            g_oHANAConnection2.ConnectionString = c_sCurrentConnString
                            ' The non-transactional HANA connection is opened with the current
                            ' connection string only when it is closed.
                            g_oHANAConnection2.Open()
                        End If

                        ' Each provider call reports failure through iRtn and sRtnErrMsg; Exit Try
                        ' leaves with that code while Finally still runs.
                        oHANACmdObject = HANAProvider.GetNewHANACommand(iRtn, sRtnErrMsg)
                        If (iRtn <> 0) Then Exit Try
                        oHANACmdObject.Connection = g_oHANAConnection2

                        ' The schema statement runs on this command before
                        ' ConvertHANACommandObject replaces its contents with the caller's query,
                        ' so the order of these steps matters.
                        oHANACmdObject.CommandText = "SET SCHEMA FENBENEX"
                        oHANACmdObject.ExecuteNonQuery()

                        ' The caller's SqlCommand is the source for the HANA command that is
                        ' actually executed.
                        HANAProvider.ConvertHANACommandObject(oCmdObject, oHANACmdObject)

                        oHANADataAdapter = HANAProvider.GetNewHANADataAdapter(iRtn, sRtnErrMsg)
                        If (iRtn <> 0) Then Exit Try

                        oHANACmdObject.CommandTimeout = c_iDefaultTimeout

                        oHANADataAdapter.SelectCommand = oHANACmdObject
                        oHANADataAdapter.Fill(oRtnDataTable)

                    Else

                        ' -- Process normally
                        oInternalDataAdapter = New SqlClient.SqlDataAdapter

                        If (bInTransaction) Then
                            ' Without a usable transaction the read is not run; the method returns
                            ' -1 with the message SAPSqlTransactionInUse wrote.
                            If (SAPSqlTransactionInUse(sRtnErrMsg) = False) Then
                                iRtn = -1
                                Exit Try
                            End If

                            oCmdObject.Connection = g_oSQLConnection
                            oCmdObject.Transaction = g_oSQLTransaction
                        Else

                            ' -- Make sure connection string isn't blank!
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then g_oSQLConnection2.ConnectionString = c_sCurrentConnString

                            oCmdObject.Connection = g_oSQLConnection2
                        End If

                        If (oCmdObject.Connection.State <> ConnectionState.Open) Then

                            oCmdObject.Connection.Open()

                            ' -- Set isolation level
                            If ((c_bReadUncommitted = True) And (c_bLeaveNonTrxConnectionOpen = True)) Then

                                Dim oReadUncommittedCmd As New SqlClient.SqlCommand("set transaction isolation level READ UNCOMMITTED")

                                oReadUncommittedCmd.Connection = g_oSQLConnection2
                                oReadUncommittedCmd.ExecuteNonQuery()

                            End If

                            ' -- Set database
                            If (c_sNewDatabase.Trim() <> "") Then oCmdObject.Connection.ChangeDatabase(c_sNewDatabase)
                            c_sNewDatabase = ""

                        End If

                        oCmdObject.CommandTimeout = c_iDefaultTimeout

                        oInternalDataAdapter.SelectCommand = oCmdObject
                        ' Fill appends to oRtnDataTable, which may already hold the caller's rows.
                        oInternalDataAdapter.Fill(oRtnDataTable)

                    End If

                    If (oRtnDataTable.Rows.Count > 0) Then
                        bRtnRecordsFound = True
                    End If

                    Exit Try

                End If

                ' -- Not Fenbenex for SAP
                If (SAPDBType = TrxEnums.SAPDBType.SAP) Then

                    ' Same reuse rule as the Fenbenex path: the caller's table is kept and
                    ' receives the new rows.
                    If IsNothing(oRtnDataTable) Then oRtnDataTable = New DataTable

                    ' -- Get HANA objects
                    oHANADataAdapter = HANAProvider.GetNewHANADataAdapter(iRtn, sRtnErrMsg)
                    If (iRtn <> 0) Then Exit Try

                    oHANACmdObject = HANAProvider.GetNewHANACommand(iRtn, sRtnErrMsg)
                    If (iRtn <> 0) Then Exit Try

                    ' -- Enable selecting from proper database with SAP
                    If (bInTransaction) Then
                        If (SAPSqlTransactionInUse(sRtnErrMsg) = False) Then
                            iRtn = -1
                            Exit Try
                        End If

                        ' Transactional HANA reads use the primary HANA connection together with
                        ' its transaction.
                        oHANACmdObject.Connection = g_oHANAConnection
                        oHANACmdObject.Transaction = g_oHANATransaction
                    Else

                        If (g_oHANAConnection2.State <> ConnectionState.Open) Then
                            ' The connection string is replaced only while the connection is not
                            ' open.
                            g_oHANAConnection2.ConnectionString = c_sCurrentConnString
                        End If

                        oHANACmdObject.Connection = g_oHANAConnection2
                    End If

                    If (oHANACmdObject.Connection.State <> ConnectionState.Open) Then

                        oHANACmdObject.Connection.Open()

                        ' -- Set isolation level
                        If ((c_bReadUncommitted = True) And (c_bLeaveNonTrxConnectionOpen = True)) Then
                        End If

                    End If

                    ' -- Switch database to company database
                    oHANACmdObject.CommandText = "SET SCHEMA " & g_sSAPCompanyDB
                    ' Non-Fenbenex data is read from the company schema named in g_sSAPCompanyDB,
                    ' set on the connection before the caller's query runs.
                    oHANACmdObject.ExecuteNonQuery()

                    ' -- Convert SqlCommand object to HANACommand
                    HANAProvider.ConvertHANACommandObject(oCmdObject, oHANACmdObject)

                    ' The timeout is set after the conversion, so c_iDefaultTimeout is the value
                    ' in force when the query runs.
                    oHANACmdObject.CommandTimeout = c_iDefaultTimeout

                    ' -- Fill data table
                    oHANADataAdapter.SelectCommand = oHANACmdObject
                    oHANADataAdapter.Fill(oRtnDataTable)

                Else
                    ' -- Process normally

                    If IsNothing(oRtnDataTable) Then oRtnDataTable = New DataTable

                    oInternalDataAdapter = New SqlClient.SqlDataAdapter

                    If (bInTransaction) Then
                        If (SAPSqlTransactionInUse(sRtnErrMsg) = False) Then
                            iRtn = -1
                            Exit Try
                        End If

                        oCmdObject.Connection = g_oSQLConnection
                        oCmdObject.Transaction = g_oSQLTransaction
                    Else

                        ' -- Make sure connection string isn't blank!
                        If g_oSQLConnection2.ConnectionString.Trim = "" Then g_oSQLConnection2.ConnectionString = c_sCurrentConnString

                        ' As in AllSystem mode, reads outside a transaction use the second SQL
                        ' connection, filling in a blank connection string first.
                        oCmdObject.Connection = g_oSQLConnection2
                    End If

                    If (oCmdObject.Connection.State <> ConnectionState.Open) Then

                        oCmdObject.Connection.Open()

                        ' -- Set isolation level
                        If ((c_bReadUncommitted = True) And (c_bLeaveNonTrxConnectionOpen = True)) Then

                            Dim oReadUncommittedCmd As New SqlClient.SqlCommand("set transaction isolation level READ UNCOMMITTED")

                            oReadUncommittedCmd.Connection = g_oSQLConnection2
                            oReadUncommittedCmd.ExecuteNonQuery()

                        End If

                        ' -- Set database
                        If (c_sNewDatabase.Trim() <> "") Then oCmdObject.Connection.ChangeDatabase(c_sNewDatabase)
                        ' The one-shot database request is consumed here as well, so it is spent
                        ' by whichever branch opens a connection first.
                        c_sNewDatabase = ""

                    End If

                    oCmdObject.CommandTimeout = c_iDefaultTimeout

                    oInternalDataAdapter.SelectCommand = oCmdObject
                    oInternalDataAdapter.Fill(oRtnDataTable)

                End If

                ' Row count covers the HANA and SQL fills alike, including any rows the caller's
                ' table already held.
                If (oRtnDataTable.Rows.Count > 0) Then
                    bRtnRecordsFound = True
                End If

            Catch oSQLEx As SqlClient.SqlException

                ' Same error capture as the AllSystem block, so callers read one field whichever
                ' engine ran.
                c_iSQLErrorNumber = oSQLEx.Number

                sRtnErrMsg = "ReturnValues :" & oSQLEx.Message
                iRtn = -1

            Catch oEx As Exception

                sRtnErrMsg = "ReturnValues :" & oEx.Message
                iRtn = -1

            Finally

                ' SAPDBType picks which second connection to close; c_bLeaveNonTrxConnectionOpen
                ' keeps it open for the next call.
                If (SAPDBType = SAPDBType.SAP) Then
                    If (c_bLeaveNonTrxConnectionOpen = False) Then g_oHANAConnection2.Close()
                Else
                    If (c_bLeaveNonTrxConnectionOpen = False) Then g_oSQLConnection2.Close()
                End If

            End Try

        End If

        ' iRtn is never assigned on a successful path, so its default 0 signals success.
        Return iRtn

    End Function

End Class
