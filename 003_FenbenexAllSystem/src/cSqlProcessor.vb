' Wraps a SQL Server or HANA database connection for COM callers. It holds a primary connection, a
' secondary connection built from the primary's connection string, and the open transaction for
' either backend. Setting SystemType switches the dialect tokens that callers splice into SQL
' text: the null function, the length function, the boolean type, the lock hint and the database
' prefix. SystemType must therefore be set before those properties are read. The timeout helpers
' read a settings table through the secondary connection and close it afterwards. The transaction
' members work on the primary connection and report failures through a ByRef message instead of
' throwing.
<ComClass(cSqlProcessor.ClassId, cSqlProcessor.InterfaceId, cSqlProcessor.EventsId)>
Partial Public Class cSqlProcessor
    Implements IDisposable

#Region "COM GUIDs"
    ''' <summary>
    ''' These three GUIDs are the COM class, interface and event identities given to ComClass, so
    ''' changing any of them breaks clients registered against the old values.
    ''' </summary>
    Public Const ClassId As String = "d12d99b7-14f1-4264-b653-a8f7d7366c96"
    Public Const InterfaceId As String = "fbaee25a-c00c-4d75-8059-94a42a21fdd4"
    Public Const EventsId As String = "ca91e176-1445-4c19-845e-9e70a292d149"
#End Region

#Region "Class Members"

    ''' <summary>
    ''' Transaction on the primary SQL Server connection, used by commit and rollback whenever the
    ''' system type is not HANA.
    ''' </summary>
    Private g_oSQLTransaction As System.Data.SqlClient.SqlTransaction

    Private g_oSAPCompany As SAPbobsCOM.Company

	''' <summary>
	''' These are two separate switches. The transaction members pick the backend from
	''' g_eSystemType, while GetSAPTimeoutValue picks it from g_oSAPDBType, so a HANA setup needs
	''' both set consistently.
	''' </summary>
	Private g_eSystemType As TrxEnums.SystemType
	Private g_oSAPDBType As TrxEnums.SAPDBType
    ''' <summary>
    ''' HANA objects are typed as Object and used late-bound. The second connection is created by
    ''' the HANAConnection setter and is opened and closed by GetSAPTimeoutValue.
    ''' </summary>
    Private g_oHANAConnection As Object
    Private g_oHANAConnection2 As Object
    Private g_oHANATransaction As Object

    ''' <summary>
    ''' These defaults match the non-HANA branch of the SystemType setter, so an instance whose
    ''' SystemType is never assigned emits SQL Server syntax. _BIT stays empty until SystemType is
    ''' set.
    ''' </summary>
    Private _WISYSDB As String = "FENBENEX.dbo"
    Private _LENGTH As String = "len"
    Private _BIT As String

