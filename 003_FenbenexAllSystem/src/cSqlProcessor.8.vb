' Runs a caller-built SqlCommand as a read and returns its rows as a DataTable, a DataSet read at
' READ UNCOMMITTED, or only a found flag. Each method clears the shared error number and attaches
' the command to one of three connections: the transaction connection, the second non-transaction
' connection or the MacLock connection. It opens that connection if it is closed, applies any
' pending c_sNewDatabase switch and runs the command with c_iDefaultTimeout. Failures are not
' thrown: they return -1 with a message in sRtnErrMsg, and SQL errors leave their number in
' c_iSQLErrorNumber. The Finally blocks close the second SQL or HANA connection unless
' c_bLeaveNonTrxConnectionOpen is set or, on some paths, the read is in a transaction.
Imports System.Data
Imports System.Data.SqlClient
Imports Gudu
Imports gudusoft.gsqlparser
Imports DevExpress.XtraEditors
Imports Fenbenex.Common

Imports Fenbenex.AllSystem.TrxEnums

Partial Public Class cSqlProcessor
    Implements IDisposable

    ' Module wide variables

    'MAP010 - Change - Started
    'MAP010 - Change - Finished

    'MAP014 - Change - Started

    'MAP014 - Change - Finished

    'MCRM095 - Change - Started
    'MCRM095 - Change - Finished

    'MAP038 - Change - Started
    'MAP038 - Change - Finished

    ' Variables to track changes of Connection string

    'MAP329 - Change - Started
