' Opens and probes the database behind ConnectionInfo. It can open the shared g_oHANAConnection or
' g_oSQLConnection, optionally inside a transaction, check that the connection settings are filled
' in, and work out what kind of database it is. CheckDatabaseVersion sets c_SystemType and
' c_eMacolaVersion from which tables exist. The numeric-numbering checks, GetESAlignmentValue,
' FormatVendor and GetMacolaESVersion all branch on c_eMacolaVersion, so it has to run before them
' for their results to mean anything. Most probes open a short-lived SqlConnection of their own
' and close it in Finally, which leaves the shared connection and its transaction alone. Failure
' comes back as a nonzero Integer or False, with text in the ByRef sRtnErrMsg.
Option Explicit On

Imports System.Data.SqlClient
Imports Fenbenex.CommonFunctions
Imports WiCommonObjects

Partial Public Class ConnectionInfo : Implements IDisposable

#Disable Warning IDE0052 ' Remove unread private members
#Enable Warning IDE0052 ' Remove unread private members
#Disable Warning IDE0052 ' Remove unread private members
#Enable Warning IDE0052 ' Remove unread private members

    ''' <summary>
    ''' Opens the shared connection chosen by c_SAPDBType and, if asked, starts a transaction on it.
    ''' No success path assigns a return value, so a successful call returns the Integer default 0;
    ''' every failure returns -1. Because the Finally block runs even after Exit Function or an
    ''' exception, c_oDocuments always receives the current server, database, user and password,
    ''' whether or not the open worked.
    ''' </summary>
    Private Function OpenSAPDatabase(ByVal bOpenWithTrxWrapper As Boolean, ByRef sRtnErrMsg As String) As Integer
        Dim iReturn As Integer = 0
        Dim iErrPos As Double = 0
        Dim sExtraErrMsg As String = ""

        Try
            ' The HANA branch opens only when the connection is not already open, so an open
            ' connection keeps its session. The SQL branch resets the connection string and opens
            ' the connection unconditionally.
            If c_SAPDBType = TrxEnums.SAPDBType.HANA Then
                If g_oHANAConnection.State <> ConnectionState.Open Then
                    g_oHANAConnection.ConnectionString = c_sDatabaseConnectionString
                    g_oHANAConnection.Open()
                End If
            Else
                g_oSQLConnection.ConnectionString = c_sDatabaseConnectionString
                g_oSQLConnection.Open()
            End If

            c_bFullyQualifiedConnectionOpen = True
            ' The public connection string is chosen by the SystemType property, not by
            ' c_SAPDBType. The HANA form carries the user and password. The SQL Server form uses
            ' Trusted_Connection, so it authenticates as the Windows identity, and only the
            ' pooling flag differs between the two SQL Server variants.
            If SystemType = TrxEnums.SystemType.HANA Then
                If c_bUsePooling Then
                    c_sDatabaseConnectionStringPublic = "Server=" + c_sServer + ";UserID=" + c_sSqlUser + ";Password=" + c_sPassword + ";Pooling=true"
                Else
                    c_sDatabaseConnectionStringPublic = "Server=" + c_sServer + ";UserID=" + c_sSqlUser + ";Password=" + c_sPassword
                End If
            Else
                If c_bUsePooling Then
                    c_sDatabaseConnectionStringPublic = "data source=" + c_sServer + ";initial catalog=" + c_sDatabase + ";Application Name=" + c_sApplicationName + ";Trusted_Connection=True;LANGUAGE=us_english;Workstation ID =" + c_sHostName + ";" + "pooling=true"

                Else
                    c_sDatabaseConnectionStringPublic = "data source=" + c_sServer + ";initial catalog=" + c_sDatabase + ";Application Name=" + c_sApplicationName + ";Trusted_Connection=True;LANGUAGE=us_english;Workstation ID =" + c_sHostName + ";" + "pooling=false"
                End If
            End If

            If bOpenWithTrxWrapper Then
                If c_SAPDBType = TrxEnums.SAPDBType.HANA Then
                    ' A HANA transaction is started only when SqlTransactionInUse reports that
                    ' none is active, so an existing transaction is reused rather than nested.
                    If Not SqlTransactionInUse() Then
                        g_oHANATransaction = g_oHANAConnection.BeginTransaction()
                    End If
                Else
                    ' On SQL Server the session ID is fetched before the transaction begins. If
                    ' GetSessionID fails, the method returns -1 and no transaction is started.
                    iReturn = GetSessionID()
                    If iReturn <> 0 Then
                        sRtnErrMsg = "Error getting Connection SPID:" & sRtnErrMsg
                        OpenSAPDatabase = -1
                        Exit Function
                    End If

                    g_oSQLTransaction = g_oSQLConnection.BeginTransaction()
                End If
            End If
            ' c_sCurrentConnString is handed to c_oSqlProcessor, so queries issued through it
            ' afterwards use the connection string that was just opened.
            c_sCurrentConnString = c_sDatabaseConnectionString
            c_oSqlProcessor.CurrentConnString = c_sCurrentConnString
            sRtnErrMsg = ""
            If c_sServer Is Nothing Then
                sExtraErrMsg = "c_sServer is nothing"
            Else
                sExtraErrMsg = c_sServer
            End If
            c_sServerRealName = c_sServer
        Catch ex As Exception
            sRtnErrMsg = "OpenSAPDatabase:" & ex.Message & " Error point=" & iErrPos.ToString & " :ExtraErrMsg:" & sExtraErrMsg
            OpenSAPDatabase = -1
            Exit Function
        Finally
            c_oDocuments.CurrentServer = c_sServer
            c_oDocuments.CurrentDataBase = c_sDatabase
            c_oDocuments.CurrentUser = c_sSqlUser
            c_oDocuments.CurrentPassword = c_sPassword
            c_sCurrentConnString = c_sDatabaseConnectionString
        End Try
    End Function
    ''' <summary>
    ''' Only checks that server, user and password are non-blank; no connection is attempted. A
    ''' Nothing value makes Trim throw, which the Catch turns into False with the exception text.
    ''' </summary>
    Public Function TestMacLockConnectivity(ByRef sRtnErrMsg As String) As Boolean
        Try
            If c_sServer.Trim = "" Then
                sRtnErrMsg = "Must provide a server name"
                Return False
            End If
            If c_sSqlUser.Trim = "" Then
                sRtnErrMsg = "Must provide a user name"
                Return False
            End If
            If c_sPassword.Trim = "" Then
                sRtnErrMsg = "Must provide a password"
                Return False
            End If
            Return True
        Catch ex As Exception
            sRtnErrMsg = "TestMacLockConnectivity:" & ex.Message
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Unlike TestMacLockConnectivity, this always needs a database name, and it needs a user and
    ''' password only when c_bUserAndPasswordPassedIn is set. It then delegates to
    ''' SetAllVarsConnectionStr, where 0 means success.
    ''' </summary>
    Public Function TestConnectivity(ByRef sRtnErrMsg As String) As Boolean
        Try
            If c_sServer.Trim = "" Then
                sRtnErrMsg = "Must provide a server name"
                Return False
            End If
            If c_sDatabase.Trim = "" Then
                sRtnErrMsg = "Must provide a database name"
                Return False
            End If
            If c_bUserAndPasswordPassedIn Then
                If c_sSqlUser.Trim = "" Then
                    sRtnErrMsg = "Must provide a user name"
                    Return False
                End If
                If c_sPassword.Trim = "" Then
                    sRtnErrMsg = "Must provide a password"
                    Return False
                End If
            End If
            If SetAllVarsConnectionStr(sRtnErrMsg) = 0 Then
                Return True
            Else
                Return False
            End If


        Catch ex As Exception
            sRtnErrMsg = "TestConnectivity:" & ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads the SQLNoAudit setting to switch error logging. A blank value turns logging on and "1"
    ''' turns it off. Any other value leaves g_bWriteErrorLog as it was. An exception forces logging
    ''' on.
    ''' </summary>
    Private Function CheckIfErrorLoggingIsTurnedOn(ByRef sRtnErrMsg As String) As Integer
        Dim sSql As String = "select IntValue from wsSettings_sql where settingname = 'SQLNoAudit'"
        Dim oCmd As SqlCommand = New SqlCommand(sSql)
        Dim sValue As String = ""
        Try
            ' The query runs through SqlProcessor. A nonzero result returns -1, with the
            ' processor's message prefixed.
            If SqlProcessor.ReturnSingleValue(sSql, False, sValue, sRtnErrMsg) <> 0 Then
                sRtnErrMsg = "Error calling AppRole Security:" & sRtnErrMsg
                Return -1
            End If
            If sValue.Trim = "" Then
                g_bWriteErrorLog = True
            End If
            If sValue.Trim = "1" Then
                g_bWriteErrorLog = False
            End If
        Catch ex As Exception
            g_bWriteErrorLog = True
            sRtnErrMsg = ex.Message
        End Try
    End Function
    ''' <summary>
    ''' Confirms that the database user 'wisysuser' is mapped to a server login by joining sysusers
    ''' to master.dbo.syslogins on sid. It uses its own SqlConnection, which Finally closes. Success
    ''' returns the default 0; any failure returns -5 and fills c_oErrorObject.
    ''' </summary>
    Private Function CheckSqlSecurity(ByRef sRtnErrMsg As String) As Integer
        Dim oCmdSelect As SqlCommand
        Dim oSqlConn As SqlConnection = New SqlConnection(c_sDatabaseConnectionString)
        Dim sSql As String
        Dim sValue As String
        Try
            sSql = "select UID from sysusers u "
            sSql = sSql & "inner join master.dbo.syslogins l "
            sSql = sSql & "on l.sid = u.sid "
            sSql = sSql & "where u.name = 'wisysuser' "
            oCmdSelect = New SqlCommand(sSql)
            oCmdSelect.Connection = oSqlConn
            If oCmdSelect.Connection.State <> ConnectionState.Open Then
                oCmdSelect.Connection.Open()
            End If
            ' Concatenating with "" turns a missing row (Nothing) or DBNull into an empty string,
            ' so the blank test below also catches "no mapped login".
            sValue = oCmdSelect.ExecuteScalar() & ""
            If sValue.Trim = "" Then
                sRtnErrMsg = "Unable to Connect to Database :" & c_sDatabase & vbNewLine
                sRtnErrMsg = sRtnErrMsg & "Please open FenbeNex Product Updater and click Tools -> Update FenbeNex Security"
                ' The ArgumentException is caught by this method's own Catch. That Catch rebuilds
                ' sRtnErrMsg from the exception text and fills c_oErrorObject, so a missing login
                ' and a connection error are reported the same way.
                Throw New ArgumentException(sRtnErrMsg)
            End If
        Catch ex As Exception
            sRtnErrMsg = "Unable to Connect to Database :" & c_sDatabase & ex.Message.ToCharArray & vbNewLine
            sRtnErrMsg = sRtnErrMsg & "Please open FenbeNex Product Updater and click Tools -> Update FenbeNex Security"
            With c_oErrorObject
                .ErrorCode = -5
                .HelpMessage = "Please open FenbeNex Product Updater and click Tools -> Update FenbeNex Security"
                .UserFriendlyErrorMessage = "Unable to connect to database:" & c_sDatabase
                .TechnicalErrorMessage = "FenbenexUser login not found in Database:" & c_sDatabase
                .HyperTextHelp = "https://docs.example/support/documentation/Configuring_SQL_Server.htm"
            End With
            Return -5
        Finally
            oSqlConn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Classifies the database by which of three marker tables exist in INFORMATION_SCHEMA.tables.
    ''' It sets c_SystemType and c_eMacolaVersion and, for VersionES, c_iBuildNumber. Returns -1 on
    ''' error; otherwise it reaches End Function and returns the default 0.
    ''' </summary>
    Private Function CheckDatabaseVersion(ByRef sRtnErrMsg As String) As Integer
        Dim oCmd As SqlCommand
        Dim oDr As DataRow
        Dim oDT As New DataTable
        Dim sSql As String = ""
        sSql = "select table_name from INFORMATION_SCHEMA.tables where "
        sSql += "table_name = 'COMPFILE_SQL' or table_name = 'OITM' or table_name = 'cicmpy' "
        oCmd = New SqlCommand(sSql)
        Dim oSqlConn As New SqlConnection(c_sDatabaseConnectionString)
        Try
            oCmd.Connection = oSqlConn
            If oCmd.Connection.State <> ConnectionState.Open Then
                oCmd.Connection.Open()
            End If
            Dim bMacolaCustomerFound As Boolean
            Dim bMacolaCompFileFound As Boolean
            Dim bSAPOITMFound As Boolean
            Using oDA = New SqlDataAdapter()
                oDA.SelectCommand = oCmd
                oDA.Fill(oDT)
            End Using
            bMacolaCompFileFound = False
            bMacolaCustomerFound = False
            bSAPOITMFound = False
            Dim iCount As Integer = oDT.Rows.Count
            For Each oDr In oDT.Rows
                ' Table names are compared after Trim and ToUpper, so the match does not depend on
                ' case.
                If oDr("table_name").ToString.Trim.ToUpper = "cicmpy".ToUpper Then
                    bMacolaCustomerFound = True
                End If
                If oDr("table_name").ToString.Trim.ToUpper = "COMPFILE_SQL".ToUpper Then
                    bMacolaCompFileFound = True
                End If
                If oDr("table_name").ToString.Trim.ToUpper = "OITM".ToUpper Then
                    bSAPOITMFound = True
                End If
            Next

            ' Worked cases: cicmpy and COMPFILE_SQL present gives Macola/VersionES. COMPFILE_SQL
            ' alone gives Macola/Version7x. OITM present overrides either and gives
            ' SAP/Undetermined. If none is found, c_SystemType is still set to Macola but
            ' c_eMacolaVersion keeps whatever value it had before.
            c_SystemType = TrxEnums.SystemType.Macola
            If bMacolaCustomerFound And bMacolaCompFileFound Then
                c_eMacolaVersion = TrxEnums.MacolaVersion.VersionES
            End If
            If bMacolaCustomerFound = False And bMacolaCompFileFound Then
                c_eMacolaVersion = TrxEnums.MacolaVersion.Version7x
            End If

            If bSAPOITMFound Then
                c_SystemType = TrxEnums.SystemType.SAP
                c_eMacolaVersion = TrxEnums.MacolaVersion.Undetermined
            End If
            ' The build query reuses oCmd on the connection opened above. That connection is still
            ' open because the adapter does not close a connection that was already open before
            ' Fill.
            If c_eMacolaVersion = TrxEnums.MacolaVersion.VersionES Then
                'get the build number
                sSql = "select top 1 build from bedryf"
                oCmd.CommandText = sSql
                Dim sBuild As String = ""
                sBuild = oCmd.ExecuteScalar() & ""
                ' Val reads leading digits and ignores the rest, so "1234abc" gives 1234 and blank
                ' text gives 0.
                c_iBuildNumber = CInt(Val(sBuild))
            End If

        Catch ex As Exception
            sRtnErrMsg = ex.Message
            Return -1
        Finally
            oSqlConn.Close()
            oSqlConn.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' First checks sysobjects for SFCTLFIL_SQL. If that table is absent, the method returns 0
    ''' without changing c_bNumericShopOrder. Otherwise ord_numeric equal to "Y" after Trim/ToUpper
    ''' (for example " y") sets the flag True, and any other value, including no row, sets it False.
    ''' oConn is typed Object, so Close and Dispose in Finally are late-bound calls.
    ''' </summary>
    Private Function CheckIfNumericShopOrders(ByVal sConnString As String, ByRef sRtnErrMsg As String) As Integer
        Dim oResult As Object
        Dim oOitmCmd As New SqlCommand("SELECT name FROM sysobjects WHERE name = 'SFCTLFIL_SQL'")
        Dim oCmd As New SqlCommand("select TOP 1 ord_numeric from SFCTLFIL_SQL")
        Dim oConn As Object = New SqlConnection(sConnString)
        Try
            oOitmCmd.Connection = oConn
            If oOitmCmd.Connection.State() <> ConnectionState.Open Then
                oOitmCmd.Connection.Open()
            End If
            ' Appending "" converts a null scalar into an empty string, so "table missing" shows
            ' up here as a blank result.
            oResult = oOitmCmd.ExecuteScalar() & ""
            If oResult.ToString.Trim = "" Then
                Return 0
            End If
            oCmd.Connection = oConn
            If oCmd.Connection.State() <> ConnectionState.Open Then
                oCmd.Connection.Open()
            End If
            oResult = oCmd.ExecuteScalar() & ""
            If oResult IsNot Nothing Then
                If oResult.ToString.Trim.ToUpper = "Y" Then
                    c_bNumericShopOrder = True
                Else
                    c_bNumericShopOrder = False
                End If
            Else
                c_bNumericShopOrder = False
            End If
        Catch ex As Exception
            sRtnErrMsg = "CheckIfNumericShopOrders:" & ex.Message
            Return -1
        Finally
            oConn.close()
            oConn.dispose()
        End Try
    End Function
    ''' <summary>
    ''' Only a Version7x database is queried; for any other version nothing changes and the method
    ''' returns 0. ExecuteScalar returns just the first column, use_vend_no, so the extra * columns
    ''' do not affect the result. "Y", in any case, means numeric vendor numbers.
    ''' </summary>
    Private Function CheckIfNumericVendors(ByVal sConnString As String, ByRef sRtnErrMsg As String) As Integer
        Dim oResult As Object
        Dim oCmd As SqlCommand
        Dim oConn As Object = New SqlConnection(sConnString)
        Dim sSql As String

        Try
            If c_eMacolaVersion = TrxEnums.MacolaVersion.Version7x Then
                sSql = "select TOP 1 use_vend_no,* from APCTLFIL_SQL"
                oCmd = New SqlCommand(sSql)
                oCmd.Connection = oConn
                If oCmd.Connection.State() <> ConnectionState.Open Then
                    oCmd.Connection.Open()
                End If
                oResult = oCmd.ExecuteScalar() & ""
                If oResult IsNot Nothing Then
                    If oResult.ToString.Trim.ToUpper = "Y" Then
                        c_bNumericVendor = True
                    Else
                        c_bNumericVendor = False
                    End If
                Else
                    c_bNumericVendor = False
                End If
            End If
        Catch ex As Exception
            sRtnErrMsg = "CheckIfNumericVendors:" & ex.Message
            Return -1
        Finally
            oConn.close()
            oConn.dispose()
        End Try
    End Function
    ''' <summary>
    ''' Same pattern as CheckIfNumericVendors, but reads use_next_cus_no from ARCTLFIL_SQL into
    ''' c_bNumericCustomer, again only for Version7x.
    ''' </summary>
    Private Function CheckIfNumericCustomers(ByVal sConnString As String, ByRef sRtnErrMsg As String) As Integer
        Dim oResult As Object
        Dim oCmd As SqlCommand
        Dim oConn As New SqlConnection(sConnString)
        Dim sSql As String

        Try
            If c_eMacolaVersion = TrxEnums.MacolaVersion.Version7x Then
                sSql = "select TOP 1 use_next_cus_no,* from ARCTLFIL_SQL"
                oCmd = New SqlCommand(sSql)
                oCmd.Connection = oConn
                If oCmd.Connection.State() <> ConnectionState.Open Then
                    oCmd.Connection.Open()
                End If
                oResult = oCmd.ExecuteScalar() & ""
                If oResult IsNot Nothing Then
                    If oResult.ToString.Trim.ToUpper = "Y" Then
                        c_bNumericCustomer = True
                    Else
                        c_bNumericCustomer = False
                    End If
                Else
                    c_bNumericCustomer = False
                End If
            End If
        Catch ex As Exception
            sRtnErrMsg = "CheckIfNumericCustomers:" & ex.Message
            Return -1
        Finally
            oConn.Close()
            oConn.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Pads a vendor number to the layout the database stores. The first call, while
    ''' c_bRightAlignVendor is still Nothing, loads the alignment settings through
    ''' GetESAlignmentValue using the shared connection's string. A failed load is only logged, and
    ''' formatting continues.
    ''' </summary>
    Public Function FormatVendor(sUnformattedVendorNo As String) As String
        If c_bRightAlignVendor Is Nothing Then
            Dim sErrMsg As String = ""
            If GetESAlignmentValue(g_oSQLConnection.ConnectionString, sErrMsg) <> 0 Then
                With ErrorLog
                    .ClassName = "ConnectionInfo"
                    .ErrorMessage = "GetESAlignmentValue Failed:" & sErrMsg
                    .ExtraInfo = ""
                    .ItemNo = ""
                    .Line_no = 0
                    .ObjectName = "AllSystem"
                    .OrderNo = ""
                    .ProcedureName = "FormatVendor"
                    .SqlStatement = ""
                    .TrxDate = Now()
                    .TrxQty = 0
                    .Insert()
                End With
            End If
        End If
        ' In Version7x, a number whose Val is nonzero is trimmed and zero-padded to 12 characters,
        ' so " 123" becomes "000000000123". Text such as "ABC" has a Val of 0 and is returned
        ' untouched, without trimming.
        If c_eMacolaVersion = TrxEnums.MacolaVersion.Version7x Then
            If Val(sUnformattedVendorNo) <> 0 Then
                sUnformattedVendorNo = sUnformattedVendorNo.Trim
                sUnformattedVendorNo = sUnformattedVendorNo.PadLeft(12, "0"c)
            End If
        Else
            ' In other versions the value is trimmed and padded with spaces to 20 characters, on
            ' the left when right-aligned and on the right otherwise. For example, "V1"
            ' right-aligned becomes 18 spaces followed by "V1".
            sUnformattedVendorNo = sUnformattedVendorNo.Trim
            If c_bRightAlignVendor Then
                sUnformattedVendorNo = sUnformattedVendorNo.PadLeft(20, " "c)
            Else
                sUnformattedVendorNo = sUnformattedVendorNo.PadRight(20, " "c)
            End If

        End If
        Return sUnformattedVendorNo
    End Function

    ''' <summary>
    ''' Loads c_bRightAlignCustomer ('debcode') and c_bRightAlignVendor ('crdcode') from
    ''' EbcPropTypes, for VersionES only. A blank connection string exits before any query and
    ''' returns 0. Errors are written to ErrorLog and return -1, and Finally always disposes the
    ''' private connection.
    ''' </summary>
    Private Function GetESAlignmentValue(ByVal sConnString As String, ByRef sRtnErrMsg As String) As Integer
        Dim oResult As Object
        Dim oCmd As SqlCommand
        Dim oConn As SqlConnection
        Dim iTempInt As Int16 = 0
        If sConnString.Trim = "" Then
            Exit Function
        End If
        oConn = New SqlConnection(sConnString)

        Try
            If c_eMacolaVersion = TrxEnums.MacolaVersion.VersionES Then
                oCmd = New SqlCommand("select RightAligned from EbcPropTypes WHERE TypeName = 'debcode'")
                oCmd.Connection = oConn
                If oCmd.Connection.State() <> ConnectionState.Open Then
                    oCmd.Connection.Open()
                End If
                oResult = oCmd.ExecuteScalar() & ""
                If oResult.ToString.Trim <> "" Then
                    ' A numeric RightAligned of 1 or -1 (the Visual Basic value of True) counts as
                    ' right-aligned, and any other number as left. Non-numeric text goes through
                    ' CBool, so "True" works. A value that does not fit the Int16 iTempInt throws,
                    ' and the error ends in the Catch.
                    If IsNumeric(oResult) Then
                        iTempInt = CInt(oResult)
                        If iTempInt = 1 Or iTempInt = -1 Then
                            c_bRightAlignCustomer = True
                        Else
                            c_bRightAlignCustomer = False
                        End If
                    Else
                        c_bRightAlignCustomer = CBool(oResult)
                    End If
                Else
                    ' A missing or blank setting defaults to right-aligned.
                    c_bRightAlignCustomer = True
                End If
                'OK get the Vend setting
                oCmd = New SqlCommand("select RightAligned from EbcPropTypes WHERE TypeName = 'crdcode'")
                oCmd.Connection = oConn
                If oCmd.Connection.State() <> ConnectionState.Open Then
                    oCmd.Connection.Open()
                End If
                oResult = oCmd.ExecuteScalar() & ""
                If oResult.ToString.Trim <> "" Then
                    If IsNumeric(oResult) Then
                        iTempInt = CInt(oResult)
                        If iTempInt = 1 Or iTempInt = -1 Then
                            c_bRightAlignVendor = True
                        Else
                            c_bRightAlignVendor = False
                        End If
                    Else
                        c_bRightAlignVendor = CBool(oResult)
                    End If
                Else
                    c_bRightAlignVendor = True
                End If

            End If
        Catch ex As Exception

            With ErrorLog
                .ClassName = "ConnectionInfo"
                .ErrorMessage = ex.Message.ToString
                .ExtraInfo = "Failed!!"
                .ItemNo = ""
                .Line_no = 0
                .ObjectName = "AllSystem"
                .OrderNo = ""
                .ProcedureName = "GetESAlignmentValue"
                .SqlStatement = ""
                .TrxDate = Now()
                .TrxQty = 0
                .Insert()
            End With
            sRtnErrMsg = ex.Message
            Return -1

        Finally
            oConn.Close()
            oConn.Dispose()
            oConn = Nothing
        End Try
    End Function
    '********************************************************
    '* GetMacolaESVersionNumeric
    '* Get the Macola ES version number with periods removed
    '********************************************************
    Public Function GetMacolaESVersionNumeric(ByRef iVersion As Int64, ByRef sRtnErrMsg As String) As Integer
        ' Turns the dotted version into one number by removing the periods, so "10.2.3" becomes
        ' 1023. If GetMacolaESVersion fails, its error code is returned with iVersion left at 0.
        ' Non-numeric text also leaves iVersion at 0, and a non-VersionES database gives "0.0.0",
        ' which becomes 0.
        Dim iRtn As Integer = 0
        Dim sVersion As String = ""
        iVersion = 0
        iRtn = GetMacolaESVersion(sVersion, sRtnErrMsg)
        If iRtn <> 0 Then
            Return iRtn
        End If
        sVersion = sVersion.Replace(".", "")
        If IsNumeric(sVersion) Then
            iVersion = Convert.ToInt64(sVersion)
        End If
        Return iRtn
    End Function
    Public Function GetMacolaESVersion(ByRef sVersion As String, ByRef sRtnErrMsg As String) As Integer
        Dim iReturn As Integer = 0
        Dim sRowErrMsg As String = ""
        ' sVersion is preset to "0.0.0" so every early exit, and a query that returns no row,
        ' still leaves a parseable value.
        sVersion = "0.0.0"
        If c_eMacolaVersion <> TrxEnums.MacolaVersion.VersionES Then
            Return 0
        End If
        Dim oRow As DataRow = Nothing
        Dim bTrxInUse As Boolean = False
        If c_eMacolaVersion = TrxEnums.MacolaVersion.VersionES Then
            Using oCmd As New SqlCommand
                oCmd.CommandText = "select VersionMajor,VersionMinor,Revision from bedryf"
                ' Passing SqlTransactionInUse() lets SqlProcessor run the query inside the current
                ' transaction when one is active.
                iReturn = SqlProcessor.ReturnSingleRow(oCmd, SqlTransactionInUse(), oRow, bTrxInUse, sRowErrMsg)
                If iReturn <> 0 Then
                    sRtnErrMsg = sRowErrMsg
                    Return iReturn
                End If
            End Using
            If oRow IsNot Nothing Then
                ' Each null column becomes "0", so a row with VersionMajor 10, a null minor and
                ' Revision 3 gives "10.0.3". On success the method reaches End Function and
                ' returns the default 0.
                sVersion = $"{If(IsDBNull(oRow("VersionMajor")), "0", oRow("VersionMajor").ToString)}.{If(IsDBNull(oRow("VersionMinor")), "0", oRow("VersionMinor").ToString)}.{If(IsDBNull(oRow("Revision")), "0", oRow("Revision").ToString)}"
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns the server's real name. For the aliases "[LOCAL]" and "LOCALHOST", GetServerRealName
    ''' is called only when the cached name is blank or still equals the alias. Any other server
    ''' name is simply trimmed and cached.
    ''' </summary>
    Public ReadOnly Property ServerRealName As String
        Get
            Dim sErrMsg As String = ""
            If c_sServer.Trim.ToUpper = "[LOCAL]" Or c_sServer.Trim.ToUpper = "LOCALHOST" Then
                If c_sServerRealName.Trim = "" Or c_sServerRealName.Trim.ToUpper = c_sServer.Trim.ToUpper Then
                    GetServerRealName(sErrMsg)
                End If
            Else
                c_sServerRealName = c_sServer.Trim
            End If

            ' A blank cached name also triggers GetServerRealName; its error text in sErrMsg is
            ' discarded, so the property never reports failure.
            If c_sServerRealName.Trim = "" Then
                GetServerRealName(sErrMsg)
            End If

            Return c_sServerRealName
        End Get
    End Property

End Class
