' Reads the first row returned by a SQL statement into a DataRow, picking the connection by system
' type (SQL Server, SAP or HANA), by database type and by whether the caller is inside a
' transaction. Transactional reads run on the shared primary connection and transaction, but only
' after a check that a transaction is active. Other reads use a second shared connection that is
' opened on demand. When that connection is first opened it can be switched to READ UNCOMMITTED
' and to a pending database name, and it is closed in Finally unless the class is set to leave it
' open. The result is 0 on success and -1 on failure with a message, and SQL errors also store
' their error number.
Imports System.Data.SqlClient
Imports Fenbenex.AllPrint.Common
Imports Fenbenex.Common

Partial Public Class cSqlProcessor
    Implements IDisposable


    ''' <summary>
    ''' The statement is run through a data adapter into a new DataTable, and only Rows(0) is handed
    ''' back; for example, a query yielding three rows sets bRtnRecordsFound True and returns the
    ''' first. With zero rows the flag stays False and oRntDataRow is left as the caller passed it.
    ''' </summary>
    Public Function ReturnSingleRow(ByVal sSqlStatement As String,
                                    ByVal bInTransaction As Boolean,
                                    ByRef oRntDataRow As DataRow,
                                    ByRef bRtnRecordsFound As Boolean,
                                    ByRef sRtnErrMsg As String) As Integer
        ' The return value starts at 0 and is passed ByRef to the HANA provider helpers, which can
        ' set it nonzero; each helper call is followed by an early exit that keeps that value.
        ReturnSingleRow = 0
        ' Reset so that an error number stored by an earlier call is not read as belonging to this
        ' one.
        c_iSQLErrorNumber = 0
        bRtnRecordsFound = False

        ' If SystemType is neither SQL, SAP nor HANA, no block runs and the function returns 0
        ' with bRtnRecordsFound False.
        If SystemType = TrxEnums.SystemType.SQL Then
            Call GetTimeoutValue()
            Dim oSQLDataAdapter As New SqlDataAdapter
            Dim oSQLCommand As New SqlCommand
            bRtnRecordsFound = False

            Try
                oSQLCommand.CommandText = sSqlStatement

                ' All three database types take identical paths. Any other value leaves the
                ' command without a connection, so the state check below throws and the general
                ' catch returns -1.
                Select Case c_eDatabaseType
                    Case TrxEnums.DatabaseType.CompanyData
                        If bInTransaction Then
                            ' sRtnErrMsg is passed to the check so it can carry the reason back
                            ' when no transaction is active; the method then returns -1 without
                            ' opening anything.
                            If SqlTransactionInUse(sRtnErrMsg) = False Then
                                Return -1
                            Else
                                oSQLCommand.Connection = g_oSQLConnection
                                oSQLCommand.Transaction = g_oSQLTransaction
                            End If
                        Else
                            ' The connection string is filled only when blank, so once set it is
                            ' kept across calls even if c_sCurrentConnString later changes.
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then
                                g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            oSQLCommand.Connection = g_oSQLConnection2
                        End If

                    Case TrxEnums.DatabaseType.Maclock
                        If bInTransaction Then
                            If SqlTransactionInUse(sRtnErrMsg) = False Then
                                Return -1
                            Else
                                oSQLCommand.Connection = g_oSQLConnection
                                oSQLCommand.Transaction = g_oSQLTransaction
                            End If
                        Else
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then
                                g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            oSQLCommand.Connection = g_oSQLConnection2
                        End If

                    Case TrxEnums.DatabaseType.Fenbenex
                        If bInTransaction Then
                            If SqlTransactionInUse(sRtnErrMsg) = False Then
                                Return -1
                            Else
                                oSQLCommand.Connection = g_oSQLConnection
                                oSQLCommand.Transaction = g_oSQLTransaction
                            End If
                        Else
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then
                                g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            oSQLCommand.Connection = g_oSQLConnection2
                        End If

                End Select

                ' Session setup happens only when this call opens the connection. A connection
                ' left open by an earlier call keeps whatever isolation level and database it
                ' already had.
                If oSQLCommand.Connection.State <> ConnectionState.Open Then
                    oSQLCommand.Connection.Open()
                    If (c_bReadUncommitted = True) And (c_bLeaveNonTrxConnectionOpen = True) Then
                        'Allows SELECT READ UNCOMMITTED.
                        Dim oSQLCommandRU As New SqlCommand("set transaction isolation level READ UNCOMMITTED")
                        ' The isolation level is a session setting on the second connection, so it
                        ' lasts only while that connection stays open, which is why it is sent
                        ' only when non-transactional connections are left open.
                        oSQLCommandRU.Connection = g_oSQLConnection2
                        oSQLCommandRU.CommandTimeout = c_iDefaultTimeout
                        oSQLCommandRU.ExecuteNonQuery()
                    End If
                    If c_sNewDatabase.Trim <> "" Then
                        oSQLCommand.Connection.ChangeDatabase(c_sNewDatabase)
                    End If
                    ' Cleared even when blank, so a pending database name is applied at most once,
                    ' on the next open.
                    c_sNewDatabase = ""
                End If

                oSQLCommand.CommandTimeout = c_iDefaultTimeout
                oSQLDataAdapter.SelectCommand = oSQLCommand
                Dim oSQLDataTable As New DataTable
                ' The connection is already open, so Fill runs on it as is, inside the transaction
                ' when one was attached above.
                oSQLDataAdapter.Fill(oSQLDataTable)
                If oSQLDataTable IsNot Nothing Then
                    If oSQLDataTable.Rows.Count > 0 Then
                        bRtnRecordsFound = True
                        oRntDataRow = oSQLDataTable.Rows(0)
                    End If
                End If

            Catch ex As SqlException
                ' The server's error number is kept so callers can test for specific SQL Server
                ' errors; the message is prefixed with the method name.
                c_iSQLErrorNumber = ex.Number
                sRtnErrMsg = "ReturnSingleRow :" & ex.Message
                Return -1
            Catch ex As Exception
                sRtnErrMsg = "ReturnSingleRow:" & ex.Message
                Return -1
            Finally
                ' Finally also runs after the early Return -1 exits. A transactional connection is
                ' never closed here, while the second connection closes unless it is configured to
                ' stay open.
                If (bInTransaction = False) And (c_bLeaveNonTrxConnectionOpen = False) Then
                    g_oSQLConnection2.Close()
                End If
            End Try
        End If

        ' SAP and HANA systems share this block. It splits first on database type, then on
        ' SAPDBType for Fenbenex data or on SystemType for other data.
        If (SystemType = TrxEnums.SystemType.SAP) Or (SystemType = TrxEnums.SystemType.HANA) Then
            Try
                ' Fenbenex data on HANA ignores bInTransaction and always reads through the second
                ' HANA connection.
                If c_eDatabaseType = TrxEnums.DatabaseType.Fenbenex Then
                    Dim oSQLDataTable As New DataTable
                    If SAPDBType = TrxEnums.SAPDBType.HANA Then
                        ' The HANA second connection is given the current connection string and
                        ' opened only when it is closed.
                        If (g_oHANAConnection2.State = ConnectionState.Closed) Then
                            g_oHANAConnection2.ConnectionString = c_sCurrentConnString
                            g_oHANAConnection2.Open()
                        End If
                        ' The helper builds a provider command. It reports failure through
                        ' ReturnSingleRow and sRtnErrMsg, and Exit Function then returns that
                        ' nonzero value.
                        Dim oHANACommand = Fenbenex.Common.HANAProvider.GetNewHANACommand(ReturnSingleRow, sRtnErrMsg)
                        If ReturnSingleRow <> 0 Then
                            Exit Function
                        Else
                            oHANACommand.Connection = g_oHANAConnection2
                            ' SET SCHEMA holds for the session, so unqualified table names in the
                            ' caller's statement resolve to the FENBENEX schema.
                            oHANACommand.CommandText = "SET SCHEMA " & "FENBENEX"
                            oHANACommand.ExecuteNonQuery()

                            oHANACommand.CommandText = sSqlStatement
                            Dim oHANAAdapter = Fenbenex.Common.HANAProvider.GetNewHANADataAdapter(ReturnSingleRow, sRtnErrMsg)
                            If ReturnSingleRow <> 0 Then
                                Exit Function
                            End If
                            oHANAAdapter.SelectCommand = oHANACommand
                            oHANAAdapter.Fill(oSQLDataTable)
                        End If
                    Else
                        ' Fenbenex data on a non-HANA SAP database follows the SQL Server flow,
                        ' but uses the SAP timeout and the SAP transaction check.
                        Call GetSAPTimeoutValue()
                        Dim oSQLDataAdapter As New SqlDataAdapter
                        Dim oSQLCommand As New SqlCommand
                        If bInTransaction Then
                            If SAPSqlTransactionInUse(sRtnErrMsg) = False Then
                                Return -1
                            Else
                                oSQLCommand.Connection = g_oSQLConnection
                                oSQLCommand.Transaction = g_oSQLTransaction
                            End If
                        Else
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then
                                g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            oSQLCommand.Connection = g_oSQLConnection2
                        End If
                        oSQLCommand.CommandText = sSqlStatement

                        If oSQLCommand.Connection.State <> ConnectionState.Open Then
                            oSQLCommand.Connection.Open()
                            ' Unlike the SQL Server block, the isolation command here gets no
                            ' explicit CommandTimeout.
                            If (c_bReadUncommitted = True) And (c_bLeaveNonTrxConnectionOpen = True) Then
                                'Allows SELECT READ UNCOMMITTED.
                                Dim oSQLCommandRU As New SqlCommand("set transaction isolation level READ UNCOMMITTED")
                                oSQLCommandRU.Connection = g_oSQLConnection2
                                oSQLCommandRU.ExecuteNonQuery()
                            End If
                            If c_sNewDatabase.Trim <> "" Then
                                oSQLCommand.Connection.ChangeDatabase(c_sNewDatabase)
                            End If
                            c_sNewDatabase = ""
                        End If
                        oSQLCommand.CommandTimeout = c_iDefaultTimeout
                        oSQLDataAdapter.SelectCommand = oSQLCommand
                        oSQLDataAdapter.Fill(oSQLDataTable)
                    End If
                    ' Shared row extraction for both the HANA and the SQL Server paths of Fenbenex
                    ' data.
                    If oSQLDataTable IsNot Nothing Then
                        If oSQLDataTable.Rows.Count > 0 Then
                            bRtnRecordsFound = True
                            oRntDataRow = oSQLDataTable.Rows(0)
                        End If
                    End If
                Else
                    Dim oSQLDataTable As New DataTable
                    ' For non-Fenbenex data the choice is made on SystemType, whereas the Fenbenex
                    ' branch and the Finally block choose on SAPDBType.
                    If SystemType = TrxEnums.SystemType.HANA Then
                        Dim oHANAAdapter = Fenbenex.Common.HANAProvider.GetNewHANADataAdapter(ReturnSingleRow, sRtnErrMsg)
                        If ReturnSingleRow <> 0 Then
                            Exit Function
                        End If
                        Dim oHANACommand = Fenbenex.Common.HANAProvider.GetNewHANACommand(ReturnSingleRow, sRtnErrMsg)
                        If ReturnSingleRow <> 0 Then
                            Exit Function
                        Else
                            Call GetSAPTimeoutValue()
                            ' Unlike the Fenbenex HANA path, this path honours bInTransaction and
                            ' uses the primary HANA connection and transaction.
                            If bInTransaction Then
                                If SAPSqlTransactionInUse(sRtnErrMsg) = False Then
                                    Return -1
                                Else
                                    oHANACommand.Connection = g_oHANAConnection
                                    oHANACommand.Transaction = g_oHANATransaction
                                End If
                            Else
                                ' The connection string is only replaced while the connection is
                                ' not open.
                                If g_oHANAConnection2.State <> ConnectionState.Open Then
                                    g_oHANAConnection2.ConnectionString = c_sCurrentConnString
                                End If
                                oHANACommand.Connection = g_oHANAConnection2
                            End If
                            If oHANACommand.Connection.State <> ConnectionState.Open Then
                                oHANACommand.Connection.Open()
                                If (c_bReadUncommitted = True) And (c_bLeaveNonTrxConnectionOpen = True) Then
                                    'Allows SELECT READ UNCOMMITTED.
                                End If
                            End If
                            ' The schema comes from g_sSAPCompanyDB, so unqualified names resolve
                            ' to the company schema. It is set on every call, including on the
                            ' transactional connection, where it stays in force for later
                            ' statements in that session.
                            oHANACommand.CommandText = "SET SCHEMA " & g_sSAPCompanyDB
                            oHANACommand.ExecuteNonQuery()

                            oHANACommand.CommandText = sSqlStatement
                            oHANACommand.CommandTimeout = c_iDefaultTimeout
                            oHANAAdapter.SelectCommand = oHANACommand
                            oHANAAdapter.Fill(oSQLDataTable)

                            'Try to locate the row where the value resides.
                            If oSQLDataTable IsNot Nothing Then
                                If oSQLDataTable.Rows.Count > 0 Then
                                    bRtnRecordsFound = True
                                    oRntDataRow = oSQLDataTable.Rows(0)
                                End If
                            End If
                        End If
                    Else
                        ' SAP company data on SQL Server uses the same open, setup and fill
                        ' sequence as the SQL Server block above.
                        Call GetSAPTimeoutValue()
                        Dim oSQLDataAdapter As New SqlDataAdapter
                        Dim oSQLCommand As New SqlCommand
                        If bInTransaction Then
                            If SAPSqlTransactionInUse(sRtnErrMsg) = False Then
                                Return -1
                            Else
                                oSQLCommand.Connection = g_oSQLConnection
                                oSQLCommand.Transaction = g_oSQLTransaction
                            End If
                        Else
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then
                                g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            oSQLCommand.Connection = g_oSQLConnection2
                        End If
                        oSQLCommand.CommandText = sSqlStatement

                        If oSQLCommand.Connection.State <> ConnectionState.Open Then
                            oSQLCommand.Connection.Open()
                            If (c_bReadUncommitted = True) And (c_bLeaveNonTrxConnectionOpen = True) Then
                                'Allows SELECT READ UNCOMMITTED.
                                Dim oSQLCommandRU As New SqlCommand("set transaction isolation level READ UNCOMMITTED")
                                oSQLCommandRU.Connection = g_oSQLConnection2
                                oSQLCommandRU.ExecuteNonQuery()
                            End If
                            If c_sNewDatabase.Trim <> "" Then
                                oSQLCommand.Connection.ChangeDatabase(c_sNewDatabase)
                            End If
                            c_sNewDatabase = ""
                        End If
                        oSQLCommand.CommandTimeout = c_iDefaultTimeout
                        oSQLDataAdapter.SelectCommand = oSQLCommand
                        oSQLDataAdapter.Fill(oSQLDataTable)

                        If oSQLDataTable IsNot Nothing Then
                            If oSQLDataTable.Rows.Count > 0 Then
                                bRtnRecordsFound = True
                                oRntDataRow = oSQLDataTable.Rows(0)
                            End If
                        End If
                    End If
                End If
            Catch ex As SqlException
                c_iSQLErrorNumber = ex.Number
                ' Errors from this block are prefixed "ReturnValues :" rather than with this
                ' method's name, so callers matching on the prefix see that text.
                sRtnErrMsg = "ReturnValues :" & ex.Message
                Return -1
            Catch ex As Exception
                sRtnErrMsg = "ReturnValues :" & ex.Message
                Return -1
            Finally
                ' Here the choice to close depends only on SAPDBType and the leave-open setting,
                ' not on bInTransaction. The second connection is therefore closed even after a
                ' transactional read, which ran on the primary connection.
                If SAPDBType = TrxEnums.SAPDBType.HANA Then
                    If c_bLeaveNonTrxConnectionOpen = False Then
                        g_oHANAConnection2.Close()
                    End If
                Else
                    If c_bLeaveNonTrxConnectionOpen = False Then
                        g_oSQLConnection2.Close()
                    End If
                End If
            End Try
        End If

    End Function

End Class
