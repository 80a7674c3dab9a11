' Runs queries for SQL Server, HANA and SAP and turns parameterised SqlCommands into literal SQL
' text for paths that take only a SQL string. Transactional work uses g_oSQLConnection with
' g_oSQLTransaction (or the HANA pair). Other reads use g_oSQLConnection2 (or g_oHANAConnection2),
' which is closed after each call unless c_bLeaveNonTrxConnectionOpen is set. A transaction must
' already be open before a call passes bInTransaction; SqlTransactionInUse checks this. Dispose
' releases the shared HANA and SQL Server objects.
Imports System.Data.SqlClient
Imports Fenbenex.AllSystem.TrxEnums
Imports Fenbenex.Common


Partial Public Class cSqlProcessor
    Implements IDisposable

#Region "Variables Declaration"
    ''' <summary>
    ''' Applied as CommandTimeout, which ADO.NET reads in seconds.
    ''' </summary>
    Private c_iDefaultTimeout As Short = 30
    Private c_bIsTimeOutAssigned As Boolean = False
    Private c_oDataReader As cReader = New cReader
    Private c_eDatabaseType As DatabaseType = DatabaseType.CompanyData

    ''' <summary>
    ''' Connection for reads made outside a transaction. It is reused across calls and closed in
    ''' GetAttachment's Finally unless c_bLeaveNonTrxConnectionOpen is True.
    ''' </summary>
    Private g_oSQLConnection2 As SqlConnection = New SqlConnection
    Private g_oSQLConnection As SqlConnection = New SqlConnection

    Private g_sSAPServer As String = ""
    Private g_sSAPCompanyDB As String = ""
    Private g_sSAPUserName As String = ""
    Private g_sSAPPassword As String = ""

    Private c_oHANAConnectionString As String = ""
    Private g_oHANACurrentDatabase As String = ""

    Private g_oSQLMacLockConnection As SqlConnection = New SqlConnection
    ''' <summary>
    ''' When True, g_oSQLConnection2 stays open between calls, so a READ UNCOMMITTED isolation level
    ''' set when it opens carries over to later commands on that session.
    ''' </summary>
    Private c_bLeaveNonTrxConnectionOpen As Boolean = False

    Private c_oCommon As TrxCommon = New TrxCommon

    Private c_bReadUncommitted As Boolean = False

    ''' <summary>
    ''' Holds the server error number from the last SqlException caught, so a caller can tell why a
    ''' -1 was returned.
    ''' </summary>
    Private c_iSQLErrorNumber As Integer = 0

    Private c_sCurrentConnString As String = ""
    Private c_sNewDatabase As String = ""
    Private c_sIsNull As String = "isnull"
    Private c_sWITHNOLOCK As String = "WITH(NOLOCK)"


#End Region


    ''' <summary>
    ''' Builds literal SQL by replacing each parameter name in the command text with its value. Text
    ''' and date types are always quoted. Numeric types are written bare when TryGetNumericValue
    ''' accepts them, and quoted otherwise.
    ''' </summary>
    Private Function SAPTransposeCMDtoSQL(CMD As SqlClient.SqlCommand, ByRef sSQL As String, ByRef sRtnErr As String) As Integer
        Dim iRtnErr As Integer
        Dim sValue As String = ""
        Dim sName As String = ""
        sSQL = CMD.CommandText

        Dim iDataType As SqlDbType
        ' Longest names are replaced first so a short name cannot eat part of a longer one. With
        ' @Id and @IdList, replacing @Id first would turn "@IdList" into "5List".
        For Each oPar As SqlParameter In CMD.Parameters.Cast(Of SqlParameter)().OrderByDescending(Function(p) p.ParameterName.Length)
            sName = oPar.ParameterName
            ' Single quotes are doubled so a quoted value cannot end the string literal early; for
            ' example, O'Brien becomes 'O''Brien'.
            sValue = oPar.Value.ToString.Replace("'", "''")
            iDataType = oPar.SqlDbType
            Select Case iDataType

                'to be used with In-line sql string with datatype is char,date,image
                Case SqlDbType.Char, SqlDbType.DateTime, SqlDbType.Image, SqlDbType.NChar, SqlDbType.NText, SqlDbType.NVarChar,
                         SqlDbType.UniqueIdentifier, SqlDbType.SmallDateTime, SqlDbType.Text,
                         SqlDbType.VarBinary, SqlDbType.VarChar, SqlDbType.Xml,
                         SqlDbType.Date, SqlDbType.Time, SqlDbType.DateTime2

                    ' The value is the parameter's ToString output, so dates appear in the format
                    ' of the current culture.
                    sSQL = sSQL.Replace(sName, "'" + sValue + "'")

                    'to be used with In-line sql string with datatype is decimal,'int,money, etc..
                Case SqlDbType.BigInt, SqlDbType.Bit, SqlDbType.Decimal, SqlDbType.Float, SqlDbType.Int, SqlDbType.Money,
                         SqlDbType.Real, SqlDbType.SmallInt, SqlDbType.SmallMoney, SqlDbType.Timestamp, SqlDbType.TinyInt,
                         SqlDbType.Udt, SqlDbType.Variant, SqlDbType.Structured, SqlDbType.Binary, SqlDbType.DateTimeOffset
                    Dim oNumeric As Object = Nothing
                    If TryGetNumericValue(oPar.Value, oNumeric) Then
                        sSQL = sSQL.Replace(sName, Convert.ToString(oNumeric))
                    Else
                        sSQL = sSQL.Replace(sName, "'" + sValue + "'")
                    End If

            End Select
        Next

        Return iRtnErr
    End Function

    ''' <summary>
    ''' Reports whether a value can be written unquoted into SQL. Nothing and DBNull count as
    ''' numeric and come back as NULL. A numeric string comes back in invariant form, so "1e3"
    ''' becomes "1000".
    ''' </summary>
    Private Shared Function TryGetNumericValue(ByVal oValue As Object, ByRef oNumeric As Object) As Boolean
        ' A missing value becomes the SQL keyword NULL, written unquoted by both callers.
        If oValue Is Nothing OrElse TypeOf oValue Is DBNull Then
            oNumeric = "NULL"
            Return True
        End If

        Select Case Type.GetTypeCode(oValue.GetType())
            Case TypeCode.Boolean
                ' SQL Server bit columns take 1 and 0, not True and False.
                oNumeric = If(CBool(oValue), "1", "0")
                Return True
            Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32,
                     TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                ' The invariant culture keeps the decimal separator as a dot, so 2.5 is never
                ' written as 2,5 under a comma culture.
                oNumeric = Convert.ToString(oValue, System.Globalization.CultureInfo.InvariantCulture)
                Return True
            Case TypeCode.String
                Dim dValue As Decimal
                ' A string parameter on a numeric column counts as numeric only if it parses. For
                ' example, "12.50" gives "12.50", while "abc" falls through and returns False, so
                ' the caller quotes it.
                If Decimal.TryParse(CStr(oValue), System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, dValue) Then
                    oNumeric = dValue.ToString(System.Globalization.CultureInfo.InvariantCulture)
                    Return True
                End If
        End Select

        oNumeric = Nothing
        Return False
    End Function
    ''' <summary>
    ''' Runs a query through an SAP recordset and returns the first field of the current row in
    ''' oObject. It returns 0 on success, or -1 with the exception message in sRtnErr.
    ''' </summary>
    Private Function SAPReturnSingleValue(ByVal sSQL As String, ByRef oObject As Object, ByRef sRtnErr As String) As Integer
        Dim iRtnCode As Integer

        Try
            iRtnCode = SAPConnect(sRtnErr)

            Dim rs As SAPbobsCOM.Recordset
            ' g_oSAPCompany must be connected by SAPConnect before a recordset can be created from
            ' it.
            rs = g_oSAPCompany.GetBusinessObject(SAPbobsCOM.BoObjectTypes.BoRecordset)
            rs.DoQuery(sSQL)

            oObject = rs.Fields.Item(0).Value

            sRtnErr = ""
            iRtnCode = 0
        Catch ex As Exception
            sRtnErr = ex.Message
            iRtnCode = -1
        End Try

        Return iRtnCode
    End Function

    ''' <summary>
    ''' Reads one attachment value with a scalar query. HANA and SAP store the attachment as a
    ''' Base64 string and decode it here; other SQL Server systems return the bytes as they are. It
    ''' returns 0 on success or -1 with a message.
    ''' </summary>
    Public Function GetAttachment(ByVal sSqlStatement As String, ByVal bInTransaction As Boolean, bIsSAP As Boolean, ByRef oRtnAttachment() As Byte, ByRef sRtnErrMsg As String) As Integer

        Dim iRtnCode As Integer
        Dim sSQL As String = ""
        Dim sTempData As String = ""
        Dim oResult As Object
        Dim oSqlCmd As New SqlCommand
        Dim sQuery As String = ""

        Try
            If SystemType = SystemType.HANA Then
                Dim oCommand As Object

                oCommand = HANAProvider.GetNewHANACommand(iRtnCode, sRtnErrMsg)
                If iRtnCode <> 0 Then Return iRtnCode

                If bInTransaction Then
                    oCommand.Connection = g_oHANAConnection
                    oCommand.Transaction = g_oHANATransaction
                Else
                    ' The connection string can only be set while the connection is closed, so a
                    ' connection that is already open keeps its current string.
                    If g_oHANAConnection2.State = ConnectionState.Closed Then
                        g_oHANAConnection2.ConnectionString = c_sCurrentConnString
                    End If

                    oCommand.Connection = g_oHANAConnection2
                End If

                If oCommand.Connection.State <> ConnectionState.Open Then
                    oCommand.Connection.Open()
                End If

                oCommand.CommandText = sSqlStatement
                oCommand.CommandTimeout = c_iDefaultTimeout


                oResult = oCommand.ExecuteScalar
                ' A DBNull result becomes an empty string, which FromBase64String turns into an
                ' empty byte array.
                sTempData = If(IsDBNull(oResult), "", oResult)

                oRtnAttachment = System.Convert.FromBase64String(sTempData)
            Else
                GetTimeoutValue()

                If bInTransaction Then
                    ' A transactional read needs an open transaction, so without one the call
                    ' fails early with SqlTransactionInUse's message.
                    If Not SqlTransactionInUse(sRtnErrMsg) Then
                        Return -1
                    End If
                    oSqlCmd.Connection = g_oSQLConnection
                    oSqlCmd.Transaction = g_oSQLTransaction
                Else
                    oSqlCmd.Connection = g_oSQLConnection2
                End If

                If oSqlCmd.Connection.State <> ConnectionState.Open Then
                    oSqlCmd.Connection.Open()

                    ' The isolation level is set only when the connection is first opened and kept
                    ' open. That session then reads uncommitted rows for as long as it stays open.
                    If c_bReadUncommitted And c_bLeaveNonTrxConnectionOpen Then
                        Dim sQuery2 As String = "set transaction isolation level READ UNCOMMITTED"
                        Dim oCmd As New SqlClient.SqlCommand(sQuery2)

                        oCmd.Connection = g_oSQLConnection2
                        oCmd.ExecuteNonQuery()
                    End If
                End If

                oSqlCmd.CommandText = sSqlStatement
                oSqlCmd.CommandTimeout = c_iDefaultTimeout

                If SystemType = SystemType.SAP Then
                    oResult = oSqlCmd.ExecuteScalar
                    sTempData = If(IsDBNull(oResult), "", oResult)
                    oRtnAttachment = System.Convert.FromBase64String(sTempData)
                Else
                    oRtnAttachment = oSqlCmd.ExecuteScalar
                End If
            End If

        Catch ex As SqlException
            ' A SqlException keeps its server number in c_iSQLErrorNumber. Any other exception
            ' only sets the message.
            c_iSQLErrorNumber = ex.Number
            sRtnErrMsg = "ReturnValues :" + ex.Message
            iRtnCode = -1

        Catch ex As Exception
            sRtnErrMsg = "GetAttachment:" + ex.Message
            iRtnCode = -1

        Finally
            ' The transaction connection is never closed here, because the transaction that owns
            ' it may still be running.
            If Not bInTransaction AndAlso Not c_bLeaveNonTrxConnectionOpen Then g_oSQLConnection2.Close()

        End Try

        Return iRtnCode
    End Function

    ''' <summary>
    ''' Only records which database this instance serves. Any value other than Maclock or Fenbenex
    ''' maps to CompanyData.
    ''' </summary>
    Public Sub New(eDatabase As DatabaseType)
        MyBase.New()

        'Note: Above only creates instance. No database connection at this point

        Select Case eDatabase
            Case DatabaseType.Maclock
                c_eDatabaseType = DatabaseType.Maclock
            Case DatabaseType.Fenbenex
                c_eDatabaseType = DatabaseType.Fenbenex
            Case Else
                c_eDatabaseType = DatabaseType.CompanyData
        End Select
    End Sub

    ''' <summary>
    ''' Reports whether a HANA or SQL Server transaction (chosen by SystemType) is open with a live
    ''' connection. When it returns False, sRtnErrMsg keeps the "not been started" text. On an
    ''' exception it returns True with the error text in sRtnErrMsg, so callers that only test for
    ''' False carry on.
    ''' </summary>
    Public Function SqlTransactionInUse(ByRef sRtnErrMsg As String) As Boolean

        Dim bRtnStatus As Boolean = False

        SqlTransactionInUse = False
        sRtnErrMsg = "SQL transaction has not been started"

        Try
            If SystemType = SystemType.HANA Then
                If Not g_oHANATransaction Is Nothing Then
                    ' A transaction is in use only when both the transaction object and its
                    ' Connection exist. A committed or rolled-back transaction has no Connection,
                    ' so it counts as not in use.
                    If g_oHANATransaction.Connection Is DBNull.Value Then
                        SqlTransactionInUse = False
                    Else
                        If g_oHANATransaction.Connection Is Nothing Then
                            SqlTransactionInUse = False
                        Else
                            sRtnErrMsg = ""
                            SqlTransactionInUse = True
                        End If
                    End If
                Else
                    SqlTransactionInUse = False
                End If
            Else
                If Not g_oSQLTransaction Is Nothing Then
                    If g_oSQLTransaction.Connection Is DBNull.Value Then
                        SqlTransactionInUse = False
                    Else
                        If g_oSQLTransaction.Connection Is Nothing Then
                            SqlTransactionInUse = False
                        Else
                            sRtnErrMsg = ""
                            SqlTransactionInUse = True
                        End If
                    End If
                Else
                    SqlTransactionInUse = False
                End If
            End If

        Catch ex As Exception
            sRtnErrMsg = "Error Checking for open SQL Transaction:" & ex.Message
            SqlTransactionInUse = True
        End Try
    End Function
    ''' <summary>
    ''' Same check as SqlTransactionInUse, but the HANA or SQL Server branch is chosen by SAPDBType
    ''' instead of SystemType.
    ''' </summary>
    Public Function SAPSqlTransactionInUse(ByRef sRtnErrMsg As String) As Boolean

        Dim bRtnStatus As Boolean = False

        SAPSqlTransactionInUse = False
        sRtnErrMsg = "SQL transaction has not been started"

        Try
            If SAPDBType = SAPDBType.HANA Then
                If Not g_oHANATransaction Is Nothing Then
                    If g_oHANATransaction.Connection Is DBNull.Value Then
                        SAPSqlTransactionInUse = False
                    Else
                        If g_oHANATransaction.Connection Is Nothing Then
                            SAPSqlTransactionInUse = False
                        Else
                            sRtnErrMsg = ""
                            SAPSqlTransactionInUse = True
                        End If
                    End If
                Else
                    SAPSqlTransactionInUse = False
                End If
            Else
                If Not g_oSQLTransaction Is Nothing Then
                    If g_oSQLTransaction.Connection Is DBNull.Value Then
                        SAPSqlTransactionInUse = False
                    Else
                        If g_oSQLTransaction.Connection Is Nothing Then
                            SAPSqlTransactionInUse = False
                        Else
                            sRtnErrMsg = ""
                            SAPSqlTransactionInUse = True
                        End If
                    End If
                Else
                    SAPSqlTransactionInUse = False
                End If
            End If

        Catch ex As Exception
            sRtnErrMsg = "Error Checking for open SQL Transaction:" & ex.Message
            SAPSqlTransactionInUse = True
        End Try
    End Function
    ''' <summary>
    ''' Turns a parameterised command into a single SQL string for SAP's DoQuery. Each parameter
    ''' name becomes a {n} placeholder, quoted or bare, and String.Format then fills in the
    ''' collected values. It returns 0 with sDoQuerySQL set, or -1 with an empty string and the
    ''' error text.
    ''' </summary>
    Public Function BuildDOQueryFromSQLCommand(oSQLCommand As SqlClient.SqlCommand, ByRef sDoQuerySQL As String, ByRef sRtnErrMsg As String) As Integer
        Dim iRtnCode As Integer = 0

        Dim iParIdx As Integer = -1
        Dim oParameters As System.Collections.Generic.List(Of Object) = Nothing
        Dim sSQLStatement As String = ""

        sDoQuerySQL = ""

        Try
            ' Ensure the query contains data
            If oSQLCommand Is Nothing OrElse String.IsNullOrWhiteSpace(oSQLCommand.CommandText) Then
                ' A null or empty command returns 0 with an empty sDoQuerySQL, not an error.
                Return iRtnCode
            End If

            sSQLStatement = oSQLCommand.CommandText

            ' If the query has parameters
            If oSQLCommand.Parameters.Count > 0 Then
                oParameters = New System.Collections.Generic.List(Of Object)

                ' Process each parameter
                For Each oPar As SqlParameter In oSQLCommand.Parameters.Cast(Of SqlParameter)().OrderByDescending(Function(p) p.ParameterName.Length)
                    iParIdx += 1

                    Dim sParameterName As String = ""
                    Dim oValue As Object = oPar.Value

                    Select Case oPar.SqlDbType
                        Case SqlDbType.BigInt, SqlDbType.Bit, SqlDbType.Decimal, SqlDbType.Float, SqlDbType.Int, SqlDbType.Money,
                                SqlDbType.Real, SqlDbType.SmallInt, SqlDbType.SmallMoney, SqlDbType.TinyInt
                            Dim oNumeric As Object = Nothing
                            If TryGetNumericValue(oValue, oNumeric) Then
                                ' Example: for "A=@A AND B=@B", with @A an Int of 5 and @B an
                                ' NVarChar of O'Brien, the result is "A=5 AND B='O''Brien'".
                                sParameterName = "{" & iParIdx & "}"
                                oValue = oNumeric
                            Else
                                sParameterName = "'{" & iParIdx & "}'"
                                ' A value on a numeric column that is not numeric is written as
                                ' quoted text, so the statement still parses.
                                oValue = Convert.ToString(oValue)
                            End If

                        Case SqlDbType.Char, SqlDbType.DateTime, SqlDbType.Image, SqlDbType.NChar, SqlDbType.NText, SqlDbType.NVarChar,
                                 SqlDbType.UniqueIdentifier, SqlDbType.SmallDateTime, SqlDbType.Text, SqlDbType.Timestamp,
                                 SqlDbType.VarBinary, SqlDbType.VarChar, SqlDbType.Variant, SqlDbType.Xml, SqlDbType.Udt, SqlDbType.Structured,
                                 SqlDbType.Date, SqlDbType.Time, SqlDbType.DateTime2, SqlDbType.DateTimeOffset
                            sParameterName = "'{" & iParIdx & "}'"

                        Case Else
                            sParameterName = "'{" & iParIdx & "}'"

                    End Select

                    ' Quotes are doubled only for string values inside quoted placeholders. Other
                    ' values, such as dates, are formatted by String.Format in the current
                    ' culture.
                    If sParameterName.StartsWith("'") AndAlso TypeOf oValue Is String Then
                        oValue = CStr(oValue).Replace("'", "''")
                    End If

                    oParameters.Add(oValue)
                    sSQLStatement = sSQLStatement.Replace(oPar.ParameterName, sParameterName)
                Next

                ' Braces already in the command text are read as format items too. A literal { or
                ' } makes Format throw, which ends in the Catch with -1.
                sDoQuerySQL = String.Format(sSQLStatement, oParameters.ToArray)

            Else
                sDoQuerySQL = sSQLStatement
            End If

        Catch ex As Exception
            sDoQuerySQL = ""
            sRtnErrMsg = ex.Message
            iRtnCode = -1

        End Try

        Return iRtnCode
    End Function


