' Runs SQL queries for cSqlProcessor and hands the results back as a DataSet, DataTable, DataRow
' or single value. ReturnValues picks a path by system type (ECI, SAP or HANA) and by
' c_eDatabaseType, and uses the class-wide connections, transactions and settings:
' c_sCurrentConnString, c_iDefaultTimeout, the one-shot c_sNewDatabase and
' c_bLeaveNonTrxConnectionOpen. Failures come back as -1 with the text in the ByRef message, and
' SqlException numbers are also kept in c_iSQLErrorNumber. The SAP helpers make sure the shared
' g_oSAPCompany is connected through SAPConnect, run a DI API recordset query, copy the rows into
' ADO.NET objects and then release the recordset.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports Fenbenex.Common

Partial Public Class cSqlProcessor

#Region "Global Database Objects"
#End Region


    ''' <summary>
    ''' Fills oRntDataset from sSqlStatement and returns 0 on success or -1 on failure.
    ''' bRtnRecordsFound is True only when the first result table has at least one row. If
    ''' SystemType is none of ECI, SAP or HANA, neither block runs, so the result is 0 and
    ''' oRntDataset is left as passed.
    ''' </summary>
    Public Function ReturnValues(ByVal sSqlStatement As String, ByVal bInTransaction As Boolean, ByRef oRntDataset As DataSet,
    ByRef bRtnRecordsFound As Boolean, ByRef sRtnErrMsg As String) As Integer
        ' Reset on every call so an error number from an earlier call does not carry over. Only
        ' the SqlException handlers set it again.
        c_iSQLErrorNumber = 0
        bRtnRecordsFound = False
        ' Starts as 0. The Catch blocks set -1, and the HANA factory calls below write their own
        ' status straight into this return value through ByRef.
        ReturnValues = 0

        If Me.SystemType = TrxEnums.SystemType.ECI Then
            '/// Make sure the read time_out is set to minimum 300 seconds.
            Call GetTimeoutValue()
            Dim oSqlDa As New SqlDataAdapter
            Dim oSqlCmd As New SqlCommand
            '// if connection is open then dont reopen
            Try
                oSqlCmd.CommandText = sSqlStatement
                ' A database type not listed here leaves Connection as Nothing. The State check
                ' below then throws, the general Catch handles it, and the call returns -1.
                Select Case c_eDatabaseType

                    Case TrxEnums.DatabaseType.CompanyData

                        ' A transactional read has to run on g_oSQLConnection inside
                        ' g_oSQLTransaction. If SqlTransactionInUse fails, the method returns -1
                        ' with its message, and Finally closes nothing because bInTransaction is
                        ' True.
                        If bInTransaction Then
                            If Not SqlTransactionInUse(sRtnErrMsg) Then
                                Return -1
                            End If
                            oSqlCmd.Connection = g_oSQLConnection
                            oSqlCmd.Transaction = g_oSQLTransaction
                        Else
                            ' The connection string is copied from c_sCurrentConnString only while
                            ' it is empty, so a string that is already set is kept.
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then
                                g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            oSqlCmd.Connection = g_oSQLConnection2
                        End If

                    ' Maclock reads always run on g_oSQLMacLockConnection and never join the
                    ' transaction, whatever bInTransaction says.
                    Case TrxEnums.DatabaseType.Maclock
                        If g_oSQLConnection2.ConnectionString.Trim = "" Then
                            g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                        End If
                        oSqlCmd.Connection = g_oSQLMacLockConnection
                    Case TrxEnums.DatabaseType.Fenbenex
                        If bInTransaction Then
                            If Not SqlTransactionInUse(sRtnErrMsg) Then
                                Return -1
                            End If
                            oSqlCmd.Connection = g_oSQLConnection
                            oSqlCmd.Transaction = g_oSQLTransaction
                        Else
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then
                                g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            oSqlCmd.Connection = g_oSQLConnection2
                        End If
                End Select

                ' Setup runs only when the connection has just been opened. READ UNCOMMITTED is
                ' applied only to g_oSQLConnection2, and only when that connection stays open
                ' between calls. c_sNewDatabase is consumed once and then cleared, but only here,
                ' so a value set while the connection is already open waits for the next open.
                If oSqlCmd.Connection.State <> ConnectionState.Open Then
                    oSqlCmd.Connection.Open()
                    If c_bReadUncommitted And c_bLeaveNonTrxConnectionOpen And oSqlCmd.Connection Is g_oSQLConnection2 Then
                        Dim oCommand As SqlCommand = New SqlCommand("set transaction isolation level READ UNCOMMITTED", g_oSQLConnection2)
                        oCommand.ExecuteNonQuery()
                    End If
                    If c_sNewDatabase.Trim <> "" Then
                        oSqlCmd.Connection.ChangeDatabase(c_sNewDatabase)
                    End If
                    c_sNewDatabase = ""
                End If

                oSqlCmd.CommandTimeout = c_iDefaultTimeout
                oSqlDa.SelectCommand = oSqlCmd
                oRntDataset = New DataSet("Records")
                ' Fill leaves the connection open because it was already open. Only Tables(0) is
                ' checked: a batch whose first result is empty but whose second has rows still
                ' reports False.
                oSqlDa.Fill(oRntDataset)
                If oRntDataset.Tables().Count > 0 Then
                    If oRntDataset.Tables(0).Rows.Count > 0 Then
                        bRtnRecordsFound = True
                    End If
                End If
            Catch ex As SqlException
                ' The server error number is kept for the caller. Non-SQL exceptions leave it at
                ' 0, as reset above.
                c_iSQLErrorNumber = ex.Number
                sRtnErrMsg = "ReturnValues :" & ex.Message
                ReturnValues = -1
            Catch ex As Exception
                sRtnErrMsg = "ReturnValues :" & ex.Message
                ReturnValues = -1
            Finally

                ' Only the non-transactional connection is closed, and only when it is not set to
                ' stay open. The transaction connection is left for whoever owns the transaction.
                If Not bInTransaction Then
                    If Not c_bLeaveNonTrxConnectionOpen Then
                        g_oSQLConnection2.Close()
                    End If
                End If

            End Try
        End If

        ' There are four routes: Fenbenex on HANA, Fenbenex on SqlClient, other database types on
        ' a HANA system, and other database types on an SAP SQL Server system.
        If Me.SystemType = TrxEnums.SystemType.SAP Or Me.SystemType = TrxEnums.SystemType.HANA Then

            Try

                ' On SAP systems the Fenbenex database type goes to the FENBENEX schema on HANA, or
                ' to a SqlClient connection otherwise. All other database types fall through to
                ' the branches below.
                If c_eDatabaseType = TrxEnums.DatabaseType.Fenbenex Then
                    If SAPDBType = TrxEnums.SAPDBType.SAP_HANA Then


                        Dim oAdapter As Object
                        Dim oCommand As Object
                        ' g_oHANAConnection2 is reopened with c_sCurrentConnString only when it is
                        ' Closed. This route uses it even when bInTransaction is True.
                        If g_oHANAConnection2.State = ConnectionState.Closed Then
                            g_oHANAConnection2.ConnectionString = c_sCurrentConnString
                            g_oHANAConnection2.Open()
                        End If
                        ' The HANAProvider factory reports failure by setting this function's
                        ' return value to nonzero through ByRef. Exit Try then skips the query and
                        ' returns that code after Finally. oCommand and oAdapter are typed Object,
                        ' so their members are late-bound under Option Strict Off.
                        oCommand = HANAProvider.GetNewHANACommand(ReturnValues, sRtnErrMsg)
                        If ReturnValues <> 0 Then
                            Exit Try
                        End If
                        oCommand.Connection = g_oHANAConnection2

                        ' Setting the default schema makes unqualified table names in
                        ' sSqlStatement resolve to FENBENEX. It must run before the query on the
                        ' same connection.
                        oCommand.CommandText = "SET SCHEMA FENBENEX"
                        oCommand.ExecuteNonQuery()

                        oAdapter = HANAProvider.GetNewHANADataAdapter(ReturnValues, sRtnErrMsg)
                        If ReturnValues <> 0 Then
                            Exit Try
                        End If

                        oCommand.CommandTimeout = c_iDefaultTimeout
                        oCommand.CommandText = sSqlStatement
                        oAdapter.SelectCommand = oCommand

                        oRntDataset = New DataSet("Records")
                        oAdapter.Fill(oRntDataset)
                    Else
                        ' The SqlClient route for Fenbenex uses SAPSqlTransactionInUse instead of
                        ' SqlTransactionInUse. Apart from that it sets up the connection the same
                        ' way as the ECI branch.
                        Dim oSqlDa As New SqlDataAdapter
                        Dim oSqlCmd As New SqlCommand

                        If bInTransaction Then
                            If Not SAPSqlTransactionInUse(sRtnErrMsg) Then
                                Return -1
                            End If
                            oSqlCmd.Connection = g_oSQLConnection
                            oSqlCmd.Transaction = g_oSQLTransaction
                        Else
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then
                                g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            oSqlCmd.Connection = g_oSQLConnection2
                        End If
                        oSqlCmd.CommandText = sSqlStatement
                        If oSqlCmd.Connection.State <> ConnectionState.Open Then
                            oSqlCmd.Connection.Open()
                            If c_bReadUncommitted And c_bLeaveNonTrxConnectionOpen Then
                                Dim oReadUncommittedCmd As SqlCommand = New SqlCommand("set transaction isolation level READ UNCOMMITTED", g_oSQLConnection2)
                                oReadUncommittedCmd.ExecuteNonQuery()
                            End If
                            If c_sNewDatabase.Trim <> "" Then
                                oSqlCmd.Connection.ChangeDatabase(c_sNewDatabase)
                            End If
                            c_sNewDatabase = ""
                        End If
                        oSqlCmd.CommandTimeout = c_iDefaultTimeout
                        oSqlDa.SelectCommand = oSqlCmd
                        oRntDataset = New DataSet("Records")
                        oSqlDa.Fill(oRntDataset)

                    End If

                    ' This records-found check covers both Fenbenex routes above.
                    If oRntDataset.Tables().Count > 0 Then
                        If oRntDataset.Tables(0).Rows.Count > 0 Then
                            bRtnRecordsFound = True
                        End If
                    End If

                ElseIf Me.SystemType = TrxEnums.SystemType.HANA Then

                    Dim oCommand As Object
                    Dim oAdapter As Object
                    oAdapter = HANAProvider.GetNewHANADataAdapter(ReturnValues, sRtnErrMsg)
                    If ReturnValues <> 0 Then
                        Exit Try
                    End If

                    oCommand = HANAProvider.GetNewHANACommand(ReturnValues, sRtnErrMsg)
                    If ReturnValues <> 0 Then
                        Exit Try
                    End If
                    ' In a transaction the HANA command is attached to g_oHANAConnection and
                    ' g_oHANATransaction, but only after SAPSqlTransactionInUse succeeds.
                    If bInTransaction Then
                        If Not SAPSqlTransactionInUse(sRtnErrMsg) Then
                            Return -1
                        End If
                        oCommand.Connection = g_oHANAConnection
                        oCommand.Transaction = g_oHANATransaction
                    Else
                        ' The connection string is set again from c_sCurrentConnString whenever
                        ' the connection is not open, not only when it is empty.
                        If g_oHANAConnection2.State <> ConnectionState.Open Then
                            g_oHANAConnection2.ConnectionString = c_sCurrentConnString
                        End If
                        oCommand.Connection = g_oHANAConnection2
                    End If

                    If oCommand.Connection.State <> ConnectionState.Open Then
                        oCommand.Connection.Open()
                    End If

                    ' Issued on every call because the session may have been left on another
                    ' schema, such as FENBENEX, by an earlier call.
                    oCommand.CommandText = "SET SCHEMA " & g_sSAPCompanyDB
                    oCommand.ExecuteNonQuery()

                    oCommand.CommandText = sSqlStatement
                    oCommand.CommandTimeout = c_iDefaultTimeout
                    oAdapter.SelectCommand = oCommand

                    oRntDataset = New DataSet("Records")
                    oAdapter.Fill(oRntDataset)

                    If oRntDataset.Tables().Count > 0 Then
                        If oRntDataset.Tables(0).Rows.Count > 0 Then
                            bRtnRecordsFound = True
                        End If
                    End If

                Else
                    Dim oSqlDa As New SqlDataAdapter
                    Dim oSqlCmd As New SqlCommand

                    If bInTransaction Then
                        If Not SAPSqlTransactionInUse(sRtnErrMsg) Then
                            Return -1
                        End If
                        oSqlCmd.Connection = g_oSQLConnection
                        oSqlCmd.Transaction = g_oSQLTransaction
                    Else
                        If g_oSQLConnection2.ConnectionString.Trim = "" Then
                            g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                        End If
                        oSqlCmd.Connection = g_oSQLConnection2
                    End If
                    oSqlCmd.CommandText = sSqlStatement
                    If oSqlCmd.Connection.State <> ConnectionState.Open Then
                        oSqlCmd.Connection.Open()
                        ' The isolation command always targets g_oSQLConnection2, whichever
                        ' connection was just opened above.
                        If c_bReadUncommitted And c_bLeaveNonTrxConnectionOpen Then
                            Dim oReadUncommittedCmd As SqlCommand = New SqlCommand("set transaction isolation level READ UNCOMMITTED", g_oSQLConnection2)
                            oReadUncommittedCmd.ExecuteNonQuery()
                        End If
                        If c_sNewDatabase.Trim <> "" Then
                            oSqlCmd.Connection.ChangeDatabase(c_sNewDatabase)
                        End If
                        c_sNewDatabase = ""
                    End If
                    oSqlCmd.CommandTimeout = c_iDefaultTimeout
                    oSqlDa.SelectCommand = oSqlCmd
                    oRntDataset = New DataSet("Records")
                    oSqlDa.Fill(oRntDataset)
                    If oRntDataset.Tables().Count > 0 Then
                        If oRntDataset.Tables(0).Rows.Count > 0 Then
                            bRtnRecordsFound = True
                        End If
                    End If
                End If
            Catch ex As SqlException
                c_iSQLErrorNumber = ex.Number
                sRtnErrMsg = "ReturnValues :" & ex.Message
                ReturnValues = -1
            Catch ex As Exception
                sRtnErrMsg = "ReturnValues :" & ex.Message
                ReturnValues = -1
            Finally
                ' Which connection to close is decided by SAPDBType, not by the route that ran. On
                ' SAP_HANA only g_oHANAConnection2 is closed, even after a SqlClient query.
                If SAPDBType = TrxEnums.SAPDBType.SAP_HANA Then
                    If Not c_bLeaveNonTrxConnectionOpen Then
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
    ''' <summary>
    ''' Reads through SqlClient at READ UNCOMMITTED without looking at SystemType or any
    ''' transaction. It returns 0 on success, because the return value is never assigned on that
    ''' path, and -1 on failure. Error texts use the same "ReturnValues :" prefix as ReturnValues,
    ''' so a message alone does not tell the two apart.
    ''' </summary>
    Public Function ReturnUncommittedValues(ByVal sSqlStatement As String, ByRef oRntDataset As DataSet,
    ByRef bRtnRecordsFound As Boolean, ByRef sRtnErrMsg As String) As Integer
        c_iSQLErrorNumber = 0

        '/// Make sure the read time_out is set to minimum 300 seconds.
        Call GetTimeoutValue()

        Dim oSqlDa As New SqlDataAdapter
        Dim oSqlCmd As New SqlCommand

        bRtnRecordsFound = False
        Try
            ' This switch has the same gap as ReturnValues: a database type not listed leaves the
            ' connection as Nothing, and the call fails with -1.
            Select Case c_eDatabaseType
                Case TrxEnums.DatabaseType.CompanyData
                    If g_oSQLConnection2.ConnectionString.Trim = "" Then
                        g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                    End If
                    oSqlCmd.Connection = g_oSQLConnection2
                Case TrxEnums.DatabaseType.Maclock
                    oSqlCmd.Connection = g_oSQLMacLockConnection
                Case TrxEnums.DatabaseType.Fenbenex
                    If g_oSQLConnection2.ConnectionString.Trim = "" Then
                        g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                    End If
                    oSqlCmd.Connection = g_oSQLConnection2
            End Select
            If oSqlCmd.Connection.State <> ConnectionState.Open Then
                oSqlCmd.Connection.Open()
                If c_bReadUncommitted And c_bLeaveNonTrxConnectionOpen And oSqlCmd.Connection Is g_oSQLConnection2 Then
                    Dim oCommand As SqlCommand = New SqlCommand("set transaction isolation level READ UNCOMMITTED", g_oSQLConnection2)
                    oCommand.ExecuteNonQuery()
                End If
                If c_sNewDatabase.Trim <> "" Then
                    oSqlCmd.Connection.ChangeDatabase(c_sNewDatabase)
                End If
                c_sNewDatabase = ""
            End If
            ' Runs on the same command and connection just before the query. The isolation level
            ' stays on the session afterwards, so while the connection stays open, later queries
            ' on it also read uncommitted data.
            oSqlCmd.CommandText = "SET TRANSACTION ISOLATION LEVEL READ UNCOMMITTED"
            oSqlCmd.ExecuteNonQuery()
            oSqlCmd.CommandText = sSqlStatement
            oSqlCmd.CommandTimeout = c_iDefaultTimeout
            oSqlDa.SelectCommand = oSqlCmd
            oRntDataset = New DataSet("Records")
            oSqlDa.Fill(oRntDataset)
            If oRntDataset.Tables().Count > 0 Then
                If oRntDataset.Tables(0).Rows.Count > 0 Then
                    bRtnRecordsFound = True
                End If
            End If
        Catch ex As SqlException
            c_iSQLErrorNumber = ex.Number
            sRtnErrMsg = "ReturnValues :" & ex.Message
            ReturnUncommittedValues = -1
        Catch ex As Exception
            sRtnErrMsg = "ReturnValues :" & ex.Message
            ReturnUncommittedValues = -1
        Finally
            ' g_oSQLConnection2 is closed here even when the query ran on the Maclock connection,
            ' and the Maclock connection itself is never closed here.
            If Not c_bLeaveNonTrxConnectionOpen Then
                g_oSQLConnection2.Close()
            End If
        End Try

    End Function
    ''' <summary>
    ''' Connects g_oSAPCompany only when it is not already connected. It returns 0 in that case,
    ''' otherwise the code from Connect, where 0 means success. sRtnErr is never written.
    ''' </summary>
    Private Function SAPConnect(ByRef sRtnErr As String) As Integer
        Dim lRet As Integer

        If g_oSAPCompany.Connected Then
            lRet = 0
        Else
            lRet = g_oSAPCompany.Connect()
        End If


        SAPConnect = lRet

    End Function
    ''' <summary>
    ''' There is no Try here, so an exception from the query goes straight to the caller. When the
    ''' query returns no rows, oRtnDataSet is left as passed and the result is SAPConnect's code.
    ''' With rows, the result is ConvertRS2DS's code instead.
    ''' </summary>
    Private Function SAPGetDataset(ByVal sSQL As String, ByRef sRtnErr As String, ByRef oRtnDataSet As DataSet) As Integer

        Dim lRet As Integer
        Dim oRS As SAPbobsCOM.Recordset
        lRet = SAPConnect(sRtnErr)

        oRS = g_oSAPCompany.GetBusinessObject(SAPbobsCOM.BoObjectTypes.BoRecordset)
        oRS.DoQuery(sSQL)

        If oRS.RecordCount > 0 Then
            lRet = ConvertRS2DS(oRS, oRtnDataSet, sRtnErr)
        End If

        Fenbenex.Common.ComHelper.ReleaseObject(oRS)

        SAPGetDataset = lRet

    End Function
    ''' <summary>
    ''' Builds one table named "Recordset" with a typed column for each field, then copies rows from
    ''' the recordset's current position up to EoF. It returns 0 on success, because the return
    ''' value is only assigned in the Catch.
    ''' </summary>
    Private Function ConvertRS2DS(ByVal RS As SAPbobsCOM.Recordset, ByRef oRtnDataSet As DataSet, ByRef sRtnErr As String) As Integer

        Dim oCol As DataColumn
        Dim oRow As DataRow
        Dim c As Integer

        Try
            'Recordset Typing:
            '0	 string
            '1	 string with accent(s)
            '2	 numeric
            '3	 date and time
            '4	 double

            If IsNothing(oRtnDataSet) Then
                oRtnDataSet = New DataSet
            End If
            ' Tables from earlier results are removed, so the new table is always Tables(0),
            ' whatever DataSet was passed in.
            oRtnDataSet.Tables.Clear()

            oRtnDataSet.Tables.Add("Recordset")

            For c = 0 To RS.Fields.Count - 1
                Dim sColType As String = "System."

                Select Case RS.Fields.Item(c).Type
                    Case SAPbobsCOM.BoFieldTypes.db_Alpha
                        sColType += "String"
                    Case SAPbobsCOM.BoFieldTypes.db_Date
                        sColType += "DateTime"
                    Case SAPbobsCOM.BoFieldTypes.db_Float
                        sColType += "Double"
                    Case SAPbobsCOM.BoFieldTypes.db_Memo
                        sColType += "String"
                    Case SAPbobsCOM.BoFieldTypes.db_Numeric
                        sColType += "Decimal"
                    Case Else
                        sColType += "String"
                End Select
                ' The column type is looked up by name. For example, db_Numeric becomes
                ' "System.Decimal", and any field type not listed falls back to String. A repeated
                ' field name makes Columns.Add throw, and the Catch then returns -1.
                oCol = New DataColumn(RS.Fields.Item(c).Name, System.Type.GetType(sColType))
                oRtnDataSet.Tables(0).Columns.Add(oCol)
            Next
            While RS.EoF = False
                oRow = oRtnDataSet.Tables(0).NewRow
                For c = 0 To RS.Fields.Count - 1
                    ' Values are stored by column name. A value the column type cannot accept
                    ' throws, and the Catch replaces the original message with a fixed one and
                    ' returns -1.
                    oRow(RS.Fields.Item(c).Name) = RS.Fields.Item(c).Value
                Next
                oRtnDataSet.Tables(0).Rows.Add(oRow)
                ' MoveNext advances the cursor, which is what ends the loop once EoF becomes True.
                RS.MoveNext()
            End While

        Catch ex As Exception
            sRtnErr = "Error converting SAP Recordset to DataTable"
            ConvertRS2DS = -1
        End Try

    End Function
    ''' <summary>
    ''' Returns the first row of the SAPGetDataTable result, or Nothing when there are no rows. A
    ''' nonzero code from SAPGetDataTable is passed through unchanged, and the row stays attached to
    ''' its table.
    ''' </summary>
    Public Function SAPGetSingleRow(ByVal sSQL As String, ByRef sRtnErr As String, ByRef oRtnDataRow As DataRow) As Integer

        Dim lRet As Integer = 0
        Dim oRtnDataTable As DataTable = Nothing

        oRtnDataRow = Nothing

        Try
            ' Any failure code is returned before the table is looked at, so oRtnDataRow stays
            ' Nothing.
            lRet = SAPGetDataTable(sSQL, sRtnErr, oRtnDataTable)
            If lRet <> 0 Then
                Return lRet
            End If
            If Not oRtnDataTable Is Nothing Then
                If oRtnDataTable.Rows.Count > 0 Then
                    oRtnDataRow = oRtnDataTable.Rows.Item(0)
                End If
            End If

        Catch ex As Exception
            sRtnErr = "SAPGetSingleRow: " & ex.Message
            lRet = -1
        End Try

        Return lRet

    End Function
    ''' <summary>
    ''' oRtnDataTable is always replaced first, so a query with no rows gives an empty table with no
    ''' columns rather than Nothing. The Connect code in lRet is replaced only when rows come back
    ''' and are converted.
    ''' </summary>
    Public Function SAPGetDataTable(ByVal sSQL As String, ByRef sRtnErr As String, ByRef oRtnDataTable As DataTable) As Integer

        'Note: Must pass in object reference for args: oRtnDataTable 
        Dim oRS As SAPbobsCOM.Recordset = Nothing
        Dim lRet As Integer = 0
        oRtnDataTable = New DataTable
        Try
            lRet = SAPConnect(sRtnErr)

            oRS = g_oSAPCompany.GetBusinessObject(SAPbobsCOM.BoObjectTypes.BoRecordset)
            oRS.DoQuery(sSQL)

            If oRS.RecordCount > 0 Then
                lRet = ConvertRS2DT(oRS, oRtnDataTable, sRtnErr)
            End If

        Catch ex As Exception
            sRtnErr = "SAPGetDataTable:" & ex.Message
            lRet = -1
        Finally
            ' The recordset is released on both success and error. It is Nothing only when
            ' GetBusinessObject was never reached or failed.
            If Not oRS Is Nothing Then
                Fenbenex.Common.ComHelper.ReleaseObject(oRS)
            End If
        End Try
        Return lRet
    End Function
    ''' <summary>
    ''' Puts the first field of the first row into oRtnValue. With no rows, oRtnValue keeps whatever
    ''' the caller passed in. Errors carry the "SAPGetDataTable:" prefix.
    ''' </summary>
    Public Function SAPGetSingleValue(ByVal sSQL As String, ByRef sRtnErr As String, ByRef oRtnValue As Object) As Integer
        'Note: oRtnValue is passed ByRef. The caller needs to typecast this value
        Dim lRet As Integer = 0
        Dim oRS As SAPbobsCOM.Recordset = Nothing
        Try
            lRet = SAPConnect(sRtnErr)

            oRS = g_oSAPCompany.GetBusinessObject(SAPbobsCOM.BoObjectTypes.BoRecordset)
            oRS.DoQuery(sSQL)

            ' Only the first record is read, however many rows the query returns.
            If oRS.RecordCount >= 1 Then
                oRtnValue = oRS.Fields.Item(0).Value
            End If
        Catch ex As Exception
            sRtnErr = "SAPGetDataTable:" & ex.Message
            lRet = -1
        Finally
            If Not oRS Is Nothing Then
                Fenbenex.Common.ComHelper.ReleaseObject(oRS)
            End If
        End Try
        Return lRet
    End Function

End Class