#End Region
#Region "public Properties"
    ''' <summary>
    ''' A value stored here is overwritten by the next SystemType assignment, so set it after
    ''' SystemType if it must differ.
    ''' </summary>
    Public Property WISYSDB() As String
        Get
            Return _WISYSDB
        End Get
        Set(value As String)
            _WISYSDB = value
        End Set
    End Property

    Public Property LENGTH() As String
        Get
            Return _LENGTH
        End Get
        Set(value As String)
            _LENGTH = value
        End Set
    End Property

    Public Property BIT() As String
        Get
            Return _BIT
        End Get
        Set(value As String)
            _BIT = value
        End Set
    End Property
    Public ReadOnly Property ISNULL() As String
        Get
            Return c_sIsNull
        End Get
    End Property

    Public ReadOnly Property WITHNOLOCK() As String
        Get
            Return c_sWITHNOLOCK
        End Get
    End Property
    Public Property SAPDBType() As TrxEnums.SAPDBType
        Get
            SAPDBType = g_oSAPDBType
        End Get
        Set(ByVal rhs As TrxEnums.SAPDBType)
            g_oSAPDBType = rhs
        End Set
    End Property

    Public Property SAPCompany() As SAPbobsCOM.Company
        Get
            Return g_oSAPCompany
        End Get
        Set(ByVal value As SAPbobsCOM.Company)
            g_oSAPCompany = value
        End Set
    End Property

    Public Property HANACurrentDatabase() As String
        Get
            Return g_oHANACurrentDatabase
        End Get
        Set(ByVal rhs As String)
            g_oHANACurrentDatabase = rhs
        End Set
    End Property

    Public Property SystemType() As TrxEnums.SystemType
        Get
            Return g_eSystemType
        End Get
        Set(ByVal value As TrxEnums.SystemType)
            ' Assigning any value other than HANA selects the SQL Server tokens. For example, HANA
            ' gives an empty lock hint, so text built as "from T " & WITHNOLOCK still parses on
            ' both backends.
            g_eSystemType = value
            If g_eSystemType = TrxEnums.SystemType.HANA Then
                c_sIsNull = "ifnull"
                WISYSDB = "FENBENEX"
                LENGTH = "length"
                c_sWITHNOLOCK = ""
                BIT = "boolean"
            Else
                c_sIsNull = "isnull"
                WISYSDB = "FENBENEX.dbo"
                LENGTH = "len"
                c_sWITHNOLOCK = "WITH(NOLOCK)"
                BIT = "bit"

            End If

        End Set
    End Property

    Public Property SAPServer() As String
        Get
            Return g_sSAPServer
        End Get
        Set(ByVal rhs As String)
            g_sSAPServer = rhs
        End Set
    End Property

	Public Property SAPCompanyDB() As String
		Get
			Return g_sSAPCompanyDB
		End Get
		Set(ByVal rhs As String)
			g_sSAPCompanyDB = rhs
		End Set
	End Property

	Public Property SAPUserName() As String
		Get
			Return g_sSAPUserName
		End Get
		Set(ByVal rhs As String)
			g_sSAPUserName = rhs
		End Set
	End Property

    Public Property SAPPassword() As String
        Get
            Return g_sSAPPassword
        End Get
        Set(ByVal rhs As String)
            g_sSAPPassword = rhs
        End Set
    End Property
    Public Property HANAConnectionString() As String
        Get
            Return c_oHANAConnectionString
        End Get
        Set(ByVal rhs As String)
            c_oHANAConnectionString = rhs
        End Set
    End Property

    Public Property CurrentConnString() As String
        Get
            Return c_sCurrentConnString
        End Get
        Set(ByVal rhs As String)
            c_sCurrentConnString = rhs
        End Set
    End Property

    Public ReadOnly Property SQLErrorNumber() As Integer
        Get
            Return c_iSQLErrorNumber
        End Get
    End Property

    Public ReadOnly Property HasObjectNotFoundError() As Boolean
        Get
            Dim bHasError As Boolean
            ' True only when the last recorded error number is 208, which SQL Server raises for an
            ' invalid object name.
            If c_iSQLErrorNumber = 208 Then
                bHasError = True
            Else
                bHasError = False
            End If
            Return bHasError
        End Get
    End Property


#End Region

