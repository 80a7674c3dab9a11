' Sets up and opens the database connections a ConnectionInfo instance uses: the main company
' database, the Fenbenex database and the msllockdb lock database, plus one-shot login tests
' through the SAPbobsCOM Company object. The Parameters overloads store server, database,
' credentials and application name in class fields and mark the fully qualified connection as not
' open; three of the four overloads then prime the Fenbenex connection. SetAllVarsConnectionStr or
' its HANA variant must build c_sDatabaseConnectionString before OpenMainDatabase opens
' g_oSQLConnection with it and hands the result to the documents object and SQL processor.
' Failures come back as -1 or a nonzero code with text in a ByRef message, not as exceptions.
Option Strict Off
Option Explicit On

Imports Fenbenex.Common

Partial Public Class ConnectionInfo

    ''' <summary>
    ''' Tries a DI API login and disconnects at once. Returns 0 on success. On failure it returns
    ''' GetSQLVersion's nonzero code, Connect's nonzero code with GetLastErrorDescription, or -1
    ''' with the exception text. HANA sets the server type directly. Otherwise the type is copied
    ''' from GetSQLVersion.
    ''' </summary>
    Public Function SAPUserTest(ByVal bHana As Boolean, ByVal Server As String, ByVal CompanyDB As String, ByVal UserName As String, ByVal Password As String, ByRef sRtnErr As String) As Integer
        Dim oSAPCompany As SAPbobsCOM.Company
        Dim iSQLVersion As SAPbobsCOM.BoDataServerTypes
        Dim lRtn As Integer

        oSAPCompany = New SAPbobsCOM.Company

        Try

            ' These class fields are set before GetSQLVersion runs and keep the tested values
            ' after the test returns, whether or not the login succeeds.
            c_sServer = Server
            c_sDatabase = CompanyDB

            If bHana Then
                oSAPCompany.DbServerType = SAPbobsCOM.BoDataServerTypes.dst_HANADB
            Else
                lRtn = GetSQLVersion(iSQLVersion, sRtnErr)
                ' Exit Try skips the connection attempt, so GetSQLVersion's nonzero code and its
                ' message in sRtnErr become the result.
                If lRtn <> 0 Then Exit Try

                Select Case iSQLVersion
                    Case SAPbobsCOM.BoDataServerTypes.dst_MSSQL
                        oSAPCompany.DbServerType = SAPbobsCOM.BoDataServerTypes.dst_MSSQL
                    Case SAPbobsCOM.BoDataServerTypes.dst_MSSQL2005
                        oSAPCompany.DbServerType = SAPbobsCOM.BoDataServerTypes.dst_MSSQL2005
                    Case SAPbobsCOM.BoDataServerTypes.dst_MSSQL2008
                        oSAPCompany.DbServerType = SAPbobsCOM.BoDataServerTypes.dst_MSSQL2008
                    Case SAPbobsCOM.BoDataServerTypes.dst_MSSQL2012
                        oSAPCompany.DbServerType = SAPbobsCOM.BoDataServerTypes.dst_MSSQL2012
                    Case SAPbobsCOM.BoDataServerTypes.dst_MSSQL2014
                        oSAPCompany.DbServerType = SAPbobsCOM.BoDataServerTypes.dst_MSSQL2014
                    Case SAPbobsCOM.BoDataServerTypes.dst_MSSQL2016
                        oSAPCompany.DbServerType = SAPbobsCOM.BoDataServerTypes.dst_MSSQL2016
                    Case SAPbobsCOM.BoDataServerTypes.dst_MSSQL2017
                        oSAPCompany.DbServerType = SAPbobsCOM.BoDataServerTypes.dst_MSSQL2017
                    Case SAPbobsCOM.BoDataServerTypes.dst_MSSQL2019
                        oSAPCompany.DbServerType = SAPbobsCOM.BoDataServerTypes.dst_MSSQL2019
                    ' A version not in the list leaves DbServerType at whatever the new Company
                    ' object starts with, and the connect is still attempted.
                    Case Else
                End Select

            End If

            oSAPCompany.AuthenticateUser(UserName, Password)

            oSAPCompany.Server = Server
            oSAPCompany.CompanyDB = CompanyDB
            oSAPCompany.UserName = UserName
            oSAPCompany.Password = Password
            oSAPCompany.DbUserName = "AppDbUser"
            oSAPCompany.DbPassword = "DB_PASSWORD_PLACEHOLDER"
            oSAPCompany.language = SAPbobsCOM.BoSuppLangs.ln_English
            oSAPCompany.UseTrusted = False

            ' Connect returns 0 on success; any other code is passed back to the caller unchanged.
            lRtn = oSAPCompany.Connect()
            If lRtn <> 0 Then
                sRtnErr = oSAPCompany.GetLastErrorDescription
                Exit Try
            End If

            ' Reached only after a successful Connect. The Company object serves only this test.
            oSAPCompany.Disconnect()

        Catch ex As Exception
            lRtn = -1
            sRtnErr = ex.Message
        End Try

        Return lRtn

    End Function

    ''' <summary>
    ''' Runs the same login test as the HANA branch of SAPUserTest, but it does not call
    ''' AuthenticateUser and does not change c_sServer or c_sDatabase. GetSQLVersion still runs
    ''' first, and a nonzero result from it ends the test before any connect.
    ''' </summary>
    Public Function SAPHanaUserTest(ByVal Server As String, ByVal CompanyDB As String, ByVal UserName As String, ByVal Password As String, ByRef sRtnErr As String) As Integer

        Dim lRtn As Integer

        Dim oSAPCompany As SAPbobsCOM.Company
        Dim iSQLVersion As SAPbobsCOM.BoDataServerTypes

        oSAPCompany = New SAPbobsCOM.Company

        Try

            ' Only the return code is used here. The version written to iSQLVersion is ignored
            ' because the server type is fixed to HANA below.
            lRtn = GetSQLVersion(iSQLVersion, sRtnErr)
            If lRtn <> 0 Then Exit Try

            oSAPCompany.DbServerType = SAPbobsCOM.BoDataServerTypes.dst_HANADB
            oSAPCompany.Server = Server
            oSAPCompany.CompanyDB = CompanyDB
            oSAPCompany.UserName = UserName
            oSAPCompany.Password = Password
            oSAPCompany.DbUserName = "appdbuser"
            oSAPCompany.DbPassword = "DB_PASSWORD_PLACEHOLDER"
            oSAPCompany.language = SAPbobsCOM.BoSuppLangs.ln_English
            oSAPCompany.UseTrusted = False

            lRtn = oSAPCompany.Connect()
            If lRtn <> 0 Then
                sRtnErr = oSAPCompany.GetLastErrorDescription
                Exit Try
            End If

            oSAPCompany.Disconnect()

        Catch ex As Exception
            lRtn = -1
            sRtnErr = ex.Message
        End Try

        Return lRtn

    End Function
    ''' <summary>
    ''' Records connection settings without a SQL login, so c_bUserAndPasswordPassedIn is False, and
    ''' then primes the Fenbenex connection. The prime's message is discarded and every exception is
    ''' swallowed, so the caller gets no failure signal. c_SystemType is assigned only after the
    ''' prime, so priming runs under whatever system type was already in place.
    ''' </summary>
    Public Sub Parameters(ByVal Server As String, ByVal Database As String, ByVal ApplicationName As String)

        Dim sRtnErrMsg As String = ""


        '*****************
        'Get Parameters, parameters get passed in so defaults should not be needed anymore.
        '*****************
        If SystemType = TrxEnums.SystemType.SAP Then Exit Sub

        Try

            'Get Macola 5 parameters
            c_sServer = Server
            c_sDatabase = Database
            c_sSqlUser = ""
            c_sPassword = ""
            c_bUserAndPasswordPassedIn = False

            c_bFullyQualifiedConnectionOpen = False

            ' A blank or all-space name falls back to "macmss". A Nothing name throws at Trim, and
            ' the empty Catch then skips the prime and the system type assignments.
            c_sApplicationName = IIf(ApplicationName.Trim = "", "macmss", ApplicationName)

            PrimeFenbenexConnection(sRtnErrMsg)
            c_SystemType = TrxEnums.SystemType.Macola
            c_SAPDBType = TrxEnums.SAPDBType.MSSQL

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' The only overload that neither closes the global connections nor primes Fenbenex. It just
    ''' stores the values and always uses "macmss" as the application name.
    ''' </summary>
    Public Sub Parameters(ByVal Server As String, ByVal Database As String)

        '*****************
        'Get Parameters, parameters get passed in so defaults should not be needed anymore.
        '*****************
        If SystemType = TrxEnums.SystemType.SAP Then Exit Sub

        Try

            'Get Macola 5 parameters
            c_sServer = Server
            c_sDatabase = Database
            c_sSqlUser = ""
            c_sPassword = ""
            c_bUserAndPasswordPassedIn = False

            c_bFullyQualifiedConnectionOpen = False

            c_sApplicationName = "macmss"
            c_SystemType = TrxEnums.SystemType.Macola
            c_SAPDBType = TrxEnums.SAPDBType.MSSQL

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Closes both global connections before storing the new values, so a repeated call does not
    ''' leave the old connections open. It then derives the passed-in flag and primes the Fenbenex
    ''' connection.
    ''' </summary>
    Public Sub Parameters(ByVal Server As String, ByVal Database As String, ByVal User As String, ByVal Password As String)

        Dim sRtnErrMsg As String = ""

        '*****************
        'Get Parameters, parameters get passed in so defaults should not be needed anymore.
        'These will not be hard coded in SysMan, PosMan, ApMan, etc. there will be a location where they
        'are loaded.  Only development will use hardcoding and only in singlerelease mode.  For folder it will use
        'a .ini file in the executable folder.  For server it will delegate it completely once server module is done.
        '*****************

        'Close at the start in case another parameters() routine is called unnormally back to back.
        If SystemType = TrxEnums.SystemType.SAP Then Exit Sub

        Try

            Try
                ' One shared Try covers both closes: if the first close throws (for example on
                ' Nothing), the second connection is not closed.
                g_oSQLConnection.Close()
                g_oSQLConnection2.Close()
            Catch ex As Exception
            End Try

            'Get Macola 5 parameters
            c_sServer = Server
            c_sDatabase = Database
            c_sSqlUser = User
            c_sPassword = Password
            c_sApplicationName = "macmss"
            c_bFullyQualifiedConnectionOpen = False

            ' The flag is False only when both values are blank after trimming. User "sa" with
            ' Password "" gives True. Because And does not short-circuit, a Nothing in either
            ' value throws, and the outer Catch skips priming.
            If c_sSqlUser.Trim = "" And c_sPassword.Trim = "" Then
                c_bUserAndPasswordPassedIn = False
            Else
                c_bUserAndPasswordPassedIn = True
            End If

            PrimeFenbenexConnection(sRtnErrMsg)
            c_SystemType = TrxEnums.SystemType.Macola
            c_SAPDBType = TrxEnums.SAPDBType.MSSQL

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Combines the closing and credential flag logic of the four-argument overload with the
    ''' application-name fallback of the three-argument one.
    ''' </summary>
    Public Sub Parameters(ByVal Server As String, ByVal Database As String, ByVal User As String, ByVal Password As String, ByVal ApplicationName As String)

        Dim sRtnErrMsg As String = ""


        '*****************
        'Get Parameters, parameters get passed in so defaults should not be needed anymore.
        'These will not be hard coded in SysMan, PosMan, ApMan, etc. there will be a location where they
        'are loaded.  Only development will use hardcoding and only in singlerelease mode.  For folder it will use
        'a .ini file in the executable folder.  For server it will delegate it completely once server module is done.
        '*****************

        'Close at the start in case another parameters() routine is called unnormally back to back.
        If SystemType = TrxEnums.SystemType.SAP Then Exit Sub

        Try

            Try
                g_oSQLConnection.Close()
                g_oSQLConnection2.Close()
            Catch ex As Exception
            End Try

            'Get Macola 5 parameters
            c_sServer = Server
            c_sDatabase = Database
            c_sSqlUser = User
            c_sPassword = Password
            c_bFullyQualifiedConnectionOpen = False

            c_sApplicationName = IIf(ApplicationName.Trim = "", "macmss", ApplicationName)

            If c_sSqlUser.Trim = "" And c_sPassword.Trim = "" Then
                c_bUserAndPasswordPassedIn = False
            Else
                c_bUserAndPasswordPassedIn = True
            End If

            PrimeFenbenexConnection(sRtnErrMsg)
            c_SystemType = TrxEnums.SystemType.Macola
            c_SAPDBType = TrxEnums.SAPDBType.MSSQL

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Opens the Fenbenex database and reads the license table through c_oLicenseCodeRights;
    ''' returns 0 or -1. The HANA branch uses a HANA connection from HANAProvider and gives the
    ''' license reader c_oSQLFenbenexDBProcessor. The other branch uses a SqlClient connection to
    ''' the Fenbenex catalog and gives the license reader SqlProcessor.
    ''' </summary>
    Private Function OpenFenbenexDatabase(ByRef sRtnErrMsg As String) As Integer

        Dim lRtn As Integer = 0

        Try

            If c_SystemType = TrxEnums.SystemType.HANA Then

                If Me.c_bUsePooling = True Then
                    c_sFenbenexDbConnectionString = "Server=" + c_sServer + ";UserID=" + c_sSqlUser + ";Password=" + c_sPassword + ";Pooling=true"
                Else
                    c_sFenbenexDbConnectionString = "Server=" + c_sServer + ";UserID=" + c_sSqlUser + ";Password=" + c_sPassword
                End If

                ' The HANA connection is created only once. Later calls reuse it, and a rebuilt
                ' connection string reaches only the processor fields below, not this object.
                If g_oSQLFenbenexDbConnectionHANA Is Nothing Then
                    g_oSQLFenbenexDbConnectionHANA = HANAProvider.GetNewHANAConnection(lRtn, sRtnErrMsg)
                End If

                If g_oSQLFenbenexDbConnectionHANA Is Nothing Then
                    sRtnErrMsg = "An error occurred creating a HANA Connection: " & sRtnErrMsg
                    Return -1
                End If

                c_oSQLFenbenexDBProcessor.CurrentConnString = c_sFenbenexDbConnectionString
                c_oSQLFenbenexDBProcessor.HANAConnectionString = c_sFenbenexDbConnectionString
                c_oSQLFenbenexDBProcessor.HANAConnection = g_oSQLFenbenexDbConnectionHANA
                c_oSQLFenbenexDBProcessor.SystemType = c_SystemType
                c_oLicenseCodeRights.SQLMacLockProcessor = c_oSQLFenbenexDBProcessor
                If c_oLicenseCodeRights.ReadLicenseTable(c_sBypassLicenseCheckPassword, sRtnErrMsg) <> 0 Then
                    sRtnErrMsg = "OpenFenbenexDatabase:" & sRtnErrMsg
                    Return -1
                End If

            Else 'Macola

                If Me.c_bUsePooling = True Then
                    c_sFenbenexDbConnectionString = "data source=" + c_sServer + ";initial catalog=Fenbenex;user id=AppDbUser;password=DB_PASSWORD_PLACEHOLDER;Application Name=macmss;persist security info = true;pooling=true"
                Else
                    c_sFenbenexDbConnectionString = "data source=" + c_sServer + ";initial catalog=Fenbenex;user id=AppDbUser;password=DB_PASSWORD_PLACEHOLDER;Application Name=macmss;persist security info = true;pooling=false"
                End If

                If g_oSQLFenbenexDbConnection Is Nothing Then
                    g_oSQLFenbenexDbConnection = New SqlClient.SqlConnection
                End If

                c_oSQLFenbenexDBProcessor.CurrentConnString = c_sFenbenexDbConnectionString

                ' Assigning ConnectionString on an open SqlConnection throws, so an already open
                ' or connecting connection keeps its earlier string even if c_sServer has changed
                ' since.
                If g_oSQLFenbenexDbConnection.State <> ConnectionState.Open And _
                   g_oSQLFenbenexDbConnection.State <> ConnectionState.Connecting Then

                    g_oSQLFenbenexDbConnection.ConnectionString = c_sFenbenexDbConnectionString
                    g_oSQLFenbenexDbConnection.Open()
                End If

                ' If the connection is not Open here (for example still Connecting), the license
                ' read is skipped and 0 is returned.
                If g_oSQLFenbenexDbConnection.State = ConnectionState.Open Then
                    c_oLicenseCodeRights.SQLMacLockProcessor = SqlProcessor
                    If c_oLicenseCodeRights.ReadLicenseTable(c_sBypassLicenseCheckPassword, sRtnErrMsg) <> 0 Then
                        sRtnErrMsg = "OpenFenbenexDatabase:" & sRtnErrMsg
                        Return -1
                    End If
                End If

            End If

        Catch ex As Exception
            sRtnErrMsg = "OpenFenbenexDatabase: Failed to connect to the Fenbenex database. Check that the Fenbenex database was created. " & ex.Message
            lRtn = -1
        End Try

        Return lRtn

    End Function

    ''' <summary>
    ''' Same pattern as the SQL Server branch of OpenFenbenexDatabase, aimed at the msllockdb
    ''' catalog. lRtn starts at the Integer default of 0, so the result is 0 unless the license read
    ''' fails or an exception occurs.
    ''' </summary>
    Private Function OpenMaclockDatabase(ByRef sRtnErrMsg As String) As Integer

        'Get the main database connection going
        Dim lRtn As Integer

        Try

            If Me.c_bUsePooling = True Then
                c_sMacLockConnectionString = "data source=" + c_sServer + ";initial catalog=msllockdb;user id=AppDbUser;password=DB_PASSWORD_PLACEHOLDER;Application Name=macmss;persist security info = true;pooling=true"
            Else
                c_sMacLockConnectionString = "data source=" + c_sServer + ";initial catalog=msllockdb;user id=AppDbUser;password=DB_PASSWORD_PLACEHOLDER;Application Name=macmss;persist security info = true;pooling=false"
            End If

            If g_oSQLMacLockConnection Is Nothing Then
                g_oSQLMacLockConnection = New SqlClient.SqlConnection
            End If

            ' The lock processor gets the new string even when the open connection below keeps its
            ' old one.
            g_oSQLMacLockProcessor.MacLockConnString = c_sMacLockConnectionString
            If g_oSQLMacLockConnection.State <> ConnectionState.Open And _
               g_oSQLMacLockConnection.State <> ConnectionState.Connecting Then

                g_oSQLMacLockConnection.ConnectionString = c_sMacLockConnectionString
                g_oSQLMacLockConnection.Open()
            End If

            c_oLicenseCodeRights.SQLMacLockProcessor = SqlProcessor

            ' As in OpenFenbenexDatabase, the license table is read only when the connection ended
            ' up Open.
            If g_oSQLMacLockConnection.State = ConnectionState.Open Then
                If c_oLicenseCodeRights.ReadLicenseTable(c_sBypassLicenseCheckPassword, sRtnErrMsg) <> 0 Then
                    sRtnErrMsg = "OpenMaclockDatabase:" & sRtnErrMsg
                    Return -1
                End If
            End If

        Catch ex As Exception
            sRtnErrMsg = "OpenMaclockDatabase:" & ex.Message
            lRtn = -1
        End Try

        Return lRtn

    End Function

    ''' <summary>
    ''' Opens the Fenbenex connection and closes it again at once, so setup problems show up during
    ''' Parameters rather than at first use. The close's message goes to a local that is discarded.
    ''' If OpenFenbenexConnection throws before returning, lRtnErrCd is still 0 and 0 is returned.
    ''' </summary>
    Private Function PrimeFenbenexConnection(ByRef sRtnErr As String) As Integer
        'Primes the Fenbenex connection
        Dim lRtnErrCd As Integer
        Dim sCurErrRtnMsg As String = ""

        Try

            lRtnErrCd = OpenFenbenexConnection(False, sRtnErr)
            If lRtnErrCd <> 0 Then Exit Try

            ' Skipped when the open failed, because Exit Try jumps past it.
            CloseFenbenexConnection(TrxEnums.TransactionAction.NoTransaction, sCurErrRtnMsg)

        Catch ex As Exception

        End Try

        Return lRtnErrCd

    End Function

    ''' <summary>
    ''' Gives 0 unless an exception is thrown, which returns -1 with the reason in sRtnErrMsg and
    ''' leaves c_sDatabaseConnectionString empty. A failed close reports only through sRtnErrMsg.
    ''' </summary>
    Private Function SetAllVarsConnectionStr(ByRef sRtnErrMsg As String) As Integer

        ' Progress marker appended to the error text. For example, ":3.4" means the failure came
        ' at the second Close or while building the string.
        Dim dStepVal As Double = 0

        ' The documents object is cleared here and filled again by the Finally block of
        ' OpenMainDatabase.
        c_oDocuments.CurrentServer = ""
        c_oDocuments.CurrentDataBase = ""
        c_oDocuments.CurrentUser = ""
        c_oDocuments.CurrentPassword = ""
        c_oDocuments.CurrentVersion = TrxEnums.MacolaVersion.VersionES

        c_sDatabaseConnectionString = ""
        c_sDatabaseConnectionStringPublic = ""

        c_sCurrentConnString = ""
        ' Only Nothing is replaced with "Localhost"; an empty string is kept. Localhost names are
        ' later resolved to the real server name in OpenMainDatabase.
        If c_sServer Is Nothing Then c_sServer = "Localhost"
        Try

            dStepVal = 1
            dStepVal = 2
            ' The host name becomes the Workstation ID and is set only while blank, so the first
            ' value sticks across calls. Logged-in user " clerk1 " gives "SDK\clerk1"; the inner
            ' IIf test is always true in this branch. A Nothing c_sHostName throws here, and the
            ' method returns -1 at step 2.
            If c_sHostName.Trim = "" Then
                If c_sLoggedInUserForHostName.Trim <> "" Then
                    c_sHostName = "SDK" & IIf(c_sLoggedInUserForHostName.Trim <> "", "\" & c_sLoggedInUserForHostName.Trim, "")
                Else
                    If Environment.UserName.Trim <> "" Then
                        c_sHostName = "SDK\" & Environment.UserName
                    Else
                        c_sHostName = "SDK\Undefined User"
                    End If
                End If
            End If

            dStepVal = 3
            ' A failed close only writes sRtnErrMsg and does not stop the build, which is why a
            ' failed close reports only through the message.
            Try
                If g_oSQLConnection.State = ConnectionState.Open Then
                    g_oSQLConnection.Close()
                End If
            Catch ex As Exception
                sRtnErrMsg = "OpenMainDatabase:" & ex.Message & " :" & dStepVal.ToString
            End Try

            dStepVal = 3
            ' Because the flag is forced to False, the block below always runs, and credentials
            ' given to Parameters are replaced by the fixed application login for this connection
            ' string.
            c_bUserAndPasswordPassedIn = False
            If c_bUserAndPasswordPassedIn = False Then
                c_sSqlUser = "AppDbUser"
                c_sPassword = "DB_PASSWORD_PLACEHOLDER"
            End If
            dStepVal = 3.4
            ' This close sits outside the inner Try, so an exception here, such as a Nothing
            ' connection, returns -1 with step 3.4.
            g_oSQLConnection.Close()
            ' For server SRV1, database DATA01, application macmss and host SDK\clerk1 with
            ' pooling on, this gives "data source=SRV1;initial catalog=DATA01;user
            ' id=AppDbUser;password=<c_sPassword>;Application Name=macmss;persist security info =
            ' true;LANGUAGE=us_english;Workstation ID =SDK\clerk1;pooling=true".
            If Me.c_bUsePooling = True Then
                c_sDatabaseConnectionString = "data source=" + c_sServer + ";initial catalog=" + c_sDatabase + ";user id=" + c_sSqlUser + ";password=" + c_sPassword + ";Application Name=" + c_sApplicationName + ";persist security info = true;" + "LANGUAGE=us_english;Workstation ID =" + c_sHostName + ";pooling=true"
            Else
                c_sDatabaseConnectionString = "data source=" + c_sServer + ";initial catalog=" + c_sDatabase + ";user id=" + c_sSqlUser + ";password=" + c_sPassword + ";Application Name=" + c_sApplicationName + ";persist security info = true;" + "LANGUAGE=us_english;Workstation ID =" + c_sHostName + ";pooling=false"
            End If
            dStepVal = 3.5

        Catch ex As Exception

            sRtnErrMsg = "SetAllVarsConnectionStr:" & ex.Message & " :" & dStepVal.ToString
            Return -1

        End Try

    End Function

    ''' <summary>
    ''' Same resets and host name rule as SetAllVarsConnectionStr, but it does not close
    ''' g_oSQLConnection or default c_sServer. Its string carries only server, user, password and
    ''' pooling, with no catalog. It always uses the fixed application login and returns 0, or -1
    ''' with the exception text.
    ''' </summary>
    Private Function SetAllVarsConnectionStrHANA(ByRef sRtnErrMsg As String) As Integer

        Dim lRtn As Integer = 0

        c_oDocuments.CurrentServer = ""
        c_oDocuments.CurrentDataBase = ""
        c_oDocuments.CurrentUser = ""
        c_oDocuments.CurrentPassword = ""
        c_oDocuments.CurrentVersion = TrxEnums.MacolaVersion.VersionES

        c_sDatabaseConnectionString = ""
        c_sDatabaseConnectionStringPublic = ""

        c_sCurrentConnString = ""

        Try

            If c_sHostName.Trim = "" Then
                If c_sLoggedInUserForHostName.Trim <> "" Then
                    c_sHostName = "SDK" & IIf(c_sLoggedInUserForHostName.Trim <> "", "\" & c_sLoggedInUserForHostName.Trim, "")
                Else
                    If Environment.UserName.Trim <> "" Then
                        c_sHostName = "SDK\" & Environment.UserName
                    Else
                        c_sHostName = "SDK\Undefined User"
                    End If
                End If
            End If

            c_sSqlUser = "AppDbUser"
            c_sPassword = "DB_PASSWORD_PLACEHOLDER"

            If Me.c_bUsePooling = True Then
                c_sDatabaseConnectionString = "Server=" + c_sServer + ";UserID=" + c_sSqlUser + ";Password=" + c_sPassword + ";pooling=true"
            Else
                c_sDatabaseConnectionString = "Server=" + c_sServer + ";UserID=" + c_sSqlUser + ";Password=" + c_sPassword + ";pooling=false"
            End If

        Catch ex As Exception

            sRtnErrMsg = ex.Message
            lRtn = -1

        End Try

        Return lRtn

    End Function


    Private Function OpenMainDatabase(ByVal bOpenWithTrxWrapper As Boolean, ByRef sRtnErrMsg As String) As Integer

        '@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@
        'Sets c_sCurrentConnString
        'These are all done on every open, does not matter if static is open already
        '@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@

        'Get the main database connection going
        Dim lRtn As Integer
        ' The step number is copied into sRtnErrMsg as the method runs, so an early Return carries
        ' it. For example, a GetSessionID failure returns "Error getting Connection SPID:5". On
        ' the normal path the message is reset to "" before the server-name check.
        Dim dStepVal As Double = 0
        Dim sExtraErrMsg As String = ""

        Try

            ' Opens unconditionally. The state check further down reopens only if this Open left
            ' the connection in some other state.
            g_oSQLConnection.ConnectionString = c_sDatabaseConnectionString
            g_oSQLConnection.Open()
            c_bFullyQualifiedConnectionOpen = True
            dStepVal = 3.6

            sRtnErrMsg = dStepVal.ToString

            dStepVal = 4
            sRtnErrMsg = dStepVal.ToString


            dStepVal = 4.1
            sRtnErrMsg = dStepVal.ToString

            'Set parent database connection object value
            If g_oSQLConnection.State <> ConnectionState.Open Then
                g_oSQLConnection.ConnectionString = c_sDatabaseConnectionString
                g_oSQLConnection.Open()
                c_bFullyQualifiedConnectionOpen = True
            End If

            dStepVal = 4.2
            sRtnErrMsg = dStepVal.ToString
            ' This public string is built from the fields, never opened here. The HANA form
            ' repeats server and credentials. The SQL Server form drops user and password and uses
            ' Trusted_Connection=True, so holders of it connect with Windows authentication.
            If SystemType = TrxEnums.SystemType.HANA Then

                If Me.c_bUsePooling = True Then
                    c_sDatabaseConnectionStringPublic = "Server=" + c_sServer + ";UserID=" + c_sSqlUser + ";Password=" + c_sPassword + ";Pooling=true"
                Else
                    c_sDatabaseConnectionStringPublic = "Server=" + c_sServer + ";UserID=" + c_sSqlUser + ";Password=" + c_sPassword
                End If

            Else

                If Me.c_bUsePooling = True Then
                    c_sDatabaseConnectionStringPublic = "data source=" + c_sServer + ";initial catalog=" + c_sDatabase + ";Application Name=" + c_sApplicationName _
                                                            & ";Trusted_Connection=True;" + "LANGUAGE=us_english;Workstation ID =" + c_sHostName + ";pooling=true"
                Else
                    c_sDatabaseConnectionStringPublic = "data source=" + c_sServer + ";initial catalog=" + c_sDatabase + ";Application Name=" + c_sApplicationName _
                                                            & ";Trusted_Connection=True;" + "LANGUAGE=us_english;Workstation ID =" + c_sHostName + ";pooling=false"
                End If

            End If
            'end set connection object value

            dStepVal = 5
            sRtnErrMsg = dStepVal.ToString

            ' With the wrapper, a nonzero result from GetSessionID makes the open return -1 while
            ' the connection stays open. Otherwise a transaction is started and kept in the shared
            ' g_oSQLTransaction.
            If bOpenWithTrxWrapper = True Then
                If CInt(GetSessionID()) <> 0 Then  'Get Transaction ID for open transaction people for caller
                    sRtnErrMsg = "Error getting Connection SPID:" & sRtnErrMsg
                    Return -1
                End If
                g_oSQLTransaction = g_oSQLConnection.BeginTransaction()
            End If

            ' The processor gets the string as it stands now, so a server-name replacement below
            ' does not reach c_oSqlProcessor on this call.
            c_sCurrentConnString = c_sDatabaseConnectionString
            c_oSqlProcessor.CurrentConnString = c_sCurrentConnString

            dStepVal = 6.1


            sRtnErrMsg = dStepVal.ToString

            sRtnErrMsg = ""
            If c_sServer Is Nothing Then
                sExtraErrMsg = "c_sServer is nothing"
            Else
                sExtraErrMsg = c_sServer
            End If

            dStepVal = 7

            ' Matches the four local aliases in any case after trimming. A Nothing c_sServer
            ' throws here, and the message then ends with step 7 and "c_sServer is nothing".
            If c_sServer.Trim.ToUpper = "(LOCAL)" Or c_sServer.Trim.ToUpper = "(LOCALHOST)" Or c_sServer.Trim.ToUpper = "LOCAL" Or c_sServer.Trim.ToUpper = "LOCALHOST" Then
                dStepVal = 7.1
                If ModGlbVars.c_bDebugMode Then MsgBox("Connection string before GetServerRealName  = " & c_sDatabaseConnectionString)

                dStepVal = 7.2
                GetServerRealName(sRtnErrMsg)
                dStepVal = 7.3
                ' Any nonblank message from GetServerRealName returns -1. The Finally block still
                ' runs and the opened connection stays open.
                If sRtnErrMsg.Trim <> "" Then
                    Return -1
                End If
                dStepVal = 7.4
                If c_sServerRealName.Trim <> "" Then
                    dStepVal = 7.5
                    ' Replace with start 1 and count 1 changes only the first case-insensitive
                    ' match, which is the data source value. For example, "data
                    ' source=localhost;..." with real name SRV1 becomes "data source=SRV1;...".
                    ' The already open connection keeps the original string.
                    c_sDatabaseConnectionString = Replace(c_sDatabaseConnectionString, c_sServer, c_sServerRealName, 1, 1, CompareMethod.Text)
                    c_sDatabaseConnectionStringPublic = Replace(c_sDatabaseConnectionStringPublic, c_sServer, c_sServerRealName, 1, 1, CompareMethod.Text)
                    c_sServer = c_sServerRealName
                End If
                dStepVal = 7.6
                If ModGlbVars.c_bDebugMode Then MsgBox("Connection string after GetServerRealName  = " & c_sDatabaseConnectionString)

            Else
                ' Names that are not local aliases serve as the real name unchanged.
                c_sServerRealName = c_sServer
            End If

            dStepVal = 8

        Catch ex As Exception

            sRtnErrMsg = "OpenMainDatabase:" & ex.Message & " Error point=" & dStepVal.ToString & " :ExtraErrMsg:" & sExtraErrMsg
            lRtn = -1

        Finally
            ' Runs on success, on exceptions and on early returns, so the documents object and
            ' c_sCurrentConnString always match the fields, including any renamed server.
            c_oDocuments.CurrentServer = c_sServer
            c_oDocuments.CurrentDataBase = c_sDatabase
            c_oDocuments.CurrentUser = c_sSqlUser
            c_oDocuments.CurrentPassword = c_sPassword
            c_sCurrentConnString = c_sDatabaseConnectionString

        End Try

        Return lRtn

    End Function

    ''' <summary>
    ''' Sets the server and fills in the fixed application login when either the user or the
    ''' password is blank. For example, user "sa" with a blank password has both replaced. The
    ''' function returns 0 on every path, so callers can detect a problem only through sRtnErrMsg.
    ''' </summary>
    Public Function InitializeLicense(ByVal sServer As String, ByRef sRtnErrMsg As String) As Integer

        Try

            c_sServer = sServer
            If String.IsNullOrWhiteSpace(c_sSqlUser) OrElse String.IsNullOrWhiteSpace(c_sPassword) Then
                c_sSqlUser = "AppDbUser"
                c_sPassword = "DB_PASSWORD_PLACEHOLDER"
            End If

        Catch ex As Exception

            sRtnErrMsg = "InitializeLicense: " & ex.Message
            Return 0

        End Try

    End Function

End Class
