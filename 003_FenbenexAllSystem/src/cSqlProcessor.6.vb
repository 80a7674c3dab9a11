' Runs a caller-built SqlCommand as a query and returns its results in a new DataSet named
' Records. The connection and database engine are chosen from SystemType, c_eDatabaseType and
' SAPDBType. SQL system types take the first block, and SAP and HANA system types take the second.
' In the second block the query either runs on SQL Server or is moved onto a HANA command object
' through HANAProvider and run after a SET SCHEMA. Transactional calls use the shared
' g_oSQLConnection or g_oHANAConnection with its open transaction, and other calls use a second
' shared connection that is opened on demand and closed afterwards unless
' c_bLeaveNonTrxConnectionOpen is set.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports DevExpress.XtraEditors
Imports DevExpress.XtraSplashScreen

Imports System.Data.OleDb
Imports DevExpress.XtraEditors.Controls

Imports Fenbenex.Common
Imports DevExpress.XtraPivotGrid.Data

Partial Public Class cSqlProcessor
    Implements IDisposable

#Region "Private Constant"

#End Region

#Region "Private Obj"

#End Region

#Region "Attributes"

    'SQL Data Attributes
#End Region

#Region "Private Functions/Subs"

    ''' <summary>
    ''' Returns 0 when the query ran and -1 when a transaction check or the query failed, with the
    ''' error text in sRtnErrMsg; a nonzero status from HANAProvider is passed back as it stands.
    ''' bRtnRecordsFound is True only when the first result table has at least one row. oRntDataset
    ''' is assigned a new DataSet just before each fill.
    ''' </summary>
    Public Function ReturnValues(ByVal oCmdObject As SqlCommand,
                             ByVal bInTransaction As Boolean,
                             ByRef oRntDataset As DataSet,
                             ByRef bRtnRecordsFound As Boolean, ByRef sRtnErrMsg As String) As Integer

        ' Cleared on every call, so a caller reading the error number afterwards sees only a
        ' SqlException raised during this call.
        c_iSQLErrorNumber = 0
        If SystemType = TrxEnums.SystemType.SQL Then
            GetTimeoutValue()

            ' Create a new data adapter based on the specified query.
            Dim oDataAdapter As New SqlDataAdapter()

            ' Set False before the Try so that every failure path reports no records.
            bRtnRecordsFound = False

            Try
                'DNS connections
                Select Case c_eDatabaseType
                    ' CompanyData and Fenbenex are handled identically. A transactional call must
                    ' find an active transaction through SqlTransactionInUse and then shares its
                    ' connection and transaction. Other calls use the second connection, which
                    ' gets the current connection string only if it has none yet.
                    Case TrxEnums.DatabaseType.CompanyData
                        'SQL Server DB Connection
                        If bInTransaction Then
                            ' Returns -1 before the command is touched; the Finally block still
                            ' runs but, because bInTransaction is True, leaves the second
                            ' connection open.
                            If SqlTransactionInUse(sRtnErrMsg) = False Then
                                ReturnValues = -1
                                Exit Function
                            End If
                            oCmdObject.Connection = g_oSQLConnection
                            oCmdObject.Transaction = g_oSQLTransaction
                        Else
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then
                                g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            oCmdObject.Connection = g_oSQLConnection2
                        End If
                    ' MacLock queries run on g_oSQLMacLockConnection; the second connection's
                    ' string is still filled in here, and the MacLock connection is closed in
                    ' Finally when connections are not kept open.
                    Case TrxEnums.DatabaseType.Maclock
                        'SQL Server DB Connection
                        If g_oSQLConnection2.ConnectionString.Trim = "" Then
                            g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                        End If
                        oCmdObject.Connection = g_oSQLMacLockConnection
                        'Fenbenex Database
                    Case TrxEnums.DatabaseType.Fenbenex
                        If bInTransaction Then
                            If SqlTransactionInUse(sRtnErrMsg) = False Then
                                ReturnValues = -1
                                Exit Function
                            End If
                            oCmdObject.Connection = g_oSQLConnection
                            oCmdObject.Transaction = g_oSQLTransaction
                        Else
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then
                                g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            oCmdObject.Connection = g_oSQLConnection2
                        End If
                End Select
                ' Only a connection that is not already open is opened and prepared, so when
                ' connections are kept open the isolation level and database switch are applied
                ' once per open rather than once per query.
                If oCmdObject.Connection.State <> ConnectionState.Open Then
                    oCmdObject.Connection.Open()
                    ' READ UNCOMMITTED is issued only on the non-transactional second connection
                    ' and only when that connection will stay open, so later queries on the same
                    ' session keep the isolation level; the transaction connection is never
                    ' switched here.
                    If c_bReadUncommitted And c_bLeaveNonTrxConnectionOpen And oCmdObject.Connection Is g_oSQLConnection2 Then
                        Dim oCmdHND As New SqlCommand("set transaction isolation level READ UNCOMMITTED")
                        oCmdHND.Connection = g_oSQLConnection2
                        oCmdHND.ExecuteNonQuery()
                    End If

                    ' c_sNewDatabase is a one-shot request: it is applied right after the open and
                    ' then cleared, so it affects only this freshly opened connection. If the
                    ' connection was already open, the request stays pending until a later open.
                    If c_sNewDatabase.Trim <> "" Then
                        oCmdObject.Connection.ChangeDatabase(c_sNewDatabase)
                    End If
                    c_sNewDatabase = ""
                End If
                oCmdObject.CommandTimeout = c_iDefaultTimeout
                oDataAdapter.SelectCommand = oCmdObject

                ' Fill the DataSet.
                oRntDataset = New DataSet("Records")
                ' Fill runs the command on the chosen connection; a SqlException raised here or
                ' while opening lands in the first Catch below.
                oDataAdapter.Fill(oRntDataset)
                ' Example: a query returning one table with 5 rows sets the flag, while a
                ' statement that returns no result set leaves Tables empty and the flag False.
                If Not oRntDataset.Tables.Count = 0 Then
                    If oRntDataset.Tables(0).Rows.Count > 0 Then
                        bRtnRecordsFound = True
                    End If
                End If

            Catch e As SqlException
                ' The SQL Server error number is kept for callers to inspect; any other exception
                ' leaves it at 0.
                c_iSQLErrorNumber = e.Number
                sRtnErrMsg = "ReturnValues :" & e.Message
                ReturnValues = -1

            Catch ex As Exception
                sRtnErrMsg = "ReturnValues :" & ex.Message
                ReturnValues = -1


            Finally
                ' Transactional connections are never closed here, because the surrounding
                ' transaction still needs them. The second connection is closed after each
                ' non-transactional call unless it is meant to stay open.
                If bInTransaction = False And c_bLeaveNonTrxConnectionOpen = False Then
                    g_oSQLConnection2.Close()
                End If
                If c_eDatabaseType = TrxEnums.DatabaseType.Maclock AndAlso c_bLeaveNonTrxConnectionOpen = False AndAlso g_oSQLMacLockConnection IsNot Nothing Then
                    g_oSQLMacLockConnection.Close()
                End If
            End Try

        End If
        ' Both SAP variants enter here. The Fenbenex database is tried first, then the HANA company
        ' database, and otherwise the company database on SQL Server.
        If SystemType = TrxEnums.SystemType.SAP Or SystemType = TrxEnums.SystemType.HANA Then
            Try

                Dim oHANACmdObject As Object
                Dim ohanaDataAdapter As Object
                ' Fenbenex is checked before the SystemType test, so it is handled here for both
                ' SAP and HANA system types; SAPDBType then decides between HANA and SQL Server.
                If c_eDatabaseType = TrxEnums.DatabaseType.Fenbenex Then
                    'Fenbenex Database
                    bRtnRecordsFound = False
                    ' The Fenbenex database on HANA uses the second HANA connection, which is
                    ' opened here only when it is Closed.
                    If SAPDBType = TrxEnums.SAPDBType.HANA Then  'SQL Server DB Connection
                        ' Only a Closed connection gets the current connection string and is
                        ' opened; an already open one is reused as it is.
                        If g_oHANAConnection2.State = ConnectionState.Closed Then
                            g_oHANAConnection2.ConnectionString = c_sCurrentConnString
                            g_oHANAConnection2.Open()
                        End If

                        '*** Database Connection Here ****************************************************
                        oHANACmdObject = HANAProvider.GetNewHANACommand(ReturnValues, sRtnErrMsg)
                        ' The function's own result variable is handed to HANAProvider, and any
                        ' nonzero value it holds afterwards ends the call with that value as the
                        ' result. Finally still runs and closes the second HANA connection when it
                        ' is not kept open.
                        If ReturnValues <> 0 Then
                            Exit Function
                        End If
                        oHANACmdObject.Connection = g_oHANAConnection2
                        ' The schema is set on the connection before the query runs, so
                        ' unqualified object names resolve to FENBENEX.
                        oHANACmdObject.CommandText = "SET SCHEMA FENBENEX"
                        oHANACmdObject.ExecuteNonQuery()

                        ' The command that just set the schema is passed, with the caller's
                        ' SqlCommand, to ConvertHANACommandObject and then becomes the adapter's
                        ' select command. The query therefore runs on the same HANA connection
                        ' whose schema was just set.
                        HANAProvider.ConvertHANACommandObject(oCmdObject, oHANACmdObject)

                        '***New HANA Data adapter****************************************************************

                        ohanaDataAdapter = HANAProvider.GetNewHANADataAdapter(ReturnValues, sRtnErrMsg)
                        If ReturnValues <> 0 Then
                            Exit Function
                        End If

                        ' Late binding under Option Strict Off lets the timeout and SelectCommand
                        ' be set on provider objects typed as Object.
                        oHANACmdObject.CommandTimeout = c_iDefaultTimeout
                        ohanaDataAdapter.SelectCommand = oHANACmdObject

                        ' Fill the DataSet.
                        oRntDataset = New DataSet("Records")
                        ohanaDataAdapter.Fill(oRntDataset)
                    Else
                        Dim oDataAdapter As New SqlDataAdapter()
                        Dim oCommand As New SqlCommand

                        ' Fenbenex on SQL Server follows the same transaction rule as the SQL
                        ' block but checks for the transaction through SAPSqlTransactionInUse.
                        If bInTransaction Then
                            If SAPSqlTransactionInUse(sRtnErrMsg) = False Then
                                ReturnValues = -1
                                Exit Function
                            End If

                            oCmdObject.Connection = g_oSQLConnection
                            oCmdObject.Transaction = g_oSQLTransaction
                        Else
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then
                                g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            oCmdObject.Connection = g_oSQLConnection2
                        End If
                        If oCmdObject.Connection.State <> ConnectionState.Open Then
                            oCmdObject.Connection.Open()
                            ' The isolation command always targets the second connection,
                            ' whichever connection the query itself uses.
                            If c_bReadUncommitted And c_bLeaveNonTrxConnectionOpen Then
                                Dim oCmdHND As New SqlCommand("set transaction isolation level READ UNCOMMITTED")
                                oCmdHND.Connection = g_oSQLConnection2

                                oCmdHND.ExecuteNonQuery()
                            End If

                            If c_sNewDatabase.Trim <> "" Then
                                oCmdObject.Connection.ChangeDatabase(c_sNewDatabase)
                            End If
                            c_sNewDatabase = ""
                        End If
                        oCmdObject.CommandTimeout = c_iDefaultTimeout
                        oDataAdapter.SelectCommand = oCmdObject

                        ' Fill the DataSet.
                        oRntDataset = New DataSet("Records")
                        oDataAdapter.Fill(oRntDataset)
                    End If

                    ' Shared by both Fenbenex routes: the flag reflects only the first table's row
                    ' count.
                    If Not oRntDataset.Tables.Count = 0 Then
                        If oRntDataset.Tables(0).Rows.Count > 0 Then
                            bRtnRecordsFound = True
                        End If
                    End If
                ElseIf SystemType = TrxEnums.SystemType.HANA Then
                    ' For the HANA company database the command object is created before the
                    ' transaction check, and a provider failure returns its status directly.
                    oHANACmdObject = HANAProvider.GetNewHANACommand(ReturnValues, sRtnErrMsg)
                    If ReturnValues <> 0 Then
                        Exit Function
                    End If

                    ' A transactional call borrows the HANA connection and transaction once
                    ' SAPSqlTransactionInUse reports them active.
                    If bInTransaction Then
                        If SAPSqlTransactionInUse(sRtnErrMsg) = False Then
                            ReturnValues = -1
                            Exit Function
                        End If
                        oHANACmdObject.Connection = g_oHANAConnection
                        oHANACmdObject.Transaction = g_oHANATransaction

                    Else
                        ' The connection string is reassigned whenever the second connection is
                        ' not Open, and the check below opens it in that same case.
                        If g_oHANAConnection2.State <> ConnectionState.Open Then
                            g_oHANAConnection2.ConnectionString = c_sCurrentConnString
                        End If
                        oHANACmdObject.Connection = g_oHANAConnection2
                    End If
                    If oHANACmdObject.Connection.State <> ConnectionState.Open Then
                        oHANACmdObject.Connection.Open()
                    End If
                    'NEW for Sql calling HANA
                    oHANACmdObject.CommandText = "SET SCHEMA " & g_sSAPCompanyDB
                    ' Sets the schema to g_sSAPCompanyDB on the chosen connection before the
                    ' caller's query is moved onto this command, so unqualified names resolve in
                    ' the company database.
                    oHANACmdObject.ExecuteNonQuery()
                    HANAProvider.ConvertHANACommandObject(oCmdObject, oHANACmdObject)

                    ''***New HANA Data adapter****************************************************************

                    ohanaDataAdapter = HANAProvider.GetNewHANADataAdapter(ReturnValues, sRtnErrMsg)
                    If ReturnValues <> 0 Then
                        Exit Function
                    End If

                    oHANACmdObject.CommandTimeout = c_iDefaultTimeout
                    ohanaDataAdapter.SelectCommand = oHANACmdObject
                    ' Fill the DataSet.
                    oRntDataset = New DataSet("Records")
                    ohanaDataAdapter.Fill(oRntDataset)
                    If Not oRntDataset.Tables.Count = 0 Then
                        If oRntDataset.Tables(0).Rows.Count > 0 Then
                            bRtnRecordsFound = True
                        End If
                    End If
                Else

                    ' Create a new data adapter based on the specified query.
                    Dim oDataAdapter As New SqlDataAdapter()
                    Dim oCommand As New SqlCommand

                    ' SAP company data on SQL Server goes through the same connection choice,
                    ' isolation and database-switch steps as the Fenbenex SQL Server route.
                    If bInTransaction Then
                        If SAPSqlTransactionInUse(sRtnErrMsg) = False Then
                            ReturnValues = -1
                            Exit Function
                        End If

                        oCmdObject.Connection = g_oSQLConnection
                        oCmdObject.Transaction = g_oSQLTransaction
                    Else
                        If g_oSQLConnection2.ConnectionString.Trim = "" Then
                            g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                        End If
                        oCmdObject.Connection = g_oSQLConnection2
                    End If
                    If oCmdObject.Connection.State <> ConnectionState.Open Then
                        oCmdObject.Connection.Open()
                        If c_bReadUncommitted And c_bLeaveNonTrxConnectionOpen Then
                            Dim oCmdHND As New SqlCommand("set transaction isolation level READ UNCOMMITTED")
                            oCmdHND.Connection = g_oSQLConnection2
                            oCmdHND.ExecuteNonQuery()
                        End If

                        If c_sNewDatabase.Trim <> "" Then
                            oCmdObject.Connection.ChangeDatabase(c_sNewDatabase)
                        End If
                        c_sNewDatabase = ""
                    End If
                    oCmdObject.CommandTimeout = c_iDefaultTimeout
                    oDataAdapter.SelectCommand = oCmdObject

                    ' Fill the DataSet.
                    oRntDataset = New DataSet("Records")
                    oDataAdapter.Fill(oRntDataset)

                    If Not oRntDataset.Tables.Count = 0 Then
                        If oRntDataset.Tables(0).Rows.Count > 0 Then
                            bRtnRecordsFound = True
                        End If
                    End If
                End If

            Catch e As SqlException
                ' Same error contract as the SQL block: the result is -1 and the message is
                ' prefixed with "ReturnValues :".
                c_iSQLErrorNumber = e.Number
                sRtnErrMsg = "ReturnValues :" & e.Message
                ReturnValues = -1

            Catch ex As Exception
                sRtnErrMsg = "ReturnValues :" & ex.Message
                ReturnValues = -1

            Finally
                ' The connection closed here follows SAPDBType, not the route taken, and the close
                ' ignores bInTransaction. Transactional work uses g_oSQLConnection or
                ' g_oHANAConnection, which are not touched here.
                If Me.SAPDBType = TrxEnums.SAPDBType.HANA Then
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

#End Region

End Class
