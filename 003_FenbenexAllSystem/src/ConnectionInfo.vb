<ComClass(ConnectionInfo.ClassId, ConnectionInfo.InterfaceId, ConnectionInfo.EventsId)>
Partial Public Class ConnectionInfo
    Implements IDisposable
    Private g_oSQLConnection2 As System.Data.SqlClient.SqlConnection
    'This connection must move out of here and become local to the class that opens it up
    Private g_oSQLConnection As System.Data.SqlClient.SqlConnection
    Private g_oSQLTransaction As System.Data.SqlClient.SqlTransaction
    Private c_sCurrentConnString As String = ""
    Private g_oSQLFenbenexDbConnection As New System.Data.SqlClient.SqlConnection
    Private c_oSQLFenbenexDBProcessor As New cSqlProcessor(TrxEnums.DatabaseType.Fenbenex)
    Private g_oSQLMacLockConnection As New System.Data.SqlClient.SqlConnection
    Private g_oSQLMacLockProcessor As New cSqlProcessorMacLock(TrxEnums.DatabaseType.Maclock)
    Private g_oSAPCompany As SAPbobsCOM.Company
    Public ReadOnly Property SAPCompany() As SAPbobsCOM.Company
        Get
            SAPCompany = g_oSAPCompany
        End Get
    End Property

    Private g_oSQLFenbenexDbConnectionHANA As Object
    Private g_oHANAConnection As Object
    Private g_oHANAConnection2 As Object
    Private g_oHANATransaction As Object
    Private c_bLockLangCode As Boolean = False
    Private c_sSAPUser As String = ""
    Public ReadOnly Property SAPPassword() As String
        Get
            SAPPassword = c_sSAPPassword
        End Get
    End Property

    Public ReadOnly Property SAPUser() As String
        Get
            SAPUser = c_sSAPUser
        End Get
    End Property

    Private c_sSAPPassword As String = ""
    Private p_sRegressionUsePooling As String = ""
    Private c_bWorkGroup As Boolean = False
    Private c_sDeskTopUser As String = ""
    Private c_sServerRealName As String = ""
    Private c_sLoggedInUserForHostName As String = ""
    Private c_eLanguageCode As TrxCommon.LanguageCode = TrxCommon.LanguageCode.Undefined
    Private c_sWISYSDB As String = "FENBENEX.dbo"
    Public Property NonDIAPIConnection As Boolean = False
    Public Property DIAPIGarbageCollection As Boolean = False

    Public Const ClassId As String = "4c9a1425-315e-416e-a134-d4e5c709c1c4"
    Public Const InterfaceId As String = "eef346ec-d5e7-439d-a251-404b1d76abb0"
    Public Const EventsId As String = "edaeca7b-1b4b-4375-8017-7ec92ae5cc8c"

    Private g_oMacLockItem As New MacLockFunctions
    Private c_sFenbenexDbConnectionString As String = ""
    Private c_sMacLockConnectionString As String = ""
    Private c_sDatabaseConnectionString As String = ""
    Private c_sDatabaseConnectionStringPublic As String = ""
    Private c_eMacolaVersion As TrxEnums.MacolaVersion = TrxEnums.MacolaVersion.Undetermined
    Private c_iBuildNumber As Integer = 0
    Private c_bRightAlignCustomer As Boolean = True
    Private c_bRightAlignVendor As Boolean? = Nothing
    Private c_bNumericCustomer As Boolean = False
    Private c_bNumericVendor As Boolean = False
    Private c_bNumericShopOrder As Boolean = False
    Private c_iSessionId As Short = 0
    Private c_sApplicationName As String = ""
    Private c_sHostName As String = ""
    Private c_sServer As String = ""
    Private c_sTenantServer As String = ""
    Private c_sTenantName As String = ""
    Private c_sTenantPort As String = ""
    Private c_bLoginSSO As Boolean = False
    Private c_bDisableDBLogin As Boolean = False
    Private c_sSqlUser As String = ""
    Private c_sDatabase As String = ""
    Private c_sPassword As String = ""
    Private c_bUserAndPasswordPassedIn As Boolean = False
    ''' <summary>
    ''' Force the ado connection to be fully qualified unitId/customerId_databaseName
    ''' </summary>
    Private c_bFullyQualifiedConnectionOpen As Boolean = False
    Private c_SystemType As TrxEnums.SystemType = TrxEnums.SystemType.Macola
    Private c_SAPDBType As TrxEnums.SAPDBType
    Private c_oSAPUserTables As New cSAPUserTables
    Private c_oSqlProcessor As New cSqlProcessor(TrxEnums.DatabaseType.CompanyData)
    Private c_oCompanyFile As New cCompanyFile
    Private c_oDocuments As New cDocuments
    Private c_oUserCustomize As New UserCustomize
    Private c_bUsePooling As Boolean = True
    Private c_oSettings As New WsSettings
    Private c_oWiErrLog As New cWiErrLog
    Private c_oLicense As License
    Private c_oErrorObject As New FenbenexErrorObject
    Private c_oLicenseCodeRights As New cLicenseCodeRights
    Private c_sBypassLicenseCheckPassword As String = ""
    Private disposedValue As Boolean = False ' To detect redundant calls

    Protected Declare Auto Function SetProcessWorkingSetSize Lib "kernel32.dll" (ByVal handle As IntPtr, ByVal min As IntPtr, ByVal max As IntPtr) As Boolean

    Public Sub New()

        Dim c_oRegistryFunctions As New RegistryFunctions
        c_oLicense = New License(Me)

        g_oSQLConnection2 = New System.Data.SqlClient.SqlConnection()
        g_oSQLConnection = New System.Data.SqlClient.SqlConnection()
        p_sRegressionUsePooling = c_oRegistryFunctions.RegValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\Fenbenex\Regression\", "UsePooling", "XXX", False, "")
        If p_sRegressionUsePooling.Trim.ToUpper = "False".ToUpper Then
            c_bUsePooling = False
        End If
        c_oRegistryFunctions.Dispose()

    End Sub
    Public Property WorkgroupMode() As Boolean
        Get
            WorkgroupMode = c_bWorkGroup
        End Get
        Set(ByVal value As Boolean)
            c_bWorkGroup = value
        End Set
    End Property
    Public Property UserName() As String
        Get
            If c_sDeskTopUser.Trim = "" And c_sSAPUser.Trim <> "" Then
                c_sDeskTopUser = c_sSAPUser
            End If

            If c_sDeskTopUser.Trim = "" Then
                c_sDeskTopUser = Environment.UserName
            End If
            UserName = c_sDeskTopUser

        End Get
        Set(ByVal value As String)
            c_sDeskTopUser = value
        End Set
    End Property
    Public ReadOnly Property FileVersion() As String
        Get

            Try
                FileVersion = System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).FileVersion
            Catch ex As Exception

            End Try
        End Get
    End Property
    Public Property LoggedInUserForHostName() As String
        Get
            LoggedInUserForHostName = c_sLoggedInUserForHostName
        End Get
        Set(ByVal value As String)
            c_sLoggedInUserForHostName = value
        End Set
    End Property
    Public Sub GetCurrentLangCode(ByVal sDesktopUser As String, ByRef sRtnLanguageCode As String)
        If c_bLockLangCode = True Then
            sRtnLanguageCode = c_eLanguageCode.ToString.Replace("_", "-")
            Exit Sub
        End If

        Dim sMessage As String = ""
        Dim sSql As String = ""
        Dim sLanguageCode As String = "en_US"
        Dim sCurrentTrxDbPrefix As String = TrxCommon.GetFenbenexDBPrefixForCompanyDB(c_SystemType)

        sSql = "Select LanguageCode from " & sCurrentTrxDbPrefix & ".wsUsers where UserName = @UserName"
        sRtnLanguageCode = "en-US".ToUpper
        Try

            Using oSQLCommand As New SqlClient.SqlCommand(sSql)
                oSQLCommand.Parameters.Add("@UserName", SqlDbType.VarChar, 50).Value = sDesktopUser
                Me.SqlProcessor.ReturnSingleValue(oSQLCommand, False, sRtnLanguageCode, sMessage)
            End Using

            If sRtnLanguageCode.Trim <> "" Then
                sLanguageCode = sRtnLanguageCode
            End If

            Using oLanguageFunctions = New TrxCommon()
                c_eLanguageCode = oLanguageFunctions.GetLanguageEnumFromCode(sLanguageCode)
                Dim bValidLanguageCode As Boolean = False
                For Each sValidLanguageCode As String In oLanguageFunctions.GetAllLanguageCodes
                    If sValidLanguageCode.Trim.ToUpper = sLanguageCode.Trim.ToUpper Then
                        bValidLanguageCode = True
                        Exit For
                    End If
                Next

                If bValidLanguageCode = False Then
                    'The browser passed in an invalid language (Tamil, Japanese, etc), default to english
                    sRtnLanguageCode = "en_US"
                End If
            End Using

        Catch ex As Exception
            sRtnLanguageCode = "en-US".ToUpper
        Finally

            Using oTrxLanguage As TrxCommon = New TrxCommon()
                c_eLanguageCode = oTrxLanguage.GetLanguageEnumFromCode(sLanguageCode)
            End Using

            sRtnLanguageCode = sRtnLanguageCode.Replace("_", "-")
        End Try

    End Sub
    Public Function GetCurrentLanguageCodeForTerms() As String
        Dim sMessage As String = ""
        Dim sSql As String = ""
        Dim sCurrentLanguageCodeForTrx As String = ""

        Try
            Dim sDatabasePrefix As String = TrxCommon.GetFenbenexDBPrefixForCompanyDB(c_SystemType)
            sSql = "Select LanguageCode from " & sDatabasePrefix & ".wsUsers where UserName = @UserName"

            Using oSQLCommand As New SqlClient.SqlCommand(sSql)
                oSQLCommand.Parameters.Add("@UserName", SqlDbType.VarChar, 50).Value = UserName
                Me.SqlProcessor.ReturnSingleValue(oSQLCommand, False, sCurrentLanguageCodeForTrx, sMessage)
            End Using

            If String.IsNullOrWhiteSpace(sCurrentLanguageCodeForTrx) Then
                sCurrentLanguageCodeForTrx = [Enum].GetName(GetType(TrxCommon.LanguageCode), TrxCommon.LanguageCode.en_US)
            End If

        Catch ex As Exception
            sCurrentLanguageCodeForTrx = "en_US"
        End Try

        Return sCurrentLanguageCodeForTrx
    End Function
    Public Sub GetCurrentLangCode(ByRef sRtnLanguageCode As String)

        If c_bLockLangCode = True Then
            sRtnLanguageCode = c_eLanguageCode.ToString.Replace("_", "-")
            Exit Sub
        End If

        Dim sMessage As String = ""
        Dim sSql As String = ""
        Dim sLanguageCode As String = "en_US"
        Dim sCurrentTrxDbPrefix As String = TrxCommon.GetFenbenexDBPrefixForCompanyDB(c_SystemType)

        sSql = "Select LanguageCode from " & sCurrentTrxDbPrefix & ".wsUsers where UserName = @UserName"
        sRtnLanguageCode = "en_US".ToUpper
        Try

            Using oSQLCommand As New SqlClient.SqlCommand(sSql)
                oSQLCommand.Parameters.Add("@UserName", SqlDbType.VarChar, 50).Value = c_sDeskTopUser
                Me.SqlProcessor.ReturnSingleValue(oSQLCommand, False, sRtnLanguageCode, sMessage)
            End Using

            If sRtnLanguageCode.Trim <> "" Then
                sLanguageCode = sRtnLanguageCode
            End If

            Using oLanguageFunctions = New TrxCommon()
                c_eLanguageCode = oLanguageFunctions.GetLanguageEnumFromCode(sLanguageCode)
                Dim bValidLanguageCode As Boolean = False
                For Each sValidLanguageCode As String In oLanguageFunctions.GetAllLanguageCodes
                    If sValidLanguageCode.Trim.ToUpper = sLanguageCode.Trim.ToUpper Then
                        bValidLanguageCode = True
                        Exit For
                    End If
                Next

                If bValidLanguageCode = False Then
                    'The browser passed in an invalid language (Tamil, Japanese, etc), default to english
                    sRtnLanguageCode = "en_US"
                End If
            End Using

        Catch ex As Exception
            sRtnLanguageCode = "en_US".ToUpper
        Finally
            Using oTrxLanguage As TrxCommon = New TrxCommon()
                c_eLanguageCode = oTrxLanguage.GetLanguageEnumFromCode(sLanguageCode)
            End Using

            sRtnLanguageCode = sRtnLanguageCode.Replace("_", "-")

        End Try

    End Sub
    ''' <summary>
    ''' Return the translated term for the term id in the current language, with %1 to %9 replaced by the parameters
    ''' </summary>
    ''' <param name="iTermID">Term Id</param>
    ''' <param name="sParam1">param1</param>
    ''' <param name="sParam2">param2</param>
    ''' <param name="sParam3">param3</param>
    ''' <param name="sParam4">param4</param>
    ''' <param name="sParam5">param5</param>
    ''' <param name="sParam6">param6</param>
    ''' <param name="sParam7">param7</param>
    ''' <param name="sParam8">param8</param>
    ''' <param name="sParam9">param9</param>
    ''' <param name="sRtnTerm">Return Translated Term</param>
    Public Sub GetTermFromDB(ByVal iTermID As Integer, ByVal sParam1 As String, ByVal sParam2 As String, _
                             ByVal sParam3 As String, ByVal sParam4 As String, ByVal sParam5 As String, _
                             ByVal sParam6 As String, ByVal sParam7 As String, ByVal sParam8 As String, _
                             ByVal sParam9 As String, ByRef sRtnTerm As String)

        Dim sSql As String = ""
        Dim iRetVal As Integer = 0
        Dim sMessage As String = ""
        Dim sTrxTerm As String = ""

        Try
            'Get a term by the id
            sSql = "select Description from wsTerms where LanguageCode = @LanguageCode and TermsID = @TermsID"
            Using oSQLCommand As New SqlClient.SqlCommand(sSql)
                oSQLCommand.Parameters.Add("@LanguageCode", SqlDbType.NVarChar, 10).Value = c_eLanguageCode.ToString
                oSQLCommand.Parameters.Add("@TermsID", SqlDbType.Int, 4).Value = iTermID
                iRetVal = Me.SqlProcessor.ReturnSingleValue(oSQLCommand, False, sTrxTerm, sMessage)
            End Using

            'If the term was not returned then just exit here
            If iRetVal <> 0 Then
                Exit Sub
            End If

            If sTrxTerm <> "" Then
                sRtnTerm = sTrxTerm
                'Replace the escape sequences with the values passed in
                sRtnTerm = sRtnTerm.Replace("%1", sParam1).Replace("%2", sParam2).Replace("%3", sParam3).Replace("%4", sParam4).Replace("%5", sParam5).Replace("%6", sParam6).Replace("%7", sParam7).Replace("%8", sParam8).Replace("%9", sParam9)
            End If

        Catch ex As Exception

        End Try

    End Sub
    Public WriteOnly Property BypassLicenseCheckPassword() As String
        Set(ByVal value As String)
            c_sBypassLicenseCheckPassword = value
        End Set
    End Property
    Public Sub ShowErrorScreen(ByVal sTechnicalErrorMessage As String)
        Dim frmError As New frmErrorMessage
        frmError.SetErrorObjectValues(True, c_oErrorObject, sTechnicalErrorMessage)
        frmError.ShowDialog()
    End Sub
    Public Sub ShowErrorScreen(ByVal sTechnicalErrorMessage As String, ByVal sMessageTitle As String)
        Dim frmError As New frmErrorMessage
        frmError.SetErrorObjectValues(True, c_oErrorObject, sTechnicalErrorMessage)
        frmError.Text = sMessageTitle.Trim
        frmError.ShowDialog()
    End Sub
    Public ReadOnly Property LicenseCodeRights() As cLicenseCodeRights
        Get
            LicenseCodeRights = c_oLicenseCodeRights
        End Get
    End Property

    Public WriteOnly Property LicencePassword() As String
        Set(ByVal Value As String)
            g_sPassedInLicensePassword = Value
        End Set
    End Property

    Public ReadOnly Property ErrorObject() As FenbenexErrorObject
        Get
            ErrorObject = c_oErrorObject
        End Get
    End Property
    Public Property HostName() As String
        Get
            HostName = c_sHostName
        End Get
        Set(ByVal value As String)
            c_sHostName = value
        End Set
    End Property
    Public Property UseConnectionPooling() As Boolean
        Get
            UseConnectionPooling = c_bUsePooling
        End Get
        Set(ByVal value As Boolean)
            c_bUsePooling = value
        End Set
    End Property
    Public ReadOnly Property ErrorLog() As cWiErrLog
        Get
            ErrorLog = c_oWiErrLog
        End Get
    End Property
    Public ReadOnly Property Settings() As WsSettings
        Get
            Settings = c_oSettings
        End Get
    End Property
    Public ReadOnly Property Documents() As cDocuments
        Get
            Documents = c_oDocuments
        End Get
    End Property
    Public ReadOnly Property UserCustomize() As UserCustomize
        Get
            UserCustomize = c_oUserCustomize
        End Get
    End Property
    Public ReadOnly Property License() As License
        Get
            License = c_oLicense
        End Get
    End Property
    Public ReadOnly Property CompanyFile() As cCompanyFile
        Get
            CompanyFile = c_oCompanyFile
        End Get
    End Property
    Public ReadOnly Property SessionId() As Short
        Get
            SessionId = c_iSessionId
        End Get
    End Property
    Public ReadOnly Property ApplicationName() As String
        Get
            ApplicationName = c_sApplicationName
        End Get
    End Property
    Public ReadOnly Property Database() As String
        Get
            Database = c_sDatabase
        End Get
    End Property

    Public ReadOnly Property SystemType() As TrxEnums.SystemType
        Get
            SystemType = c_SystemType
        End Get
    End Property
    Public ReadOnly Property SAPDBType() As TrxEnums.SAPDBType
        Get
            SAPDBType = c_SAPDBType
        End Get
    End Property
    Public Property SAPUserTables() As cSAPUserTables
        Get
            SAPUserTables = c_oSAPUserTables
        End Get
        Set(ByVal value As cSAPUserTables)
            Me.c_oSAPUserTables = value
        End Set
    End Property

    Public Property SqlProcessorFenbenexDb() As cSqlProcessor
        Get
            SqlProcessorFenbenexDb = c_oSQLFenbenexDBProcessor
        End Get
        Set(ByVal value As cSqlProcessor)
            c_oSQLFenbenexDBProcessor = value
        End Set
    End Property
    Public Property SqlProcessor() As cSqlProcessor
        Get
            SqlProcessor = c_oSqlProcessor
        End Get
        Set(ByVal value As cSqlProcessor)
            c_oSqlProcessor = value
        End Set
    End Property

    Public ReadOnly Property Server() As String
        Get
            Server = c_sServer
        End Get
    End Property
    Public ReadOnly Property MacolaVersion() As TrxEnums.MacolaVersion
        Get
            MacolaVersion = c_eMacolaVersion
        End Get
    End Property
    Public ReadOnly Property MacLockConnectionString() As String
        Get
            MacLockConnectionString = c_sMacLockConnectionString
        End Get
    End Property
    Public ReadOnly Property ConnectionString() As String
        Get
            ConnectionString = c_sDatabaseConnectionStringPublic
        End Get
    End Property
    Public Function FenbenexInfoString(ByVal sKeyCode As String) As String
        If sKeyCode.ToUpper.Trim = g_sFenbenexInternalPassword.ToUpper Then
            FenbenexInfoString = c_sDatabaseConnectionString
        End If
    End Function
    Public ReadOnly Property DecimalPlacesForQtyTrx() As Short
        Get
            DecimalPlacesForQtyTrx = g_iDecimalPlacesForQtyTrx
        End Get
    End Property
    Public ReadOnly Property BuildNumber() As Integer
        Get
            BuildNumber = c_iBuildNumber
        End Get
    End Property
    Public ReadOnly Property NumericShopOrders() As Boolean
        Get
            NumericShopOrders = c_bNumericShopOrder
        End Get
    End Property
    Public ReadOnly Property NumericCustomerProgressionOnly() As Boolean
        Get
            NumericCustomerProgressionOnly = c_bNumericCustomer
        End Get
    End Property
    Public ReadOnly Property NumericVendorProgressionOnly() As Boolean
        Get
            NumericVendorProgressionOnly = c_bNumericVendor
        End Get
    End Property
    Public ReadOnly Property RightAlignVendorEsOnly() As Boolean
        Get
            If c_bRightAlignVendor Is Nothing Then
                Dim sStat As String = ""
                GetESAlignmentValue(Me.g_oSQLConnection.ConnectionString, sStat)
            End If

            RightAlignVendorEsOnly = c_bRightAlignVendor.Value
        End Get
    End Property
    Public ReadOnly Property RightAlignCustomerEsOnly() As Boolean
        Get
            RightAlignCustomerEsOnly = c_bRightAlignCustomer
        End Get
    End Property
    Friend Property AdoConnection() As System.Data.SqlClient.SqlConnection
        Get
            AdoConnection = Nothing
        End Get
        Set(ByVal Value As System.Data.SqlClient.SqlConnection)
            g_oSQLConnection = Value
        End Set
    End Property
    Private Property AdoTransaction() As System.Data.SqlClient.SqlTransaction
        Get
            AdoTransaction = Nothing
        End Get
        Set(ByVal Value As System.Data.SqlClient.SqlTransaction)
            g_oSQLTransaction = Value
        End Set
    End Property
    Public ReadOnly Property LoginSSO() As Boolean
        Get
            LoginSSO = c_bLoginSSO
        End Get
    End Property
    Public ReadOnly Property DisableDBLogin() As Boolean
        Get
            DisableDBLogin = c_bDisableDBLogin
        End Get
    End Property
    Public ReadOnly Property TenantName() As String
        Get
            TenantName = c_sTenantName
        End Get
    End Property
    Public ReadOnly Property TenantPort() As String
        Get
            TenantPort = c_sTenantPort
        End Get
    End Property

    Public Property WISYSDB() As String
        Get
            WISYSDB = c_sWISYSDB
        End Get
        Set(ByVal Value As String)
            c_sWISYSDB = Value
        End Set
    End Property

    Public Property LanguageCode() As TrxCommon.LanguageCode
        Get
            LanguageCode = c_eLanguageCode
        End Get
        Set(ByVal value As TrxCommon.LanguageCode)
            c_eLanguageCode = value
        End Set
    End Property
    Public Property LockLanguageCode() As Boolean
        Get
            LockLanguageCode = c_bLockLangCode
        End Get
        Set(ByVal value As Boolean)
            c_bLockLangCode = value
        End Set
    End Property
    Public Function ReturnMacolaDatabaseNames(ByVal sServerName As String, ByRef dtRtnMacolaDatabases As System.Data.DataTable, ByRef sRtnErrMsg As String) As Integer
        Dim sSQL As String = ""
        Dim cn As New SqlClient.SqlConnection
        Dim sCurrentConnString As String = ""
        Dim adpMacolaDatabases As New SqlClient.SqlDataAdapter
        dtRtnMacolaDatabases = New System.Data.DataTable
        Dim drCurrentCustomer As System.Data.DataRow

        Try
            Dim cmSql As SqlClient.SqlCommand = New SqlClient.SqlCommand
            sSQL = "sp_helpdb"
            sCurrentConnString = "data source=" & sServerName & ";initial catalog=" & "Master" & ";user id=FenbeNexUser;password=YOUR_PASSWORD;pooling=false"
            cn.ConnectionString = sCurrentConnString
            cn.Open()
            cmSql.Connection = cn
            cmSql.CommandText = sSQL
            dtRtnMacolaDatabases = cn.GetSchema("Databases")
            Dim colDatabases As New Microsoft.VisualBasic.Collection
            Dim sCurrentDatabase As String = ""

            'Add the databases that are not Macola databases to the Collection in UpperCase Format
            If dtRtnMacolaDatabases.Rows.Count > 0 Then
                For Each drCurrentCustomer In dtRtnMacolaDatabases.Rows
                    sCurrentDatabase = drCurrentCustomer("database_name").ToString

                    If IsMacolaDb(sServerName, sCurrentDatabase) = False Then
                        'We want to hit all of the databases on the current server passed in

                        If colDatabases.Contains(sCurrentDatabase.Trim.ToUpper) = False Then
                            colDatabases.Add(sCurrentDatabase.Trim.ToUpper, sCurrentDatabase.Trim.ToUpper, , )
                        End If
                    End If
                Next
            End If

            Dim iIndex As Short = 0
            iIndex = CShort(dtRtnMacolaDatabases.Rows.Count - 1)

            While iIndex >= 0
                drCurrentCustomer = dtRtnMacolaDatabases.Rows(iIndex)
                sCurrentDatabase = drCurrentCustomer("database_name").ToString.ToUpper
                If colDatabases.Contains(sCurrentDatabase.Trim.ToUpper) = True Then
                    'There was a bug here where the row could be negative, protected against this above.
                    drCurrentCustomer.Delete()
                End If

                iIndex = CShort(iIndex - 1)
            End While

            dtRtnMacolaDatabases.AcceptChanges()

        Catch ex As Exception
            sRtnErrMsg = "ReturnMacolaDatabaseNames:" & ex.Message
            ReturnMacolaDatabaseNames = -1
        Finally
            cn.Close()
        End Try

    End Function
    Private Function IsMacolaDb(ByVal sServer As String, ByVal sDatabase As String) As Boolean

        Dim cn As New SqlClient.SqlConnection
        Dim sConnString As String = ""
        Try
            sConnString = BuildConnectionString(sServer, sDatabase, False, False, False)
            cn.ConnectionString = sConnString
            cn.Open()

            If cn.State = System.Data.ConnectionState.Open Then
                Dim cmSql As SqlClient.SqlCommand = New SqlClient.SqlCommand
                cmSql.Connection = cn

                cmSql.CommandText = "select table_name from INFORMATION_SCHEMA.tables where table_name = 'humres' or table_name = 'compfile_sql'"

                Dim oDataObject As Object = ""
                oDataObject = cmSql.ExecuteScalar
                Dim sDataObject As String = oDataObject & ""

                If sDataObject.Trim = "" Then
                    Return False
                Else
                    Return True
                End If

            Else
                Return False
            End If

        Catch ex As Exception

            Return False
        Finally
            Try
                cn.Close()
            Catch exCn As Exception

            End Try
        End Try


    End Function
    Private Function GetSessionID()

        Dim cmSql As SqlClient.SqlCommand = New SqlClient.SqlCommand("select @@SPID")
        cmSql.CommandTimeout = 60

        If Me.g_oSQLConnection.State = System.Data.ConnectionState.Open Then
            cmSql.Connection = Me.g_oSQLConnection
            cmSql.Transaction = Me.g_oSQLTransaction
            Dim sSessionId As String = ""

            sSessionId = cmSql.ExecuteScalar.ToString

            Me.c_iSessionId = CInt(sSessionId)
        Else
            Me.c_iSessionId = 0
        End If


    End Function
    Public Function CreateServerDSN(ByRef sRtnErrMsg As String) As Integer

        If Me.c_sServer.Trim = "" Then
            sRtnErrMsg = "Server name has not been defined"
            Return -1
        End If

        If Me.c_sDatabase.Trim = "" Then
            sRtnErrMsg = "Database name has not been defined"
            Return -1
        End If

        Call CreateSQLServerDSN(Me.c_sServer, Me.c_sDatabase, True, sRtnErrMsg)

        If sRtnErrMsg.Trim <> "" Then
            sRtnErrMsg = sRtnErrMsg & ": 1"
            Return -1
        End If

        'The DSN is created in the windows ini files, sqlnamsp.ini. Just look at that file to see all of the sql aliases
        Call CreateSQLServerDSN(Me.c_sServer, Me.c_sDatabase, False, sRtnErrMsg)
        If sRtnErrMsg.Trim <> "" Then
            sRtnErrMsg = sRtnErrMsg & ": 2"
            Return -1
        End If


    End Function
    Public Function StartNewSqlTransaction(ByRef sRtnErrMsg As String) As Integer
        Dim iRetVal As Integer = 0

        Try
            iRetVal = SetAllVarsConnectionStr(sRtnErrMsg)

            If iRetVal <> 0 Then
                StartNewSqlTransaction = iRetVal
                Exit Function
            End If

            iRetVal = OpenMainDatabase(True, sRtnErrMsg)
            If iRetVal <> 0 Then
                StartNewSqlTransaction = -1
                Exit Function
            Else
                c_oSqlProcessor.AdoConnetion = g_oSQLConnection
                c_oSqlProcessor.SQLTransaction = g_oSQLTransaction
            End If

        Catch ex As Exception
            sRtnErrMsg = "StartNewSqlTransaction:" & ex.Message
            StartNewSqlTransaction = -1
        End Try


    End Function

    Public Function OpenConnectionForFenbenexDb(ByVal sServer As String, ByVal bStartSqlTrasactionWrapper As Boolean, ByRef sRtnErrMsg As String) As Integer
        Dim iRetVal As Integer = 0

        Try
            c_SystemType = TrxEnums.SystemType.Macola
            c_SAPDBType = TrxEnums.SAPDBType.MSSQL
            c_sServer = sServer
            c_sDatabase = "Fenbenex"
            iRetVal = SetAllVarsConnectionStr(sRtnErrMsg)

            If iRetVal <> 0 Then
                OpenConnectionForFenbenexDb = iRetVal
                Exit Function
            End If

            iRetVal = CheckSqlSecurity(sRtnErrMsg)
            If iRetVal <> 0 Then
                OpenConnectionForFenbenexDb = iRetVal
                Exit Function
            Else
                g_oSQLConnection.ConnectionString = c_sDatabaseConnectionString
                c_oSqlProcessor.CurrentConnString = c_sDatabaseConnectionString
                c_oSqlProcessor.SAPDBType = c_SAPDBType
            End If

            iRetVal = OpenFenbenexDatabase(sRtnErrMsg)

            If iRetVal <> 0 Then
                OpenConnectionForFenbenexDb = -1
            End If

        Catch ex As Exception
            sRtnErrMsg = ex.Message
            OpenConnectionForFenbenexDb = -1
        End Try

    End Function

End Class
