' Runs caller-built SqlClient commands against SQL Server or SAP HANA, chosen by SystemType, to
' read a result schema, to test whether a query returns a row, or to expand a command's parameters
' into literal SQL text. Each public routine first picks a connection from shared class state by
' c_eDatabaseType and bInTransaction: the transactional connection and transaction, the second
' non-transactional connection, or the MacLock one. For HANA, a late-bound command from
' HANAProvider is attached to the HANA connections, a SET SCHEMA statement runs first, and
' ConvertHANACommandObject carries the SQL command across. Each public routine returns 0 on
' success, or -1 with a prefixed message in sRtnErrMsg. Its Finally block closes the
' non-transactional connection unless the caller is in a transaction or
' c_bLeaveNonTrxConnectionOpen is set.
Imports Fenbenex.Common
Imports System.Text.RegularExpressions


Partial Public Class cSqlProcessor
    Implements IDisposable

    'HANA Specific
    'Maclock

    Public Function ReturnSchema(ByVal oCmdObject As SqlClient.SqlCommand, ByVal bInTransaction As Boolean, ByRef oRntDataset As DataSet, ByRef bRtnSchemaFound As Boolean, ByRef sRtnErrMsg As String) As Int32
        'PURPOSE: Only profile the  first record (to generate a schema).  Intended for use with UI routines to besure 1 the  required non-nullable fields are being populated
        Dim oAdapter As SqlClient.SqlDataAdapter
        ' Declared As Object, so the HANA command's members are bound at run time and its calls
        ' are not checked at compile time.
        Dim oHANACmd As Object

        ' Reset so that c_iSQLErrorNumber reports only a SqlException raised by this call;
        ' bRtnSchemaFound also starts False, so any failure leaves it False.
        c_iSQLErrorNumber = 0
        bRtnSchemaFound = False

        Try
            If SystemType = TrxEnums.SystemType.HANA Then
                Call GetSAPTimeoutValue()

                ' The function's own return value is handed to HANAProvider and tested right
                ' after; a nonzero value ends the call with that value, and the Finally block
                ' still runs.
                oHANACmd = HANAProvider.GetNewHANACommand(ReturnSchema, sRtnErrMsg)
                If ReturnSchema <> 0 Then Exit Function

                Dim oHANAAdapter As Object

                Select Case c_eDatabaseType
                    Case TrxEnums.DatabaseType.CompanyData
                        If bInTransaction Then
                            ' In a transaction, SqlTransactionInUse must confirm the shared
                            ' transaction; otherwise the call returns -1, and because
                            ' bInTransaction is True the Finally block closes nothing.
                            If SqlTransactionInUse(sRtnErrMsg) = False Then
                                ReturnSchema = -1
                                Exit Function
                            End If

                            oHANACmd.Connection = g_oHANAConnection
                            oHANACmd.Transaction = g_oHANATransaction
                        Else
                            'IF CONNECTION IS STILL CLOSED AT THIS POINT THEN WE SHOULD SET IT TO THE CURRENT CONNECTION STRING
                            If g_oHANAConnection2.ConnectionString.Trim = "" Then
                                g_oHANAConnection2.ConnectionString = c_sCurrentConnString
                            End If

                            oHANACmd.Connection = g_oHANAConnection2
                        End If
                    ' Every database type other than CompanyData, Fenbenex included, runs on
                    ' g_oHANAConnection2 without a transaction, even when bInTransaction is True.
                    Case Else
                        oHANACmd.Connection = g_oHANAConnection2
                End Select

                If oHANACmd.Connection.State <> ConnectionState.Open Then
                    oHANACmd.Connection.Open()
                End If

                ' The schema here is always g_sSAPCompanyDB, whatever c_eDatabaseType is, and it
                ' is set on the session before the caller's query is put on the command.
                oHANACmd.CommandText = "SET SCHEMA " & g_sSAPCompanyDB
                oHANACmd.ExecuteNonQuery()

                oHANAAdapter = HANAProvider.GetNewHANADataAdapter(ReturnSchema, sRtnErrMsg)
                If ReturnSchema <> 0 Then Exit Function

                ' Runs after SET SCHEMA, so that statement has already executed on the session
                ' before the HANA command is passed with oCmdObject to ConvertHANACommandObject
                ' and used as the adapter's select command.
                Call HANAProvider.ConvertHANACommandObject(oCmdObject, oHANACmd)

                oHANAAdapter.SelectCommand = oHANACmd

                oRntDataset = New DataSet("Records")
                ' FillSchema with SchemaType.Source adds the result's tables and column
                ' definitions as the source reports them, without loading rows, so oRntDataset
                ' holds structure only.
                oHANAAdapter.FillSchema(oRntDataset, SchemaType.Source)

            Else
                Call GetTimeoutValue()

                oAdapter = New SqlClient.SqlDataAdapter

                ' There is no Case Else, so for any database type not listed, oCmdObject keeps
                ' whatever connection the caller already gave it.
                Select Case c_eDatabaseType
                    Case TrxEnums.DatabaseType.CompanyData, TrxEnums.DatabaseType.Fenbenex
                        If bInTransaction Then
                            If SqlTransactionInUse(sRtnErrMsg) = False Then
                                ReturnSchema = -1
                                Exit Function
                            End If

                            oCmdObject.Connection = g_oSQLConnection
                            oCmdObject.Transaction = g_oSQLTransaction
                        Else
                            'IF CONNECTION IS STILL CLOSED AT THIS POINT THEN WE SHOULD SET IT TO THE CURRENT CONNECTION STRING
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then
                                g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            End If

                            oCmdObject.Connection = g_oSQLConnection2
                        End If
                    Case TrxEnums.DatabaseType.Maclock
                        oCmdObject.Connection = g_oSQLMacLockConnection
                End Select

                If oCmdObject.Connection.State <> ConnectionState.Open Then
                    oCmdObject.Connection.Open()

                    ' The isolation level is set only right after the connection is opened, and
                    ' only on g_oSQLConnection2 when it is kept open between calls, so the READ
                    ' UNCOMMITTED session setting lasts while that connection stays open.
                    If c_bReadUncommitted And c_bLeaveNonTrxConnectionOpen AndAlso oCmdObject.Connection Is g_oSQLConnection2 Then
                        Dim oSqlCmd As New SqlClient.SqlCommand("set transaction isolation level READ UNCOMMITTED")
                        oSqlCmd.Connection = g_oSQLConnection2
                        oSqlCmd.ExecuteNonQuery()
                    End If

                    ' A pending database switch in c_sNewDatabase is applied only when this call
                    ' opens the connection, then cleared so it is used once; if the connection was
                    ' already open, the pending name is kept for a later opening.
                    If c_sNewDatabase.Trim <> "" Then
                        oCmdObject.Connection.ChangeDatabase(c_sNewDatabase)
                    End If
                    c_sNewDatabase = ""
                End If

                oCmdObject.CommandTimeout = c_iDefaultTimeout
                oAdapter.SelectCommand = oCmdObject
                oRntDataset = New DataSet("Records")
                oAdapter.FillSchema(oRntDataset, SchemaType.Source)


            End If

            ' bRtnSchemaFound becomes True only when the first table has at least one column; an
            ' empty DataSet or a table with no columns leaves it False with a 0 return.
            If oRntDataset.Tables.Count > 0 Then
                If oRntDataset.Tables(0).Columns.Count > 0 Then bRtnSchemaFound = True
            End If

        Catch oSqlException As SqlClient.SqlException
            ' SqlException is caught first so its server error number is kept in
            ' c_iSQLErrorNumber; other exceptions set only the message.
            With oSqlException
                c_iSQLErrorNumber = .Number
                sRtnErrMsg = "ReturnSchema :" & .Message
                ReturnSchema = -1
            End With
        Catch oEx As Exception
            With oEx
                sRtnErrMsg = "ReturnSchema :" & .Message
                ReturnSchema = -1
            End With
        Finally
            ' Only the non-transactional connection is closed here; the transactional and MacLock
            ' connections are left as they are.
            If bInTransaction = False Then
                'Close all open connections
                If c_bLeaveNonTrxConnectionOpen = False Then
                    If SystemType = TrxEnums.SystemType.HANA Then
                        g_oHANAConnection2.Close()
                    Else
                        g_oSQLConnection2.Close()
                    End If
                End If
            End If

        End Try

    End Function

    ''' <summary>
    ''' Returns through bRtnValid whether the query yields at least one row. The trimmed command
    ''' text is first passed with a row count of 1 to c_oCommon.ReturnParsedSqlForTopValues, and the
    ''' caller's command keeps the rewritten text afterwards.
    ''' </summary>
    Public Function ValidateUsingTop1(ByVal oCmdObject As SqlClient.SqlCommand, ByVal bInTransaction As Boolean, ByRef bRtnValid As Boolean, ByRef sRtnErrMsg As String) As Int32
        'PURPOSE: Simple function to check if ANY records exist. ONLY Use when the future results will be a single value in a select
        Dim sSql As String

        c_iSQLErrorNumber = 0
        bRtnValid = False

        Try

            sSql = oCmdObject.CommandText.Trim
            sSql = c_oCommon.ReturnParsedSqlForTopValues(sSql, 1)

            If SystemType = TrxEnums.SystemType.HANA Then

                Call GetSAPTimeoutValue()

                Dim oHANACmd As Object

                oHANACmd = HANAProvider.GetNewHANACommand(ValidateUsingTop1, sRtnErrMsg)

                Dim oHANAReader As Object

                ' The HANA connection choice depends only on bInTransaction; c_eDatabaseType is
                ' not consulted on this path.
                If bInTransaction Then
                    oHANACmd.Connection = g_oHANAConnection
                    oHANACmd.Transaction = g_oHANATransaction
                Else
                    oHANACmd.Connection = g_oHANAConnection2
                End If

                oCmdObject.CommandText = sSql

                ' Whenever the chosen connection is not open, its connection string is reset to
                ' c_sCurrentConnString before opening, and this applies to the transactional
                ' connection too.
                If oHANACmd.Connection.State <> ConnectionState.Open Then
                    oHANACmd.Connection.ConnectionString = c_sCurrentConnString
                    oHANACmd.Connection.Open()
                End If

                oHANACmd.CommandText = "Set Schema " & g_sSAPCompanyDB
                oHANACmd.ExecuteNonQuery()

                ' SET SCHEMA has already run on the HANA command; oCmdObject, which now holds the
                ' rewritten text, is converted onto it afterwards.
                Call HANAProvider.ConvertHANACommandObject(oCmdObject, oHANACmd)

                oHANACmd.CommandTimeout = c_iDefaultTimeout
                oHANAReader = oHANACmd.ExecuteReader()

                ' HasRows is True when the reader has at least one row. The reader is closed
                ' before the Finally block may close the connection.
                bRtnValid = oHANAReader.HasRows

                oHANAReader.Close()

            Else

                Call GetTimeoutValue()

                ' Only CompanyData uses the transactional or second connection; every other type,
                ' Fenbenex included, runs on g_oSQLMacLockConnection.
                Select Case c_eDatabaseType
                    Case TrxEnums.DatabaseType.CompanyData
                        If bInTransaction Then
                            oCmdObject.Connection = g_oSQLConnection
                            oCmdObject.Transaction = g_oSQLTransaction
                        Else
                            oCmdObject.Connection = g_oSQLConnection2
                        End If
                    Case Else
                        oCmdObject.Connection = g_oSQLMacLockConnection
                End Select

                oCmdObject.CommandText = sSql
                If oCmdObject.Connection.State <> ConnectionState.Open Then
                    oCmdObject.Connection.Open()

                    If c_bReadUncommitted And c_bLeaveNonTrxConnectionOpen AndAlso oCmdObject.Connection Is g_oSQLConnection2 Then
                        Dim oSqlCmd As New SqlClient.SqlCommand("set transaction isolation level READ UNCOMMITTED")
                        oSqlCmd.Connection = g_oSQLConnection2
                        oSqlCmd.ExecuteNonQuery()
                    End If


                End If

                oCmdObject.CommandTimeout = c_iDefaultTimeout
                Dim oRdr As SqlClient.SqlDataReader

                oRdr = oCmdObject.ExecuteReader

                bRtnValid = oRdr.HasRows
                oRdr.Close()

            End If


        Catch oSqlException As SqlClient.SqlException
            ' SqlException messages get the prefix ReturnValues and other exceptions get Validate,
            ' so the prefix shows which kind of failure occurred.
            With oSqlException
                c_iSQLErrorNumber = .Number
                sRtnErrMsg = "ReturnValues :" & .Message
                ValidateUsingTop1 = -1
            End With
        Catch oEx As Exception
            With oEx
                sRtnErrMsg = "Validate :" & .Message
                ValidateUsingTop1 = -1
            End With
        Finally
            If bInTransaction = False Then
                'Close all open connections
                If c_bLeaveNonTrxConnectionOpen = False Then
                    If SystemType = TrxEnums.SystemType.HANA Then
                        g_oHANAConnection2.Close()
                    Else
                        g_oSQLConnection2.Close()
                    End If
                End If
            End If
        End Try



    End Function

    ''' <summary>
    ''' Tests for a result with ExecuteScalar, which yields Nothing when there are no rows but
    ''' DBNull.Value when the first column of the first row is NULL. A row whose first column is
    ''' NULL therefore still sets bRtnValid to True.
    ''' </summary>
    Public Function Validate(ByVal oCmdObject As SqlClient.SqlCommand, ByVal bInTransaction As Boolean, ByRef bRtnValid As Boolean, ByRef sRtnErrMsg As String) As Int32
        'PURPOSE: Simple function to check if ANY records exist. ONLY Use when the future results will be a single value in a select
        Dim oHANACmd As Object

        c_iSQLErrorNumber = 0
        bRtnValid = False

        Try

            Select Case c_eDatabaseType
                Case TrxEnums.DatabaseType.CompanyData
                    If SystemType = TrxEnums.SystemType.HANA Then

                        oHANACmd = HANAProvider.GetNewHANACommand(Validate, sRtnErrMsg)
                        If Validate <> 0 Then Exit Function

                        If bInTransaction Then
                            oHANACmd.Connection = g_oHANAConnection
                            oHANACmd.Transaction = g_oHANATransaction
                        Else
                            ' The HANA second connection gets c_sCurrentConnString whenever it is
                            ' found closed, which replaces a HANAConnectionString left on it by an
                            ' earlier Fenbenex call.
                            If g_oHANAConnection2.State = ConnectionState.Closed Then
                                g_oHANAConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            oHANACmd.Connection = g_oHANAConnection2
                        End If
                    Else

                        ' Only this SQL CompanyData path refreshes the timeout; the other paths
                        ' use c_iDefaultTimeout as it was last set.
                        Call GetTimeoutValue()

                        If bInTransaction Then
                            oCmdObject.Connection = g_oSQLConnection
                            oCmdObject.Transaction = g_oSQLTransaction
                        Else
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then
                                g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            oCmdObject.Connection = g_oSQLConnection2
                        End If
                    End If
                ' On MacLock the command runs on g_oSQLMacLockConnection; g_oSQLConnection2 only
                ' has a blank connection string filled in.
                Case TrxEnums.DatabaseType.Maclock
                    If g_oSQLConnection2.ConnectionString.Trim = "" Then
                        g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                    End If
                    oCmdObject.Connection = g_oSQLMacLockConnection
                Case TrxEnums.DatabaseType.Fenbenex

                    If SystemType = TrxEnums.SystemType.HANA Then
                        oHANACmd = HANAProvider.GetNewHANACommand(Validate, sRtnErrMsg)
                        If Validate <> 0 Then Exit Function

                        ' This path ignores bInTransaction and always runs on the
                        ' non-transactional connection, setting the HANA connection string
                        ' while that connection is closed.
                        If g_oHANAConnection2.State = ConnectionState.Closed Then
                            g_oHANAConnection2.ConnectionString = HANAConnectionString
                        End If
                        oHANACmd.Connection = g_oHANAConnection2

                    Else
                        If bInTransaction Then
                            oCmdObject.Connection = g_oSQLConnection
                            oCmdObject.Transaction = g_oSQLTransaction
                        Else
                            If g_oSQLConnection2.ConnectionString.Trim = "" Then
                                g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            oCmdObject.Connection = g_oSQLConnection2
                        End If
                    End If


            End Select

            If SystemType = TrxEnums.SystemType.HANA Then
                ' Opened only when State is Closed. On HANA, the Finally block below chooses which
                ' connection to close by SAPDBType, not by c_eDatabaseType.
                If oHANACmd.Connection.state = ConnectionState.Closed Then
                    oHANACmd.Connection.Open()
                End If

                ' The schema follows the database type: the fixed FENBENEX schema, or
                ' g_oHANACurrentDatabase for company data.
                If c_eDatabaseType = TrxEnums.DatabaseType.Fenbenex Then
                    oHANACmd.CommandText = "SET SCHEMA FENBENEX"
                ElseIf c_eDatabaseType = TrxEnums.DatabaseType.CompanyData Then
                    oHANACmd.CommandText = "SET SCHEMA " & g_oHANACurrentDatabase
                End If

                oHANACmd.ExecuteNonQuery()

                Call HANAProvider.ConvertHANACommandObject(oCmdObject, oHANACmd)
                oHANACmd.CommandTimeout = c_iDefaultTimeout

                If oHANACmd.ExecuteScalar IsNot Nothing Then
                    bRtnValid = True
                End If
            Else


                ' The SQL path opens the connection and applies READ UNCOMMITTED under the same
                ' conditions as ReturnSchema, but does not apply c_sNewDatabase.
                If oCmdObject.Connection.State <> ConnectionState.Open Then
                    oCmdObject.Connection.Open()

                    If c_bReadUncommitted And c_bLeaveNonTrxConnectionOpen AndAlso oCmdObject.Connection Is g_oSQLConnection2 Then
                        Dim oSqlCmd As New SqlClient.SqlCommand("set transaction isolation level READ UNCOMMITTED")
                        oSqlCmd.Connection = g_oSQLConnection2
                        oSqlCmd.ExecuteNonQuery()
                    End If


                End If

                oCmdObject.CommandTimeout = c_iDefaultTimeout

                If oCmdObject.ExecuteScalar IsNot Nothing Then
                    bRtnValid = True
                End If
            End If


        Catch oSqlException As SqlClient.SqlException
            With oSqlException
                c_iSQLErrorNumber = .Number
                sRtnErrMsg = "ReturnValues :" & .Message
                Validate = -1
            End With
        Catch oEx As Exception
            With oEx
                sRtnErrMsg = "Validate :" & .Message
                Validate = -1
            End With
        Finally
            If bInTransaction = False Then
                'Close all open connections
                If c_bLeaveNonTrxConnectionOpen = False Then
                    ' The HANA connection is closed only when SAPDBType is CompanyData; in every
                    ' other case, a HANA Fenbenex call included, g_oSQLConnection2 is closed
                    ' instead.
                    If SystemType = TrxEnums.SystemType.HANA AndAlso SAPDBType = TrxEnums.SAPDBType.CompanyData Then
                        g_oHANAConnection2.Close()
                    Else
                        g_oSQLConnection2.Close()
                    End If
                End If
            End If
        End Try



    End Function

    ''' <summary>
    ''' Expands each parameter of oCmd into literal text inside sSQL. The result is assigned only on
    ''' failure, so success returns 0, and an error part way through leaves sSQL partly rewritten.
    ''' </summary>
    Private Function ConvertCommandToSQL(ByVal oCmd As SqlClient.SqlCommand, ByRef sSQL As String, ByRef sRtnErr As String) As Int32
        'PURPOSE: Takes a SQL commandobject and the appended parameters into a string. 
        '         Returns -1 and the error message if an error is encountered
        Dim iPos As Int32 = 0
        Dim oParam As SqlClient.SqlParameter
        Dim Result As System.Text.RegularExpressions.Match


        Try
            sSQL = oCmd.CommandText
            iPos = 1

            For Each oParam In oCmd.Parameters

                iPos = 1
                While iPos
                    ' The \b after the escaped name stops @Id from matching inside @IdType. Each
                    ' pass searches the rewritten text again, so every occurrence is replaced, one
                    ' per pass.
                    Result = Regex.Match(sSQL, Regex.Escape(oParam.ParameterName) & "\b")
                    ' Match.Index is 0-based and is also 0 when nothing matched, so a miss ends
                    ' the loop for this parameter.
                    iPos = Result.Index
                    'added  the condition 01/30/2012
                    If iPos = 0 Then
                        Exit While
                    End If
                    Select Case oParam.SqlDbType
                        Case SqlDbType.BigInt, SqlDbType.Bit, SqlDbType.Decimal, SqlDbType.Float, SqlDbType.Int, SqlDbType.Money, SqlDbType.Real, SqlDbType.SmallInt, SqlDbType.SmallMoney, SqlDbType.TinyInt, SqlDbType.VarBinary
                            ' Mid is 1-based, so Mid(sSQL, 1, iPos) keeps the iPos characters
                            ' before the match, and the tail starts just past the name. Example:
                            ' in "SELECT * FROM T WHERE A = @A" the match is at index 26, so the
                            ' head is the first 26 characters. The tail starts at 26 + 2 + 1 = 29,
                            ' which is past the end, so it is empty and the text ends with the
                            ' literal.
                            sSQL = Mid(sSQL, 1, iPos) & FormatParameterLiteral(oParam.Value) & Mid(sSQL, iPos + Len(oParam.ParameterName) + 1, Len(sSQL))
                        ' Text, date, GUID, image and timestamp types are always quoted, with
                        ' single quotes doubled, so a value it's becomes 'it''s'; a null becomes
                        ' the bare word NULL.
                        Case SqlDbType.Char, SqlDbType.NChar, SqlDbType.NText, SqlDbType.NVarChar, SqlDbType.Text, SqlDbType.VarChar, SqlDbType.DateTime, SqlDbType.SmallDateTime, SqlDbType.UniqueIdentifier, SqlDbType.Image, SqlDbType.Timestamp, SqlDbType.Date, SqlDbType.Time, SqlDbType.DateTime2
                            If oParam.Value Is Nothing OrElse TypeOf oParam.Value Is DBNull Then
                                sSQL = Mid(sSQL, 1, iPos) & "NULL" & Mid(sSQL, iPos + Len(oParam.ParameterName) + 1, Len(sSQL))
                            Else
                                sSQL = Mid(sSQL, 1, iPos) & "'" & oParam.Value.ToString.Replace("'", "''") & "'" & Mid(sSQL, iPos + Len(oParam.ParameterName) + 1, Len(sSQL))
                            End If
                        ' Types not listed fall back to FormatParameterLiteral, which picks the
                        ' form from the value's runtime type rather than from SqlDbType.
                        Case Else
                            sSQL = Mid(sSQL, 1, iPos) & FormatParameterLiteral(oParam.Value) & Mid(sSQL, iPos + Len(oParam.ParameterName) + 1, Len(sSQL))
                    End Select
                End While
            Next
        Catch oEx As Exception
            With oEx
                ConvertCommandToSQL = -1
                sRtnErr = .Message
            End With
        End Try


    End Function

    ''' <summary>
    ''' Examples of the result: a Double 1.5 gives 1.5 in every culture, because InvariantCulture
    ''' keeps the period as the decimal separator; the two bytes 0x0A, 0xFF give 0x0AFF; True gives
    ''' 1.
    ''' </summary>
    Private Shared Function FormatParameterLiteral(ByVal oValue As Object) As String
        'PURPOSE: Null values are written as NULL, byte arrays as hex literals, numeric values unquoted in invariant form, booleans as 1 or 0; any other value is written as a quoted string literal
        If oValue Is Nothing OrElse TypeOf oValue Is DBNull Then
            Return "NULL"
        End If
        If TypeOf oValue Is Byte() Then
            ' BitConverter.ToString writes the bytes as hyphen-separated hex pairs, and removing
            ' the hyphens leaves one continuous hex literal after 0x.
            Return "0x" & BitConverter.ToString(DirectCast(oValue, Byte())).Replace("-", "")
        End If
        If TypeOf oValue Is Byte OrElse TypeOf oValue Is SByte _
            OrElse TypeOf oValue Is Short OrElse TypeOf oValue Is UShort _
            OrElse TypeOf oValue Is Integer OrElse TypeOf oValue Is UInteger _
            OrElse TypeOf oValue Is Long OrElse TypeOf oValue Is ULong _
            OrElse TypeOf oValue Is Decimal OrElse TypeOf oValue Is Double _
            OrElse TypeOf oValue Is Single Then
            Return Convert.ToString(oValue, System.Globalization.CultureInfo.InvariantCulture)
        End If
        If TypeOf oValue Is Boolean Then
            Return If(CBool(oValue), "1", "0")
        End If
        ' Any other type, such as a DateTime or Guid that reaches here, is written through its own
        ' ToString and quoted, with embedded single quotes doubled.
        Return "'" & oValue.ToString.Replace("'", "''") & "'"
    End Function

End Class
