Imports Fenbenex.Common.v5

Public Class License

#Region "DataStructure"


#End Region

    Dim g_oSQLMacLockProcessor As New cSqlProcessorMacLock(TrxEnums.DatabaseType.Maclock)
    Dim c_oTrxCommon As New TrxCommon

#Region "Module Level Variables"
    Dim c_oDataConnection As ConnectionInfo
#End Region
    ''' <summary>
    ''' The error message is thrown away, so a failed read looks the same as a missing license.
    ''' </summary>
    Public Function LicenseCheck(ByVal sModuleCode As String) As Boolean
        Dim sRtnErrMsg As String = ""
        Return InternalLicenseCheck(sModuleCode, sRtnErrMsg)
    End Function
    ''' <summary>
    ''' Maps the enum to the module code stored in FenbeNexLicense. An enum value with no case here
    ''' returns False without querying the database.
    ''' </summary>
    Public Function LicenseCheck(ByVal eLicenseItem As TrxEnums.FenbenexLicenseCode) As Boolean
        Dim sLicenseCode As String = ""
        Select Case eLicenseItem
            Case TrxEnums.FenbenexLicenseCode.Agility_Administrator
                sLicenseCode = "Agility-Administrator"
            Case TrxEnums.FenbenexLicenseCode.Agility_Developer
                sLicenseCode = "Agility-Developer"
            Case TrxEnums.FenbenexLicenseCode.Agility_Fenbenex
                sLicenseCode = "Agility-Fenbenex"

            Case TrxEnums.FenbenexLicenseCode.Distribution
                sLicenseCode = "Distribution"
            Case TrxEnums.FenbenexLicenseCode.Distribution_SDK
                sLicenseCode = "DistributionSDK"
            Case TrxEnums.FenbenexLicenseCode.PickPack
                sLicenseCode = "PickPack"
            Case TrxEnums.FenbenexLicenseCode.POP
                sLicenseCode = "POP"
            Case TrxEnums.FenbenexLicenseCode.POP_SDK
                sLicenseCode = "POPSDK"
            Case TrxEnums.FenbenexLicenseCode.SerialLot
                sLicenseCode = "SerLot"
            Case TrxEnums.FenbenexLicenseCode.SFC
                sLicenseCode = "SFC"
            Case TrxEnums.FenbenexLicenseCode.SFC_SDK
                sLicenseCode = "SFCSDK"
            Case TrxEnums.FenbenexLicenseCode.Agility_Analytics
                sLicenseCode = "PES-AGILITY-ANALYTICS"
        End Select
        If sLicenseCode = "" Then Return False
        Dim sRtnErrMsg As String = ""
        Return InternalLicenseCheck(sLicenseCode, sRtnErrMsg)
    End Function

    ''' <summary>
    ''' Inserts a wsusers row with UserID set to Guid.Empty. Admin is set only for Administrator,
    ''' not for Developer or FenbenexDeveloper.
    ''' </summary>
    Public Function WriteNewWsUserRecord(ByVal sUserName As String, ByVal sFullName As String, ByVal eSecurityLevel As OnePlaceEnums.UserSecurityLevel, ByVal sCreatedBy As String, ByRef sRtnErrMsg As String) As Integer
        Dim sCmd As String = ""

        sCmd = "INSERT INTO [fenbenex].[dbo].[wsUsers]"
        sCmd &= "([UserID]"
        sCmd &= ",[UserName]"
        sCmd &= ",[DomainUserName]"
        sCmd &= ",[Password]"
        sCmd &= ",[FullName]"
        sCmd &= ",[Admin]"
        sCmd &= ",[SecurityLvl]"
        sCmd &= ",[UseADforPassword]"
        sCmd &= ",[IsAMUser]"
        sCmd &= ",[IsAEUser]"
        sCmd &= ",[IsAWUser]"
        sCmd &= ",[UserImage]"
        sCmd &= ",[BlockAccess]"
        sCmd &= ",[CreatedBy]"
        sCmd &= ",[CreatedDate]"
        sCmd &= ",[LastModifiedBy]"
        sCmd &= ",[LastModifiedDate])"
        sCmd &= "VALUES "
        sCmd &= "(@UserID"
        sCmd &= ",@UserName"
        sCmd &= ",@DomainUserName"
        sCmd &= ",@Password"
        sCmd &= ",@FullName"
        sCmd &= ",@Admin"
        sCmd &= ",@SecurityLvl"
        sCmd &= ",@UseADforPassword"
        sCmd &= ",@IsAMUser"
        sCmd &= ",@IsAEUser"
        sCmd &= ",@IsAWUser"
        sCmd &= ",@UserImage"
        sCmd &= ",@BlockAccess"
        sCmd &= ",@CreatedBy"
        sCmd &= ",@CreatedDate"
        sCmd &= ",@LastModifiedBy"
        sCmd &= ",@LastModifiedDate)"
        Try

            Dim oDataAdapter As New SqlClient.SqlDataAdapter
            Dim oCmd As New SqlClient.SqlCommand(sCmd)

            oCmd.Parameters.Add("@UserID", SqlDbType.UniqueIdentifier).Value = Guid.Empty
            oCmd.Parameters.Add("@UserName", SqlDbType.VarChar, 50).Value = sUserName
            oCmd.Parameters.Add("@FullName", SqlDbType.VarChar, 120).Value = sFullName
            If eSecurityLevel = OnePlaceEnums.UserSecurityLevel.Administrator Then
                oCmd.Parameters.Add("@Admin", SqlDbType.SmallInt, 2).Value = True
            Else
                oCmd.Parameters.Add("@Admin", SqlDbType.SmallInt, 2).Value = False
            End If
            oCmd.Parameters.Add("@SecurityLvl", SqlDbType.SmallInt, 2).Value = eSecurityLevel
            oCmd.Parameters.Add("@CreatedBy", SqlDbType.VarChar, 50).Value = sCreatedBy
            ' Date.Today stores the date with a midnight time.
            oCmd.Parameters.Add("@CreatedDate", SqlDbType.DateTime, 8).Value = Date.Today
            ' The result of ProcessSQL is not checked. A return of 0 means only that no exception
            ' was thrown, and any processor error is left in sRtnErrMsg.
            c_oDataConnection.SqlProcessor.ProcessSQL(oCmd, False, sRtnErrMsg)
            Return 0
        Catch ex As Exception
            sRtnErrMsg = "WriteNewWsUserRecord:" & ex.Message
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' Returns 0 with bRtnUserFound False when no row matches. If several rows share the name, the
    ''' first row's UserID is used.
    ''' </summary>
    Public Function GetUserGuid(ByVal sUserName As String, ByRef bRtnUserFound As Boolean, ByRef sRtnRecordGuid As String, ByRef sRtnErrMsg As String) As Integer
        bRtnUserFound = False
        Try

            Dim sCmd As String = ""
            Dim oDataAdapter As New SqlClient.SqlDataAdapter
            ' The MSSQL setting uses the FENBENEX schema; every other setting uses the three-part
            ' [fenbenex].[dbo] name. The same split is repeated in each query below.
            If c_oDataConnection.SAPDBType = TrxEnums.SAPDBType.MSSQL Then
                 sCmd = "select * from FENBENEX.wsusers where UserName = @UserName"
            Else
                sCmd = "select * from [fenbenex].[dbo].wsusers where UserName = @UserName"
            End If


            Dim oCmd As New SqlClient.SqlCommand(sCmd)

            oCmd.Parameters.Add("@UserName", SqlDbType.VarChar, 50).Value = sUserName
            Dim bUserFound As Boolean = False
            Dim oDt As DataTable = Nothing
            c_oDataConnection.SqlProcessor.ReturnValues(oCmd, False, oDt, bUserFound, sRtnErrMsg)
            If bUserFound = False Then Return 0
            bRtnUserFound = True
            Dim oRow As DataRow = oDt.Rows(0)
            ' The success path falls off the end of the function, which in VB returns 0.
            sRtnRecordGuid = oRow("UserID").ToString.Trim

        Catch ex As Exception
            sRtnErrMsg = "GetUserGuid:" & ex.Message
            Return -1
        End Try

    End Function
    ''' <summary>
    ''' Looks only in the sys.tables catalog of the connected database, matching by name in any
    ''' schema, whatever SAPDBType is.
    ''' </summary>
    Public Function CheckForWsusersTable(ByRef bTableFound As Boolean, ByRef sRtnErrMsg As String) As Integer
        bTableFound = False
        Try
            Dim sCmd As String = ""
            Dim oDataAdapter As New SqlClient.SqlDataAdapter
            sCmd = "SELECT * FROM sys.tables WHERE name = 'wsusers'"

            Dim oCmd As New SqlClient.SqlCommand(sCmd)

            Dim oDt As DataTable = Nothing
            Dim bFound As Boolean = False
            c_oDataConnection.SqlProcessor.ReturnValues(oCmd, False, oDt, bFound, sRtnErrMsg)
            If bFound = True Then bTableFound = True
            Return 0
        Catch ex As Exception
            sRtnErrMsg = "CheckForWsusersTable:" & ex.Message
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Wrapper that passes every output through, including the design-license flag.
    ''' </summary>
    Public Function AgilityLicenseCheck(ByVal sUserName As String, ByRef bRtnUserFound As Boolean, ByRef bRtnIsAdministrator As Boolean, ByRef bRtnHasAgilityLicense As Boolean,
                                      ByRef bRtnHasAnalyticsLicense As Boolean, ByRef eRtnCurrentSecurityLevel As OnePlaceEnums.UserSecurityLevel,
                                      ByRef eRtnMaxAllowedSecurityLevel As OnePlaceEnums.UserSecurityLevel, ByRef bAnyAdministratorsOnFile As Boolean, ByRef colRtnValidLevels As Collection, ByRef bRtnHasAgilityDesignLic As Boolean,
                                      ByRef sRtnErrMsg As String) As Integer
        Return AgilityLicenseCheckInternal(sUserName, bRtnUserFound, bRtnIsAdministrator, bRtnHasAgilityLicense, bRtnHasAnalyticsLicense, eRtnCurrentSecurityLevel, eRtnMaxAllowedSecurityLevel, bAnyAdministratorsOnFile, colRtnValidLevels, bRtnHasAgilityDesignLic, sRtnErrMsg)
    End Function


    ''' <summary>
    ''' Same check for callers that do not need the design-license flag; that flag is computed and
    ''' then dropped.
    ''' </summary>
    Public Function AgilityLicenseCheck(ByVal sUserName As String, ByRef bRtnUserFound As Boolean, ByRef bRtnIsAdministrator As Boolean, ByRef bRtnHasAgilityLicense As Boolean,
                                  ByRef bRtnHasAnalyticsLicense As Boolean, ByRef eRtnCurrentSecurityLevel As OnePlaceEnums.UserSecurityLevel,
                                        ByRef eRtnMaxAllowedSecurityLevel As OnePlaceEnums.UserSecurityLevel, ByRef bAnyAdministratorsOnFile As Boolean, ByRef colRtnValidLevels As Collection,
                                      ByRef sRtnErrMsg As String) As Integer

        Dim bRtnHasAgilityDesignLic As Boolean = False
        Return AgilityLicenseCheckInternal(sUserName, bRtnUserFound, bRtnIsAdministrator, bRtnHasAgilityLicense, bRtnHasAnalyticsLicense, eRtnCurrentSecurityLevel, eRtnMaxAllowedSecurityLevel, bAnyAdministratorsOnFile, colRtnValidLevels, bRtnHasAgilityDesignLic, sRtnErrMsg)
    End Function
    ''' <summary>
    ''' SecurityLvl &gt;= 50 counts Administrator and every higher level as an administrator.
    ''' </summary>
    Private Function CheckIfAnyAdminIsOnfile(ByRef bRtnAdminFound As Boolean, ByRef sRtnErrMsg As String) As Integer
        Try
            bRtnAdminFound = False
            Dim oDebug As New DebugFlags
            If oDebug.DebugConnection = True Then
                MsgBox("Getting ready to execute 'select * from [fenbenex].[dbo].wsusers where SecurityLvl >= 50'")
            End If
            Dim sCmd As String = ""
            If c_oDataConnection.SAPDBType = TrxEnums.SAPDBType.MSSQL Then
                sCmd = "select * from FENBENEX.wsusers where SecurityLvl >= 50"
            Else

                sCmd = "select * from [fenbenex].[dbo].wsusers where SecurityLvl >= 50"
            End If
            Using oCmd As New SqlClient.SqlCommand(sCmd)
                c_oDataConnection.SqlProcessor.Validate(oCmd, False, bRtnAdminFound, sRtnErrMsg)
            End Using
            Return 0
        Catch ex As Exception
            sRtnErrMsg = "CheckIfAnyAdminIsOnfile:" & ex.Message
            Return -1
        End Try

    End Function
    '<Log> 2022-06-09:
    'changed:
    'Check for new security level of 99. FENBENEX devs can bypass in AgileXD to build forms for users even if they do not have a DEV license
    'If not a developer or FENBENEX dev, set security lvl to administrator even if user is ADMIN with DEVELOPER; otherwise bad things might happen
    'If actual admin with DEV, keep DEV security and break to continue
    'Set current security level based on security lvl in system
    'Loop list and determine if security passed in is valid agains the current one on file.
    'Validation:
    'If NOT admin - ERROR
    'If ADMIN get current security level and add any additional sec levels based on if currently a developer or fenbenex developer
    'If DEV - add ADMIN and DEV and potentially FENBENEX DEV
    'If FENBENEX DEV - add ADMIN and DEV and FENBENEX dev
    '</Log>
    Public Function AgilityLicenseCheckInternal(ByVal sUserName As String, ByRef bRtnUserFound As Boolean, ByRef bRtnIsAdministrator As Boolean, ByRef bRtnHasAgilityLicense As Boolean,
                                      ByRef bRtnHasAnalyticsLicense As Boolean, ByRef eRtnCurrentSecurityLevel As OnePlaceEnums.UserSecurityLevel,
                                      ByRef eRtnMaxAllowedSecurityLevel As OnePlaceEnums.UserSecurityLevel, ByRef bAnyAdministratorsOnFile As Boolean, ByRef colRtnValidLevels As Collection, ByRef bRtnHasAgilityDesignLic As Boolean,
                              ByRef sRtnErrMsg As String) As Integer

        '<Log> 2022-04-28 : SC207975 - [220402321] Instructions for setting up a new developer
        'get the highest allowed sec lvl from FenbeNexLicense.
        'get the current user's current selected sec lvl (default to VIEW ONLY).
        'connect to wsusers to read the current sec lvl on file.  If it is higher than view only (on file should have 0 as the default), assign current selected sec lvl to the value on file.
        'Set current security level.
        '</Log>

        eRtnCurrentSecurityLevel = OnePlaceEnums.UserSecurityLevel.ViewOnly
        ' Outputs are reset first, so the early returns below leave ViewOnly levels and False
        ' flags. colRtnValidLevels is not reset and keeps what the caller passed in.
        eRtnMaxAllowedSecurityLevel = OnePlaceEnums.UserSecurityLevel.ViewOnly
        bRtnHasAgilityLicense = False
        bRtnIsAdministrator = False
        bRtnUserFound = False
        bAnyAdministratorsOnFile = False
        Try
            '<Log> 2022-04-22 :
            'added flag bAnyAdministratorsOnFile to report if any admins are on file in the system. 
            '</Log>
            CheckIfAnyAdminIsOnfile(bAnyAdministratorsOnFile, sRtnErrMsg)
            Dim sCmd As String = ""
            Dim oDataAdapter As New SqlClient.SqlDataAdapter
            If c_oDataConnection.SAPDBType = TrxEnums.SAPDBType.MSSQL Then

                sCmd = "select * from FENBENEX.wsusers where UserName = @UserName"
            Else
                sCmd = "select * from [fenbenex].[dbo].wsusers where UserName = @UserName"
            End If


            Dim oCmd As New SqlClient.SqlCommand(sCmd)

            oCmd.Parameters.Add("@UserName", SqlDbType.VarChar, 50).Value = sUserName
            Dim oDt As DataTable = Nothing
            Dim iRc As Integer = c_oDataConnection.SqlProcessor.ReturnValues(oCmd, False, oDt, bRtnUserFound, sRtnErrMsg)
            Dim sRtnSecurityLvl As Short = 0
            bRtnHasAgilityDesignLic = False
            If iRc <> 0 Then
                sRtnErrMsg = "AgilityLicenseCheck:CmdRead:" & sRtnErrMsg
                Return -1
            End If
            If bRtnUserFound = False Then
                ' A user with no wsusers row returns 0 before any license is read, so
                ' bRtnHasAgilityLicense stays False even when the company is licensed.
                Return 0
            End If
            bRtnUserFound = True
            Dim oRow As DataRow = oDt.Rows(0)
            ' A NULL SecurityLvl is treated as ViewOnly (0).
            sRtnSecurityLvl = IIf(IsDBNull(oRow("SecurityLvl")) = True, 0, oRow("SecurityLvl"))
            Dim oDebug As New DebugFlags
            Dim oSecLvl As SecurityLevel
            If oDebug.DebugConnection = True Then
                MsgBox("Checking for Agility-Fenbenex")
            End If

            ' Licenses are tried from highest to lowest and the first one found wins. Each check
            ' can run its own query. The stored level is lowered to fit the license: a stored
            ' FenbenexDeveloper becomes Developer under a Developer license, and Administrator
            ' under an Administrator license.
            If LicenseCheck(TrxEnums.FenbenexLicenseCode.Agility_Fenbenex) Then
                If oDebug.DebugConnection = True Then
                    MsgBox("Found Agility-Fenbenex")
                End If
                bRtnHasAgilityLicense = True
                bRtnHasAgilityDesignLic = True
                eRtnMaxAllowedSecurityLevel = OnePlaceEnums.UserSecurityLevel.FenbenexDeveloper
            ElseIf LicenseCheck(TrxEnums.FenbenexLicenseCode.Agility_Developer) Then
                If oDebug.DebugConnection = True Then
                    MsgBox("Failed to find Agility-Fenbenex")
                End If
                bRtnHasAgilityLicense = True
                bRtnHasAgilityDesignLic = True
                eRtnMaxAllowedSecurityLevel = OnePlaceEnums.UserSecurityLevel.Developer
                If sRtnSecurityLvl = OnePlaceEnums.UserSecurityLevel.FenbenexDeveloper Then sRtnSecurityLvl = OnePlaceEnums.UserSecurityLevel.Developer
                If oDebug.DebugConnection = True Then
                    MsgBox("Security level set to 80")
                End If

            ElseIf LicenseCheck(TrxEnums.FenbenexLicenseCode.Agility_Administrator) Then
                bRtnHasAgilityLicense = True
                bRtnHasAgilityDesignLic = True
                eRtnMaxAllowedSecurityLevel = OnePlaceEnums.UserSecurityLevel.Administrator
                ' Only the exact Developer and FenbenexDeveloper values are lowered; any other
                ' stored value passes through unchanged.
                If sRtnSecurityLvl = OnePlaceEnums.UserSecurityLevel.FenbenexDeveloper Then sRtnSecurityLvl = OnePlaceEnums.UserSecurityLevel.Administrator
                If sRtnSecurityLvl = OnePlaceEnums.UserSecurityLevel.Developer Then sRtnSecurityLvl = OnePlaceEnums.UserSecurityLevel.Administrator
                If oDebug.DebugConnection = True Then
                    MsgBox("Security level set to 50")
                End If

            Else
                ' With no design license, anything above Administrator is capped at Administrator
                ' and anything else becomes ViewOnly. For example, stored 80 becomes 50 and stored
                ' 30 becomes 0. The maximum allowed is still Administrator here.
                If sRtnSecurityLvl > OnePlaceEnums.UserSecurityLevel.Administrator Then
                    sRtnSecurityLvl = OnePlaceEnums.UserSecurityLevel.Administrator
                End If
                If sRtnSecurityLvl = OnePlaceEnums.UserSecurityLevel.Administrator Then
                    sRtnSecurityLvl = OnePlaceEnums.UserSecurityLevel.Administrator
                    eRtnMaxAllowedSecurityLevel = OnePlaceEnums.UserSecurityLevel.Administrator
                Else
                    sRtnSecurityLvl = OnePlaceEnums.UserSecurityLevel.ViewOnly
                    eRtnMaxAllowedSecurityLevel = OnePlaceEnums.UserSecurityLevel.Administrator
                End If
                If oDebug.DebugConnection = True Then
                    MsgBox("Security level set to 0")
                End If

            End If
            If oDebug.DebugConnection = True Then
                MsgBox("Maximum allowed security level:" & eRtnMaxAllowedSecurityLevel)
            End If
            '<Log> 2020-01-29 : PSRE-32 - Must possess Administrator Level License in Agility.
            If sRtnSecurityLvl = OnePlaceEnums.UserSecurityLevel.Administrator Or
               sRtnSecurityLvl = OnePlaceEnums.UserSecurityLevel.Developer Or
               sRtnSecurityLvl = OnePlaceEnums.UserSecurityLevel.FenbenexDeveloper Then
                ' True for Administrator, Developer or FenbenexDeveloper after the capping above. A
                ' stored Developer under an Administrator-only license therefore still counts, as
                ' 50.
                bRtnIsAdministrator = True
            End If
            ' The list always starts with ViewOnly, then adds each level up to the current one.
            ' The numeric values are written out by hand and must stay in step with the enum
            ' levels they describe.
            colRtnValidLevels = New Collection

            oSecLvl = New SecurityLevel()
            oSecLvl = New SecurityLevel()
            oSecLvl.Description = c_oTrxCommon.GetSecurityLevelFullName(OnePlaceEnums.UserSecurityLevel.ViewOnly)
            oSecLvl.Value = 0
            colRtnValidLevels.Add(oSecLvl)
            eRtnCurrentSecurityLevel = OnePlaceEnums.UserSecurityLevel.ViewOnly
            ' A stored value that is none of the named levels (for example 30) falls to Case Else
            ' and leaves the current level at ViewOnly.
            Select Case sRtnSecurityLvl
                Case OnePlaceEnums.UserSecurityLevel.Administrator
                    eRtnCurrentSecurityLevel = OnePlaceEnums.UserSecurityLevel.Administrator

                    oSecLvl = New SecurityLevel()
                    oSecLvl.Description = c_oTrxCommon.GetSecurityLevelFullName(OnePlaceEnums.UserSecurityLevel.Administrator)
                    oSecLvl.Value = 50
                    colRtnValidLevels.Add(oSecLvl)


                Case OnePlaceEnums.UserSecurityLevel.Developer
                    eRtnCurrentSecurityLevel = OnePlaceEnums.UserSecurityLevel.Developer

                    oSecLvl = New SecurityLevel()
                    oSecLvl.Description = c_oTrxCommon.GetSecurityLevelFullName(OnePlaceEnums.UserSecurityLevel.Administrator)
                    oSecLvl.Value = 50
                    colRtnValidLevels.Add(oSecLvl)

                    oSecLvl = New SecurityLevel()
                    oSecLvl.Description = c_oTrxCommon.GetSecurityLevelFullName(OnePlaceEnums.UserSecurityLevel.Developer)
                    oSecLvl.Value = 80
                    colRtnValidLevels.Add(oSecLvl)


                Case OnePlaceEnums.UserSecurityLevel.FenbenexDeveloper
                    eRtnCurrentSecurityLevel = OnePlaceEnums.UserSecurityLevel.FenbenexDeveloper


                    oSecLvl = New SecurityLevel()
                    oSecLvl.Description = c_oTrxCommon.GetSecurityLevelFullName(OnePlaceEnums.UserSecurityLevel.Administrator)
                    oSecLvl.Value = 50
                    colRtnValidLevels.Add(oSecLvl)

                    oSecLvl = New SecurityLevel()
                    oSecLvl.Description = c_oTrxCommon.GetSecurityLevelFullName(OnePlaceEnums.UserSecurityLevel.Developer)
                    oSecLvl.Value = 80
                    colRtnValidLevels.Add(oSecLvl)

                    oSecLvl = New SecurityLevel()
                    oSecLvl.Description = c_oTrxCommon.GetSecurityLevelFullName(OnePlaceEnums.UserSecurityLevel.FenbenexDeveloper)
                    oSecLvl.Value = 99
                    colRtnValidLevels.Add(oSecLvl)

                Case Else
                    ' ViewOnly users are still offered Administrator as a valid level.
                    oSecLvl = New SecurityLevel()
                    oSecLvl.Description = c_oTrxCommon.GetSecurityLevelFullName(OnePlaceEnums.UserSecurityLevel.Administrator)
                    oSecLvl.Value = 50
                    colRtnValidLevels.Add(oSecLvl)

                    eRtnCurrentSecurityLevel = OnePlaceEnums.UserSecurityLevel.ViewOnly
            End Select
            If c_oDataConnection.SAPDBType = TrxEnums.SAPDBType.MSSQL Then

                sCmd = "select * from FENBENEX.wsusers where SecurityLvl >= 50"
            Else
                sCmd = "select * from [fenbenex].[dbo].wsusers where SecurityLvl >= 50"
            End If

            ' This reuses oCmd, whose @UserName parameter is still attached but not referenced by
            ' this text. The result replaces the flag set by CheckIfAnyAdminIsOnfile, so the
            ' earlier value is only what callers see on the early-return paths.
            oCmd.CommandText = sCmd
            oDt = New DataTable
            ' The function then ends without a Return, which in VB yields 0 on success.
            c_oDataConnection.SqlProcessor.ReturnValues(oCmd, False, oDt, bAnyAdministratorsOnFile, sRtnErrMsg)
        Catch ex As Exception
            sRtnErrMsg = "AgilityLicenseCheck:" & ex.Message
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Updates every row with this UserName, always through [fenbenex].[dbo]. Matching no rows is
    ''' not reported as an error.
    ''' </summary>
    Public Function UpdateWsUserRecord(ByVal sUserName As String, ByVal eNewSecurityLevel As OnePlaceEnums.UserSecurityLevel, ByVal sModifiedBy As String, ByRef sRtnErrMsg As String) As Integer
        Dim sCmd As String = ""

        '<Log> 2020-01-08 : PSRE-5 - Support Development license and create a new security level
        sCmd = "Update [fenbenex].[dbo].wsUsers set SecurityLvl = @SecurityLvl, LastModifiedBy = @LastModifiedBy, LastModifiedDate = @LastModifiedDate "
        sCmd &= "where UserName =  @UserName"
        Try
            Dim oDataAdapter As New SqlClient.SqlDataAdapter
            Dim oCmd As New SqlClient.SqlCommand(sCmd)

            oCmd.Parameters.Add("@UserName", SqlDbType.VarChar, 50).Value = sUserName
            ' Only SecurityLvl and the modified fields change; the Admin column written at insert
            ' is left as it was.
            oCmd.Parameters.Add("@SecurityLvl", SqlDbType.SmallInt, 2).Value = eNewSecurityLevel
            oCmd.Parameters.Add("@LastModifiedBy", SqlDbType.VarChar, 50).Value = sModifiedBy
            oCmd.Parameters.Add("@LastModifiedDate", SqlDbType.DateTime, 8).Value = Date.Today
            ' As in the insert, a return of 0 means only that no exception was thrown.
            c_oDataConnection.SqlProcessor.ProcessSQL(oCmd, False, sRtnErrMsg)
            Return 0
        Catch ex As Exception
            sRtnErrMsg = "UpdateWsUserRecord:" & ex.Message
            Return -1
        End Try
    End Function


    ''' <summary>
    ''' Decides whether a module code is licensed by reading every FenbeNexLicense row and comparing
    ''' it with the requested code. Any failure returns False, so callers cannot tell a read error
    ''' from "not licensed" except through sRtnErrMsg.
    ''' </summary>
    Private Function InternalLicenseCheck(ByVal sModuleCode As String, ByRef sRtnErrMsg As String) As Boolean

        'SC199415 - [210722896] Agility - query current active directory and use SOs to autofill user, create new users and map AD groups to DB group users
        'If someone is logging in as a wisysadmin and using fenbenex software, do not allow sdk licenses to bypass license check.
        If ModGlbVars.g_sPassedInLicensePassword.Trim = "" Or ModGlbVars.g_sPassedInLicensePassword.Trim.ToUpper <> ModGlbVars.g_sFenbenexInternalPassword.Trim.ToUpper Then
            ' Unless the passed-in license password matches the internal password, a request for a
            ' full module (Distribution, POP, SFC) is checked against its SDK code instead.
            If sModuleCode.Trim.ToUpper = "Distribution".ToUpper Then sModuleCode = "DistributionSDK"
            If sModuleCode.Trim.ToUpper = "POP".ToUpper Then sModuleCode = "POPSDK"
            If sModuleCode.Trim.ToUpper = "SFC".ToUpper Then sModuleCode = "SFCSDK"
        End If
        ' When the passwords match, an SDK code is mapped back to its full module code, so these
        ' two blocks together choose which variant is checked.
        If ModGlbVars.g_sPassedInLicensePassword.Trim.ToUpper = ModGlbVars.g_sFenbenexInternalPassword.Trim.ToUpper Then
            If sModuleCode.Trim.ToUpper = "DistributionSDK".ToUpper Then sModuleCode = "Distribution"
            If sModuleCode.Trim.ToUpper = "POPSDK".ToUpper Then sModuleCode = "POP"
            If sModuleCode.Trim.ToUpper = "SFCSDK".ToUpper Then sModuleCode = "SFC"
        End If
        Dim bLicenseFound As Boolean = False

        Dim sCmd As String = ""
        If c_oDataConnection.SAPDBType = TrxEnums.SAPDBType.MSSQL Then

            sCmd = "select Module, Contract, ItemCode, ItemDescription, Quantity, LicenseType from FENBENEX.FenbeNexLicense "
        Else
            sCmd = "select Module, Contract, ItemCode, ItemDescription, Quantity, LicenseType from [fenbenex].[dbo].FenbeNexLicense "
        End If

        Dim oCmd As New SqlClient.SqlCommand(sCmd)
        Dim bDataFound As Boolean = False
        Dim ds As DataSet = Nothing
        Try
            Dim oDebug As New DebugFlags()
            ' A non-zero return from the read is reported as a failed check with the error message
            ' prefixed, not as an exception.
            Dim iRc As Integer = c_oDataConnection.SqlProcessor.ReturnValues(oCmd, False, ds, bDataFound, sRtnErrMsg)
            If iRc <> 0 Then
                sRtnErrMsg = "License:InternalLicenseCheck:CmdRead:" & sRtnErrMsg
                Return False
            End If
            If bDataFound = True Then
                Dim oTrxCommon As New TrxCommon
                Dim oRow As DataRow
                Dim sModuleInRecord As String = ""
                For Each oRow In ds.Tables(0).Rows
                    sModuleInRecord = IIf(IsDBNull(oRow("Module")) = True, "", oRow("Module").ToString.Trim)
                    sModuleInRecord = sModuleInRecord.Trim
                    ' Rows with a blank Module, or the literal INFO, are never compared.
                    If sModuleInRecord.Trim <> "" And sModuleInRecord.Trim.ToUpper <> "INFO" Then
                        Try
                            ' If Decrypt throws, the stored text is kept and compared as it is.
                            ' The match below ignores case and surrounding spaces.
                            sModuleInRecord = oTrxCommon.Decrypt(sModuleInRecord).ToUpper
                        Catch ex As Exception
                        End Try
                        '<Log>
                        'added validation debug for license check by module
                        '</Log>
                        Dim sMsg = "Module found = " & sModuleInRecord.Trim.ToUpper & vbCrLf
                        sMsg &= "Module looking for :" & sModuleCode.Trim.ToUpper
                        If oDebug.DebugConnection = True Then
                            MsgBox(sMsg)
                        End If
                        ' The first matching row ends the scan, so duplicate license rows do not
                        ' matter.
                        If sModuleInRecord.Trim.ToUpper = sModuleCode.Trim.ToUpper Then
                            bLicenseFound = True
                            Exit For
                        End If
                    End If
                Next
            End If
            If oDebug.DebugConnection = True Then
                MsgBox("InternalLicenseCheck : Done reading FenbeNexLicense")
            End If
            Return bLicenseFound
        Catch ex As Exception
            sRtnErrMsg = "License:InternalLicenseCheck:" & ex.Message
            ' This returns whatever had been found before the exception, not always False.
            Return bLicenseFound
        End Try


    End Function

    ''' <summary>
    ''' Every query in this class runs through this connection's SqlProcessor and reads its
    ''' SAPDBType, so it must be set before any method is called.
    ''' </summary>
    Public Sub New(ByVal oDataConnection As ConnectionInfo)
        c_oDataConnection = oDataConnection
    End Sub

End Class


''' <summary>
''' One selectable level: Value holds the numeric level (0, 50, 80 or 99 as built above), and
''' Description holds its display name.
''' </summary>
Public Class SecurityLevel
    Public Value As Int16
    Public Description As String
End Class