#Region "IDisposable Support"
    Private disposedValue As Boolean = False ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Release runs once. Later calls skip it because disposedValue is set below.
        If Not Me.disposedValue Then

            ' Each HANA and SQL Server object is released in its own Try, so a failure closing one
            ' does not stop the others from being released. The errors are discarded.
            Try
                If g_oHANATransaction IsNot Nothing Then
                    g_oHANATransaction.Dispose()
                End If

            Catch ex As Exception

            End Try

            Try
                If g_oHANAConnection IsNot Nothing Then
                    g_oHANAConnection.Close()
                    g_oHANAConnection.Dispose()
                End If

            Catch ex As Exception

            End Try

            Try
                If g_oHANAConnection2 IsNot Nothing Then
                    g_oHANAConnection2.Close()
                    g_oHANAConnection2.Dispose()
                End If

            Catch ex As Exception

            End Try

            Try
                If g_oSQLConnection2 IsNot Nothing Then
                    g_oSQLConnection2.Dispose()
                End If

            Catch ex As Exception

            End Try

            Try
                If g_oSQLMacLockConnection IsNot Nothing Then
                    g_oSQLMacLockConnection.Dispose()
                End If

            Catch ex As Exception

            End Try

        End If
        ' The flag is set whether or not any release step failed, so a second Dispose never
        ' retries.
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        ' Tells the garbage collector not to run a finalizer for this instance, since its
        ' resources have already been released.
        GC.SuppressFinalize(Me)
    End Sub

#End Region
End Class