#Region "Initialize"

    ''' <summary>
    ''' Reads the timeout setting only once per instance, guarded by c_bIsTimeOutAssigned. It uses
    ''' the secondary connection so that the primary connection and any transaction on it are left
    ''' untouched.
    ''' </summary>
    Private Sub GetTimeoutValue()
        Dim lDefaultTimeout As Short = 30
        Dim sTimeout As String = ""
        If Not c_bIsTimeOutAssigned Then
            Dim oCommand As System.Data.SqlClient.SqlCommand
            ' The setting is read as a scalar into a String. A missing row returns Nothing, so the
            ' Trim below throws and the Catch applies the default.
            oCommand = New System.Data.SqlClient.SqlCommand("Select intValue from wssettings_sql where settinggroup = 'ws setup' and settingName = 'SQLTimeOut'")

            Try
                ' The secondary connection gets the current connection string only when it has
                ' none, so a string it already holds takes precedence.
                If g_oSQLConnection2.ConnectionString.Trim = "" Then
                    g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                End If
                If c_sCurrentConnString.Trim <> "" Then
                    oCommand.Connection = g_oSQLConnection2
                    If oCommand.Connection.State <> ConnectionState.Open Then
                        oCommand.Connection.Open()
                    End If
                    sTimeout = oCommand.ExecuteScalar()
                    ' Worked values: a stored 45 gives 45, while 0 or -5 fall back to 30. A
                    ' non-numeric value makes CInt throw, and the Catch then applies 30.
                    If sTimeout.Trim <> "" Then
                        c_iDefaultTimeout = CInt(sTimeout.Trim)
                        If c_iDefaultTimeout <= 0 Then
                            c_iDefaultTimeout = lDefaultTimeout
                        End If
                    Else
                        c_iDefaultTimeout = lDefaultTimeout
                    End If
                    ' The flag is set only on a successful read. The Catch clears it so that a
                    ' later call tries the lookup again.
                    c_bIsTimeOutAssigned = True
                End If
            Catch ex As Exception
                c_iDefaultTimeout = lDefaultTimeout
                c_bIsTimeOutAssigned = False
            Finally
                ' The Finally guarantees a positive timeout and always closes the secondary
                ' connection, even if the query failed.
                If c_iDefaultTimeout <= 0 Then
                    c_iDefaultTimeout = 30
                End If
                g_oSQLConnection2.Close()

            End Try

        End If
    End Sub
	''' <summary>
	''' Same once-only lookup as GetTimeoutValue, but the backend is chosen by g_oSAPDBType. The
	''' HANA command comes from the provider factory.
	''' </summary>
	Private Sub GetSAPTimeoutValue()
        Dim lDefaultTimeout As Short = 30
        Dim sTimeout As String = ""
		Dim sErrorMessage As String = ""
		Dim iReturnCode As Integer = 0
		If Not c_bIsTimeOutAssigned Then
			Try
				If g_oSAPDBType = TrxEnums.SAPDBType.SAPHANA Then
					Dim oCmd As Object
					oCmd = Fenbenex.Common.HANAProvider.GetNewHANACommand(iReturnCode, sErrorMessage)
                    oCmd.CommandText = "Select intValue from wssettings_sql where settinggroup = 'ws setup' and settingName = 'SQLTimeOut'"
                    ' Unlike the SQL Server branch, the HANA branch overwrites the secondary
                    ' connection string on every call.
                    g_oHANAConnection2.ConnectionString = c_sCurrentConnString
					If c_sCurrentConnString.Trim <> "" Then
                        oCmd.Connection = g_oHANAConnection2
                        If oCmd.Connection.State <> ConnectionState.Open Then
                            oCmd.Connection.Open()
						End If
                        sTimeout = oCmd.ExecuteScalar
					End If
				Else

                    Dim oCommand As System.Data.SqlClient.SqlCommand
                    oCommand = New System.Data.SqlClient.SqlCommand("Select intValue from wssettings_sql where settinggroup = 'ws setup' and settingName = 'SQLTimeOut'")

                    If g_oSQLConnection2.ConnectionString.Trim = "" Then
                        g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                    End If
					If c_sCurrentConnString.Trim <> "" Then
						oCommand.Connection = g_oSQLConnection2
						If oCommand.Connection.State <> ConnectionState.Open Then
							oCommand.Connection.Open()
                        End If
                        sTimeout = oCommand.ExecuteScalar
					End If
				End If


				' Both branches share this parsing. A blank value or a value of zero or below
				' falls back to 30, and a Nothing result throws into the Catch.
				If sTimeout.Trim <> "" Then
                    c_iDefaultTimeout = CInt(sTimeout.Trim)
					If c_iDefaultTimeout <= 0 Then
						c_iDefaultTimeout = lDefaultTimeout
                    End If
				Else
                    c_iDefaultTimeout = lDefaultTimeout
				End If
				c_bIsTimeOutAssigned = True
			Catch ex As Exception
                c_iDefaultTimeout = lDefaultTimeout
				c_bIsTimeOutAssigned = False
			Finally
                If c_iDefaultTimeout <= 0 Then
                    c_iDefaultTimeout = 30
                End If
                ' The connection closed here follows the same g_oSAPDBType choice as the query, so
                ' only the connection that was used gets closed.
                If g_oSAPDBType = TrxEnums.SAPDBType.SAPHANA Then
                    g_oHANAConnection2.Close()
                Else
                    g_oSQLConnection2.Close()
                End If
			End Try
        End If
    End Sub
    ''' <summary>
    ''' A write-only property with a parameter, set as
    ''' obj.LeaveNonTrxConnectionOpen(readUncommitted) = keepOpen, so both flags change together.
    ''' </summary>
    Public WriteOnly Property LeaveNonTrxConnectionOpen(ByVal bReadUncommitted As Boolean) As Boolean
        Set(ByVal value As Boolean)
            c_bLeaveNonTrxConnectionOpen = value
            c_bReadUncommitted = bReadUncommitted
        End Set
    End Property

    Public ReadOnly Property CurrentServerDate() As DateTime
        Get
            Dim dCurrentServerDate As DateTime
            ' This fallback is returned when ReturnSingleRow finds no row.
            dCurrentServerDate = #1/1/1753#
            Dim drRow As DataRow = Nothing
            Dim bRowFound As Boolean = False
            Dim sErrMsg As String = ""
            Dim sSQL As String = "select cast(getdate() as datetime)"
            If g_eSystemType = TrxEnums.SystemType.HANA Then
                sSQL = "SELECT CURRENT_DATE ""datetime"" FROM DUMMY"
            End If
            ReturnSingleRow(sSQL, False, drRow, bRowFound, sErrMsg)
            ' The row is read only when bRowFound comes back True.
            If bRowFound Then
                dCurrentServerDate = CType(drRow(0), DateTime)
            End If
            ' The round trip through ToShortDateString drops the time part, so a server value
            ' taken in the afternoon comes back as midnight of that day.
            CurrentServerDate = CType(dCurrentServerDate.ToShortDateString(), DateTime)
            Return CurrentServerDate
        End Get
    End Property

    Public ReadOnly Property CurrentServerTime() As DateTime
        Get
            Dim dCurrentServerTime As DateTime
            dCurrentServerTime = #1/1/1753#
            Dim drRow As DataRow = Nothing
            Dim bRowFound As Boolean = False
            Dim sErrMsg As String = ""
            Dim sSQL As String = "select cast(getdate() as datetime)"
            If g_eSystemType = TrxEnums.SystemType.HANA Then
                sSQL = "SELECT CURRENT_TIME ""datetime"" FROM DUMMY"
            End If
            ReturnSingleRow(sSQL, False, drRow, bRowFound, sErrMsg)
            ' The row is read only when bRowFound comes back True.
            If bRowFound Then
                ' HANA CURRENT_TIME comes back as a TimeSpan. Only whole hours, minutes and
                ' seconds are added to the base day, so 14:05:09.750 becomes 14:05:09.
                If g_eSystemType = TrxEnums.SystemType.HANA Then
                    dCurrentServerTime = DateSerial(1900, 1, 1)
                    Dim datetimeValue As TimeSpan = CType(drRow(0), TimeSpan)
                    dCurrentServerTime = dCurrentServerTime.AddHours(datetimeValue.Hours)
                    dCurrentServerTime = dCurrentServerTime.AddMinutes(datetimeValue.Minutes)
                    dCurrentServerTime = dCurrentServerTime.AddSeconds(datetimeValue.Seconds)
                Else
                    dCurrentServerTime = CType(drRow(0), DateTime)
                    ' The format string keeps milliseconds and moves the time onto the same fixed
                    ' day the HANA branch uses, so both backends return times that compare on a
                    ' common date.
                    dCurrentServerTime = CType(Format(dCurrentServerTime, "1/1/1900 HH:mm:ss.fff"), DateTime)
                End If

            End If
            Return dCurrentServerTime
        End Get
    End Property

	Public Property NewDatabase() As String
		Get
			Return c_sNewDatabase
		End Get
		Set(ByVal rhs As String)
			c_sNewDatabase = rhs
		End Set
	End Property

	Public Property QueryResults() As cReader
		Get
			Return c_oDataReader
		End Get
		Set(ByVal rhs As cReader)
			c_oDataReader = rhs
		End Set
	End Property
#End Region

#Region "Legacy Members"

    ''' <summary>
    ''' Returns 0 on success, which is the Integer default, or -1 on failure. The message is the
    ''' method name with the exception text appended and no separator. The connection is opened only
    ''' when it is Closed.
    ''' </summary>
    Friend Function BeginSqlTransaction(ByRef sRtnErrMsg As String) As Integer
        Dim lRtnVal As Integer
        Try
            If g_oSQLConnection.State = System.Data.ConnectionState.Closed Then
                g_oSQLConnection.Open()
            End If
            g_oSQLTransaction = g_oSQLConnection.BeginTransaction()
        Catch ex As Exception
            sRtnErrMsg = "BeginSqlTransaction" & ex.Message
            lRtnVal = -1
        End Try
        BeginSqlTransaction = lRtnVal
    End Function

    Friend Function BeginSAPSqlTransaction(ByRef sRtnErrMsg As String) As Integer
        Dim lRtnVal As Integer
        Try
            ' Picks HANA or SQL Server by g_eSystemType. The resulting transaction is stored in
            ' the field that the commit and rollback members read for that same system type.
            If g_eSystemType = TrxEnums.SystemType.HANA Then
                If g_oHANAConnection.State = ConnectionState.Closed Then
                    g_oHANAConnection.Open()
                End If
                g_oHANATransaction = g_oHANAConnection.BeginTransaction()
            Else
                If g_oSQLConnection.State = System.Data.ConnectionState.Closed Then
                    g_oSQLConnection.Open()
                End If
                g_oSQLTransaction = g_oSQLConnection.BeginTransaction()
            End If
        Catch ex As Exception
            sRtnErrMsg = "BeginSqlTransaction" & ex.Message
            lRtnVal = -1
        End Try
        BeginSAPSqlTransaction = lRtnVal
    End Function

    Friend Function CommitSqlTransaction(ByRef sRtnErrMsg As String) As Integer
        Try
            ' Both non-HANA paths commit the SQL Server transaction, so in effect only HANA takes
            ' a different route.
            If g_eSystemType = TrxEnums.SystemType.SAP Or g_eSystemType = TrxEnums.SystemType.HANA Then
                If g_eSystemType = TrxEnums.SystemType.HANA Then
                    g_oHANATransaction.Commit()
                Else
                    g_oSQLTransaction.Commit()
                End If
            Else
                g_oSQLTransaction.Commit()
            End If
        Catch ex As Exception
            sRtnErrMsg = "CommitSqlTransaction" & ex.Message
        End Try
        ' Returns 0 in every case. A failed commit shows up only as a non-empty sRtnErrMsg.
        Return 0
    End Function

    Friend Function RollbackSqlTransaction(ByRef sRtnErrMsg As String) As Integer
        Try
            ' Like commit, this returns 0 regardless, and the outcome must be read from
            ' sRtnErrMsg.
            If g_eSystemType = TrxEnums.SystemType.HANA Then
                g_oHANATransaction.Rollback()
            Else
                g_oSQLTransaction.Rollback()
            End If
        Catch ex As Exception
            sRtnErrMsg = "RollbackSqlTransaction" & ex.Message
        End Try
        Return 0
    End Function

    Friend Property AdoConnetion() As System.Data.SqlClient.SqlConnection
        Get
            Return g_oSQLConnection
        End Get
        Set(ByVal NewConnection As System.Data.SqlClient.SqlConnection)
            ' Replacing the primary connection also rebuilds the secondary one from its connection
            ' string, after closing and disposing the old secondary. This keeps the timeout
            ' lookups pointed at the same database.
            g_oSQLConnection = NewConnection
            If g_oSQLConnection2 IsNot Nothing Then
                g_oSQLConnection2.Close()
                g_oSQLConnection2.Dispose()
            End If
            g_oSQLConnection2 = New System.Data.SqlClient.SqlConnection(g_oSQLConnection.ConnectionString)
        End Set
    End Property

	Friend Property HANAConnection() As Object
		Get
			Return g_oHANAConnection
		End Get
		Set(ByVal NewConnection As Object)
			g_oHANAConnection = NewConnection
			Dim iReturnCode As Integer = 0
			Dim sErrorMsg As String = ""
            If g_oHANAConnection2 IsNot Nothing Then
                g_oHANAConnection2.Close()
                g_oHANAConnection2.Dispose()
            End If
            ' The HANA secondary connection is created through the provider factory and then given
            ' the primary connection's connection string.
            g_oHANAConnection2 = Fenbenex.Common.HANAProvider.GetNewHANAConnection(iReturnCode, sErrorMsg)
            g_oHANAConnection2.ConnectionString = g_oHANAConnection.ConnectionString
        End Set
    End Property

    Friend Property HANATransaction() As Object
        Get
            Return g_oHANATransaction
        End Get
        Set(ByVal newHANATransaction As Object)
            g_oHANATransaction = newHANATransaction
        End Set
    End Property

    Friend Property SQLTransaction() As System.Data.SqlClient.SqlTransaction
        Get
            Return g_oSQLTransaction
        End Get
        Set(ByVal NewTransaction As System.Data.SqlClient.SqlTransaction)
            g_oSQLTransaction = NewTransaction
        End Set
	End Property

#End Region

End Class
