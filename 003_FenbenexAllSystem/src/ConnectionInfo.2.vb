' Opens and configures the database connections for SAP Business One on SQL Server, for SAP HANA,
' and for the Macola path. The results go into the class's shared c_ fields, the global
' connection, transaction and company objects, and the c_oSqlProcessor instance. Each open routine
' runs a fixed sequence: set connection variables, open a database, wire the processor to the open
' connection and transaction, open the Fenbenex database, then read company-wide settings from
' wsCompany. On the SAP paths it finally connects the DI API company object. Every routine returns
' 0 on success and a nonzero code otherwise, with the text in the ByRef sRtnErrMsg.
Imports SAPbobsCOM
Imports System.Data.SqlClient
Imports Fenbenex.Common

Partial Public Class ConnectionInfo

#Region "SAP Connection"

    ''' <summary>
    ''' Fixes the system type as SAP on SQL Server and the database as "Fenbenex". Nonzero codes pass
    ''' through, except a failed Fenbenex open, which is reported as -1 with detail in sRtnErrMsg.
    ''' bStartSqlTrasactionWrapper is not read here.
    ''' </summary>
    Public Function OpenConnectionForFenbenexDbSAP(sServer As String, ByVal bStartSqlTrasactionWrapper As Boolean, ByRef sRtnErrMsg As String) As Integer
        Dim iRtn As Integer = 0
        Dim SAPDBTypeTemp As BoDataServerTypes

        Try

            c_SystemType = TrxEnums.SystemType.SAP
            c_sServer = sServer
            c_sDatabase = "Fenbenex"
            '******************************************************************************
            'all connection variables 
            '******************************************************************************
            iRtn = SetAllVarsConnectionStr(sRtnErrMsg)
            If iRtn <> 0 Then
                Return iRtn
            End If
            iRtn = CheckSqlSecurity(sRtnErrMsg)
            If iRtn <> 0 Then
                Return iRtn
            End If
            ' GetSQLVersion fills SAPDBTypeTemp with a DI API BoDataServerTypes value.
            ' GetSQLSAPDBType then maps it to the TrxEnums.SAPDBType value that the processor and
            ' the later steps use.
            iRtn = GetSQLVersion(SAPDBTypeTemp, sRtnErrMsg)
            If iRtn <> 0 Then
                Return iRtn
            End If
            c_SAPDBType = GetSQLSAPDBType(SAPDBTypeTemp)

            '******************************************************************************
            'open the ms sql fenbenex database
            '******************************************************************************
            g_oSQLConnection.ConnectionString = c_sDatabaseConnectionString
            ' The processor is created and given its connection string, system type and database
            ' type before the Fenbenex database is opened. SetSAPSQLServerParameters below returns
            ' -1 while c_oSqlProcessor is Nothing.
            c_oSqlProcessor = New cSqlProcessor(TrxEnums.DatabaseType.Fenbenex)
            c_oSqlProcessor.CurrentConnString = c_sDatabaseConnectionString
            c_oSqlProcessor.SystemType = TrxEnums.SystemType.SAP
            c_oSqlProcessor.SAPDBType = c_SAPDBType
            iRtn = OpenFenbenexDatabase(sRtnErrMsg)
            If iRtn <> 0 Then
                Return -1
            End If

            ' This step comes last because it queries wsCompany through the processor set up
            ' above. It fills c_bLoginSSO and c_bDisableDBLogin.
            iRtn = SetSAPSQLServerParameters(sServer, sRtnErrMsg)
            If iRtn <> 0 Then
                Return iRtn
            End If


        Catch ex As Exception
            ' Any exception in the chain becomes -1, with the exception text as the message.
            iRtn = -1
            sRtnErrMsg = ex.Message
        End Try
        Return iRtn

    End Function

    ''' <summary>
    ''' HANA variant. Unlike the SQL Server path, it opens the Fenbenex database before creating the
    ''' processor. bStartSqlTrasactionWrapper is not read here.
    ''' </summary>
    Public Function OpenConnectionForFenbenexDbHANA(sServer As String, sPort As String, sSLDPort As String, ByVal bStartSqlTrasactionWrapper As Boolean, ByRef sRtnErrMsg As String) As Integer
        Dim iRtn As Integer = 0

        Try
            '******************************************************************************
            'Ignore internal SAP port number in server name if passed
            '******************************************************************************
            If sServer.Contains(":") = True Then
                ' InStr is 1-based. For "hana01:30013" the offset is 7 and Mid keeps the first 6
                ' characters, "hana01".
                Dim iOffSet As Integer = InStr(sServer, ":")
                sServer = Mid(sServer, 1, iOffSet - 1)
            End If
            c_SystemType = TrxEnums.SystemType.HANA
            ' The caller's port is appended, so "hana01" with sPort "30015" becomes
            ' "hana01:30015".
            c_sServer = sServer & ":" + sPort
            c_sDatabase = "FENBENEX"
            c_SAPDBType = TrxEnums.SAPDBType.HANADB
            'XXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXX
            'These should never change 
            c_sSqlUser = "FenbeNexUser"
            c_sPassword = "<db-password>"
            'XXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXX
            c_sFenbenexDbConnectionString = "Server=" & c_sServer & ";UserID=" & c_sSqlUser & ";Password=" & c_sPassword


            '******************************************************************************
            'Open the fenbenex database
            '******************************************************************************
            iRtn = OpenFenbenexDatabase(sRtnErrMsg)
            If iRtn <> 0 Then
                Return -1
            End If
            c_oSqlProcessor = New cSqlProcessor(TrxEnums.DatabaseType.Fenbenex)
            c_oSqlProcessor.CurrentConnString = c_sFenbenexDbConnectionString
            c_oSqlProcessor.SystemType = c_SystemType
            c_oSqlProcessor.SAPDBType = c_SAPDBType
            c_oSqlProcessor.HANAConnectionString = c_sFenbenexDbConnectionString
            ' The processor takes g_oSQLFenbenexDbConnectionHANA as it stands after
            ' OpenFenbenexDatabase. If it is Nothing, SetSAPHANAServerParameters at the end of
            ' this method returns -1.
            c_oSqlProcessor.HANAConnection = g_oSQLFenbenexDbConnectionHANA
            ''******************************************************************************
            ''Open the main database
            ''******************************************************************************
            g_oSQLConnection.ConnectionString = c_sDatabaseConnectionString

            iRtn = SetSAPHANAServerParameters(sServer, sRtnErrMsg)
            If iRtn <> 0 Then
                Return iRtn
            End If
        Catch ex As Exception
            sRtnErrMsg = ex.Message
            iRtn = -1
        End Try
        Return iRtn
    End Function

    ''' <summary>
    ''' Reads the LoginSSO and DisableDBLogin flags from the company table in the Fenbenex database.
    ''' It needs c_oSqlProcessor to exist already. It returns -1 on a blank server, a missing
    ''' processor, no rows or an exception, and passes through the processor's own code with a
    ''' method prefix.
    ''' </summary>
    Private Function SetSAPSQLServerParameters(sServer As String, ByRef sRtnErrMsg As String) As Integer
        Dim iRtn As Integer = 0
        Dim oRow As DataRow = Nothing
        Dim bSaveDataReader As Boolean = False
        Dim sSql As String = ""

        Try
            ' Or evaluates both sides, which is harmless here because neither test can throw.
            If String.IsNullOrWhiteSpace(sServer) Or c_oSqlProcessor Is Nothing Then
                sRtnErrMsg = "SetSAPSQLServerParameters: Connection has not been setup"
                Return -1
            End If
            Dim sPrefix As String = TrxCommon.GetFenbenexDBPrefixForCompanyDB(c_SystemType)

            Using oCmd As New SqlCommand
                ' Distinct collapses identical company rows. If the rows still differ, the row
                ' that comes back is whichever one ReturnSingleRow returns.
                oCmd.CommandText = "Select Distinct LoginSSO, DisableDBLogin from " & sPrefix & ".wsCompany "
                iRtn = c_oSqlProcessor.ReturnSingleRow(oCmd, False, oRow, bSaveDataReader, sRtnErrMsg)
                If iRtn <> 0 Then
                    sRtnErrMsg = "SetSAPSQLServerParameters: " & sRtnErrMsg
                    Return iRtn
                End If
            End Using

            If oRow Is Nothing Then
                sRtnErrMsg = "SetSAPSQLServerParameters: No companies found"
                Return -1
            End If

            ' A DBNull column counts as False. Otherwise Convert.ToBoolean applies, so a bit
            ' column, a nonzero number or the string "True" all give True.
            c_bLoginSSO = If(IsDBNull(oRow("LoginSSO")), False, Convert.ToBoolean(oRow("LoginSSO")))
            c_bDisableDBLogin = If(IsDBNull(oRow("DisableDBLogin")), False, Convert.ToBoolean(oRow("DisableDBLogin")))

        Catch ex As Exception
            sRtnErrMsg = ex.Message
            Return -1
        End Try

        Return iRtn

    End Function

    ''' <summary>
    ''' HANA counterpart of SetSAPSQLServerParameters. It also derives the tenant server address
    ''' from TenantName and TenantPort, and it needs the processor's HANAConnection set.
    ''' </summary>
    Private Function SetSAPHANAServerParameters(sServer As String, ByRef sRtnErrMsg As String) As Integer
        Dim iRtn As Integer = 0
        Dim oRow As DataRow = Nothing
        Dim bSaveDataReader As Boolean = False
        Dim sSql As String = ""
        Dim sServerName As String = ""

        Try
            ' OrElse binds looser than Or, so this reads as (blank Or no processor) OrElse no HANA
            ' connection. When c_oSqlProcessor is Nothing, the left part is already True and
            ' HANAConnection is never touched.
            If String.IsNullOrWhiteSpace(sServer) Or c_oSqlProcessor Is Nothing OrElse c_oSqlProcessor.HANAConnection Is Nothing Then
                sRtnErrMsg = "SetSAPHANAServerParameters: Connection has not been setup"
                Return -1
            End If
            ' Splitting on "@" and ":" gives the host in each accepted form. "NDB@hana01:30041"
            ' gives 3 parts and takes part 1, "hana01". Both "hana01:30015" and "hana01" take part
            ' 0.
            Dim asStringParts() As String = sServer.Split(New Char() {CChar("@"), CChar(":")})
            If asStringParts.Length > 2 Then
                sServerName = asStringParts(1)
            Else
                sServerName = asStringParts(0)
            End If
            Dim sPrefix As String = TrxCommon.GetFenbenexDBPrefixForCompanyDB(c_SystemType)

            Using oCmd As New SqlCommand
                oCmd.CommandText = "Select Distinct TenantName, TenantPort, LoginSSO, DisableDBLogin from " & sPrefix & ".wsCompany "
                iRtn = c_oSqlProcessor.ReturnSingleRow(oCmd, False, oRow, bSaveDataReader, sRtnErrMsg)
                If iRtn <> 0 Then
                    sRtnErrMsg = "SetSAPHANAServerParameters: " & sRtnErrMsg
                    Return iRtn
                End If
            End Using

            If oRow Is Nothing Then
                sRtnErrMsg = "SetSAPHANAServerParameters: No companies found"
                Return -1
            End If

            ' The tenant fields change only when TenantName is non-blank. Otherwise c_sTenantName,
            ' c_sTenantPort and c_sTenantServer keep whatever values they had before.
            If Not String.IsNullOrWhiteSpace(oRow("TenantName").ToString()) Then
                c_sTenantName = oRow("TenantName").ToString()
                c_sTenantPort = oRow("TenantPort").ToString()
                ' For example, TenantName "NDB", host "hana01" and TenantPort "30041" give
                ' "NDB@hana01:30041". SetupSAPCompanyObject uses this as the DI API server
                ' whenever a tenant name is present.
                c_sTenantServer = $"{c_sTenantName}@{sServerName}:{c_sTenantPort}"
            End If

            ' Only a value that trims to exactly "1" sets the flag. DBNull, "0", "True" or any
            ' other text leave it False, which differs from the Convert.ToBoolean rule on the SQL
            ' Server path.
            If IsDBNull(oRow("LoginSSO")) OrElse Not oRow("LoginSSO").ToString().Trim() = "1" Then
                c_bLoginSSO = False
            Else
                c_bLoginSSO = True
            End If

            If IsDBNull(oRow("DisableDBLogin")) OrElse Not oRow("DisableDBLogin").ToString().Trim() = "1" Then
                c_bDisableDBLogin = False
            Else
                c_bDisableDBLogin = True
            End If

        Catch ex As Exception
            sRtnErrMsg = ex.Message
            Return -1
        End Try

        Return iRtn

    End Function

    ''' <summary>
    ''' Fills only the tenant fields. It filters out rows with a null tenant name or port, and
    ''' treating no row as success leaves the tenant fields unchanged.
    ''' </summary>
    Private Function SetTenantParameters(sServer As String, ByRef sRtnErrMsg As String) As Integer
        Dim iRtn As Integer = 0
        Dim oRow As DataRow = Nothing
        Dim bSaveDataReader As Boolean = False
        Dim sSql As String = ""
        Dim sServerName As String = ""

        Try
            If String.IsNullOrWhiteSpace(sServer) Or c_oSqlProcessor Is Nothing OrElse c_oSqlProcessor.HANAConnection Is Nothing Then
                sRtnErrMsg = "SetTenantParameters: Connection has not been setup"
                Return -1
            End If
            Dim asStringParts() As String = sServer.Split(New Char() {CChar("@"), CChar(":")})
            If asStringParts.Length > 2 Then
                sServerName = asStringParts(1)
            Else
                sServerName = asStringParts(0)
            End If
            Dim sPrefix As String = TrxCommon.GetFenbenexDBPrefixForCompanyDB(c_SystemType)
            Using oCmd As New SqlCommand
                oCmd.CommandText = "Select TenantName, TenantPort from " & sPrefix & ".wsCompany where TenantName Is Not Null and TenantPort Is Not Null"
                iRtn = c_oSqlProcessor.ReturnSingleRow(oCmd, False, oRow, bSaveDataReader, sRtnErrMsg)
                If iRtn <> 0 Then
                    sRtnErrMsg = "SetTenantParameters: " & sRtnErrMsg
                    Return iRtn
                End If
            End Using
            ' No matching row is not an error here, unlike the two methods above, which return -1
            ' when oRow is Nothing.
            If Not oRow Is Nothing Then
                If Not String.IsNullOrWhiteSpace(oRow("TenantName").ToString()) Then
                    c_sTenantName = oRow("TenantName").ToString()
                    c_sTenantPort = oRow("TenantPort").ToString()
                    c_sTenantServer = $"{c_sTenantName}@{sServerName}:{c_sTenantPort}"
                End If

            End If
        Catch ex As Exception
            sRtnErrMsg = ex.Message
            Return -1
        End Try

        Return iRtn
    End Function

#End Region


#Region "Fenbenex Open/Close Connections"
    ''' <summary>
    ''' Runs only the variable setup and the Macola version check. When both succeed, no Return is
    ''' reached and VB returns the Integer default, 0.
    ''' </summary>
    Public Function CheckIfSAP(ByRef sRtnErrMsg As String) As Integer
        Dim iRtn As Integer = 0

        iRtn = SetAllVarsConnectionStr(sRtnErrMsg)
        If iRtn <> 0 Then
            Return iRtn
        End If
        iRtn = CheckDatabaseVersion(sRtnErrMsg)
        If iRtn <> 0 Then
            sRtnErrMsg = "Could not determine Macola ES build number:" & sRtnErrMsg
            Return -1
        End If

    End Function

    ''' <summary>
    ''' Dispatches on c_SystemType. Unknown takes the full Macola sequence; SAP or HANA, usually set
    ''' earlier by the OpenConnectionForFenbenexDb methods, goes to SetupSAPConnections. Any other
    ''' value does nothing. A run that reaches the end without a Return yields the default 0.
    ''' </summary>
    Public Function OpenFenbenexConnection(ByVal bStartSqlTrasactionWrapper As Boolean, ByRef sRtnErrMsg As String) As Integer
        Dim iRtn As Integer = 0
        Dim sSql As String = ""
        Dim bSaveDataReader As Boolean = False

        Try

            '******************************************************************************
            'all connection variables for all databases ( SqlServer, SAP, etc.)
            '******************************************************************************
            If c_SystemType = TrxEnums.SystemType.Unknown Then
                iRtn = SetAllVarsConnectionStr(sRtnErrMsg)
                If iRtn <> 0 Then
                    Return iRtn
                End If
                iRtn = CheckSqlSecurity(sRtnErrMsg)
                If iRtn <> 0 Then
                    Return iRtn
                End If

                '******************************************************************************
                'Open the Macola main database
                '******************************************************************************
                iRtn = OpenMainDatabase(bStartSqlTrasactionWrapper, sRtnErrMsg)
                If iRtn <> 0 Then
                    Return -1
                End If

                'XXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXX
                ' V4.1.0.4
                'XXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXX
                Dim sConnect As String = ""
                Dim bIsMacolaESStandardRoutine As Boolean = False
                ' The main connection string is copied into sConnect once, and that copy is passed
                ' to each read and check that follows.
                sConnect = g_oSQLConnection.ConnectionString
                iRtn = c_oCompanyFile.Read(sConnect, bIsMacolaESStandardRoutine, sRtnErrMsg)

                '******************************************************************************
                'Get the Macola database version and Build Number
                '******************************************************************************
                iRtn = CheckDatabaseVersion(sRtnErrMsg)
                If iRtn <> 0 Then
                    sRtnErrMsg = "Could not determine Macola ES build number:" & sRtnErrMsg
                    Return -1
                End If
                ' The numeric and alignment checks run only for Macola with a known version. Each
                ' result overwrites iRtn without being tested.
                If c_SystemType = TrxEnums.SystemType.Macola And c_eMacolaVersion <> TrxEnums.MacolaVersion.NotSet Then
                    iRtn = CheckIfNumericShopOrders(sConnect, sRtnErrMsg)
                    iRtn = CheckIfNumericVendors(sConnect, sRtnErrMsg)
                    iRtn = CheckIfNumericCustomers(sConnect, sRtnErrMsg)
                    iRtn = GetESAlignmentValue(sConnect, sRtnErrMsg)
                End If

                'XXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXX
                ' v4.1.1 may need the follwing
                'XXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXX
                sRtnErrMsg = ""
                iRtn = 0

                '******************************************************************************
                'Open the remaining database connections
                'such as the 4GL MSSQL file, the Macola variables file, and, SAP B1
                '******************************************************************************

                c_oSqlProcessor.AdoConnetion = g_oSQLConnection
                c_oSqlProcessor.SQLTransaction = g_oSQLTransaction
                If c_SystemType = TrxEnums.SystemType.Macola And c_eMacolaVersion <> TrxEnums.MacolaVersion.NotSet Then
                    iRtn = OpenMaclockDatabase(sRtnErrMsg)
                    If iRtn <> 0 Then
                        Return -1
                    End If
                End If
                iRtn = OpenFenbenexDatabase(sRtnErrMsg)
                If iRtn <> 0 Then
                    Return -1
                End If

                'XXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXX
                ' v2.2.2.N 10/25/12
                ' Macola version can not be determined from wsCompany after data refresh
                ' so existing wsCompany routines is not used, calling existing routines
                ' requires major upgrade to wsCompany routines 
                'XXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXX
                If c_eMacolaVersion = TrxEnums.MacolaVersion.VersionES And (c_iBuildNumber = 0) Then
                    sRtnErrMsg = "Could not determine Macola ES build number:" & sRtnErrMsg
                    Return -1
                End If

                'XXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXX
                'v4.2.0.2
                ' Check to see if wiError log table has an active record in the settings
                'XXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXX
                CheckIfErrorLoggingIsTurnedOn(sRtnErrMsg)

                '******************************************************************************
                'Set some parameters for some adiitional database connections
                '******************************************************************************
                c_oDocuments.CurrentServer = c_sServer
                c_oDocuments.CurrentDataBase = c_sDatabase
                c_oDocuments.CurrentVersion = c_eMacolaVersion
                c_oDocuments.SqlProcessor = c_oSqlProcessor

                c_oUserCustomize.SqlProcessor = c_oSqlProcessor
                c_oSettings.Connection(c_sDatabaseConnectionString, sRtnErrMsg)
                ' In this branch the error log is fixed to MSSQL and Macola. The SAP branch
                ' instead copies c_SAPDBType and c_SystemType into it.
                c_oWiErrLog.SAPDBType = TrxEnums.SAPDBType.MSSQL
                c_oWiErrLog.SystemType = TrxEnums.SystemType.Macola
                c_oWiErrLog.CurrentConnection(c_sDatabaseConnectionString)

            ElseIf c_SystemType = TrxEnums.SystemType.SAP Or c_SystemType = TrxEnums.SystemType.HANA Then
                iRtn = SetupSAPConnections(bStartSqlTrasactionWrapper, sRtnErrMsg)
                If iRtn <> 0 Then
                    Return iRtn
                End If
            End If

        Catch ex As Exception
            ' Exceptions return -1 with the raw exception text.
            sRtnErrMsg = ex.Message
            Return -1
        End Try
    End Function


    ''' <summary>
    ''' Order matters: connection variables, the main database, processor connection and
    ''' transaction, the Fenbenex database, then flags, the SSO user and the SAP company object. Any
    ''' nonzero step ends the method with that code.
    ''' </summary>
    Private Function SetupSAPConnections(bStartSqlTrasactionWrapper As Boolean, ByRef sRtnErrMsg As String) As Integer

        Dim iRtn As Integer = 0

        Try

            '******************************************************************************
            'set the connections for the fenbenex database
            '******************************************************************************
            If c_SystemType = TrxEnums.SystemType.HANA Then
                iRtn = SetAllVarsConnectionStrHANA(sRtnErrMsg)
            Else
                iRtn = SetAllVarsConnectionStr(sRtnErrMsg)
            End If

            If iRtn <> 0 Then
                Return iRtn
            End If

            '******************************************************************************
            'open the main (fenbenex)  database for fenbenex
            '******************************************************************************
            iRtn = OpenSAPDatabase(bStartSqlTrasactionWrapper, sRtnErrMsg)
            If iRtn <> 0 Then
                Return iRtn
            End If

            ' Only one connection and transaction pair is wired, chosen by database type: the HANA
            ' objects for HANADB, and the ADO SQL objects for anything else.
            If c_SAPDBType = TrxEnums.SAPDBType.HANADB Then
                c_oSqlProcessor.HANAConnection = g_oHANAConnection
                c_oSqlProcessor.HANATransaction = g_oHANATransaction
            Else
                c_oSqlProcessor.AdoConnetion = g_oSQLConnection
                c_oSqlProcessor.SQLTransaction = g_oSQLTransaction
            End If

            '******************************************************************************
            'open the sql fenbenex database
            '******************************************************************************
            iRtn = OpenFenbenexDatabase(sRtnErrMsg)
            If iRtn <> 0 Then
                Return iRtn
            End If

            '******************************************************************************
            'Set some parameters for some adiitional database connections
            '******************************************************************************
            c_oSqlProcessor.SAPServer = c_sServer
            c_oSqlProcessor.SAPCompanyDB = c_sDatabase
            c_oSqlProcessor.SAPUserName = c_sSAPUser
            c_oSqlProcessor.SAPPassword = c_sSAPPassword
            c_oSqlProcessor.SystemType = c_SystemType
            c_oSqlProcessor.SAPDBType = c_SAPDBType
            c_oSqlProcessor.HANACurrentDatabase = c_sDatabase

            c_oDocuments.CurrentServer = c_sServer
            c_oDocuments.CurrentDataBase = c_sDatabase
            c_oDocuments.CurrentVersion = c_eMacolaVersion
            c_oDocuments.SqlProcessor = c_oSqlProcessor

            c_oUserCustomize.SqlProcessor = c_oSqlProcessor

            ' Settings get the system and database type before Connection is called.
            c_oSettings.SAPDBType = c_SAPDBType
            c_oSettings.SystemType = c_SystemType
            c_oSettings.Connection(c_sDatabaseConnectionString, sRtnErrMsg)
            c_oWiErrLog.SAPDBType = c_SAPDBType
            c_oWiErrLog.SystemType = c_SystemType
            c_oWiErrLog.CurrentConnection(c_sDatabaseConnectionString)

            'XXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXX
            ' v4.2.0.2
            ' Check to see if wiError log table has an active record in the settings
            'XXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXX
            CheckIfErrorLoggingIsTurnedOn(sRtnErrMsg)

            ' The LoginSSO flag must be read here, before the SSO user lookup below, because that
            ' lookup depends on c_bLoginSSO.
            If c_SystemType = TrxEnums.SystemType.SAP Then
                iRtn = SetSAPSQLServerParameters(c_sServer, sRtnErrMsg)
                If iRtn <> 0 Then
                    Return iRtn
                End If
            End If
            If c_SystemType = TrxEnums.SystemType.HANA Then
                iRtn = SetSAPHANAServerParameters(c_sServer, sRtnErrMsg)
                If iRtn <> 0 Then
                    Return iRtn
                End If
            End If

            '******************************************************************************
            'if we are using integrated security, we need to see if the userid logged into
            'the machine is dssigned to a record that is in fenbenex users.  If not, just
            'use the logged User
            '******************************************************************************
            If c_bLoginSSO = True Then
                ' With SSO, c_sSAPUser holds the domain user name, which is mapped to a WsUsers
                ' user name. When no row matches, the domain name itself is used. This runs on
                ' c_oSQLFenbenexDBProcessor, not c_oSqlProcessor.
                Dim oReturnValue As Object = Nothing
                Using oCmd As New SqlCommand
                    oCmd.CommandText = "Select UserName from WsUsers where DomainUserName = @UserName"
                    oCmd.Parameters.AddWithValue("@UserName", c_sSAPUser)
                    iRtn = c_oSQLFenbenexDBProcessor.ReturnSingleValue(oCmd, False, oReturnValue, sRtnErrMsg)
                    If iRtn <> 0 Then
                        Return iRtn
                    End If
                End Using
                If oReturnValue Is Nothing Then
                    UserName = c_sSAPUser
                Else
                    UserName = oReturnValue.ToString().Trim()
                End If
            End If

            '******************************************************************************
            ' Set up the SAP Company object
            '******************************************************************************
            Dim oSAPCompanyParameter As New SAPCompanyParameters
            oSAPCompanyParameter.Database = c_sDatabase
            oSAPCompanyParameter.DatabaseType = c_SAPDBType
            oSAPCompanyParameter.DBPassword = c_sPassword
            oSAPCompanyParameter.DBUserName = c_sSqlUser
            oSAPCompanyParameter.SAPUserName = c_sSAPUser
            oSAPCompanyParameter.SAPUserPassword = c_sSAPPassword
            oSAPCompanyParameter.Server = c_sServer
            oSAPCompanyParameter.TenantName = c_sTenantName
            oSAPCompanyParameter.TenantPort = c_sTenantPort

            iRtn = SetupSAPCompanyObject(oSAPCompanyParameter, bStartSqlTrasactionWrapper, sRtnErrMsg)
            If iRtn <> 0 Then
                Return iRtn
            End If

            If Me.NonDIAPIConnection = False Then
                '******************************************************************************
                ' We don't want to overwrite SAPCompany object with an empty object
                '******************************************************************************
                c_oSqlProcessor.SAPCompany = g_oSAPCompany
                c_oSAPUserTables.SAPCompany = g_oSAPCompany
            End If

        Catch ex As Exception
            sRtnErrMsg = "SetupSAPConnections: " & ex.Message
            iRtn = -1
        End Try
        Return iRtn
    End Function

    ''' <summary>
    ''' Ensures g_oSAPCompany exists and is connected, and optionally inside a DI API transaction.
    ''' An already connected company is reused. Only an unconnected one is configured and connected,
    ''' and a DI API failure returns its code with the last error code and description.
    ''' </summary>
    Private Function SetupSAPCompanyObject(oSAPCompanyParameters As SAPCompanyParameters, bStartSqlTrasactionWrapper As Boolean, ByRef sRtnErrMsg As String) As Integer
        Dim iRtn As Integer = 0

        Try
            ' With NonDIAPIConnection set, the method returns 0 without creating or touching
            ' g_oSAPCompany. That is why the caller copies the company object only when the flag
            ' is False.
            If NonDIAPIConnection = True Then
                'XXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXX
                ' v3.0.3.2 Do not connect to SAP if sall9db routine is being used
                '   That routine does not use DIAPI's
                'XXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXX
                Return iRtn
            End If

            If g_oSAPCompany Is Nothing Then
                g_oSAPCompany = New SAPbobsCOM.Company
            End If
            ' For a connected company, a transaction is started only when none is open, so a
            ' repeat call does not nest one.
            If g_oSAPCompany.Connected = True Then
                If bStartSqlTrasactionWrapper Then
                    If g_oSAPCompany.InTransaction = False Then
                        g_oSAPCompany.StartTransaction()
                    End If
                End If
            Else
                'XXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXX
                '7.0.1.3 NEW Tenant Server Enhancement
                'XXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXX
                If String.IsNullOrWhiteSpace(oSAPCompanyParameters.TenantName) Then
                    g_oSAPCompany.Server = c_sServer
                Else
                    g_oSAPCompany.Server = c_sTenantServer
                End If

                g_oSAPCompany.DbServerType = GetBoDataServerType(oSAPCompanyParameters.DatabaseType)
                ' Trusted login is turned off, so the database user name and password from the
                ' parameters are what the DI API uses.
                g_oSAPCompany.UseTrusted = False
                g_oSAPCompany.DbUserName = oSAPCompanyParameters.DBUserName
                g_oSAPCompany.DbPassword = oSAPCompanyParameters.DBPassword
                g_oSAPCompany.CompanyDB = oSAPCompanyParameters.Database

                If c_bLoginSSO Then
                    g_oSAPCompany.UserName = $"{Environment.UserDomainName}\{oSAPCompanyParameters.SAPUserName}"
                Else
                    g_oSAPCompany.UserName = oSAPCompanyParameters.SAPUserName
                End If
                g_oSAPCompany.Password = oSAPCompanyParameters.SAPUserPassword
                g_oSAPCompany.language = BoSuppLangs.ln_English

                ' Connect returns 0 on success; any other value is returned to the caller
                ' unchanged.
                iRtn = g_oSAPCompany.Connect()

                If iRtn <> 0 Then
                    sRtnErrMsg = "SetupSAPCompanyObject: " & g_oSAPCompany.GetLastErrorCode.ToString() & ": " & g_oSAPCompany.GetLastErrorDescription()
                    Return iRtn
                End If
                ' A freshly connected company has no open transaction, so it is started without
                ' the InTransaction test used above.
                If bStartSqlTrasactionWrapper Then
                    g_oSAPCompany.StartTransaction()
                End If
                If DIAPIGarbageCollection = True Then
                    FlushMemory()
                End If

            End If
        Catch ex As Exception
            sRtnErrMsg = "SetupSAPCompanyObject: " & ex.Message
            iRtn = -1
        End Try
        Return iRtn
    End Function

    ''' <summary>
    ''' Collects garbage and waits for finalizers so that released objects are freed. On Windows NT
    ''' platforms, SetProcessWorkingSetSize with -1 for both sizes then asks the OS to trim the
    ''' process working set.
    ''' </summary>
    Private Sub FlushMemory()

        GC.Collect()
        GC.WaitForPendingFinalizers()
        'If our OS is Windows (Win32NT), then call this method...
        If (Environment.OSVersion.Platform = PlatformID.Win32NT) Then
            SetProcessWorkingSetSize(Process.GetCurrentProcess().Handle, -1, -1)
        End If

    End Sub

    ''' <summary>
    ''' If a SQL transaction is active it returns 0 without touching the connection, since closing
    ''' the connection would drop that transaction. Otherwise it leaves g_oSQLConnection open,
    ''' closing and reopening it when it is not closed.
    ''' </summary>
    Friend Function CallAppRoleSecurity_NotUsed(ByRef sRtnErrMsg As String) As Integer
        Dim iRtn As Integer = 0

        Try
            Dim sErrMsg As String = ""
            If SqlTransactionInUse(sErrMsg) = True Then
                Exit Try
            End If

            If g_oSQLConnection.State = ConnectionState.Closed Then
                g_oSQLConnection.Open()
            Else
                g_oSQLConnection.Close()
                g_oSQLConnection.Open()
            End If


        Catch ex As Exception
            sRtnErrMsg = ex.Message
            iRtn = -1
        End Try
        Return iRtn
    End Function

    ''' <summary>
    ''' Convenience overload that discards the message.
    ''' </summary>
    Public Overloads Function SqlTransactionInUse() As Boolean
        Dim sErrMsg As String = ""
        Return SqlTransactionInUse(sErrMsg)
    End Function
    Public Overloads Function SqlTransactionInUse(ByRef sRtnErrMsg As String) As Boolean
        ' The default message is set first, so every False result leaves this text in place, and
        ' only a True result clears it.
        sRtnErrMsg = "SQL transaction has not been started"

        Try
            ' HANA checks g_oHANATransaction; every other system type checks g_oSQLTransaction. A
            ' transaction counts as in use only when it exists and its Connection is not Nothing.
            If SystemType = TrxEnums.SystemType.HANA Then
                If Not g_oHANATransaction Is Nothing Then
                    If g_oHANATransaction.Connection IsNot DBNull.Value Then
                        If g_oHANATransaction.Connection IsNot Nothing Then
                            sRtnErrMsg = ""
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                If Not g_oSQLTransaction Is Nothing Then
                    If g_oSQLTransaction.Connection IsNot DBNull.Value Then
                        If g_oSQLTransaction.Connection IsNot Nothing Then
                            sRtnErrMsg = ""
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            sRtnErrMsg = "Error Checking for open SQL Transaction:" & ex.Message
            ' An exception reports True, so a caller that guards on this check treats an unknown
            ' state as a transaction in use.
            Return True
        End Try

    End Function



    ''' <summary>
    ''' Reads the SQL user and password from wssettings_sql and decrypts them into c_sSqlUser and
    ''' c_sPassword. It uses its own SqlConnection built from the main connection string, so the
    ''' main connection and its transaction are left alone. Success falls off the end and returns
    ''' the default 0.
    ''' </summary>
    Private Function GetValuesFromWssettings(ByRef sRtnErrMsg As String) As Integer
        Dim iRtn As Integer = 0
        Dim sSql As String = ""
        Dim oWiUtilities As New TrxCommon
        Dim iErrPoint As Int16 = 0

        'wssettings_sql
        '   SettingGroup = 'ws setup"
        '       SettingName = 'SQLUser'
        '           StringValue = ?????
        '       SettingName = 'SQLPass'
        '           StringValue = ?????

        sSql = "select 'SQLUser' as Name, stringvalue as value from wssettings_sql "
        sSql += "where settinggroup = 'ws setup' and settingname = 'sqluser' "
        sSql += "union "
        sSql += "select 'SQLPass' as Name, stringvalue as value from wssettings_sql "
        sSql += "where settinggroup = 'ws setup' and settingname = 'sqlpass' "

        Dim oSqlCmd1 As New SqlCommand(sSql)
        Dim oSqlCon As New SqlConnection(g_oSQLConnection.ConnectionString)

        ' iErrPoint tracks progress and is included in the catch message to show how far the
        ' method got before failing.
        iErrPoint = 1
        Try
            '******************************************************************************
            'make sure the connection is open
            '******************************************************************************
            If Not oSqlCon.State = ConnectionState.Open Then
                oSqlCon.Open()
            End If
            iErrPoint = 2
            Dim iLoopCounter As Int16 = 0
            ' Waits for the connection to report Open, pumping the UI with DoEvents and reopening
            ' it if it falls back to Closed. After 10000 passes it returns -1.
            Do Until oSqlCon.State = ConnectionState.Open
                iLoopCounter += 1
                System.Windows.Forms.Application.DoEvents()
                If iLoopCounter > 10000 Then
                    sRtnErrMsg = "GetValuesFromWssettings:Could not get an open connection to SQL server"
                    Return -1
                End If
                If oSqlCon.State = ConnectionState.Closed Then
                    oSqlCon.Open()
                End If
            Loop
            iErrPoint = 3
            '******************************************************************************
            'CREATE THE SQL COMMAND OBJECT
            '******************************************************************************
            oSqlCmd1.Connection = oSqlCon
            iErrPoint = 4
            '******************************************************************************
            'make sure Macola user can run everything
            '******************************************************************************
            Dim bKeepTrying As Boolean = True
            Dim sErr2 As String = ""
            '******************************************************************************
            'try up to 100 times
            '******************************************************************************
            iLoopCounter = 0

            Do While bKeepTrying = True
                Try
                    iLoopCounter += 1
                    System.Windows.Forms.Application.DoEvents()
                    If iLoopCounter > 100 Then
                        sRtnErrMsg = "GetValuesFromWssettings:Could not set app role security after 100 tries:" & sErr2
                        Return -1
                    End If
                    iErrPoint = 5
                    iErrPoint = 6
                    bKeepTrying = False
                Catch tx As Exception
                    bKeepTrying = True
                End Try
            Loop

            iErrPoint = 7
            '******************************************************************************
            'CREATE THE SQL COMMAND OBJECT
            '******************************************************************************
            Dim oDs1 As New DataSet
            '******************************************************************************
            'FILL THE DATASET WITH THE SQL DATA ADAPTER OBJECT
            '******************************************************************************
            Dim oSqlDataAdapter As New SqlDataAdapter()
            oSqlDataAdapter.SelectCommand = oSqlCmd1
            iErrPoint = 8
            oSqlDataAdapter.Fill(oDs1)
            iErrPoint = 9
            ' No table, or a table with no rows, returns -1 with a specific message. A single
            ' matching row is accepted, and the setting it lacks keeps its previous value.
            If oDs1.Tables.Count = 0 Then
                sRtnErrMsg = "GetValuesFromWssettings:wssettings table not found"
                Return -1
            End If
            If oDs1.Tables(0).Rows.Count = 0 Then
                sRtnErrMsg = "GetValuesFromWssettings:SQLUser and SQLPass records not found"
                Return -1
            End If

            ' Names are trimmed and uppercased before matching. Each value is trimmed and passed
            ' through TrxCommon.Decrypt.
            For Each oRow1 As DataRow In oDs1.Tables(0).Rows
                Select Case oRow1("Name").ToString.Trim.ToUpper
                    Case "SQLUSER"
                        c_sSqlUser = oWiUtilities.Decrypt(oRow1("value").ToString.Trim)
                    Case "SQLPASS"
                        c_sPassword = oWiUtilities.Decrypt(oRow1("value").ToString.Trim)
                End Select
            Next

        Catch ex As Exception
            sRtnErrMsg = "GetValuesFromWssettings: " & "bUseStrongNames = " & True.ToString & " : ErrPoint = " & iErrPoint.ToString & " : " & ex.Message
            Return -1
        Finally
            ' The private connection is closed on every path, including the early Return -1 exits
            ' inside the Try.
            oSqlCon.Close()
        End Try

    End Function


#End Region

End Class