#Region "Public Functions"
    ''' <summary>
    ''' Fills oRtnDataTable with up to iMaxNoOfRecsToReturn rows and returns 0, or returns -1 with
    ''' sRtnErrMsg set. SystemType picks the path: SQLSERVER runs the first Try, and SAP and HANA
    ''' run the second. Any other value returns 0 without touching the table or the found flag. A
    ''' limit of 0 reads every row, because that is what DataAdapter.Fill does with a maxRecords of
    ''' 0.
    ''' </summary>
    Public Function ReturnValues(ByVal oCmdObject As SqlCommand, ByVal bInTransaction As Boolean, ByVal iMaxNoOfRecsToReturn As Integer, ByRef oRtnDataTable As DataTable, ByRef bRtnRecordsFound As Boolean, ByRef sRtnErrMsg As String) As Integer

        ReturnValues = 0
        ' Cleared on every call so that a number left by an earlier failure is not read as
        ' belonging to this call.
        c_iSQLErrorNumber = 0

        'MAP222 - Change - Started
        If SystemType = SystemType.SQLSERVER Then
            ' Runs before c_iDefaultTimeout is written onto the command further down.
            GetTimeoutValue()

            Dim oDataAdapter As New SqlDataAdapter
            Dim oDataSet As DataSet   'MAP217

            ' Reset up front so that an early exit or a failure reports no records.
            bRtnRecordsFound = False

            Try
                ' The database type decides which shared connection the command uses; CompanyData
                ' and Fenbenex follow the same rules here.
                Select Case c_eDatabaseType
                    Case DatabaseType.CompanyData
                        If bInTransaction Then
                            'MAP226 - Change - Started
                            If SqlTransactionInUse(sRtnErrMsg) = False Then
                                ' An in-transaction read needs the shared transaction to be live,
                                ' or the call stops with -1 and whatever message
                                ' SqlTransactionInUse put in sRtnErrMsg. Exit Function still runs
                                ' the Finally, which leaves the connections alone because
                                ' bInTransaction is True.
                                ReturnValues = -1
                                Exit Function
                            End If
                            'MAP226 - Change - Finished
                            oCmdObject.Connection = g_oSQLConnection
                            ' Both the connection and the transaction must be set, because
                            ' SqlClient refuses to run a command on a connection with a pending
                            ' local transaction unless the command is enlisted in it.
                            oCmdObject.Transaction = g_oSQLTransaction
                        Else
                            'MAP137 - Change - Started
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then
                                ' The second connection is refilled from c_sCurrentConnString only
                                ' when its string is blank; a non-empty string is left as it is.
                                g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            'MAP137 - Change - Finished
                            oCmdObject.Connection = g_oSQLConnection2
                        End If
                    ' MacLock reads use their own connection and never join the shared
                    ' transaction, whatever bInTransaction says.
                    Case DatabaseType.Maclock
                        'MAP137 - Change - Started
                        If g_oSQLConnection2.ConnectionString.Trim = "" Then
                            g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                        End If
                        'MAP137 - Change - Finished
                        oCmdObject.Connection = g_oSQLMacLockConnection 'MCRM095
                    Case DatabaseType.Fenbenex
                        If bInTransaction Then
                            'MAP226 - Change - Started
                            If SqlTransactionInUse(sRtnErrMsg) = False Then
                                ReturnValues = -1
                                Exit Function
                            End If
                            'MAP226 - Change - Finished
                            oCmdObject.Connection = g_oSQLConnection
                            oCmdObject.Transaction = g_oSQLTransaction
                        Else
                            'MAP137 - Change - Started
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then
                                g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            'MAP137 - Change - Finished
                            oCmdObject.Connection = g_oSQLConnection2
                        End If
                End Select

                If oCmdObject.Connection.State <> ConnectionState.Open Then
                    ' Only a connection opened here gets the session setup below, so an already
                    ' open connection keeps whatever isolation level and database it had.
                    oCmdObject.Connection.Open()

                    'MAP038 - Change - Started
                    If c_bReadUncommitted And c_bLeaveNonTrxConnectionOpen And oCmdObject.Connection Is g_oSQLConnection2 Then
                        ' When the second connection is to stay open across calls, READ
                        ' UNCOMMITTED is set once on its session at open time, and SQL Server
                        ' keeps that level for later statements on the same session.
                        Dim oSqlcommand As New SqlCommand
                        oSqlcommand.CommandText = "set transaction isolation level READ UNCOMMITTED"
                        oSqlcommand.Connection = g_oSQLConnection2  'MAP044
                        oSqlcommand.ExecuteNonQuery()
                    End If
                    'MAP038 - Change - Finished

                    If c_sNewDatabase.Trim <> "" Then
                        ' A pending database switch is applied to the freshly opened connection
                        ' and then cleared, so it acts once. If the connection was already open,
                        ' the switch is neither applied nor cleared and waits for the next open.
                        oCmdObject.Connection.ChangeDatabase(c_sNewDatabase)
                    End If
                    c_sNewDatabase = ""
                End If

                ' Overrides any timeout the caller put on oCmdObject with the value prepared at
                ' the start of the call.
                oCmdObject.CommandTimeout = c_iDefaultTimeout
                oDataAdapter.SelectCommand = oCmdObject

                'MAP217 - Change - Started
                ' Create Dataset  and populate with fill
                oDataSet = New DataSet("Records")
                ' Reads from row 0 up to iMaxNoOfRecsToReturn rows into a table named Records. For
                ' example, a limit of 50 on a query yielding 200 rows leaves 50 rows, and a limit
                ' of 0 reads all 200.
                oDataAdapter.Fill(oDataSet, 0, iMaxNoOfRecsToReturn, "Records")
                oRtnDataTable = New DataTable
                If oDataSet.Tables.Count > 0 Then
                    ' The caller gets a copy of the first filled table. If no table came back, the
                    ' caller gets the new empty table instead.
                    oRtnDataTable = oDataSet.Tables(0).Copy
                    If oRtnDataTable.Rows.Count > 0 Then
                        bRtnRecordsFound = True
                    End If
                End If

                'MAP217 - Change - Finished

            Catch ex As SqlClient.SqlException
                ' SQL errors keep their server error number so callers can branch on it; other
                ' exceptions leave c_iSQLErrorNumber at 0.
                c_iSQLErrorNumber = ex.Number
                sRtnErrMsg = "ReturnValues :" & ex.Message
                ReturnValues = -1
            Catch ex As Exception
                sRtnErrMsg = "ReturnValues :" & ex.Message
                ReturnValues = -1
                'MCRM103-79 - Change - Stated
            Finally
                'MCRM103-794 - Chnage - Started - added the check for c_iLeaveConncetionOpen
                If bInTransaction = False AndAlso c_bLeaveNonTrxConnectionOpen = False Then
                    ' g_oSQLConnection is never closed here, so an open transaction survives the
                    ' read; the second connection closes only for non-transaction reads that are
                    ' not meant to stay open.
                    g_oSQLConnection2.Close()
                End If
                'MCRM103-794 - Chnage - Finished
                'MCRM103-79 - Change - Finished
            End Try
        End If
        'MAP222 - Change - Finished


        If SystemType = SystemType.SAP Or SystemType = SystemType.HANA Then
            'MAP079 - Change - Started
            Try

                ' Only Fenbenex queries take this branch, and here SAPDBType, not SystemType, picks
                ' HANA or SQL. Other database types fall through to the SystemType test below.
                If c_eDatabaseType = DatabaseType.Fenbenex Then

                    ' Fenbenex reads on SAP or HANA systems take their timeout from
                    ' GetSAPTimeoutValue instead of GetTimeoutValue.
                    GetSAPTimeoutValue()

                    ' Guarantees that a table exists, so the row count after this branch can be
                    ' read even when the fill returned no tables.
                    If IsNothing(oRtnDataTable) Then
                        oRtnDataTable = New DataTable
                    End If
                    bRtnRecordsFound = False

                    'MAP014 - Change - Started
                    If SAPDBType = SAPDBType.HANA Then

                        'MAP234 - Change - Started
                        If g_oHANAConnection2.State = ConnectionState.Closed Then
                            ' The string is only replaced while the connection is closed, and an
                            ' open HANA connection is reused as it is. This path uses
                            ' g_oHANAConnection2 whether or not bInTransaction is set.
                            g_oHANAConnection2.ConnectionString = c_sCurrentConnString
                            g_oHANAConnection2.Open()
                        End If
                        'MAP234 - Change - Finished

                        Dim oHANACommand As Object = HANAProvider.GetNewHANACommand(ReturnValues, sRtnErrMsg)
                        ' The HANA provider objects are created late-bound as Object. A non-zero
                        ' code from the factory ends the call with that code and message, and the
                        ' Finally still runs.
                        If ReturnValues <> 0 Then Exit Function
                        oHANACommand.Connection = g_oHANAConnection2
                        'MAP155 - Change - Started
                        oHANACommand.CommandText = "SET SCHEMA FENBENEX"
                        ' The same command first switches the session to the FENBENEX schema, and
                        ' only then is the caller's SqlCommand converted into it. Setting
                        ' CommandText after the conversion would replace the caller's query, so
                        ' this order must be kept.
                        oHANACommand.ExecuteNonQuery()
                        'MAP155 - Change - Finished

                        HANAProvider.ConvertHANACommandObject(oCmdObject, oHANACommand)


                        Dim oHANADataAdapter As Object = HANAProvider.GetNewHANADataAdapter(ReturnValues, sRtnErrMsg)
                        If ReturnValues <> 0 Then Exit Function

                        ' The timeout goes on the converted HANA command, because that is the
                        ' command the HANA adapter runs; oCmdObject is not executed on this path.
                        oHANACommand.CommandTimeout = c_iDefaultTimeout
                        oHANADataAdapter.SelectCommand = oHANACommand

                        'MAP217 - Change - Started
                        Dim oDataSet As New DataSet
                        oHANADataAdapter.Fill(oDataSet, 0, iMaxNoOfRecsToReturn, "Records")
                        If oDataSet.Tables.Count > 0 Then
                            ' As on SQL Server, only a copy of the first filled table goes back to
                            ' the caller.
                            oRtnDataTable = oDataSet.Tables(0).Copy
                            If oRtnDataTable.Rows.Count > 0 Then
                                bRtnRecordsFound = True
                            End If
                        End If
                        'MAP217 - Change - Finished

                    Else
                        ' ======================================================================
                        ' Do the SQL to Fill the datatable here.
                        ' ======================================================================

                        Dim oDataAdapter As New SqlDataAdapter

                        ' SAP systems on SQL Server check the transaction with
                        ' SAPSqlTransactionInUse rather than SqlTransactionInUse, then use the
                        ' same shared connection and transaction objects.
                        If bInTransaction Then
                            'MAP101 - Change - Started
                            If SAPSqlTransactionInUse(sRtnErrMsg) = False Then
                                ReturnValues = -1
                                Exit Function
                            End If
                            'MAP101 - Change - Finished
                            oCmdObject.Connection = g_oSQLConnection
                            oCmdObject.Transaction = g_oSQLTransaction
                        Else
                            'MAP137 - Change - Started
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then
                                g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            'MAP137 - Change - Finished
                            oCmdObject.Connection = g_oSQLConnection2
                        End If

                        If oCmdObject.Connection.State <> ConnectionState.Open Then
                            oCmdObject.Connection.Open()

                            'MAP038 - Change - Started
                            If c_bReadUncommitted And c_bLeaveNonTrxConnectionOpen Then
                                Dim oSqlcommand As New SqlCommand
                                oSqlcommand.CommandText = "set transaction isolation level READ UNCOMMITTED"
                                oSqlcommand.Connection = g_oSQLConnection2  'MAP044
                                oSqlcommand.ExecuteNonQuery()
                            End If
                            'MAP038 - Change - Finished

                            If c_sNewDatabase.Trim <> "" Then
                                oCmdObject.Connection.ChangeDatabase(c_sNewDatabase)
                            End If
                            ' Cleared only when this branch opened the connection, as in the SQL
                            ' Server path, so the switch is used once.
                            c_sNewDatabase = ""
                        End If

                        oCmdObject.CommandTimeout = c_iDefaultTimeout

                        ' MAP150 change Start
                        oDataAdapter.SelectCommand = oCmdObject

                        Dim oDataSet As New DataSet
                        ' The same row-limit rule as the SQL Server path applies: 0 reads every
                        ' row.
                        oDataAdapter.Fill(oDataSet, 0, iMaxNoOfRecsToReturn, "Records")
                        If oDataSet.Tables.Count > 0 Then
                            oRtnDataTable = oDataSet.Tables(0).Copy
                            If oRtnDataTable.Rows.Count > 0 Then
                                bRtnRecordsFound = True
                            End If
                        End If

                        ' MAP150 change End

                    End If
                    'MAP014 - Change - Finished
                    'MAP079 - Change - Finished
                    If oRtnDataTable.Rows.Count > 0 Then
                        ' oRtnDataTable was made non-Nothing at the start of this branch, so this
                        ' second count is safe and gives the same answer as the checks inside each
                        ' fill.
                        bRtnRecordsFound = True
                    End If
                ElseIf SystemType = SystemType.HANA Then

                    ' Non-Fenbenex reads on a HANA system get both the adapter and the command
                    ' from the provider factory; each returns early with its code and message if
                    ' creation fails.
                    Dim oHANADataAdapter As Object = HANAProvider.GetNewHANADataAdapter(ReturnValues, sRtnErrMsg)
                    If ReturnValues <> 0 Then Exit Function

                    Dim oHANACommand As Object = HANAProvider.GetNewHANACommand(ReturnValues, sRtnErrMsg)
                    If ReturnValues <> 0 Then Exit Function

                    ' Here bInTransaction is honoured: the command joins g_oHANAConnection and
                    ' g_oHANATransaction once SAPSqlTransactionInUse confirms the transaction.
                    If bInTransaction Then
                        If SAPSqlTransactionInUse(sRtnErrMsg) = False Then
                            ReturnValues = -1
                            Exit Function
                        End If

                        oHANACommand.Connection = g_oHANAConnection
                        oHANACommand.Transaction = g_oHANATransaction
                    Else
                        ' The connection string is only refreshed on a connection that is not
                        ' open; the chosen connection is opened a few lines further down.
                        If g_oHANAConnection2.State <> ConnectionState.Open Then
                            g_oHANAConnection2.ConnectionString = c_sCurrentConnString
                        End If

                        oHANACommand.Connection = g_oHANAConnection2
                    End If

                    ' Whichever HANA connection was chosen is opened if needed, because the schema
                    ' statement that follows needs an open session.
                    If oHANACommand.Connection.State <> ConnectionState.Open Then
                        oHANACommand.Connection.Open()
                    End If

                    'MAP014 - Change - Started	
                    oHANACommand.CommandText = "SET SCHEMA " & g_sSAPCompanyDB
                    ' Non-Fenbenex reads run in the company schema named by g_sSAPCompanyDB, while
                    ' the Fenbenex branch uses FENBENEX. As above, the query is converted into
                    ' this command only after the schema statement has run.
                    oHANACommand.ExecuteNonQuery()
                    'MAP014 - Change - Finished

                    HANAProvider.ConvertHANACommandObject(oCmdObject, oHANACommand)

                    ' As in the Fenbenex branch, the timeout and the adapter both use the
                    ' converted HANA command.
                    oHANACommand.CommandTimeout = c_iDefaultTimeout
                    oHANADataAdapter.SelectCommand = oHANACommand

                    'MAP217 - Change - Started
                    Dim oDataSet As DataSet = New DataSet
                    oHANADataAdapter.Fill(oDataSet, 0, iMaxNoOfRecsToReturn, "Records")
                    'MAP217 - Change - Finished
                    If oDataSet.Tables.Count > 0 Then
                        oRtnDataTable = oDataSet.Tables(0).Copy
                        If oRtnDataTable.Rows.Count > 0 Then
                            bRtnRecordsFound = True
                        End If
                    End If

                    If oRtnDataTable.Rows.Count > 0 Then
                        bRtnRecordsFound = True
                    End If

                Else
                    ' ======================================================================
                    ' Do the SQL to Fill the datatable here.
                    ' ======================================================================

                    Dim oDataAdapter As New SqlDataAdapter

                    ' SAP systems on SQL Server handle every non-Fenbenex database type, MacLock
                    ' included, with the same connection, open and fill steps as the Fenbenex SQL
                    ' path above.
                    If bInTransaction Then
                        'MAP101 - Change - Started
                        If SAPSqlTransactionInUse(sRtnErrMsg) = False Then
                            ReturnValues = -1
                            Exit Function
                        End If
                        'MAP101 - Change - Finished

                        oCmdObject.Connection = g_oSQLConnection
                        oCmdObject.Transaction = g_oSQLTransaction
                    Else
                        'MAP137 - Change - Started
                        If g_oSQLConnection2.ConnectionString.Trim = "" Then
                            g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                        End If
                        'MAP137 - Change - Finished
                        oCmdObject.Connection = g_oSQLConnection2
                    End If


                    If oCmdObject.Connection.State <> ConnectionState.Open Then
                        oCmdObject.Connection.Open()

                        'MAP038 - Change - Started
                        If c_bReadUncommitted And c_bLeaveNonTrxConnectionOpen Then
                            Dim oSqlcommand As New SqlCommand
                            oSqlcommand.CommandText = "set transaction isolation level READ UNCOMMITTED"
                            oSqlcommand.Connection = g_oSQLConnection2  'MAP044
                            oSqlcommand.ExecuteNonQuery()
                        End If
                        'MAP038 - Change - Finished

                        If c_sNewDatabase.Trim <> "" Then
                            oCmdObject.Connection.ChangeDatabase(c_sNewDatabase)
                        End If
                        c_sNewDatabase = ""
                    End If

                    oCmdObject.CommandTimeout = c_iDefaultTimeout

                    ' MAP150 change Start
                    oDataAdapter.SelectCommand = oCmdObject

                    Dim oDataSet As New DataSet
                    oDataAdapter.Fill(oDataSet, 0, iMaxNoOfRecsToReturn, "Records")
                    If oDataSet.Tables.Count > 0 Then
                        oRtnDataTable = oDataSet.Tables(0).Copy
                        If oRtnDataTable.Rows.Count > 0 Then
                            bRtnRecordsFound = True
                        End If
                    End If
                    ' MAP150 changeEnds

                    If oRtnDataTable.Rows.Count > 0 Then
                        bRtnRecordsFound = True
                    End If
                End If

            Catch ex As SqlClient.SqlException
                c_iSQLErrorNumber = ex.Number
                sRtnErrMsg = "ReturnValues :" & ex.Message
                ReturnValues = -1
            Catch ex As Exception
                sRtnErrMsg = "ReturnValues :" & ex.Message
                ReturnValues = -1
            Finally
                'MAP014 - Change - Started
                If SAPDBType = SAPDBType.HANA Then
                    'MCRM103-794 - Chnage - Started - added the check for c_iLeaveConncetionOpen
                    If c_bLeaveNonTrxConnectionOpen = False Then
                        ' Which connection is closed follows SAPDBType, and bInTransaction is not
                        ' consulted. Only the second HANA or SQL connection is ever closed, so the
                        ' transaction connections stay open.
                        g_oHANAConnection2.Close()
                    End If

                    'MCRM103-794 - Chnage - Finished
                Else
                    'MCRM103-794 - Chnage - Started - added the check for c_iLeaveConncetionOpen
                    If c_bLeaveNonTrxConnectionOpen = False Then
                        g_oSQLConnection2.Close()
                    End If
                    'MCRM103-794 - Chnage - Finished
                End If
                'MAP014 - Change - Finished

            End Try
        End If

    End Function

    ''' <summary>
    ''' Reads up to iMaxNoOfRecsToReturn rows at READ UNCOMMITTED, so rows changed by transactions
    ''' that are not yet committed are seen. It returns the whole filled DataSet rather than a
    ''' copied table. It never joins the shared transaction and never checks SystemType, so it
    ''' always goes through SqlClient, returning 0 or -1 as ReturnValues does.
    ''' </summary>
    Public Function ReturnUncommittedValues(ByVal oCmdObject As SqlCommand, ByVal iMaxNoOfRecsToReturn As Integer, ByRef oRntDataset As DataSet, ByRef bRtnRecordsFound As Boolean, ByRef sRtnErrMsg As String) As Integer

        ReturnUncommittedValues = 0
        c_iSQLErrorNumber = 0

        GetTimeoutValue()

        Dim oDataAdapter As New SqlDataAdapter
        ' oSqlTranCmd carries only the isolation-level statement run before the query.
        Dim oSqlTranCmd As New SqlCommand
        bRtnRecordsFound = False    'MAP076

        Try
            Select Case c_eDatabaseType
                Case DatabaseType.CompanyData
                    'MAP137 - Change - Started
                    If g_oSQLConnection2.ConnectionString.Trim = "" Then
                        g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                    End If
                    'MAP137 - Change - Finished
                    oSqlTranCmd.Connection = g_oSQLConnection2
                    oCmdObject.Connection = g_oSQLConnection2
                Case DatabaseType.Maclock
                    ' MacLock reads set no connection on oSqlTranCmd here; it gets the query's own
                    ' connection just before the isolation statement runs.
                    oCmdObject.Connection = g_oSQLMacLockConnection
                Case DatabaseType.Fenbenex
                    'MAP137 - Change - Started
                    If g_oSQLConnection2.ConnectionString.Trim = "" Then
                        g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                    End If
                    'MAP137 - Change - Finished
                    oSqlTranCmd.Connection = g_oSQLConnection2
                    oCmdObject.Connection = g_oSQLConnection2
            End Select

            ' The second connection is opened and prepared whatever the database type; for MacLock
            ' reads, the query's own connection is opened separately just below.
            If g_oSQLConnection2.State <> ConnectionState.Open Then
                g_oSQLConnection2.Open()

                'MAP038 - Change - Started
                If c_bReadUncommitted And c_bLeaveNonTrxConnectionOpen Then
                    Dim oSqlcommand As New SqlCommand
                    oSqlcommand.CommandText = "set transaction isolation level READ UNCOMMITTED"
                    oSqlcommand.Connection = g_oSQLConnection2  'MAP044
                    oSqlcommand.ExecuteNonQuery()
                End If
                'MAP038 - Change - Finished

                If c_sNewDatabase.Trim <> "" Then
                    g_oSQLConnection2.ChangeDatabase(c_sNewDatabase)
                End If
                ' As in ReturnValues, a pending database switch is used once, and only when this
                ' method opens the connection.
                c_sNewDatabase = ""
            End If

            'TLM092 - Start Change - Display updated uncommitted data
            If oCmdObject.Connection.State <> ConnectionState.Open Then oCmdObject.Connection.Open()
            oSqlTranCmd.Connection = oCmdObject.Connection
            ' The isolation level is set on the very connection the query will use, after that
            ' connection is open, so the fill that follows reads uncommitted data. SQL Server
            ' keeps this level for the session, so a connection left open carries it into later
            ' reads.
            oSqlTranCmd.CommandText = "SET TRANSACTION ISOLATION LEVEL READ UNCOMMITTED"
            oSqlTranCmd.ExecuteNonQuery()
            'TLM092 - End Change

            oCmdObject.CommandTimeout = c_iDefaultTimeout
            oDataAdapter.SelectCommand = oCmdObject

            'MAP217 - Change - Started
            oRntDataset = New DataSet("Records")

            ' The DataSet is new on every call, with its first table named Records; a limit of 0
            ' reads every row.
            oDataAdapter.Fill(oRntDataset, 0, iMaxNoOfRecsToReturn, "Records")
            'MAP217 - Change - Finished
            If oRntDataset.Tables.Count > 0 Then
                ' Found means the first table has at least one row; if no table came back, the
                ' flag stays False.
                If oRntDataset.Tables(0).Rows.Count > 0 Then
                    bRtnRecordsFound = True
                End If
            End If

        Catch ex As SqlClient.SqlException
            c_iSQLErrorNumber = ex.Number
            ' Messages keep the ReturnValues prefix, so errors from this method read the same as
            ' those from ReturnValues.
            sRtnErrMsg = "ReturnValues :" & ex.Message
            ReturnUncommittedValues = -1
        Catch ex As Exception
            sRtnErrMsg = "ReturnValues :" & ex.Message
            ReturnUncommittedValues = -1

        Finally
            'MCRM103-794 - Chnage - Started - added the check for c_iLeaveConncetionOpen

            If c_bLeaveNonTrxConnectionOpen = False Then
                ' No transaction is involved, so c_bLeaveNonTrxConnectionOpen is the only
                ' condition for closing. The MacLock connection is not closed by this method.
                g_oSQLConnection2.Close()
            End If
            'MCRM103-794 - Chnage - Finished

        End Try

    End Function

    ''' <summary>
    ''' Works like the overload above but with no row limit: every row the command returns is read
    ''' at READ UNCOMMITTED into oRntDataset.
    ''' </summary>
    Public Function ReturnUncommittedValues(ByVal oCmdObject As SqlCommand, ByRef oRntDataset As DataSet, ByRef bRtnRecordsFound As Boolean, ByRef sRtnErrMsg As String) As Integer

        ReturnUncommittedValues = 0
        c_iSQLErrorNumber = 0

        GetTimeoutValue()

        Dim oDataAdapter As New SqlDataAdapter
        Dim oSqlTranCmd As New SqlCommand
        bRtnRecordsFound = False    'MAP076

        Try
            Select Case c_eDatabaseType
                Case DatabaseType.CompanyData
                    'MAP137 - Change - Started
                    If g_oSQLConnection2.ConnectionString.Trim = "" Then
                        g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                    End If
                    'MAP137 - Change - Finished
                    oSqlTranCmd.Connection = g_oSQLConnection2
                    oCmdObject.Connection = g_oSQLConnection2
                Case DatabaseType.Maclock
                    oCmdObject.Connection = g_oSQLMacLockConnection
                Case DatabaseType.Fenbenex
                    'MAP137 - Change - Started
                    If g_oSQLConnection2.ConnectionString.Trim = "" Then
                        g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                    End If
                    'MAP137 - Change - Finished
                    oSqlTranCmd.Connection = g_oSQLConnection2
                    oCmdObject.Connection = g_oSQLConnection2
            End Select

            If g_oSQLConnection2.State <> ConnectionState.Open Then
                g_oSQLConnection2.Open()

                'MAP038 - Change - Started
                If c_bReadUncommitted And c_bLeaveNonTrxConnectionOpen Then
                    Dim oSqlcommand As New SqlCommand
                    oSqlcommand.CommandText = "set transaction isolation level READ UNCOMMITTED"
                    oSqlcommand.Connection = g_oSQLConnection2  'MAP044
                    oSqlcommand.ExecuteNonQuery()
                End If
                'MAP038 - Change - Finished

                If c_sNewDatabase.Trim <> "" Then
                    g_oSQLConnection2.ChangeDatabase(c_sNewDatabase)
                End If
                c_sNewDatabase = ""
            End If

            'TLM092 - Start Change - Display updated uncommitted data
            If oCmdObject.Connection.State <> ConnectionState.Open Then oCmdObject.Connection.Open()
            oSqlTranCmd.Connection = oCmdObject.Connection
            oSqlTranCmd.CommandText = "SET TRANSACTION ISOLATION LEVEL READ UNCOMMITTED"
            oSqlTranCmd.ExecuteNonQuery()
            'TLM092 - End Change

            oCmdObject.CommandTimeout = c_iDefaultTimeout
            oDataAdapter.SelectCommand = oCmdObject

            'MAP217 - Change - Started
            oRntDataset = New DataSet("Records")

            ' Without a table name, Fill names the first table Table rather than Records, so
            ' callers looking the table up by name must use Table with this overload.
            oDataAdapter.Fill(oRntDataset)
            'MAP217 - Change - Finished
            If oRntDataset.Tables.Count > 0 Then
                If oRntDataset.Tables(0).Rows.Count > 0 Then
                    bRtnRecordsFound = True
                End If
            End If

        Catch ex As SqlClient.SqlException
            c_iSQLErrorNumber = ex.Number
            sRtnErrMsg = "ReturnValues :" & ex.Message
            ReturnUncommittedValues = -1
        Catch ex As Exception
            sRtnErrMsg = "ReturnValues :" & ex.Message
            ReturnUncommittedValues = -1

        Finally
            'MCRM103-794 - Chnage - Started - added the check for c_iLeaveConncetionOpen

            If c_bLeaveNonTrxConnectionOpen = False Then
                g_oSQLConnection2.Close()
            End If
            'MCRM103-794 - Chnage - Finished
        End Try
    End Function

    'MAP387 - Change - Started
    Public Function ReturnValues(ByVal oCmdObject As SqlCommand, ByVal bInTransaction As Boolean, ByRef bRtnRecordsFound As Boolean, ByRef sRtnErrMsg As String) As Integer
        ' Runs the command with ExecuteScalar only to learn whether it yields a row. No data comes
        ' back, just bRtnRecordsFound and 0 or -1. SystemType is not checked, so this method
        ' always uses SqlClient.
        ReturnValues = 0
        c_iSQLErrorNumber = 0

        GetTimeoutValue()

        bRtnRecordsFound = False		'MAP404

        Try
            ' CompanyData and Fenbenex follow the transaction rules of the first ReturnValues
            ' overload; every other database type, MacLock included, uses the MacLock connection
            ' and ignores bInTransaction.
            If c_eDatabaseType = DatabaseType.CompanyData Or c_eDatabaseType = DatabaseType.Fenbenex Then
                If bInTransaction Then
                    'MAP226 - Change - Started
                    If SqlTransactionInUse(sRtnErrMsg) = False Then
                        ReturnValues = -1
                        Exit Function
                    End If
                    'MAP226 - Change - Finished
                    oCmdObject.Connection = g_oSQLConnection
                    oCmdObject.Transaction = g_oSQLTransaction
                Else
                    'MAP137 - Change - Started
                    If g_oSQLConnection2.ConnectionString.Trim = "" Then
                        g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                    End If
                    'MAP137 - Change - Finished
                    oCmdObject.Connection = g_oSQLConnection2
                End If

            Else
                oCmdObject.Connection = g_oSQLMacLockConnection 'MCRM095
            End If

            If oCmdObject.Connection.State <> ConnectionState.Open Then
                oCmdObject.Connection.Open()

                'MAP038 - Change - Started
                If c_bReadUncommitted And c_bLeaveNonTrxConnectionOpen And oCmdObject.Connection Is g_oSQLConnection2 Then
                    Dim oSqlcommand As New SqlCommand
                    oSqlcommand.CommandText = "set transaction isolation level READ UNCOMMITTED"
                    oSqlcommand.Connection = g_oSQLConnection2  'MAP044
                    oSqlcommand.ExecuteNonQuery()
                End If
                'MAP038 - Change - Finished

                If c_sNewDatabase.Trim <> "" Then
                    oCmdObject.Connection.ChangeDatabase(c_sNewDatabase)
                End If
                c_sNewDatabase = ""
            End If

            oCmdObject.CommandTimeout = c_iDefaultTimeout

            ' ExecuteScalar gives Nothing only when the command yields no rows. A first column
            ' holding NULL comes back as DBNull.Value, which is not Nothing, so it still counts as
            ' found. For example, SELECT Id FROM T WHERE 1=0 leaves the flag False, while SELECT
            ' NULL sets it True.
            If oCmdObject.ExecuteScalar IsNot Nothing Then bRtnRecordsFound = True		'MAP404

        Catch ex As SqlClient.SqlException
            c_iSQLErrorNumber = ex.Number
            sRtnErrMsg = "ReturnValues :" & ex.Message
            ReturnValues = -1
        Catch ex As Exception
            sRtnErrMsg = "ReturnValues :" & ex.Message
            ReturnValues = -1
        Finally
            ' Uses the same closing rule as the first overload: the second connection closes only
            ' for non-transaction reads when it is not to be left open.
            If bInTransaction = False AndAlso c_bLeaveNonTrxConnectionOpen = False Then
                g_oSQLConnection2.Close()
            End If
        End Try

    End Function
    'MAP387 - Change - Finished
#End Region
    'MAP329 - Change - Finished

End Class
