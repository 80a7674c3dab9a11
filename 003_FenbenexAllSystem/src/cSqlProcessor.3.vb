Imports System.Data.SqlClient


Partial Public Class cSqlProcessor

    Implements IDisposable

    '-- Timeout

    '-- Set database type
    '-- Used to indicate that CompanyData<code>.mdf/Ldf or Fenbenex<code>.mdf/Ldf database

    '-- Used to determine if a non-trx sql connection is left open
    '-- or closed immediately after nontrx command execution (Property)

    '-- Flag used to set all SQL Connection used for connection2
    '-- to the ReadUncommitted mode.

    '-- SQL Error Number

    '-- Since the connection2 command is always reused  to minimize
    '-- the number of connections, the current connectionstring is
    '-- check for new connections, especially is Timeclock is connected to different
    '-- databases.

    '-- NEw database that must be explicitly defined/used before calling a commandtext
    '-- Note: Before issuing any sql commandtext, you must check this and issue a ChangeDatabase() command if necessary.
    '-- It is reset after the connection is opened.


#Region " Return Single Row Methods "

    '---------------------------------------------------------------------
    Public Function ReturnSingleRow(ByVal oCmdObject As System.Data.SqlClient.SqlCommand,
                                    ByVal bInTransaction As Boolean,
                                    ByRef oRntDataRow As System.Data.DataRow,
                                    ByRef bRtnRecordsFound As Boolean,
                                    ByRef sRtnErrMsg As String) As Integer
        '---------------------------------------------------------------------
        Const sFUNCTION_NAME As String = "ReturnSingleRow"

        '-- All Parameters output
        '-- MUST RESET THE ERROR VARIABLES HERE
        c_iSQLErrorNumber = 0

        '-- Assume record/s will not be found
        bRtnRecordsFound = False

        '-- If database engine is SQL SERVER...
        If Me.SystemType = TrxEnums.SystemType.Normal Then

            ' -- Set the connection timeout value
            Call GetTimeoutValue()

            Dim oDataAdapter As New SqlDataAdapter

            Try

                '-- Check if connection is to be shared, 2nd connection, etc..
                Select Case c_eDatabaseType
                    Case TrxEnums.DatabaseType.CompanyData
                        If bInTransaction Then
                            oCmdObject.Connection = g_oSQLConnection
                            oCmdObject.Transaction = g_oSQLTransaction
                        Else
                            ' The connection string is filled in only when it is empty. A
                            ' connection already set up keeps its string even if
                            ' c_sCurrentConnString has changed since.
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then
                                g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            oCmdObject.Connection = g_oSQLConnection2
                        End If

                    Case TrxEnums.DatabaseType.Maclock

                        If g_oSQLConnection2.ConnectionString.Trim = "" Then
                            g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                        End If
                        ' The command runs on the MacLock connection, but only connection2 gets a
                        ' connection string here. The Finally block closes the MacLock connection
                        ' when non-trx connections are not left open.
                        oCmdObject.Connection = g_oSQLMacLockConnection

                    Case TrxEnums.DatabaseType.Fenbenex

                        If bInTransaction Then
                            oCmdObject.Connection = g_oSQLConnection
                            oCmdObject.Transaction = g_oSQLTransaction
                        Else
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then
                                g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            oCmdObject.Connection = g_oSQLConnection2
                        End If

                End Select

                '-- Open Connection
                If oCmdObject.Connection.State <> ConnectionState.Open Then

                    ' The isolation level is set only right after an open. SET TRANSACTION
                    ' ISOLATION LEVEL lasts for the session, so it carries over to later reads
                    ' while the connection stays open.
                    oCmdObject.Connection.Open()

                    '-- Additional task for connection2
                    If c_bReadUncommitted And c_bLeaveNonTrxConnectionOpen And oCmdObject.Connection Is g_oSQLConnection2 Then
                        '-- All sql commands uses Read Uncommitted isolation level
                        Dim oSQLCommand As New SqlCommand
                        oSQLCommand.CommandText = "set transaction isolation level READ UNCOMMITTED"
                        oSQLCommand.Connection = g_oSQLConnection2
                        oSQLCommand.ExecuteNonQuery()
                    End If

                    '-- New target database
                    '-- Note: Must be typed-out, DO NOT USE def const variable
                    If c_sNewDatabase.Trim <> "" Then
                        oCmdObject.Connection.ChangeDatabase(c_sNewDatabase)
                    End If
                    ' The pending database is cleared only after a fresh open, so ChangeDatabase
                    ' runs once per opening and the connection stays on that database while it is
                    ' open. If the connection was already open, the pending name is not applied
                    ' and waits for the next open.
                    c_sNewDatabase = ""
                End If

                ' -- SQL table/s to be modified (first table in the list)
                oCmdObject.CommandTimeout = c_iDefaultTimeout
                ' The timeout is reapplied on every call, so a value passed in on oCmdObject is
                ' always replaced by c_iDefaultTimeout.
                oDataAdapter.SelectCommand = oCmdObject

                Dim oDataTable As New DataTable
                ' Fill opens and closes the connection itself only when it was closed. Here it is
                ' already open, so the connection state is left to the Finally block.
                oDataAdapter.Fill(oDataTable)
                '-- Only 1 record, the first record 
                If Not (oDataTable Is Nothing) Then
                    If oDataTable.Rows.Count > 0 Then
                        bRtnRecordsFound = True
                        ' When no row matches, oRntDataRow keeps whatever the caller passed in.
                        ' Check bRtnRecordsFound, not the row, to tell whether a row was found.
                        ' Any rows after the first are read by Fill and then dropped.
                        oRntDataRow = oDataTable.Rows(0)
                    End If
                End If

            Catch oExc As SqlException
                ' SQL Server error number, kept so callers can react to specific errors such as
                ' timeouts or deadlocks.
                c_iSQLErrorNumber = oExc.Number
                sRtnErrMsg = sFUNCTION_NAME & " :" & oExc.Message
                Return -1

            Catch Exc As Exception
                sRtnErrMsg = sFUNCTION_NAME & ":" & Exc.Message
                ' This does not return right away. The method then returns -1, with
                ' c_iSQLErrorNumber still 0. Only a SqlException sets the error number. On success
                ' sRtnErrMsg is never cleared, so it keeps the caller's value.
                ReturnSingleRow = -1

            Finally
                '-- Always check if trx connection
                If bInTransaction = False Then
                    ' Connection2 is closed here, and the MacLock connection below. The
                    ' transaction connection stays open for the rest of the transaction.
                    If c_bLeaveNonTrxConnectionOpen = False Then
                        g_oSQLConnection2.Close()
                    End If
                End If
                If c_eDatabaseType = TrxEnums.DatabaseType.Maclock AndAlso c_bLeaveNonTrxConnectionOpen = False Then
                    g_oSQLMacLockConnection.Close()
                End If
            End Try

        End If


        '-- If db engine is SAP or HANA
        If Me.SystemType = TrxEnums.SystemType.SAP Or
           Me.SystemType = TrxEnums.SystemType.HANA Then
            '-- Create and fill DataTable
            Try
                If c_eDatabaseType = TrxEnums.DatabaseType.Fenbenex Then
                    Dim oDataTable As New DataTable

                    '-- Set schema to FENBENEX
                    If Me.SAPDBType = TrxEnums.SAPDBType.HANA Then
                        ' bInTransaction is not consulted on this path. The read always goes
                        ' through connection2 and no transaction is attached.
                        If g_oHANAConnection2.State = ConnectionState.Closed Then
                            ' The string can only be reassigned while the connection is closed, so
                            ' a change to c_sCurrentConnString takes effect on the next open.
                            g_oHANAConnection2.ConnectionString = c_sCurrentConnString
                            g_oHANAConnection2.Open()
                        End If
                        ' The function's own return value is passed as the error code and checked
                        ' after the call. If it is nonzero, Exit Try still runs Finally, and that
                        ' value becomes the method's result along with sRtnErrMsg.
                        Dim oCmd = Fenbenex.Common.HANAProvider.GetNewHANACommand(ReturnSingleRow, sRtnErrMsg)
                        If ReturnSingleRow <> 0 Then Exit Try
                        oCmd.Connection = g_oHANAConnection2
                        ' SET SCHEMA holds for the session. While connection2 is left open, later
                        ' commands on it resolve unqualified names in FENBENEX until another SET
                        ' SCHEMA runs.
                        oCmd.CommandText = "SET SCHEMA FENBENEX"
                        oCmd.ExecuteNonQuery()

                        '-- Force FENBENEX DB Command
                        Fenbenex.Common.HANAProvider.ConvertHANACommandObject(oCmdObject, oCmd)

                        '-- Create dataadapter
                        Dim oDA = Fenbenex.Common.HANAProvider.GetNewHANADataAdapter(ReturnSingleRow, sRtnErrMsg)
                        If ReturnSingleRow <> 0 Then Exit Try
                        oDA.SelectCommand = oCmd
                        oDA.Fill(oDataTable)

                    Else

                        '-- Set the connection timeout value
                        Call GetSAPTimeoutValue()

                        Dim oDataAdapter As New SqlDataAdapter
                        Dim oCmd As New SqlCommand
                        If bInTransaction Then
                            ' If there is no usable SQL transaction, this returns -1 before any
                            ' connection is bound. Finally still runs and may close connection2.
                            If SAPSqlTransactionInUse(sRtnErrMsg) = False Then
                                Return -1
                            End If
                            oCmdObject.Connection = g_oSQLConnection
                            oCmdObject.Transaction = g_oSQLTransaction
                        Else
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then
                                g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            oCmdObject.Connection = g_oSQLConnection2
                        End If

                        '-- Open connection
                        If oCmdObject.Connection.State <> ConnectionState.Open Then

                            oCmdObject.Connection.Open()

                            '-- Additional task for connection2
                            If c_bReadUncommitted And c_bLeaveNonTrxConnectionOpen Then
                                '-- All sql commands uses Read Uncommitted isolation level
                                Dim oSQLCommand As New SqlCommand
                                oSQLCommand.CommandText = "set transaction isolation level READ UNCOMMITTED"
                                oSQLCommand.Connection = g_oSQLConnection2
                                oSQLCommand.ExecuteNonQuery()
                            End If

                            '-- New target database
                            '-- Note: Must be typed-out, DO NOT USE def const variable
                            If c_sNewDatabase.Trim <> "" Then
                                oCmdObject.Connection.ChangeDatabase(c_sNewDatabase)
                            End If
                            c_sNewDatabase = ""
                        End If
                        '-- SQL table/s to be modified (first table in the list)
                        oCmdObject.CommandTimeout = c_iDefaultTimeout
                        oDataAdapter.SelectCommand = oCmdObject
                        ' The table starts empty for every call, so Rows(0) is always a row from
                        ' this query.
                        oDataAdapter.Fill(oDataTable)

                    End If

                    '-- Only 1 record, the first record 
                    If Not (oDataTable Is Nothing) Then
                        If oDataTable.Rows.Count > 0 Then
                            bRtnRecordsFound = True
                            oRntDataRow = oDataTable.Rows(0)
                        End If
                    End If


                Else    '-- NON-FENBENEX TABLE
                    Dim oDataTable As New DataTable
                    If Me.SystemType = TrxEnums.SystemType.HANA Then
                        '-- Create and fill DataTable
                        GetSAPTimeoutValue()

                        Dim oDA = Fenbenex.Common.HANAProvider.GetNewHANADataAdapter(ReturnSingleRow, sRtnErrMsg)
                        If ReturnSingleRow <> 0 Then Exit Try
                        Dim oCmd = Fenbenex.Common.HANAProvider.GetNewHANACommand(ReturnSingleRow, sRtnErrMsg)
                        If ReturnSingleRow <> 0 Then Exit Try

                        '-- Check if connection is to be shared, 2nd connection, etc..
                        If bInTransaction Then
                            ' Same check as the SQL Server path. It fails before the HANA
                            ' transaction is attached to the command.
                            If SAPSqlTransactionInUse(sRtnErrMsg) = False Then
                                Return -1
                            End If
                            oCmd.Connection = g_oHANAConnection
                            oCmd.Transaction = g_oHANATransaction
                        Else
                            If g_oHANAConnection2.State <> ConnectionState.Open Then
                                g_oHANAConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            oCmd.Connection = g_oHANAConnection2
                        End If

                        '-- Open Connection
                        If oCmd.Connection.State <> ConnectionState.Open Then

                            oCmd.Connection.Open()

                            '-- Additional task for connection2
                            If c_bReadUncommitted And c_bLeaveNonTrxConnectionOpen Then
                            End If

                            '-- New target database
                            '-- Note: Must be typed-out, DO NOT USE def const variable
                            If c_sNewDatabase.Trim <> "" Then
                                oCmd.Connection.ChangeDatabase(c_sNewDatabase)
                            End If
                            c_sNewDatabase = ""
                        End If


                        '-- Set schema to the SAP company database
                        oCmd.CommandText = "SET SCHEMA " & g_sSAPCompanyDB
                        ' The schema is set on every call, before the caller's command is
                        ' converted onto oCmd. Unqualified table names in the converted command
                        ' then resolve against the SAP company schema.
                        oCmd.ExecuteNonQuery()

                        '-- Convert the command to a HANA command
                        Fenbenex.Common.HANAProvider.ConvertHANACommandObject(oCmdObject, oCmd)
                        ' Set after the conversion, so the command that runs uses the SAP timeout
                        ' from GetSAPTimeoutValue.
                        oCmd.CommandTimeout = c_iDefaultTimeout             '-- Command timeout in SAP variant
                        oDA.SelectCommand = oCmd

                        oDA.Fill(oDataTable)
                        '-- Only 1 record, the first record 
                        If Not (oDataTable Is Nothing) Then
                            If oDataTable.Rows.Count > 0 Then
                                bRtnRecordsFound = True
                                oRntDataRow = oDataTable.Rows(0)
                            End If
                        End If


                    Else    '-- SQL SERVER System

                        '-- Set the connection timeout value
                        Call GetSAPTimeoutValue()

                        Dim oDataAdapter As New SqlDataAdapter
                        Dim oCmd As New SqlCommand
                        If bInTransaction Then
                            If SAPSqlTransactionInUse(sRtnErrMsg) = False Then
                                Return -1
                            End If
                            oCmdObject.Connection = g_oSQLConnection
                            oCmdObject.Transaction = g_oSQLTransaction
                        Else
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then
                                g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            oCmdObject.Connection = g_oSQLConnection2
                        End If

                        '-- Open connection
                        If oCmdObject.Connection.State <> ConnectionState.Open Then

                            oCmdObject.Connection.Open()

                            '-- Additional task for connection2
                            If c_bReadUncommitted And c_bLeaveNonTrxConnectionOpen Then
                                '-- All sql commands uses Read Uncommitted isolation level
                                Dim oSQLCommand As New SqlCommand
                                oSQLCommand.CommandText = "set transaction isolation level READ UNCOMMITTED"
                                oSQLCommand.Connection = g_oSQLConnection2
                                oSQLCommand.ExecuteNonQuery()
                            End If

                            '-- New target database
                            '-- Note: Must be typed-out, DO NOT USE def const variable
                            If c_sNewDatabase.Trim <> "" Then
                                oCmdObject.Connection.ChangeDatabase(c_sNewDatabase)
                            End If
                            c_sNewDatabase = ""
                        End If
                        '-- SQL table/s to be modified (first table in the list)
                        oCmdObject.CommandTimeout = c_iDefaultTimeout
                        oDataAdapter.SelectCommand = oCmdObject
                        oDataAdapter.Fill(oDataTable)

                        '-- Only 1 record, the first record 
                        If Not (oDataTable Is Nothing) Then
                            If oDataTable.Rows.Count > 0 Then
                                bRtnRecordsFound = True
                                oRntDataRow = oDataTable.Rows(0)
                            End If
                        End If
                    End If
                End If

            Catch oExc As SqlClient.SqlException
                c_iSQLErrorNumber = oExc.Number
                sRtnErrMsg = sFUNCTION_NAME & ": " & oExc.Message
                Return -1

            Catch Exc As Exception
                sRtnErrMsg = sFUNCTION_NAME & ": " & Exc.Message
                Return -1

            Finally
                ' This Finally ignores bInTransaction. It closes connection2 whenever
                ' c_bLeaveNonTrxConnectionOpen is False, even after a transactional read. The
                ' transaction connection itself is never closed here.
                If Me.SAPDBType = TrxEnums.SAPDBType.HANA Then
                    '-- Always check if trx connection
                    If c_bLeaveNonTrxConnectionOpen = False Then
                        g_oHANAConnection2.Close()
                    End If
                Else
                    '-- Always check if trx connection
                    If c_bLeaveNonTrxConnectionOpen = False Then
                        g_oSQLConnection2.Close()
                    End If
                End If
            End Try

        End If
    End Function


#End Region

End Class
