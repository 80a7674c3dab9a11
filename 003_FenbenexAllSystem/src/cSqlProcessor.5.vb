Option Strict Off
Option Explicit On

Imports DevExpress.XtraEditors
Imports Fenbenex.Common.HANAProvider
Imports Fenbenex.AllSystem.LongStrings

Partial Public Class cSqlProcessor
    Implements IDisposable

#Region " Private Variables for This Class"
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    '
    '       To make this class useable with Fenbenex, FenbenexII, FenbenexView, Maclock
    '
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~


    '                                                calls to the ReturnValues method

#End Region

#Region "Conversion Methods"
    ''' <summary>
    ''' Returns 0 on success, or -1 with sRtnErr set. On failure oRtnDataTable may already hold some
    ''' columns and rows. A recordset with no records gives a table with columns and no rows.
    ''' </summary>
    Private Function ConvertRS2DT(ByVal RS As SAPbobsCOM.Recordset, ByRef oRtnDataTable As DataTable, ByRef sRtnErr As String) As Integer

        Const coMyName As String = "ConvertRS2DT"

        Try
            '1. Create a DataTable from the RecordSet
            If IsNothing(oRtnDataTable) Then
                ' A table passed in is reused, and columns are added to it. A column name it
                ' already has, or a field name repeated in the recordset, makes Columns.Add throw,
                ' and the function returns -1.
                oRtnDataTable = New DataTable
            End If

            'Set up the Columns of the DataTable based on the RecordSet
            Dim column As DataColumn
            Dim Row As DataRow
            Dim iCol As Integer
            For iCol = 0 To RS.Fields.Count - 1
                Dim sType As String = "System."
                Select Case RS.Fields(iCol).Type
                    Case SAPbobsCOM.BoFieldTypes.db_Alpha
                        sType &= "String"
                    Case SAPbobsCOM.BoFieldTypes.db_Date
                        sType &= "DateTime"
                    Case SAPbobsCOM.BoFieldTypes.db_Float
                        sType &= "Double"
                    Case SAPbobsCOM.BoFieldTypes.db_Memo
                        sType &= "String"
                    Case SAPbobsCOM.BoFieldTypes.db_Numeric
                        sType &= "Decimal"
                    Case Else
                        sType &= "String"
                End Select

                ' Alpha and memo fields become String, date becomes DateTime, float becomes Double
                ' and numeric becomes Decimal. Any other SAP field type is stored as String.
                column = New DataColumn(RS.Fields(iCol).Name, Type.GetType(sType))
                oRtnDataTable.Columns.Add(column)
            Next

            'Add the Data to the DataTable
            Do Until RS.EoF
                'Create a new Row Object
                Row = oRtnDataTable.NewRow
                'Set the Data in the row
                For iCol = 0 To RS.Fields.Count - 1
                    ' Values are matched by field name, so each name must map to exactly one
                    ' column.
                    Row(RS.Fields(iCol).Name) = RS.Fields(iCol).Value
                Next

                'Add the Data Row to the DataTable
                oRtnDataTable.Rows.Add(Row)

                ' Without this the EoF test never turns True and the loop never ends.
                RS.MoveNext()
            Loop

        Catch ex As Exception
            sRtnErr = "Error converting SAP Recordset to DataTable: " & ex.Message
            Return -1
        End Try

        Return 0
    End Function
    ''' <summary>
    ''' Builds a row from the recordset's current record only. The row is created by NewRow and is
    ''' never added to its table, and the recordset is not advanced.
    ''' </summary>
    Private Function ConvertRS2Row(ByVal RS As SAPbobsCOM.Recordset, ByRef oRtnRow As DataRow, ByRef sRtnErr As String) As Integer
        Dim oRtnDataTable As New DataTable

        Try
            '1. Create a DataTable from the RecordSet

            'Set up the Columns of the DataTable based on the RecordSet
            Dim column As DataColumn
            Dim iCol As Integer
            For iCol = 0 To RS.Fields.Count - 1
                Dim sType As String = "System."
                Select Case RS.Fields(iCol).Type
                    Case SAPbobsCOM.BoFieldTypes.db_Alpha
                        sType &= "String"
                    Case SAPbobsCOM.BoFieldTypes.db_Date
                        sType &= "DateTime"
                    Case SAPbobsCOM.BoFieldTypes.db_Float
                        sType &= "Double"
                    Case SAPbobsCOM.BoFieldTypes.db_Memo
                        sType &= "String"
                    Case SAPbobsCOM.BoFieldTypes.db_Numeric
                        sType &= "Decimal"
                    Case Else
                        sType &= "String"
                End Select

                column = New DataColumn(RS.Fields(iCol).Name, Type.GetType(sType))
                oRtnDataTable.Columns.Add(column)
            Next

            oRtnRow = oRtnDataTable.NewRow

            For iCol = 0 To RS.Fields.Count - 1
                oRtnRow(RS.Fields(iCol).Name) = RS.Fields(iCol).Value
            Next

        Catch ex As Exception
            ' Unlike ConvertRS2DT, the exception text is not included in this message.
            sRtnErr = "Error converting SAP Recordset to DataRow"
            Return -1
        End Try

        Return 0
    End Function
