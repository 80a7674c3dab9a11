' Runs SQL statements through either an ODBC connection or a HANA connection obtained from
' HANAProvider. Each Process call hands back a row count, a DataSet or a single value, with 0 or
' -1 as status and an error message by reference. ConnectionString must be called first: it gives
' both connections the same connection string and stores the schema name that is set with "Set
' Schema" before statements run. Outside a wrapper transaction, each Process call opens its
' connection if needed and sets the schema, and its Finally closes the ODBC connection.
' OpenFenbenexConnection can instead open the HANA connection once and begin a transaction, after
' which the Process calls use the connection as it is until CloseConnection. ProcessSqlHANA calls
' given a SqlCommand first rewrite its @name parameters into positional ? markers through
' ConvertHANACommandObject, and every HANA call works on one command object kept in a field.
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports Fenbenex.Common

''' <summary>
''' Calls on one instance share the connection, command and transaction fields, so two calls running
''' at once would overwrite each other's command text, parameters and transaction.
''' </summary>
Public Class cQueryProcessor
    ''' <summary>
    ''' Shared by every ODBC method; opened and closed per call unless the wrapper flag is set.
    ''' </summary>
    Private c_oConnection As New OdbcConnection  '< Connection object
    ''' <summary>
    ''' Reused by the string overloads of ProcessSql and by GetOneValue, each of which overwrites
    ''' its CommandText.
    ''' </summary>
    Private c_oCommandObject As New OdbcCommand  '< Command object
    ''' <summary>
    ''' Set by BeginSqlTransaction and attached to an ODBC command only when the caller passes
    ''' bInTransaction = True.
    ''' </summary>
    Private c_oSql_Trans As OdbcTransaction '< SQL transaction object 
    Private c_bOpenWysisConnectionCalled As Boolean = False
    ''' <summary>
    ''' Kept so that OpenFenbenexConnection can give a newly made HANA connection the same string
    ''' that ConnectionString set.
    ''' </summary>
    Private c_sConnString As String = ""
    ''' <summary>
    ''' True only after OpenFenbenexConnection starts a wrapper transaction. While it is set, the
    ''' Process methods do not open the connection, set the schema or close it.
    ''' </summary>
    Private c_bIsInTransaction As Boolean = False
    ''' <summary>
    ''' Schema name put into every Set Schema statement; embedded double quotes are doubled so the
    ''' name stays one quoted identifier, e.g. A"B gives Set Schema "A""B".
    ''' </summary>
    Private sHANADB As String
    ''' <summary>
    ''' HANA connection, command and transaction are untyped objects from HANAProvider, so their
    ''' members are resolved at run time; HANACmd is created by whichever HANA call comes first and
    ''' then reused by all of them.
    ''' </summary>
    Private HANAConn
    Private HANACmd
    Private HANATrans

    ''' <summary>
    ''' Stores the connection string and schema for later calls without opening anything. Returns 0,
    ''' or -1 with the message both in ErrMsg and shown in a message box.
    ''' </summary>
    Public Function ConnectionString(ConnString As String, HANADB As String, ByRef ErrMsg As String) As Long
        Dim HANAProviderCode As Integer
        Try
            c_sConnString = ConnString
            c_oConnection.ConnectionString = c_sConnString
            ' A HANA connection already made by an earlier call is kept and only given the new
            ' string.
            If (HANAConn Is Nothing) Then HANAConn = HANAProvider.GetNewHANAConnection(HANAProviderCode, ErrMsg)
            HANAConn.ConnectionString = c_sConnString
            ConnectionString = 0
            sHANADB = HANADB
        Catch ex As Exception
            ErrMsg = ex.Message
            MessageBox.Show(ex.Message)
            Return -1
        End Try
    End Function

    '-------------------------------------------------
    '>>> SR#015233, 2011-09-08 
    Public Sub ConvertHANACommandObject(oSQLCommand As SqlCommand, ByRef oHANACommand As Object)
        ' Copies a SqlCommand's text and parameters into the HANA command. Each @name in the text
        ' is replaced by a positional ? marker, and one HANA parameter is added per marker in text
        ' order, with its type mapped from the SqlDbType. The HANA command is created on first use
        ' and passed back through oHANACommand, so the caller's field keeps it for the next call.
        Dim oCommandTable As New DataTable
        Dim oSQLParam As SqlParameter
        Dim oHANAParam
        Dim oTableRow As DataRow
        Dim iIndex As Int16 = 0
        Dim eDataType As SqlDbType
        Dim iLoc As Integer = 0
        Dim sParamQuery As String = ""
        Dim iProviderCode As Integer
        Dim sProviderResp As String = ""

        ' One row per occurrence of a parameter name in the text: Index is the character position
        ' used for ordering, and Type is the SqlDbType held as a number.
        oCommandTable.Columns.Add("Name")
        oCommandTable.Columns.Add("Value")
        oCommandTable.Columns.Add("Index", Type.GetType("System.Int16"))
        oCommandTable.Columns.Add("Type", Type.GetType("System.Int16"))

        ' The shared HANA command is made on first use.
        If oHANACommand Is Nothing Then oHANACommand = HANAProvider.GetNewHANACommand(iProviderCode, sProviderResp)
        ' The text is copied afresh on each call, so the rewrite below always starts from the
        ' @name form.
        oHANACommand.CommandText = oSQLCommand.CommandText
        For Each oSQLParam In oSQLCommand.Parameters
            ' This is a case-insensitive search for the escaped name followed by a word boundary,
            ' so "@Item" does not match inside "@ItemNo". Each use of the name gets a row of its
            ' own, so a name used twice gets two markers; a name not in the text gets none. iIndex
            ' is Int16, so a position above 32767 raises an OverflowException.
            For Each oMatch As Match In Regex.Matches(oHANACommand.CommandText.ToUpper(), Regex.Escape(oSQLParam.ParameterName.ToString.ToUpper) & "\b")
                iIndex = oMatch.Index
                oTableRow = oCommandTable.NewRow
                oTableRow.Item("Name") = oSQLParam.ParameterName
                oTableRow.Item("Value") = oSQLParam.Value
                oTableRow.Item("Index") = iIndex
                oTableRow.Item("Type") = oSQLParam.SqlDbType
                oCommandTable.Rows.Add(oTableRow)
            Next oMatch
        Next oSQLParam
        ' Sort by position in the text, because "?" markers are bound by order, not by name.
        ' For "WHERE a = @B AND b = @A" the parameters are added as @B, then @A.
        Dim arrCommandRow As DataRow() = oCommandTable.Select("", "Index asc")
        ' Cleared because the command object is reused; otherwise parameters from the previous
        ' call would be bound ahead of these.
        oHANACommand.Parameters.Clear()
        For Each oTableRow In arrCommandRow
            ' The position is looked up again in the text as it is now, because each earlier
            ' replacement has shortened it. The first remaining match of this name is the
            ' occurrence this row stands for, since earlier occurrences of the same name were
            ' replaced by earlier rows.
            iLoc = Regex.Match(oHANACommand.CommandText.ToUpper(), Regex.Escape(oTableRow.Item("Name").ToString.ToUpper()) & "\b").Index
            If (iLoc) > 0 Then
                ' Mid is 1-based. For "WHERE a = @B AND b = @A", iLoc for @B is 10 and Mid(text,
                ' 1, 10) keeps "WHERE a = ". The tail starts at 10 + 2 + 1 = 13, the space after
                ' @B, giving "WHERE a = ? AND b = @A"; @A is then found at 20 instead of 21.
                sParamQuery = Mid(oHANACommand.CommandText, 1, iLoc)
                oHANACommand.CommandText = sParamQuery & "?" & Mid(oHANACommand.CommandText, (iLoc + Len(oTableRow.Item("Name").ToString) + 1), Len(oHANACommand.CommandText))
                oHANAParam = HANAProvider.GetNewHANAParameter(iProviderCode, sProviderResp)
                ' The stored number is turned back into SqlDbType through its text, e.g. "22" for
                ' VarChar.
                eDataType = oTableRow.Item("Type").ToString
                ' Char, VarChar, NChar and NVarChar map to NVarChar; Int to Integer; Float and
                ' Decimal to Decimal; Bit to SmallInt; Date, Time, DateTime, DateTime2,
                ' SmallDateTime and Timestamp to SecondDate; Text and NText to Text. Any type not
                ' listed, such as Money or UniqueIdentifier, is sent as NVarChar.
                Select Case eDataType
                    Case SqlDbType.Char
                        oHANAParam.HanaDbType = HANAProvider.GetHANADbType("NVarChar", iProviderCode, sProviderResp)
                    Case SqlDbType.VarChar
                        oHANAParam.HanaDbType = HANAProvider.GetHANADbType("NVarChar", iProviderCode, sProviderResp)
                    Case SqlDbType.Int
                        oHANAParam.HanaDbType = HANAProvider.GetHANADbType("Integer", iProviderCode, sProviderResp)
                    Case SqlDbType.Float
                        oHANAParam.HanaDbType = HANAProvider.GetHANADbType("Decimal", iProviderCode, sProviderResp)
                    Case SqlDbType.Bit
                        oHANAParam.HanaDbType = HANAProvider.GetHANADbType("SmallInt", iProviderCode, sProviderResp)
                    Case SqlDbType.Date
                        oHANAParam.HanaDbType = HANAProvider.GetHANADbType("SecondDate", iProviderCode, sProviderResp)
                    Case SqlDbType.DateTime
                        oHANAParam.HanaDbType = HANAProvider.GetHANADbType("SecondDate", iProviderCode, sProviderResp)
                    Case SqlDbType.DateTime2
                        oHANAParam.HanaDbType = HANAProvider.GetHANADbType("SecondDate", iProviderCode, sProviderResp)
                    Case SqlDbType.BigInt
                        oHANAParam.HanaDbType = HANAProvider.GetHANADbType("BigInt", iProviderCode, sProviderResp)
                    Case SqlDbType.Decimal
                        oHANAParam.HanaDbType = HANAProvider.GetHANADbType("Decimal", iProviderCode, sProviderResp)
                    Case SqlDbType.NChar
                        oHANAParam.HanaDbType = HANAProvider.GetHANADbType("NVarChar", iProviderCode, sProviderResp)
                    Case SqlDbType.NText
                        oHANAParam.HanaDbType = HANAProvider.GetHANADbType("Text", iProviderCode, sProviderResp)
                    Case SqlDbType.Text
                        oHANAParam.HanaDbType = HANAProvider.GetHANADbType("Text", iProviderCode, sProviderResp)
                    Case SqlDbType.NVarChar
                        oHANAParam.HanaDbType = HANAProvider.GetHANADbType("NVarChar", iProviderCode, sProviderResp)
                    Case SqlDbType.SmallDateTime
                        oHANAParam.HanaDbType = HANAProvider.GetHANADbType("SecondDate", iProviderCode, sProviderResp)
                    Case SqlDbType.SmallInt
                        oHANAParam.HanaDbType = HANAProvider.GetHANADbType("SmallInt", iProviderCode, sProviderResp)
                    Case SqlDbType.Time
                        oHANAParam.HanaDbType = HANAProvider.GetHANADbType("SecondDate", iProviderCode, sProviderResp)
                    Case SqlDbType.Timestamp
                        oHANAParam.HanaDbType = HANAProvider.GetHANADbType("SecondDate", iProviderCode, sProviderResp)
                    Case SqlDbType.TinyInt
                        oHANAParam.HanaDbType = HANAProvider.GetHANADbType("TinyInt", iProviderCode, sProviderResp)
                    Case Else
                        oHANAParam.HanaDbType = HANAProvider.GetHANADbType("NVarChar", iProviderCode, sProviderResp)
                End Select
                ' The value is the one the SqlParameter held when the row was built, so a name
                ' used twice gets two parameters with the same value.
                oHANAParam.Value = oTableRow.Item("Value")
                oHANACommand.Parameters.Add(oHANAParam)
            End If
        Next oTableRow

    End Sub
    '-------------------------------------------------
    Public Function ProcessSql(ByVal oCmdObject As OdbcCommand, ByVal bInTransaction As Boolean, ByRef iNoRecordsAffected As Integer, ByRef sRtnErr As String) As Long
        ' Runs the caller's ODBC command as a non-query and returns the affected row count through
        ' iNoRecordsAffected. Returns 0, or -1 with the message in sRtnErr. Outside a wrapper it
        ' opens the connection and runs Set Schema on it first, so unqualified names in the
        ' command resolve in that schema.
        Dim oSQLCommand As OdbcCommand

        Try
            If c_bIsInTransaction = False Then
                c_oConnection.Open()
                oSQLCommand = New OdbcCommand
                oSQLCommand.Connection = c_oConnection
                ' Run on the same connection the caller's command is about to use, so the schema
                ' setting applies to it.
                oSQLCommand.CommandText = "Set Schema """ + Replace(sHANADB, """", """""") + """"
                oSQLCommand.ExecuteNonQuery()
            End If
            oCmdObject.Connection = c_oConnection
            ' c_oSql_Trans comes from BeginSqlTransaction, not from the wrapper flag, which
            ' belongs to the HANA transaction.
            If bInTransaction Then
                oCmdObject.Transaction = c_oSql_Trans
            End If
            iNoRecordsAffected = oCmdObject.ExecuteNonQuery()
            Return 0
        Catch ex As Exception
            sRtnErr = ex.Message
            Return -1
        Finally
            ' >>> SR#007748, 2010-03-26
            If c_bIsInTransaction = False Then
                c_oConnection.Close()
            End If
            ' <<< SR#007748
        End Try
    End Function

    '-------------------------------------------------
    '>>> SR#015233, 2012-08-01
    '-------------------------------------------------
    Public Function ProcessSqlHANA(ByVal oCmdObject As SqlCommand, ByVal bInTransaction As Boolean, ByRef iNoRecordsAffected As Integer, ByRef sRtnErr As String) As Long
        ' HANA form of the row-count call. The SqlCommand is not run itself; it is converted into
        ' HANACmd by ConvertHANACommandObject, which then runs on HANAConn. HANAConn is opened
        ' only when it is not already open and is not closed by this method, so later calls find
        ' it open and reuse it.
        Dim oSQLCommand
        Dim iProviderCode As Integer

        Try
            If c_bIsInTransaction = False Then
                If Not HANAConn.State = ConnectionState.Open Then
                    HANAConn.Open()
                End If
                oSQLCommand = HANAProvider.GetNewHANACommand(iProviderCode, sRtnErr)
                oSQLCommand.Connection = HANAConn
                oSQLCommand.CommandText = "Set Schema """ + Replace(sHANADB, """", """""") + """"
                oSQLCommand.ExecuteNonQuery()
            End If
            ' HANACmd is passed by reference, so the first call creates it here and later calls
            ' refill it with new text and parameters.
            ConvertHANACommandObject(oCmdObject, HANACmd)
            HANACmd.Connection = HANAConn
            If bInTransaction Then
                ' HANATrans is set only by OpenFenbenexConnection when a wrapper is requested.
                HANACmd.Transaction = HANATrans
            End If
            iNoRecordsAffected = HANACmd.ExecuteNonQuery()
            Return 0
        Catch ex As Exception
            sRtnErr = ex.Message
            Return -1
        Finally
            ' >>> SR#007748, 2010-03-26
            If c_bIsInTransaction = False Then
                c_oConnection.Close()
            End If
            ' <<< SR#007748
        End Try
    End Function
    '-------------------------------------------------
    '<<< SR#015233, 2012-08-01
    '-------------------------------------------------

    Public Function ProcessSql(ByVal sSQL As String, ByVal bInTransaction As Boolean, ByRef iNoRecordsAffected As Integer, ByRef sRtnErr As String) As Long
        ' Same as the command overload, but the statement is sSQL, run on the shared
        ' c_oCommandObject, to which no parameters are added. It opens the connection only when it
        ' is not already open.
        Dim oSQLCommand As OdbcCommand
        Try

            If c_bIsInTransaction = False Then
                If Not c_oConnection.State = ConnectionState.Open Then
                    c_oConnection.Open()
                End If
                oSQLCommand = New OdbcCommand
                oSQLCommand.Connection = c_oConnection
                oSQLCommand.CommandText = "Set Schema """ + Replace(sHANADB, """", """""") + """"
                oSQLCommand.ExecuteNonQuery()
            End If

            c_oCommandObject.Connection = c_oConnection
            c_oCommandObject.CommandText = sSQL
            If bInTransaction Then
                c_oCommandObject.Transaction = c_oSql_Trans
            End If
            iNoRecordsAffected = c_oCommandObject.ExecuteNonQuery()
            Return 0
        Catch ex As Exception
            sRtnErr = ex.Message
            Return -1
        Finally
            If c_bIsInTransaction = False Then
                c_oConnection.Close()
            End If
        End Try
    End Function

    '-------------------------------------------------
    '>>> SR#015233, 2012-08-01
    '-------------------------------------------------
    Public Function ProcessSqlHANA(ByVal sSQL As String, ByVal bInTransaction As Boolean, ByRef iNoRecordsAffected As Integer, ByRef sRtnErr As String) As Long
        ' Runs sSQL as it stands on HANACmd, without ConvertHANACommandObject, so no @name
        ' rewriting takes place.
        Dim oSQLCommand
        Dim iProviderCode As Integer
        Try

            If c_bIsInTransaction = False Then
                If Not HANAConn.State = ConnectionState.Open Then
                    HANAConn.Open()
                End If
                oSQLCommand = HANAProvider.GetNewHANACommand(iProviderCode, sRtnErr)
                oSQLCommand.Connection = HANAConn
                oSQLCommand.CommandText = "Set Schema """ + Replace(sHANADB, """", """""") + """"
                oSQLCommand.ExecuteNonQuery()
            End If

            ' Created here only when no earlier HANA call has made the shared command.
            If HANACmd Is Nothing Then HANACmd = HANAProvider.GetNewHANACommand(iProviderCode, sRtnErr)
            HANACmd.Connection = HANAConn
            HANACmd.CommandText = sSQL
            If bInTransaction Then
                HANACmd.Transaction = HANATrans
            End If
            iNoRecordsAffected = HANACmd.ExecuteNonQuery()
            Return 0
        Catch ex As Exception
            sRtnErr = ex.Message
            Return -1
        Finally
            If c_bIsInTransaction = False Then
                c_oConnection.Close()
            End If
        End Try
    End Function
    '-------------------------------------------------
    '<<< SR#015233, 2012-08-01
    '-------------------------------------------------

    '------------------------------------------------------ 
    ' ProcessSql
    '   where the rowset is returned into the dataset object
    '
    Public Function ProcessSql(ByVal oCmdObject As OdbcCommand, ByVal bInTransaction As Boolean, ByRef oRtnDataSet As DataSet, ByRef sRtnErr As String) As Long
        ' Fills a new DataSet from the command through an OdbcDataAdapter and hands it back in
        ' oRtnDataSet; on failure oRtnDataSet keeps what the caller passed in. Fill leaves an
        ' already open connection open, so the Finally block alone decides whether it is closed.
        Dim oSQLCommand As OdbcCommand
        Dim oDataset As New DataSet
        Dim oDataAdapter As New OdbcDataAdapter

        Try

            If c_bIsInTransaction = False Then
                If Not c_oConnection.State = ConnectionState.Open Then
                    c_oConnection.Open()
                End If
                oSQLCommand = New OdbcCommand
                oSQLCommand.Connection = c_oConnection
                oSQLCommand.CommandText = "Set Schema """ + Replace(sHANADB, """", """""") + """"
                oSQLCommand.ExecuteNonQuery()
            End If

            oCmdObject.Connection = c_oConnection
            If bInTransaction Then
                oCmdObject.Transaction = c_oSql_Trans
            End If

            oDataAdapter.SelectCommand = oCmdObject
            oDataset = New DataSet
            ' A statement returning several result sets gives one DataTable per result set.
            oDataAdapter.Fill(oDataset)

            oRtnDataSet = oDataset
            Return 0
        Catch ex As Exception
            sRtnErr = ex.Message
            Return -1
        Finally
            ' >>> SR#007748, 2010-03-26
            If c_bIsInTransaction = False Then
                c_oConnection.Close()
            End If
        End Try
    End Function

    '-------------------------------------------------
    '>>> SR#015233, 2012-08-01
    '-------------------------------------------------
    Public Function ProcessSqlHANA(ByVal oCmdObject As SqlCommand, ByVal bInTransaction As Boolean, ByRef oRtnDataSet As DataSet, ByRef sRtnErr As String) As Long
        ' DataSet form of the HANA path: the SqlCommand is converted into HANACmd, which becomes
        ' the select command of an adapter made by HANAProvider.
        Dim oSQLCommand
        Dim oDataset As New DataSet
        Dim oHANADataAdapter
        Dim iProviderCode As Integer
        Try
            ' Because this is inside the Try, a failure to create the adapter returns -1 with its
            ' message like any other error.
            oHANADataAdapter = HANAProvider.GetNewHANADataAdapter(iProviderCode, sRtnErr)
            If c_bIsInTransaction = False Then
                If Not HANAConn.State = ConnectionState.Open Then
                    HANAConn.Open()
                End If
                oSQLCommand = HANAProvider.GetNewHANACommand(iProviderCode, sRtnErr)
                oSQLCommand.Connection = HANAConn
                oSQLCommand.CommandText = "Set Schema """ + Replace(sHANADB, """", """""") + """"
                oSQLCommand.ExecuteNonQuery()
            End If
            ConvertHANACommandObject(oCmdObject, HANACmd)
            HANACmd.Connection = HANAConn
            If bInTransaction Then
                HANACmd.Transaction = HANATrans
            End If

            oHANADataAdapter.SelectCommand = HANACmd
            oDataset = New DataSet
            oHANADataAdapter.Fill(oDataset)

            oRtnDataSet = oDataset
            Return 0
        Catch ex As Exception
            sRtnErr = ex.Message
            Return -1
        Finally
            ' >>> SR#007748, 2010-03-26
            If c_bIsInTransaction = False Then
                c_oConnection.Close()
            End If
        End Try
    End Function
    '-------------------------------------------------
    '<<< SR#015233, 2012-08-01
    '-------------------------------------------------

    Public Function ProcessSql(ByVal oCmdObject As OdbcCommand, ByVal bInTransaction As Boolean, ByRef oRtn As Object, ByRef sRtnErr As String) As Long
        ' Scalar form: oRtn receives the first column of the first row, Nothing when there are no
        ' rows and DBNull.Value when that value is null, as ExecuteScalar gives them.
        Dim oSQLCommand As OdbcCommand

        Try

            If c_bIsInTransaction = False Then
                If Not c_oConnection.State = ConnectionState.Open Then
                    c_oConnection.Open()
                End If
                oSQLCommand = New OdbcCommand
                oSQLCommand.Connection = c_oConnection
                oSQLCommand.CommandText = "Set Schema """ + Replace(sHANADB, """", """""") + """"
                oSQLCommand.ExecuteNonQuery()
            End If

            oCmdObject.Connection = c_oConnection
            If bInTransaction Then
                oCmdObject.Transaction = c_oSql_Trans
            End If
            oRtn = oCmdObject.ExecuteScalar()
            Return 0
        Catch ex As Exception
            sRtnErr = ex.Message
            Return -1
        Finally
            ' >>> SR#007748, 2010-03-26
            If c_bIsInTransaction = False Then
                c_oConnection.Close()
            End If
            ' <<< SR#007748
        End Try
    End Function

    '-------------------------------------------------
    '>>> SR#015233, 2012-08-01
    '-------------------------------------------------
    Public Function ProcessSqlHANA(ByVal oCmdObject As SqlCommand, ByVal bInTransaction As Boolean, ByRef oRtn As Object, ByRef sRtnErr As String) As Long
        ' Scalar form of the HANA path; oRtn is whatever the provider's ExecuteScalar returns, and
        ' stays as passed in when an exception leads to -1.
        Dim oSQLCommand
        Dim iProviderCode As Integer
        Try

            If c_bIsInTransaction = False Then
                If Not HANAConn.State = ConnectionState.Open Then
                    HANAConn.Open()
                End If
                oSQLCommand = HANAProvider.GetNewHANACommand(iProviderCode, sRtnErr)
                oSQLCommand.Connection = HANAConn
                oSQLCommand.CommandText = "Set Schema """ + Replace(sHANADB, """", """""") + """"
                oSQLCommand.ExecuteNonQuery()
            End If

            ConvertHANACommandObject(oCmdObject, HANACmd)
            HANACmd.Connection = HANAConn
            If bInTransaction Then
                HANACmd.Transaction = HANATrans
            End If
            oRtn = HANACmd.ExecuteScalar()
            Return 0
        Catch ex As Exception
            sRtnErr = ex.Message
            Return -1
        Finally
            ' >>> SR#007748, 2010-03-26
            If c_bIsInTransaction = False Then
                c_oConnection.Close()
            End If
            ' <<< SR#007748
        End Try
    End Function
    '-------------------------------------------------
    '<<< SR#015233, 2012-08-01
    '-------------------------------------------------

    '------------------------------------------------------ 
    ' ProcessSql
    '   where the rowset is returned into the dataset object
    '
    Public Function ProcessSql(ByVal sSQL As String, ByVal bInTransaction As Boolean, ByRef oRtnDataSet As DataSet, ByRef sRtnErr As String) As Long
        ' DataSet form for text: sSQL goes into the shared c_oCommandObject, which becomes the
        ' adapter's select command.
        Dim oSQLCommand As OdbcCommand
        Dim oDataset As New DataSet
        Dim oDataAdapter As New OdbcDataAdapter

        Try

            If c_bIsInTransaction = False Then
                If Not c_oConnection.State = ConnectionState.Open Then
                    c_oConnection.Open()
                End If
                oSQLCommand = New OdbcCommand
                oSQLCommand.Connection = c_oConnection
                oSQLCommand.CommandText = "Set Schema """ + Replace(sHANADB, """", """""") + """"
                oSQLCommand.ExecuteNonQuery()
            End If

            c_oCommandObject.Connection = c_oConnection
            c_oCommandObject.CommandText = sSQL
            If bInTransaction Then
                c_oCommandObject.Transaction = c_oSql_Trans
            End If

            oDataAdapter.SelectCommand = c_oCommandObject
            oDataset = New DataSet
            oDataAdapter.Fill(oDataset)

            oRtnDataSet = oDataset
            Return 0
        Catch ex As Exception
            sRtnErr = ex.Message
            Return -1
        Finally
            ' >>> SR#007748, 2010-03-26
            If c_bIsInTransaction = False Then
                c_oConnection.Close()
            End If
            ' <<< SR#007748
        End Try
    End Function

    '-------------------------------------------------
    '>>> SR#015233, 2012-08-01
    '-------------------------------------------------
    Public Function ProcessSqlHANA(ByVal sSQL As String, ByVal bInTransaction As Boolean, ByRef oRtnDataSet As DataSet, ByRef sRtnErr As String) As Long
        ' Runs sSQL unchanged on HANACmd and fills a new DataSet through a provider adapter, with
        ' the same open and schema steps as the other HANA calls.
        Dim oSQLCommand
        Dim oDataset As New DataSet
        Dim oHANADataAdapter
        Dim iProviderCode As Integer

        Try
            oHANADataAdapter = HANAProvider.GetNewHANADataAdapter(iProviderCode, sRtnErr)
            If c_bIsInTransaction = False Then
                If Not HANAConn.State = ConnectionState.Open Then
                    HANAConn.Open()
                End If
                oSQLCommand = HANAProvider.GetNewHANACommand(iProviderCode, sRtnErr)
                oSQLCommand.Connection = HANAConn
                oSQLCommand.CommandText = "Set Schema """ + Replace(sHANADB, """", """""") + """"
                oSQLCommand.ExecuteNonQuery()
            End If

            If HANACmd Is Nothing Then HANACmd = HANAProvider.GetNewHANACommand(iProviderCode, sRtnErr)
            HANACmd.Connection = HANAConn
            HANACmd.CommandText = sSQL
            If bInTransaction Then
                HANACmd.Transaction = HANATrans
            End If
            oHANADataAdapter.SelectCommand = HANACmd
            oDataset = New DataSet
            oHANADataAdapter.Fill(oDataset)

            oRtnDataSet = oDataset
            Return 0
        Catch ex As Exception
            sRtnErr = ex.Message
            Return -1
        Finally
            ' >>> SR#007748, 2010-03-26
            If c_bIsInTransaction = False Then
                c_oConnection.Close()
            End If
            ' <<< SR#007748
        End Try
    End Function
    '-------------------------------------------------
    '<<< SR#015233, 2012-08-01
    '-------------------------------------------------

    Public Function GetOneValue(ByVal sSQL As String) As String
        ' Returns the first column of the first row as text, or Nothing when the result is
        ' Nothing. Any exception also gives Nothing, because both catch blocks swallow it and the
        ' function then ends without a Return. It runs no Set Schema step, unlike the Process
        ' methods.
        Try
            c_oConnection.Open()

            Dim bIsWinAuth As Boolean = SQLControl.bWinAuth

            c_oCommandObject.CommandText = sSQL
            c_oCommandObject.Connection = c_oConnection

            If IsNothing(c_oCommandObject.ExecuteScalar()) Then
                Return Nothing
            Else
                Return c_oCommandObject.ExecuteScalar().ToString()
            End If

        Catch SQLexc As SqlException
            ' No rows found etc.
            ' Nothing to report here, just let the function return nothing
        Catch exc As Exception
            ' Catch all
        Finally
            ' >>> SR#007748, 2010-03-26
            If c_bIsInTransaction = False Then
                c_oConnection.Close()
            End If
            ' <<< SR#007748
        End Try
    End Function

    ''' <summary>
    ''' Opens the ODBC connection if it is closed and begins c_oSql_Trans on it; ODBC Process calls
    ''' join it only when passed bInTransaction = True. Returns 0 on success, since the Try path has
    ''' no Return and an Integer function then gives 0, or -1 with the prefixed message.
    ''' </summary>
    Friend Function BeginSqlTransaction(ByRef sRtnErrMsg As String) As Integer
        Try
            'check connection state before attempting to Open
            If c_oConnection.State = ConnectionState.Closed Then
                c_oConnection.Open()
            End If

            'create transaction   
            c_oSql_Trans = c_oConnection.BeginTransaction
        Catch ex As Exception
            sRtnErrMsg = "BeginSqlTransaction" + ex.Message
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Commits c_oSql_Trans if one was begun and does nothing otherwise. The return value is 0 on
    ''' every path, failures included, so callers learn of a failed commit only from sRtnErrMsg.
    ''' </summary>
    Friend Function CommitSqlTransaction(ByRef sRtnErrMsg As String) As Integer
        Try
            'check that a transaction exists before committing
            If IsNothing(c_oSql_Trans) = False Then
                'commit sql transaction
                c_oSql_Trans.Commit()
            End If
        Catch ex As Exception
            sRtnErrMsg = "CommitSqlTransaction" + ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Rolls back c_oSql_Trans if one was begun; as with the commit, the return value is always 0
    ''' and a failure shows only in sRtnErrMsg.
    ''' </summary>
    Friend Function RollbackSqlTransaction(ByRef sRtnErrMsg As String) As Integer
        Try
            'check that a transaction exists before rolling back
            If IsNothing(c_oSql_Trans) = False Then
                'rollback sql transaction
                c_oSql_Trans.Rollback()
            End If

        Catch ex As Exception
            sRtnErrMsg = "RollbackSqlTransaction" + ex.Message
        End Try
    End Function

    '-------------------------------------------------
    '>>> SR#015233, 2012-08-01
    '-------------------------------------------------
    Friend Function CommitSqlTransactionHANA(ByRef sRtnErrMsg As String) As Integer
        ' Same rules as CommitSqlTransaction, applied to the HANA transaction started by
        ' OpenFenbenexConnection.
        Try
            'check that a transaction exists before committing
            If Not IsNothing(HANATrans) Then
                'commit sql transaction
                HANATrans.Commit()
            End If
        Catch ex As Exception
            sRtnErrMsg = "CommitSqlTransaction" + ex.Message
        End Try
    End Function

    Friend Function RollbackSqlTransactionHANA(ByRef sRtnErrMsg As String) As Integer
        ' Same rules as RollbackSqlTransaction, applied to the HANA transaction started by
        ' OpenFenbenexConnection.
        Try
            'check that a transaction exists before rolling back
            If Not IsNothing(HANATrans) Then
                'rollback sql transaction
                HANATrans.Rollback()
            End If

        Catch ex As Exception
            sRtnErrMsg = "RollbackSqlTransaction" + ex.Message
        End Try
    End Function
    '-------------------------------------------------
    '<<< SR#015233, 2012-08-01
    '-------------------------------------------------

    Public Function SqlTransactionInUse(ByRef sRtnErrMsg As String) As Boolean
        ' Answers whether c_oSql_Trans is live. It gives False with the preset message when none
        ' was begun or its Connection is Nothing, which counts as ended, and True with an empty
        ' message otherwise. An exception while checking also gives True, with the error text in
        ' sRtnErrMsg.
        sRtnErrMsg = "SQL transaction has not been started"
        Try
            If c_oSql_Trans Is Nothing Then
                'SQL transaction not started
                Return False
            ElseIf c_oSql_Trans.Connection Is DBNull.Value Then
                'SQL transaction not started
                Return False
            ElseIf c_oSql_Trans.Connection Is Nothing Then
                'SQL transaction has ended transaction
                Return False
            Else
                'SQL transaction started
                sRtnErrMsg = ""
                Return True
            End If
        Catch ex As Exception
            sRtnErrMsg = "Error Checking for open SQL Transaction:" + ex.Message
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Prepares the HANA connection for a run of calls. If it is not open, it is made, given
    ''' c_sConnString, opened and set to the schema; an already open connection is used as it is.
    ''' With bStartSqlTrasactionWrapper it begins HANATrans and sets c_bIsInTransaction, after which
    ''' the Process methods skip their own open, schema and close steps until CloseConnection clears
    ''' the flag. Returns 0, or -1 with the message.
    ''' </summary>
    Public Function OpenFenbenexConnection(ByVal bStartSqlTrasactionWrapper As Boolean, ByRef sRtnErrMsg As String) As Integer
        Dim HANAProviderCode As Integer
        Dim oSQLCommand
        Try
            sRtnErrMsg = ""
            ' Cleared first and set to True only after BeginTransaction succeeds, so a failed open
            ' or a call without a wrapper never leaves the flag set.
            c_bIsInTransaction = False

            'check status of connection and open if necessary
            If Not HANAConn.State = ConnectionState.Open Then
                If (HANAConn Is Nothing) Then HANAConn = HANAProvider.GetNewHANAConnection(HANAProviderCode, sRtnErrMsg)
                HANAConn.ConnectionString = c_sConnString
                HANAConn.Open()
                oSQLCommand = HANAProvider.GetNewHANACommand(HANAProviderCode, sRtnErrMsg)
                oSQLCommand.Connection = HANAConn
                oSQLCommand.CommandText = "Set Schema """ + Replace(sHANADB, """", """""") + """"
                oSQLCommand.ExecuteNonQuery()
            End If
            ' Only HANAConn gets a wrapper transaction; the ODBC methods also see the flag,
            ' though, and stop opening and closing c_oConnection while it is set.
            If bStartSqlTrasactionWrapper Then
                'set transaction started setting in case requested
                HANATrans = HANAConn.BeginTransaction
                c_bIsInTransaction = True
            End If

            Return 0
        Catch ex As Exception
            sRtnErrMsg = ex.Message
            c_bOpenWysisConnectionCalled = False
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Ends a run begun by OpenFenbenexConnection: it closes and disposes the ODBC connection,
    ''' closes the HANA connection and clears both flags. It neither commits nor rolls back, so
    ''' CommitSqlTransactionHANA or RollbackSqlTransactionHANA must come first. Returns 0, or -1 if
    ''' a step throws, in which case the flags keep their earlier values.
    ''' </summary>
    Public Function CloseConnection() As Integer
        Try
            If c_oConnection.State = ConnectionState.Open Then
                c_oConnection.Close()
            End If

            c_oConnection.Dispose()
            ' The HANA connection is closed too, so that the next OpenFenbenexConnection opens it
            ' again on the schema then given (ConnectionString), not on the last one.
            If HANAConn IsNot Nothing AndAlso HANAConn.State = ConnectionState.Open Then HANAConn.Close()

            c_bOpenWysisConnectionCalled = False
            c_bIsInTransaction = False
        Catch ex As Exception
            Return -1
        End Try

        Return 0
    End Function
End Class
