#Region "Imports"

Imports System
Imports System.Runtime
Imports System.Timers
Imports System.Data
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices.Marshal
Imports DevExpress
Imports DevExpress.Data
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraLayout
Imports DevExpress.Utils
Imports DevExpress.Export
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraPivotGrid
Imports DevExpress.XtraBars
Imports DevExpress.XtraVerticalGrid
Imports DevExpress.XtraVerticalGrid.Rows
Imports Fenbenex.Common
Imports System.Security.Principal
Imports System.DirectoryServices
Imports Fenbenex.AllPrint

Imports GudusoftGtm = gudusoft.gsqlparser

#End Region

Partial Public Class cSqlProcessor

#Region "local vars"

#End Region

    ''' <summary>Single value database query.</summary>
    ''' <param name="oCmdObject">Command object to run the query.</param>
    ''' <param name="bInTransaction">Flag indicating that working in a transaction.</param>
    ''' <param name="sRntValue">Value being returned</param>
    ''' <param name="sRtnErrMsg">Error message to be returned.</param>
    ''' <returns>long with success or fail</returns>
    ''' <notes>This function is used when we are wanting to return a single value on a record.</notes>
    ''' <history>
    '''    06/23/08  Added code for setting the database connection type for macLock
    '''    09/01/10  Changed code and strategy to not be opening and closing connection
    '''              each time a query is run.
    '''              Moved the database setting model from the execute function to the initialization
    '''                 of this class.
    ''' </history>
    Public Function ReturnSingleValue(ByVal oCmdObject As SqlClient.SqlCommand, _
                                      ByVal bInTransaction As Boolean, ByRef sRntValue As String, _
                                      ByRef sRtnErrMsg As String) As Integer

        ' iRetVal is written only by the HANA provider calls. Success always ends with 0. A
        ' failure ends with -1 or a nonzero provider code, with text in sRtnErrMsg. If SystemType
        ' matches no branch, nothing runs and 0 comes back with sRntValue untouched.
        Dim iRetVal As Integer      'return value
        Dim oResult As Object

        'only run the SQL set of code if system is only SQL type
        If SystemType = TrxEnums.SystemType.SQL Then

            'assume no error
            c_iSQLErrorNumber = 0

            'get the timeout value for the querys
            GetTimeoutValue()

            ' Every Return inside this Try still passes through Finally, so the cursor connection
            ' is closed before the caller gets the result.
            Try

                'get the connection type
                Select Case c_eDatabaseType
                    Case TrxEnums.DatabaseType.CompanyData
                        If bInTransaction Then
                            oCmdObject.Connection = g_oSQLConnection
                            oCmdObject.Transaction = g_oSQLTransaction
                        Else
                            ' An empty string means the cursor connection was reset. Refilling it
                            ' from c_sCurrentConnString lets Open below reach the database the
                            ' object started with.
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then
                                g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            oCmdObject.Connection = g_oSQLConnection2
                        End If
                    Case TrxEnums.DatabaseType.Maclock
                        'If we are using the cursor connection then reset if needed.
                        If g_oSQLConnection2.ConnectionString.Trim = "" Then
                            g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                        End If
                        ' Maclock ignores bInTransaction and never attaches a transaction. The
                        ' command always runs on g_oSQLMacLockConnection.
                        oCmdObject.Connection = g_oSQLMacLockConnection

                    Case TrxEnums.DatabaseType.Fenbenex
                        If bInTransaction Then
                            oCmdObject.Connection = g_oSQLConnection
                            oCmdObject.Transaction = g_oSQLTransaction
                        Else
                            'If we are using the cursor connection then reset if needed.
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then
                                g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            oCmdObject.Connection = g_oSQLConnection2
                        End If

                End Select

                'if the command connection is closed then open it up
                If oCmdObject.Connection.State <> ConnectionState.Open Then
                    ' Open runs only for a connection that is not open, and the session setup
                    ' below runs only right after it. A connection that stays open keeps the
                    ' isolation level and database from the earlier call. c_sNewDatabase must not
                    ' be Nothing here, since Trim is called on it.
                    oCmdObject.Connection.Open()

                    'if we need to read uncommitted transactions
                    If c_bReadUncommitted And c_bLeaveNonTrxConnectionOpen And oCmdObject.Connection Is g_oSQLConnection2 Then
                        ' Both flags must be set. READ UNCOMMITTED is a session setting, so it
                        ' holds until the connection is closed or the level is changed.
                        Dim sSQL As String = "set transaction isolation level READ UNCOMMITTED"
                        Dim oCmd As New SqlClient.SqlCommand(sSQL)
                        oCmd.Connection = g_oSQLConnection2             'always go to the cursror object, we do not want to readuncommitted on any other connection
                        oCmd.ExecuteNonQuery()
                    End If

                    'if we have defined a new database catalog then chage the database on the connection
                    If c_sNewDatabase.Trim <> "" Then
                        ' ChangeDatabase needs an open connection, which is why it comes after
                        ' Open. A catalog name the server rejects throws, and the call returns -1.
                        oCmdObject.Connection.ChangeDatabase(c_sNewDatabase)
                    End If

                    ' The pending catalog is cleared whether or not a name was applied, so a
                    ' request covers one opening only. While the connection stays open this line
                    ' is skipped and the name waits for the next Open.
                    c_sNewDatabase = ""

                End If

                'set the timeout for the command object
                oCmdObject.CommandTimeout = c_iDefaultTimeout

                'execute the reader to get the single value of this object
                oResult = oCmdObject.ExecuteScalar

                'strType processing for null or non-existant field values            
                If Not oResult Is Nothing Then
                    ' ExecuteScalar gives Nothing when no row comes back and DBNull.Value when the
                    ' first column is NULL. DBNull.ToString is "", so both cases end as an empty
                    ' string and look the same as an empty text value.
                    sRntValue = oResult.ToString
                Else
                    sRntValue = ""
                End If

                ' The default return of 0 means success.
                Return iRetVal              'default return

            Catch oSqlExcept As SqlException
                ' The server error number is kept for callers that test c_iSQLErrorNumber. The
                ' message prefix shows which catch produced the text.
                c_iSQLErrorNumber = oSqlExcept.Number
                sRtnErrMsg = "ReturnValues :" & oSqlExcept.Message
                Return -1
            Catch oExcept As Exception
                ' Failures that are not SqlException leave c_iSQLErrorNumber at 0, because the SQL
                ' path reset it above.
                sRtnErrMsg = "ReturnSingleValue :" & oExcept.Message
                Return -1
            Finally
                ' Only the cursor connection is closed, and only outside a transaction when it is
                ' not kept open. g_oSQLConnection and g_oSQLMacLockConnection are left as they
                ' are. Close on an already closed SqlConnection does nothing.
                If bInTransaction = False Then
                    'if the connnection was not left open, close it down
                    If c_bLeaveNonTrxConnectionOpen = False Then
                        g_oSQLConnection2.Close()
                    End If
                End If
            End Try

            'is this for HANA or SAP queries?
        ElseIf SystemType = TrxEnums.SystemType.SAP Or SystemType = TrxEnums.SystemType.HANA Then
            Try

                'are we running for fenbenex database or the company database?
                If c_eDatabaseType = TrxEnums.DatabaseType.Fenbenex Then

                    ' With a HANA server, the Fenbenex query always runs on g_oHANAConnection2
                    ' outside any transaction. bInTransaction is not consulted in this branch.
                    If g_oSAPDBType = TrxEnums.SAPDBType.SAPServer Then

                        'if the connection is not open then set the database type
                        If g_oHANAConnection2.State = ConnectionState.Closed Then
                            g_oHANAConnection2.ConnectionString = c_sCurrentConnString
                            g_oHANAConnection2.Open()
                        End If

                        'get a new command object
                        Dim oCmd As Object
                        ' GetNewHANACommand reports failure through iRetVal and sRtnErrMsg. A
                        ' nonzero code goes back to the caller unchanged, after Finally runs.
                        oCmd = HANAProvider.GetNewHANACommand(iRetVal, sRtnErrMsg)
                        If iRetVal <> 0 Then Return iRetVal

                        'set the command object
                        oCmd.Connection = g_oHANAConnection2

                        'set the command of the HANA database back to the original non-schema type.
                        oCmd.CommandText = "SET SCHEMA FENBENEX"
                        ' g_oHANAConnection2 also serves the company schema below, so the session
                        ' schema is set on every call. This must run before the caller's statement
                        ' is loaded into the same command object.
                        oCmd.ExecuteNonQuery()

                        'load the comamnd object with the passed sql statement
                        HANAProvider.ConvertHANACommandObject(oCmdObject, oCmd)

                        'get a scalar value
                        oResult = oCmd.ExecuteScalar()
                        sRntValue = If(oResult Is Nothing, "", oResult.ToString)

                    Else

                        ' On SQL Server the Fenbenex query follows bInTransaction, the same way as
                        ' the SQL system path.
                        If bInTransaction Then

                            'is the sqltransaction object created and valid?
                            If SAPSqlTransactionInUse(sRtnErrMsg) = False Then
                                ' When SAPSqlTransactionInUse returns False, nothing is executed
                                ' and -1 is returned. sRtnErrMsg is passed to it for the message.
                                Return -1
                            End If

                            'define connection and transaction
                            oCmdObject.Connection = g_oSQLConnection
                            oCmdObject.Transaction = g_oSQLTransaction
                        Else
                            'If we are using the cursor connection then reset if needed.
                            If g_oSQLConnection2.ConnectionString.Trim() = "" Then
                                g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            oCmdObject.Connection = g_oSQLConnection2

                        End If

                        'if the command connection is closed then open it up
                        If oCmdObject.Connection.State() <> ConnectionState.Open Then
                            oCmdObject.Connection.Open()

                            'if we need to read uncommitted transactions
                            If c_bReadUncommitted And c_bLeaveNonTrxConnectionOpen Then
                                Dim sSQL As String = "set transaction isolation level READ UNCOMMITTED"
                                Dim oCmd As New SqlClient.SqlCommand(sSQL)
                                oCmd.Connection = g_oSQLConnection2         'always go to the cursror object, we do not want to readuncommitted on any other connection
                                oCmd.ExecuteNonQuery()
                            End If

                            'if we have defined a new database catalog then chage the database on the connection
                            If c_sNewDatabase.Trim <> "" Then
                                oCmdObject.Connection.ChangeDatabase(c_sNewDatabase)
                            End If

                            c_sNewDatabase = ""

                        End If

                        'set the timeout for the command object
                        oCmdObject.CommandTimeout = c_iDefaultTimeout

                        'execute the reader to get the single value of this object
                        oResult = oCmdObject.ExecuteScalar

                        'strType processing for null or non-existant field values            
                        If Not oResult Is Nothing Then
                            sRntValue = oResult.ToString
                        Else
                            sRntValue = ""
                        End If

                    End If

                ElseIf SystemType = TrxEnums.SystemType.HANA Then

                    'get a data adapter of the command type?
                    Dim oDA, oCmd As Object

                    oDA = HANAProvider.GetNewHANADataAdapter(iRetVal, sRtnErrMsg)
                    ' A nonzero provider code is returned as it is.
                    If iRetVal <> 0 Then Return iRetVal

                    'get a new command object
                    oCmd = HANAProvider.GetNewHANACommand(iRetVal, sRtnErrMsg)
                    If iRetVal <> 0 Then Return iRetVal

                    ' In a transaction the HANA command joins g_oHANAConnection and
                    ' g_oHANATransaction, but only after SAPSqlTransactionInUse passes.
                    If bInTransaction Then
                        'is the sqltransaction object created and valid?
                        If SAPSqlTransactionInUse(sRtnErrMsg) = False Then
                            Return -1
                        End If

                        'define connection and transaction
                        oCmd.Connection = g_oHANAConnection
                        oCmd.Transaction = g_oHANATransaction
                    Else
                        'If we are using the cursor connection then reset if needed.
                        If g_oHANAConnection2.State <> ConnectionState.Open Then
                            ' The string is reset whenever the connection is not open, not only
                            ' when it is empty, so every reopen uses c_sCurrentConnString.
                            g_oHANAConnection2.ConnectionString = c_sCurrentConnString
                        End If
                        oCmd.Connection = g_oHANAConnection2

                    End If

                    'if the command connection is closed then open it up
                    If oCmd.Connection.State <> ConnectionState.Open Then
                        ' The command is opened only when closed. The schema below is set on every
                        ' call, whether or not the command was just opened.
                        oCmd.Connection.Open()

                        'if we need to read uncommitted transactions
                        If c_bReadUncommitted And c_bLeaveNonTrxConnectionOpen Then
                        End If

                    End If

                    'set the default schema to the default company database for this connection
                    oCmd.CommandText = "SET SCHEMA " & g_sSAPCompanyDB
                    ' Example: with g_sSAPCompanyDB = "X1" the session runs SET SCHEMA X1 before
                    ' the query, so unqualified names resolve in that schema.
                    oCmd.ExecuteNonQuery()

                    'load the comamnd object with the passed sql statement
                    HANAProvider.ConvertHANACommandObject(oCmdObject, oCmd)

                    'set the timeout for the command object
                    oCmd.CommandTimeout = c_iDefaultTimeout

                    'execute the reader to get the single value of this object
                    oResult = oCmd.ExecuteScalar

                    'strType processing for null or non-existant field values            
                    If Not oResult Is Nothing Then
                        sRntValue = oResult.ToString
                    Else
                        sRntValue = ""
                    End If

                Else

                    ' Company data on SQL Server uses the same connection handling as the SQL
                    ' system path, plus the transaction check.
                    If bInTransaction Then

                        'is the sqltransaction object created and valid?
                        If SAPSqlTransactionInUse(sRtnErrMsg) = False Then
                            Return -1
                        End If

                        'define connection and transaction
                        oCmdObject.Connection = g_oSQLConnection
                        oCmdObject.Transaction = g_oSQLTransaction
                    Else
                        'If we are using the cursor connection then reset if needed.
                        If g_oSQLConnection2.ConnectionString.Trim() = "" Then
                            g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                        End If
                        oCmdObject.Connection = g_oSQLConnection2

                    End If

                    'if the command connection is closed then open it up
                    If oCmdObject.Connection.State() <> ConnectionState.Open Then
                        oCmdObject.Connection.Open()

                        'if we need to read uncommitted transactions
                        If c_bReadUncommitted And c_bLeaveNonTrxConnectionOpen Then
                            Dim sSQL As String = "set transaction isolation level READ UNCOMMITTED"
                            Dim oCmd2 As New SqlClient.SqlCommand(sSQL)
                            oCmd2.Connection = g_oSQLConnection2         'always go to the cursror object, we do not want to readuncommitted on any other connection
                            oCmd2.ExecuteNonQuery()
                        End If

                        'if we have defined a new database catalog then chage the database on the connection
                        If c_sNewDatabase.Trim <> "" Then
                            oCmdObject.Connection.ChangeDatabase(c_sNewDatabase)
                        End If

                        c_sNewDatabase = ""

                    End If

                    'set the timeout for the command object
                    oCmdObject.CommandTimeout = c_iDefaultTimeout

                    'execute the reader to get the single value of this object
                    oResult = oCmdObject.ExecuteScalar

                    'strType processing for null or non-existant field values            
                    If Not oResult Is Nothing Then
                        sRntValue = oResult.ToString
                    Else
                        sRntValue = ""
                    End If

                End If

            Catch oSqlExcept As SqlClient.SqlException
                c_iSQLErrorNumber = oSqlExcept.Number
                sRtnErrMsg = "ReturnValues :" & oSqlExcept.Message
                Return -1
            Catch oExcept As Exception
                sRtnErrMsg = "ReturnSingleValue :" & oExcept.Message
                Return -1
            Finally
                'only close the connection if we have not defined that we keep it open
                If SAPDBType = TrxEnums.SAPDBType.SAPServer Then
                    ' Cleanup here depends on SAPDBType, not bInTransaction. On a HANA server only
                    ' g_oHANAConnection2 is closed, otherwise only g_oSQLConnection2.
                    If c_bLeaveNonTrxConnectionOpen = False Then
                        ' g_oHANAConnection2 is typed Object, so Close is resolved at run time.
                        Call g_oHANAConnection2.Close()
                    End If
                Else
                    If c_bLeaveNonTrxConnectionOpen = False Then
                        g_oSQLConnection2.Close()
                    End If
                End If
            End Try

        End If

    End Function

    ''' <summary>Single value database query.</summary>
    ''' <param name="sSqlStatement">SQL statement to run.</param>
    ''' <param name="bInTransaction">Flag indicating if working in a transaction</param>
    ''' <param name="sRntValue">Value being returned</param>
    ''' <param name="sRtnErrMsg">Error message to be returned.</param>
    ''' <returns>long with success or fail</returns>
    ''' <notes>This function is used when we are wanting to return a single value on a record.</notes>
    ''' <history>
    '''   06/23/2008    Added code for using the new macLock connection type.
    '''   08/18/2010    Connection string definition not set all times even if connection opion.
    '''   08/31/2010    Database connection now well set when connection not open (all places).
    ''' </history>
    Public Function ReturnSingleValue(ByVal sSqlStatement As String, _
                                      ByVal bInTransaction As Boolean, _
                                      ByRef sRntValue As String, _
                                      ByRef sRtnErrMsg As String) As Integer

        ' Same contract as the command overload: 0 on success, -1 or a provider code on failure.
        ' Here c_iSQLErrorNumber is reset before branching, so it starts at 0 for every system
        ' type.
        Dim iRetVal As Integer      'return value
        Dim oResult As Object

        'reset the error number
        c_iSQLErrorNumber = 0

        'only run the SQL set of code if system is only SQL type
        If SystemType = TrxEnums.SystemType.SQL Then

            'get the timeout value for the querys
            GetTimeoutValue()

            'get a new command object
            Dim oCmd As New SqlClient.SqlCommand

            ' A c_eDatabaseType outside the three cases leaves oCmd with no connection. The State
            ' check then throws, and the call returns -1.
            Try

                'get the connection type
                Select Case c_eDatabaseType
                    Case TrxEnums.DatabaseType.CompanyData
                        If bInTransaction Then
                            oCmd.Connection = g_oSQLConnection
                            oCmd.Transaction = g_oSQLTransaction
                        Else
                            'If we are using the cursor connection then reset if needed.
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then
                                g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            oCmd.Connection = g_oSQLConnection2
                        End If
                    Case TrxEnums.DatabaseType.Maclock
                        'If we are using the cursor connection then reset if needed.
                        If g_oSQLConnection2.ConnectionString.Trim = "" Then
                            g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                        End If
                        ' Maclock never attaches a transaction, whatever bInTransaction says.
                        oCmd.Connection = g_oSQLMacLockConnection

                    Case TrxEnums.DatabaseType.Fenbenex
                        If bInTransaction Then
                            oCmd.Connection = g_oSQLConnection
                            oCmd.Transaction = g_oSQLTransaction
                        Else
                            'If we are using the cursor connection then reset if needed.
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then
                                g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            oCmd.Connection = g_oSQLConnection2
                        End If

                End Select

                'if the command connection is closed then open it up
                If oCmd.Connection.State <> ConnectionState.Open Then
                    ' Setup runs only right after Open. A connection kept open carries its earlier
                    ' isolation level and catalog into this query.
                    oCmd.Connection.Open()

                    'if we need to read uncommitted transactions
                    If c_bReadUncommitted And c_bLeaveNonTrxConnectionOpen And oCmd.Connection Is g_oSQLConnection2 Then
                        Dim sSQL As String = "set transaction isolation level READ UNCOMMITTED"
                        Dim oCmd2 As New SqlClient.SqlCommand(sSQL)
                        oCmd2.Connection = g_oSQLConnection2             'always go to the cursror object, we do not want to readuncommitted on any other connection
                        oCmd2.ExecuteNonQuery()
                    End If

                    'if we have defined a new database catalog then chage the database on the connection
                    If c_sNewDatabase.Trim <> "" Then
                        oCmd.Connection.ChangeDatabase(c_sNewDatabase)
                    End If

                    ' The pending catalog is used for one opening only.
                    c_sNewDatabase = ""

                End If

                'define sql command to execute using to get data
                oCmd.CommandText = sSqlStatement

                'set the timeout for the command object
                oCmd.CommandTimeout = c_iDefaultTimeout

                'execute the reader to get the single value of this object
                oResult = oCmd.ExecuteScalar

                'strType processing for null or non-existant field values            
                If Not oResult Is Nothing Then
                    sRntValue = oResult.ToString
                Else
                    sRntValue = ""
                End If

                ' Finally still runs before this value reaches the caller.
                Return iRetVal              'default return

            Catch oSqlExcept As SqlClient.SqlException
                c_iSQLErrorNumber = oSqlExcept.Number
                sRtnErrMsg = "ReturnValues :" & oSqlExcept.Message
                Return -1
            Catch oExcept As Exception
                sRtnErrMsg = "ReturnSingleValue :" & oExcept.Message
                Return -1
            Finally
                'only close the connection if we have not defined that we keep it open
                If bInTransaction = False Then
                    ' Only the cursor connection is closed. Transaction and Maclock connections
                    ' stay as they are.
                    If c_bLeaveNonTrxConnectionOpen = False Then
                        g_oSQLConnection2.Close()
                    End If
                End If
            End Try

            'is this for HANA or SAP queries?
        ElseIf SystemType = TrxEnums.SystemType.SAP Or SystemType = TrxEnums.SystemType.HANA Then
            Try

                'are we running for fenbenex database or the company database?
                If c_eDatabaseType = TrxEnums.DatabaseType.Fenbenex Then

                    ' On a HANA server the Fenbenex query ignores bInTransaction and always uses
                    ' g_oHANAConnection2.
                    If g_oSAPDBType = TrxEnums.SAPDBType.SAPServer Then

                        'if the connection is not open then set the database type
                        If g_oHANAConnection2.State = ConnectionState.Closed Then
                            g_oHANAConnection2.ConnectionString = c_sCurrentConnString
                            g_oHANAConnection2.Open()
                        End If

                        'get a new command object
                        Dim oCmd As Object
                        ' A provider failure code is returned unchanged.
                        oCmd = HANAProvider.GetNewHANACommand(iRetVal, sRtnErrMsg)
                        If iRetVal <> 0 Then Return iRetVal

                        'set the command object
                        oCmd.Connection = g_oHANAConnection2

                        'set the command of the HANA database back to the original non-schema type.
                        oCmd.CommandText = "SET SCHEMA FENBENEX"
                        oCmd.ExecuteNonQuery()

                        ' The command text is replaced only after SET SCHEMA has run, so the
                        ' statement sees FENBENEX as its default schema.
                        oCmd.CommandText = sSqlStatement
                        oResult = oCmd.ExecuteScalar

                        'strType processing for null or non-existant field values            
                        If Not oResult Is Nothing Then
                            sRntValue = oResult.ToString
                        Else
                            sRntValue = ""
                        End If

                    Else
                        'get a new command object
                        Dim oCmd As New SqlClient.SqlCommand

                        ' On SQL Server a transaction query needs SAPSqlTransactionInUse to pass
                        ' first. Otherwise -1 is returned and nothing runs.
                        If bInTransaction Then

                            'is the sqltransaction object created and valid?
                            If SAPSqlTransactionInUse(sRtnErrMsg) = False Then
                                Return -1
                            End If

                            'define connection and transaction
                            oCmd.Connection = g_oSQLConnection
                            oCmd.Transaction = g_oSQLTransaction
                        Else
                            'If we are using the cursor connection then reset if needed.
                            If g_oSQLConnection2.ConnectionString.Trim() = "" Then
                                g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            oCmd.Connection = g_oSQLConnection2

                        End If

                        'if the command connection is closed then open it up
                        If oCmd.Connection.State() <> ConnectionState.Open Then
                            oCmd.Connection.Open()

                            'if we need to read uncommitted transactions
                            If c_bReadUncommitted And c_bLeaveNonTrxConnectionOpen Then
                                Dim sSQL As String = "set transaction isolation level READ UNCOMMITTED"
                                Dim oCmd2 As New SqlClient.SqlCommand(sSQL)
                                oCmd2.Connection = g_oSQLConnection2         'always go to the cursror object, we do not want to readuncommitted on any other connection
                                oCmd2.ExecuteNonQuery()
                            End If

                            'if we have defined a new database catalog then chage the database on the connection
                            If c_sNewDatabase.Trim <> "" Then
                                oCmd.Connection.ChangeDatabase(c_sNewDatabase)
                            End If

                            c_sNewDatabase = ""

                        End If

                        'define sql command to execute using to get data
                        oCmd.CommandText = sSqlStatement

                        'set the timeout for the command object
                        oCmd.CommandTimeout = c_iDefaultTimeout

                        'execute the reader to get the single value of this object
                        oResult = oCmd.ExecuteScalar

                        'strType processing for null or non-existant field values            
                        If Not oResult Is Nothing Then
                            sRntValue = oResult.ToString
                        Else
                            sRntValue = ""
                        End If

                    End If

                Else

                    ' HANA company queries run on a provider command, typed Object, so its members
                    ' are resolved at run time.
                    If SystemType = TrxEnums.SystemType.HANA Then
                        'get a new command object
                        Dim oCmd As Object
                        oCmd = HANAProvider.GetNewHANACommand(iRetVal, sRtnErrMsg)
                        If iRetVal <> 0 Then Return iRetVal

                        If bInTransaction Then

                            'is the sqltransaction object created and valid?
                            If SAPSqlTransactionInUse(sRtnErrMsg) = False Then
                                Return -1
                            End If

                            'define connection and transaction
                            oCmd.Connection = g_oHANAConnection
                            oCmd.Transaction = g_oHANATransaction
                        Else
                            'If we are using the cursor connection then reset if needed.
                            If g_oHANAConnection2.State <> ConnectionState.Open Then
                                ' The connection string is reset whenever the connection is not
                                ' open, so each reopen uses c_sCurrentConnString.
                                g_oHANAConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            oCmd.Connection = g_oHANAConnection2

                        End If

                        'if the command connection is closed then open it up
                        If oCmd.Connection.State <> ConnectionState.Open Then
                            oCmd.Connection.Open()

                            'if we need to read uncommitted transactions
                            If c_bReadUncommitted And c_bLeaveNonTrxConnectionOpen Then
                            End If

                        End If

                        'set the default schema to the default company database for this connection
                        oCmd.CommandText = "SET SCHEMA " & g_sSAPCompanyDB
                        ' The company schema is set on every call, because the same connection may
                        ' have been left on FENBENEX by a Fenbenex query.
                        oCmd.ExecuteNonQuery()

                        'define sql command to execute using to get data
                        oCmd.CommandText = sSqlStatement

                        'set the timeout for the command object
                        oCmd.CommandTimeout = c_iDefaultTimeout

                        'execute the reader to get the single value of this object
                        oResult = oCmd.ExecuteScalar

                        'strType processing for null or non-existant field values            
                        If Not oResult Is Nothing Then
                            sRntValue = oResult.ToString
                        Else
                            sRntValue = ""
                        End If


                        'if the scheme is for SAP/SQL
                    Else
                        ' SAP company data on SQL Server uses the same handling as the SQL system
                        ' path.
                        Dim oCmd As New SqlClient.SqlCommand

                        If bInTransaction Then

                            'is the sqltransaction object created and valid?
                            If SAPSqlTransactionInUse(sRtnErrMsg) = False Then
                                Return -1
                            End If

                            'define connection and transaction
                            oCmd.Connection = g_oSQLConnection
                            oCmd.Transaction = g_oSQLTransaction
                        Else
                            'If we are using the cursor connection then reset if needed.
                            If g_oSQLConnection2.ConnectionString.Trim() = "" Then
                                g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            oCmd.Connection = g_oSQLConnection2

                        End If


                        'if the command connection is closed then open it up
                        If oCmd.Connection.State() <> ConnectionState.Open Then
                            oCmd.Connection.Open()

                            'if we need to read uncommitted transactions
                            If c_bReadUncommitted And c_bLeaveNonTrxConnectionOpen Then
                                Dim sSQL As String = "set transaction isolation level READ UNCOMMITTED"
                                Dim oCmd2 As New SqlClient.SqlCommand(sSQL)
                                oCmd2.Connection = g_oSQLConnection2         'always go to the cursror object, we do not want to readuncommitted on any other connection
                                oCmd2.ExecuteNonQuery()
                            End If

                            'if we have defined a new database catalog then chage the database on the connection
                            If c_sNewDatabase.Trim <> "" Then
                                oCmd.Connection.ChangeDatabase(c_sNewDatabase)
                            End If

                            ' Cleared only when the connection was opened here, so the catalog
                            ' request applies to one opening.
                            c_sNewDatabase = ""

                        End If

                        'define sql command to execute using to get data
                        oCmd.CommandText = sSqlStatement

                        'set the timeout for the command object
                        oCmd.CommandTimeout = c_iDefaultTimeout

                        'execute the reader to get the single value of this object
                        oResult = oCmd.ExecuteScalar

                        'strType processing for null or non-existant field values            
                        If Not oResult Is Nothing Then
                            sRntValue = oResult.ToString
                        Else
                            sRntValue = ""
                        End If

                    End If

                End If

            Catch oSqlExcept As SqlClient.SqlException
                ' The server error number is kept in c_iSQLErrorNumber. Other exceptions leave it
                ' at 0 from the reset above.
                c_iSQLErrorNumber = oSqlExcept.Number
                sRtnErrMsg = "ReturnValues :" & oSqlExcept.Message
                Return -1
            Catch oExcept As Exception
                sRtnErrMsg = "ReturnSingleValue :" & oExcept.Message
                Return -1
            Finally
                'only close the connection if we have not defined that we keep it open
                If SAPDBType = TrxEnums.SAPDBType.SAPServer Then
                    ' Cleanup depends on SAPDBType rather than bInTransaction, and only closes
                    ' when the connection is not meant to stay open.
                    If c_bLeaveNonTrxConnectionOpen = False Then
                        Call g_oHANAConnection2.Close()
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