#End Region

    ''' <summary>
    ''' Returns 0 on success or -1 on error, with sRtnErrMsg set. A HANA helper failure returns that
    ''' helper's code instead. bRtnRecordsFound is True only when the filled table has at least one
    ''' row.
    ''' </summary>
    Public Function ReturnValues(ByVal sSqlStatement As String,
                                 ByVal bInTransaction As Boolean,
                                 ByRef oRtnDataTable As DataTable,
                                 ByRef bRtnRecordsFound As Boolean,
                                 ByRef sRtnErrMsg As String
                                 ) As Integer

        '~~~~~~~~~~~~~~
        '   IN:    sSqlStatement - the select statement to be executed
        '                  bInTransaction - 
        '                      True = use continueing SQLtransaction connection
        '                      False = DO NOT use current trx connection (SQLTransaction)
        '                              Query will use 2nd connection (g_oSQLConnection2) & 
        '                              current readuncommited scopes instantiated in the form
        '
        '   OUT:   oRtnDataTable - the selected records found by the SQL Select Statement
        '       bRtnRecordsFound - boolean value of whether records were found
        '            sRtnErrMsg - errortext for when an exception occurs
        '~~~~~~~~~~~~~~

        Const coMyName As String = "ReturnValues"

        '2. Execute the SELECT statement
        If g_eSystemType = TrxEnums.SystemType.SQL Then
            '~~~~~~~~~~~~~~~~
            '   Microsoft SQL VB.Net form   
            '~~~~~~~~~~~~~~~~
            c_iSQLErrorNumber = 0
            GetTimeoutValue()
            Dim dataAdapter As System.Data.SqlClient.SqlDataAdapter = New System.Data.SqlClient.SqlDataAdapter
            Dim command As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand

            bRtnRecordsFound = False
            Try
                command.CommandText = sSqlStatement

                Select Case c_eDatabaseType
                    Case TrxEnums.DatabaseType.CompanyData
                        If bInTransaction = True Then 'Use the continuing SQLTransaction
                            ' When no transaction is active this returns -1. The Finally still
                            ' runs, but it closes nothing because bInTransaction is True.
                            If SqlTransactionInUse(sRtnErrMsg) = False Then Return -1
                            command.Connection = g_oSQLConnection
                            command.Transaction = g_oSQLTransaction
                        Else
                            'Use a 2nd SQLConnection
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then
                                ' The connection string is filled in only while it is empty. A
                                ' later change to c_sCurrentConnString does not reach a connection
                                ' that was already given a string.
                                g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            command.Connection = g_oSQLConnection2
                        End If


                    Case TrxEnums.DatabaseType.Maclock

                        If g_oSQLConnection2.ConnectionString.Trim = "" Then
                            g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                        End If

                        command.Connection = g_oSQLMacLockConnection

                    Case TrxEnums.DatabaseType.Fenbenex

                        If bInTransaction = True Then 'Use the continuing SQLTransaction
                            If SqlTransactionInUse(sRtnErrMsg) = False Then Return -1
                            command.Connection = g_oSQLConnection
                            command.Transaction = g_oSQLTransaction
                        Else
                            'Use a 2nd SQLConnection
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then
                                g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            command.Connection = g_oSQLConnection2

                        End If
                End Select

                ' The isolation level and the database switch are applied only on a fresh open. A
                ' connection left open by an earlier call keeps whatever settings it already had.
                If command.Connection.State <> ConnectionState.Open Then
                    command.Connection.Open()

                    ' This runs only when the connection stays open between calls, so the READ
                    ' UNCOMMITTED setting lasts for that session.
                    If (c_bReadUncommitted = True) And (c_bLeaveNonTrxConnectionOpen = True) And command.Connection Is g_oSQLConnection2 Then
                        'Set the Transaction Isolation Level to Read Uncommited if Readuncommitted scope was instantiated in the calling "form"
                        '                    ...and it is a "leave open" call

                        Dim oReadUncommittedCmd As New SqlClient.SqlCommand("set transaction isolation level READ UNCOMMITTED")
                        oReadUncommittedCmd.Connection = g_oSQLConnection2
                        oReadUncommittedCmd.ExecuteNonQuery()

                    End If

                    If c_sNewDatabase.Trim <> "" Then
                        command.Connection.ChangeDatabase(c_sNewDatabase)
                    End If
                    ' The database switch is cleared only when the connection had to be opened
                    ' here. If the connection was already open, c_sNewDatabase stays pending until
                    ' the next call that opens a connection.
                    c_sNewDatabase = ""

                End If

                command.CommandTimeout = c_iDefaultTimeout
                dataAdapter.SelectCommand = command

                Dim dataTable As New DataTable
                '                       **********      Fill DataTable  **********
                dataAdapter.Fill(dataTable)

                ' dataTable is never Nothing here, so the caller's oRtnDataTable is always
                ' replaced by a fresh table in this branch. The SAP and HANA branches below
                ' instead fill into the caller's table, adding to any rows already in it.
                oRtnDataTable = New DataTable
                If Not dataTable Is Nothing Then
                    oRtnDataTable = dataTable
                    If oRtnDataTable.Rows.Count > 0 Then
                        bRtnRecordsFound = True
                    End If
                End If

                Return 0

                '4. Error handling

            Catch ex As System.Data.SqlClient.SqlException
                ' The SQL error number is kept so callers can react to specific server errors as
                ' well as read the message text.
                c_iSQLErrorNumber = ex.Number
                sRtnErrMsg = coMyName & " :" & ex.Message
                Return -1

            Catch ex As Exception
                sRtnErrMsg = coMyName & " :" & ex.Message
                Return -1

            Finally
                ' Nothing is closed for in-transaction calls, because the transaction connection
                ' belongs to whoever started the transaction. Otherwise only g_oSQLConnection2 is
                ' closed, and only when c_bLeaveNonTrxConnectionOpen is False.
                If bInTransaction = False Then 'We opened the connection
                    If Not c_bLeaveNonTrxConnectionOpen Then

                        g_oSQLConnection2.Close()
                    End If

                End If
                dataAdapter.Dispose()
            End Try

        ElseIf g_eSystemType = TrxEnums.SystemType.SAP Or SystemType = TrxEnums.SystemType.HANA Then
            '~~~~~~~~~~~~~~~~
            '   SAP B1 Business Objects
            ' Or HANA Connections object
            '   ...even though HANA mechanism also uses .NET SQL library
            '~~~~~~~~~~~~~~~~
            Try
                ' In SAP or HANA mode the Fenbenex database is reached through HANA or SQL Server
                ' depending on SAPDBType. The other database types go to the company schema or the
                ' SQL block below.
                If c_eDatabaseType = TrxEnums.DatabaseType.Fenbenex Then       'Fenbenex or FenbenexII Database so run in Hana (unless in SAP overall system type

                    Dim oCommand As Object
                    Dim oDataAdapter As Object


                    If IsNothing(oRtnDataTable) Then
                        oRtnDataTable = New DataTable
                    End If

                    bRtnRecordsFound = False    'Setup standard return false value.


                    If SAPDBType = TrxEnums.SAPDBType.HANA Then
                        'HANA connection - always available
                        If g_oHANAConnection2.State = ConnectionState.Closed Then
                            ' The connection string is reapplied every time the connection is
                            ' found closed, so it always picks up the current c_sCurrentConnString
                            ' before opening.
                            g_oHANAConnection2.ConnectionString = c_sCurrentConnString
                            g_oHANAConnection2.Open()
                        End If

                        oCommand = GetNewHANACommand(ReturnValues, sRtnErrMsg)
                        ' ReturnValues is the function's own return variable, so Exit Function
                        ' returns whatever non-zero code the helper left in it.
                        If ReturnValues <> 0 Then
                            Exit Function
                        End If

                        oCommand.Connection = g_oHANAConnection2
                        ' The schema is set on the session first. The same command object is then
                        ' reused for the actual query.
                        oCommand.CommandText = "SET SCHEMA FENBENEX"

                        oCommand.ExecuteNonQuery()
                        oDataAdapter = GetNewHANADataAdapter(ReturnValues, sRtnErrMsg)

                        If ReturnValues <> 0 Then
                            Exit Function
                        End If

                        oCommand.CommandTimeout = c_iDefaultTimeout
                        oCommand.CommandText = sSqlStatement

                        oDataAdapter.SelectCommand = oCommand
                        '                       **********      Fill Data Table     **********
                        oDataAdapter.Fill(oRtnDataTable)

                    Else    'SAPDBType is SQL even though SystemType is still SAP for the overall application.
                        'In SAP B1 application mode, the Fenbenex SQL Database still needs to be accessed.
                        'Treat like standard SQL in SAP mode. Lowest level string access into SQL Fenbenex DB.
                        '
                        '******************************************
                        '******************************************
                        '***** copied from SystemType = SQL section *****
                        '******************************************
                        '******************************************
                        Dim dataAdapter As New SqlClient.SqlDataAdapter
                        Dim command As New SqlClient.SqlCommand

                        If bInTransaction = True Then 'Use the continuing SQLTransaction
                            If SAPSqlTransactionInUse(sRtnErrMsg) = False Then Return -1
                            command.Connection = g_oSQLConnection
                            command.Transaction = g_oSQLTransaction
                        Else
                            'Use a 2nd SQLConnection
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then
                                g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            command.Connection = g_oSQLConnection2

                        End If

                        command.CommandText = sSqlStatement

                        If command.Connection.State <> ConnectionState.Open Then
                            command.Connection.Open()

                            If (c_bReadUncommitted = True) And (c_bLeaveNonTrxConnectionOpen = True) Then
                                'Set the Transaction Isolation Level to Read Uncommited if Readuncommitted scope was instantiated in the calling "form"
                                '                    ...and it is a "leave open" call

                                Dim oReadUncommittedCmd As New SqlClient.SqlCommand("set transaction isolation level READ UNCOMMITTED")
                                oReadUncommittedCmd.Connection = g_oSQLConnection2
                                oReadUncommittedCmd.ExecuteNonQuery()

                            End If

                            If c_sNewDatabase.Trim <> "" Then
                                command.Connection.ChangeDatabase(c_sNewDatabase)
                            End If
                            c_sNewDatabase = ""

                        End If

                        command.CommandTimeout = c_iDefaultTimeout
                        dataAdapter.SelectCommand = command
                        '                       **********      Fill Data Table     **********
                        dataAdapter.Fill(oRtnDataTable)

                    End If

                    ' The row count includes any rows already in a table passed in by the caller,
                    ' so this can be True even when the query returned nothing.
                    If oRtnDataTable.Rows.Count > 0 Then
                        bRtnRecordsFound = True
                    End If

                ElseIf SystemType = TrxEnums.SystemType.HANA Then   'Database call but Overall System Type is HANA

                    If IsNothing(oRtnDataTable) Then
                        oRtnDataTable = New DataTable
                    End If

                    '                 ********************
                    '                 ****   HANA Code  ****
                    '                 ********************
                    Dim oDataAdapter As Object = GetNewHANADataAdapter(ReturnValues, sRtnErrMsg)

                    If ReturnValues <> 0 Then
                        Exit Function
                    End If

                    Dim oCommand As Object = GetNewHANACommand(ReturnValues, sRtnErrMsg)

                    If ReturnValues <> 0 Then
                        Exit Function
                    End If

                    If bInTransaction = True Then 'Use the continuing Transaction
                        If SAPSqlTransactionInUse(sRtnErrMsg) = False Then Return -1
                        oCommand.Connection = g_oHANAConnection
                        oCommand.Transaction = g_oHANATransaction
                    Else
                        'Use a second HANA Connetion object
                        If g_oHANAConnection2.State <> ConnectionState.Open Then
                            ' The string is set whenever the connection is not open. The
                            ' connection is then opened at the check below.
                            g_oHANAConnection2.ConnectionString = c_sCurrentConnString
                        End If

                        oCommand.Connection = g_oHANAConnection2
                    End If

                    If oCommand.Connection.State <> ConnectionState.Open Then
                        oCommand.Connection.Open()

                        If (c_bReadUncommitted = True) And (c_bLeaveNonTrxConnectionOpen = True) Then
                        End If
                    End If

                    ' The schema is set on every call, including calls on the transaction
                    ' connection, so that session stays on the company schema afterwards.
                    oCommand.CommandText = "SET SCHEMA " & g_sSAPCompanyDB
                    oCommand.ExecuteNonQuery()

                    oCommand.CommandText = sSqlStatement
                    oCommand.CommandTimeout = c_iDefaultTimeout
                    oDataAdapter.SelectCommand = oCommand
                    '                       **********      Fill Data Table     **********
                    oDataAdapter.Fill(oRtnDataTable)

                    If oRtnDataTable.Rows.Count > 0 Then
                        bRtnRecordsFound = True
                    End If

                Else 'Force or Override SystemType = SAP
                    '
                    '~~~~~~~~~~~~~~~ COMMENTS ~~~~~~~~~~~~~~~~~~~~
                    ' To query SQL data from the FENBENEX database while the
                    ' system type is SAP, the SqlClient code is isolated into
                    ' its own block of code.
                    ' So the code for SystemType=SQL has been copied here 
                    ' into its own block in order to handle query processing
                    ' to the [FENBENEX DATABASE].
                    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
                    '
                    '******************************************
                    '******************************************
                    '***** copied from SystemType = SQL section
                    '******************************************
                    '******************************************
                    If IsNothing(oRtnDataTable) Then
                        oRtnDataTable = New DataTable
                    End If

                    Dim dataAdapter As New SqlClient.SqlDataAdapter
                    Dim command As New SqlClient.SqlCommand

                    If bInTransaction = True Then 'Use the continuing SQLTransaction
                        If SAPSqlTransactionInUse(sRtnErrMsg) = False Then Return -1
                        command.Connection = g_oSQLConnection
                        command.Transaction = g_oSQLTransaction
                    Else
                        'Use a 2nd SQLConnection
                        If g_oSQLConnection2.ConnectionString.Trim = "" Then
                            g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                        End If
                        command.Connection = g_oSQLConnection2

                    End If

                    command.CommandText = sSqlStatement

                    If command.Connection.State <> ConnectionState.Open Then
                        command.Connection.Open()

                        If (c_bReadUncommitted = True) And (c_bLeaveNonTrxConnectionOpen = True) Then
                            'Set the Transaction Isolation Level to Read Uncommited if Readuncommitted scope was instantiated in the calling "form"
                            '                    ...and it is a "leave open" call

                            Dim oReadUncommittedCmd As New SqlClient.SqlCommand("set transaction isolation level READ UNCOMMITTED")
                            oReadUncommittedCmd.Connection = g_oSQLConnection2
                            oReadUncommittedCmd.ExecuteNonQuery()

                        End If

                        If c_sNewDatabase.Trim <> "" Then
                            command.Connection.ChangeDatabase(c_sNewDatabase)
                        End If
                        c_sNewDatabase = ""

                    End If

                    command.CommandTimeout = c_iDefaultTimeout
                    dataAdapter.SelectCommand = command

                    '                       **********      Fill Data Table     **********
                    dataAdapter.Fill(oRtnDataTable)

                    If oRtnDataTable.Rows.Count > 0 Then
                        bRtnRecordsFound = True
                    End If

                End If

                Return 0
            Catch ex As SqlClient.SqlException
                c_iSQLErrorNumber = ex.Number
                sRtnErrMsg = coMyName & " :" & ex.Message
                Return -1

            Catch ex As Exception
                sRtnErrMsg = coMyName & " :" & ex.Message
                Return -1

            Finally
                ' This branch does not check bInTransaction. It closes only the second HANA or SQL
                ' connection, so the transaction connection is never closed here.
                If SAPDBType = TrxEnums.SAPDBType.HANA Then
                    If c_bLeaveNonTrxConnectionOpen = False Then
                        g_oHANAConnection2.Close()
                    End If
                Else
                    If Not c_bLeaveNonTrxConnectionOpen Then

                        g_oSQLConnection2.Close()
                    End If
                End If
            End Try

        End If

    End Function

End Class
