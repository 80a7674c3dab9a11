' Reads licensed modules and seat counts from the FenbeNexLicense table through a caller-supplied
' cSqlProcessor and exposes them as read-only flags and counts. The SQLMacLockProcessor property
' must be set first, because ReadLicenseTable uses it both to choose the table prefix and to run
' the query. ReadLicenseTable first queries the table to total named users and web licenses. If
' the bypass password matches ModGlbVars.g_sFenbenexInternalPassword, it raises the module flags
' at once. Otherwise it queries again and grants each module only when a row's item code and
' decrypted module text agree. The properties return whatever the last call left in the fields.
Imports Fenbenex.Common.v5
''' <summary>
''' Holds module flags and seat counts read from the FenbeNexLicense table. Flags here only ever
''' change from False to True, so reading again on the same instance never clears a module granted
''' earlier.
''' </summary>
Public NotInheritable Class cLicenseCodeRights
    Private c_bPES_Agility_FenbeNex As Boolean = False
    Private c_bPES_Agility_Developer As Boolean = False
    Private c_bPES_Agility_Administrator As Boolean = False
    Private c_bPES_Agility_Analytics As Boolean = False
    Private c_bPES_PPST_HP As Boolean = False
    Private c_bPES_SDK_VFS As Boolean = False
    Private c_bPES_WMS_OE As Boolean = False
    Private c_bPESPIKPAK_ES As Boolean = False
    Private c_bPESPIKPAK_PROG As Boolean = False
    Private c_bPESPOP_ES As Boolean = False
    Private c_bPESPOP_PROG As Boolean = False
    Private c_bPESSFWCR_ES As Boolean = False
    Private c_bPESSFWCR_PROG As Boolean = False
    Private c_bWEB_LICENSE As Boolean = False
    Private c_bAPSSDK As Boolean = False

    Private c_bSAP_PES_SDK_VFS As Boolean = False
    Private c_bSAP_PES_Agility_Developer As Boolean = False
    Private c_bSAP_PES_Agility_Designer As Boolean = False
    Private c_bSAP_PES_Agility_Analytics As Boolean = False
    ''' <summary>
    ''' Seat totals are Int16, so the CInt quantities added to them must stay within 32767; a larger
    ''' total throws OverflowException, which ReadLicenseTable catches and reports as -1.
    ''' </summary>
    Private c_iWebLicenseCount As Int16 = 0
    Private c_iNamedUserCount As Int16 = 0

    Private c_bPES_SDK_DIS As Boolean = False
    Private c_bPES_SDK_POP As Boolean = False
    Private c_bPES_SDK_SFC As Boolean = False
    ''' <summary>
    ''' Table prefix chosen by ReadLicenseTable from the system type; it stays empty until that
    ''' method runs.
    ''' </summary>
    Private c_sFenbeNexDB As String = ""
    ''' <summary>
    ''' Runs the license queries and reports SystemType; ReadLicenseTable dereferences it without a
    ''' check, so leaving it Nothing makes the call end in the -1 path.
    ''' </summary>
    Private c_oSQLMacLockProcessor As cSqlProcessor
    Public Property SQLMacLockProcessor() As cSqlProcessor
        Get
            Return c_oSQLMacLockProcessor
        End Get
        Set(ByVal value As cSqlProcessor)
            c_oSQLMacLockProcessor = value
        End Set
    End Property


    '@260
    Public ReadOnly Property NamedUserCount() As Int16
        Get
            ' Sum of the named-user row quantities from the last pass that ran, e.g. quantities 10
            ' and 5 give 15.
            Return c_iNamedUserCount
        End Get
    End Property

    Public ReadOnly Property WebLicenseCount() As Int16
        Get
            ' Quantity of the last web-license row processed, not a sum: two PES-WL rows of 3 and
            ' 8, in table order, leave 8.
            Return c_iWebLicenseCount
        End Get
    End Property
    Public ReadOnly Property WebLicense() As Boolean
        Get
            ' True once a processed web-license row's decrypted module contains WEB-LICENSE, or
            ' when the bypass password matched.
            Return c_bWEB_LICENSE
        End Get
    End Property
    Public ReadOnly Property APSSDK() As Boolean
        Get
            Return c_bAPSSDK
        End Get
    End Property
    '@260
    Public ReadOnly Property SAP_VisualFormStudioSDK() As Boolean
        Get
            Return c_bSAP_PES_SDK_VFS
        End Get
    End Property

    Public ReadOnly Property SAP_AgilityDeveloper() As Boolean
        Get
            Return c_bSAP_PES_Agility_Developer
        End Get
    End Property
    Public ReadOnly Property SAP_AgilityDesigner() As Boolean
        Get
            Return c_bSAP_PES_Agility_Designer
        End Get
    End Property
    Public ReadOnly Property SAP_AgilityAnalytics() As Boolean
        Get
            Return c_bSAP_PES_Agility_Analytics
        End Get
    End Property
    Public ReadOnly Property Distribution_SDK() As Boolean
        Get
            Return c_bPES_SDK_DIS

        End Get
    End Property

    Public ReadOnly Property POP_SDK() As Boolean
        Get
            Return c_bPES_SDK_POP

        End Get
    End Property

    Public ReadOnly Property SFC_SDK() As Boolean
        Get
            Return c_bPES_SDK_SFC

        End Get
    End Property
    Public ReadOnly Property AgilityMasterDeveloper() As Boolean
        Get
            ' Set by a PES-Agility-FenbeNex row whose module is AGILITY-FENBENEX, or by the
            ' bypass.
            Return c_bPES_Agility_FenbeNex

        End Get
    End Property
    Public ReadOnly Property AgilityDeveloper() As Boolean
        Get
            ' Set by a PES-Agility-Developer row on PES systems or a SAP-PES-Agility-Developer row
            ' on any system type, both requiring module AGILITY-DEVELOPER.
            Return c_bPES_Agility_Developer

        End Get
    End Property

    Public ReadOnly Property AgilityAdministrator() As Boolean
        Get
            ' Backed by the Agility-Designer item codes, matched by module text
            ' AGILITY-ADMINISTRATOR.
            Return c_bPES_Agility_Administrator

        End Get
    End Property
    Public ReadOnly Property AgilityAnalytics() As Boolean
        Get
            Return c_bPES_Agility_Analytics

        End Get
    End Property

    Public ReadOnly Property AgilityHandheldPacking() As Boolean

        Get
            ' Granted by a PES-PPST-HP row whose module is PICKPACKHH.
            Return c_bPES_PPST_HP

        End Get
    End Property

    Public ReadOnly Property VisualFormStudioSDK() As Boolean
        Get
            Return c_bPES_SDK_VFS

        End Get
    End Property

    Public ReadOnly Property PickPackForPP3_ES() As Boolean
        Get
            ' The ES and PROG flags share the module text PICKPACK and differ only by item code.
            Return c_bPESPIKPAK_ES

        End Get
    End Property
    Public ReadOnly Property PickPackForPP3_PROG() As Boolean
        Get
            Return c_bPESPIKPAK_PROG

        End Get
    End Property
    Public ReadOnly Property POPModule_ES() As Boolean
        Get
            Return c_bPESPOP_ES

        End Get
    End Property
    Public ReadOnly Property POPModule_PROG() As Boolean
        Get
            Return c_bPESPOP_PROG

        End Get
    End Property
    Public ReadOnly Property ShopFloorWorkCenterReporting_ES() As Boolean
        Get
            Return c_bPESSFWCR_ES

        End Get
    End Property
    Public ReadOnly Property ShopFloorWorkCenterReporting_PROG() As Boolean
        Get
            Return c_bPESSFWCR_PROG

        End Get
    End Property
    ''' <summary>
    ''' Returns 0 when it runs to the end or leaves through the bypass, whether or not the query
    ''' succeeded. It returns -1, with sRtnErrMsg prefixed by the method name, when anything throws:
    ''' a Nothing password, an unset processor, or a non-numeric or overflowing Quantity. Flags are
    ''' only ever set, so a fresh view needs a new instance; the two counts are reset on every query
    ''' pass.
    ''' </summary>
    Public Function ReadLicenseTable(ByVal sBypassLicenseCheckPassword As String, ByRef sRtnErrMsg As String) As Integer
        Try

            Dim sSQL As String = ""
            ' HANA reaches the table through a schema, while SQL Server uses a three-part name
            ' into the fenbenex database.
            If c_oSQLMacLockProcessor.SystemType = TrxEnums.SystemType.HANA Then
                c_sFenbeNexDB = "FENBENEX"
            Else
                c_sFenbeNexDB = "[fenbenex].[dbo]"

            End If
            ' Rows come ordered by LicenseType then ItemCode, which decides which row wins where a
            ' later row overwrites a value, such as the web-license count.
            sSQL = "select Module, Contract, ItemCode , ItemDescription as Description, Quantity from " & c_sFenbeNexDB & ".FenbeNexLicense order by LicenseType, ItemCode"

            Using objCmdSQLMac As System.Data.SqlClient.SqlCommand = New SqlClient.SqlCommand(sSQL)

                Dim sSQLDTMac As DataTable = New DataTable

                Dim bSQLBlnMac As Boolean = False
                ' ReturnValues fills the table and sets bSQLBlnMac; when it reports failure the
                ' loop is skipped, both counts stay 0, and sRtnErrMsg keeps whatever ReturnValues
                ' wrote.
                c_oSQLMacLockProcessor.ReturnValues(objCmdSQLMac, False, sSQLDTMac, bSQLBlnMac, sRtnErrMsg)
                ' Counts restart at zero on each pass, so the second pass below recomputes them
                ' rather than adding onto this one.
                c_iWebLicenseCount = 0
                Dim sItemCode As String = ""
                Dim oTrxCommon As New TrxCommon
                Dim aRow As DataRow
                Dim sModule As String = ""
                c_iNamedUserCount = 0
                If bSQLBlnMac Then

                    For Each aRow In sSQLDTMac.Rows

                        Dim fYourContract As String = ""

                        If Not IsDBNull(aRow.Item("Contract")) Then
                            fYourContract = aRow.Item("Contract").ToString().Trim()
                        End If

                        ' Null columns become empty strings so the comparisons below never meet
                        ' DBNull; an empty item code matches no Case.
                        sItemCode = If(IsDBNull(aRow.Item("ItemCode")) = True, "", aRow.Item("ItemCode").ToString().Trim())
                        sModule = If(IsDBNull(aRow.Item("Module")) = True, "", aRow.Item("Module").ToString().Trim())

                        sModule = sModule.Trim()
                        ' Module text is decrypted except in blank cells and INFO rows, which are
                        ' compared as read. If Decrypt throws, the exception is swallowed and
                        ' sModule keeps its raw trimmed text without upper-casing.
                        If sModule.Trim() <> "" And sModule.Trim().ToUpper() <> "INFO" Then
                            Try
                                sModule = oTrxCommon.Decrypt(sModule).ToUpper().Trim()

                            Catch Exc As Exception
                            End Try
                        End If
                        ' Item codes are upper-cased on both sides, so matching ignores case.
                        Select Case sItemCode.ToUpper

                            ' In this first pass, named-user rows count whatever their module
                            ' text; e.g. PES-NU1 with 10 and PES-NU2 with 5 give 15, which the
                            ' second pass recomputes unless the bypass applies.
                            Case "PES-NU1".ToUpper()
                                If Not IsDBNull(aRow.Item("Quantity")) = True Then c_iNamedUserCount += CInt(aRow.Item("Quantity"))


                            Case "PES-NU2".ToUpper()
                                If Not IsDBNull(aRow.Item("Quantity")) = True Then c_iNamedUserCount += CInt(aRow.Item("Quantity"))


                            ' The count is taken even when the module lacks WEB-LICENSE, and a
                            ' later PES-WL row replaces an earlier value.
                            Case "PES-WL".ToUpper()
                                If InStr(sModule, "WEB-LICENSE".ToUpper()) <> 0 Then
                                    c_bWEB_LICENSE = True
                                End If
                                If Not IsDBNull(aRow.Item("Quantity")) = True Then c_iWebLicenseCount = CInt(aRow.Item("Quantity"))


                        End Select

                    Next
                End If
            End Using
            ' Compares the trimmed argument with the internal password, ignoring case. On a match,
            ' eighteen module flags are raised, the counts from the pass above are kept,
            ' sRtnErrMsg is cleared, and the method returns 0 without the stricter query. A
            ' Nothing argument throws at Trim and ends in the -1 path.
            If sBypassLicenseCheckPassword.Trim.ToUpper = ModGlbVars.g_sFenbenexInternalPassword.ToUpper() Then
                c_bPES_Agility_Analytics = True
                c_bPES_Agility_FenbeNex = True
                c_bPES_Agility_Developer = True
                c_bPES_Agility_Administrator = True
                c_bPES_PPST_HP = True
                c_bPES_SDK_VFS = True
                c_bPES_WMS_OE = True
                c_bPESPIKPAK_ES = True
                c_bPESPIKPAK_PROG = True
                c_bPESPOP_ES = True
                c_bPESPOP_PROG = True
                c_bPESSFWCR_ES = True
                c_bPESSFWCR_PROG = True
                c_bWEB_LICENSE = True
                c_bPES_SDK_DIS = True
                c_bPES_SDK_POP = True
                c_bPES_SDK_SFC = True
                c_bAPSSDK = True
                sRtnErrMsg = ""


                Exit Function
            End If
            ' This pass rereads the same rows and grants modules only where item code and
            ' decrypted module agree; some item codes count only on a PES system, others only on
            ' other system types.
            sSQL = "select Module, Contract, ItemCode , ItemDescription as Description, Quantity from " & c_sFenbeNexDB & ".FenbeNexLicense order by LicenseType, ItemCode"

            Using objCmdSQLMac As System.Data.SqlClient.SqlCommand = New SqlClient.SqlCommand(sSQL)

                Dim sSQLDTMac As DataTable = New DataTable

                Dim bSQLBlnMac As Boolean = False
                c_oSQLMacLockProcessor.ReturnValues(objCmdSQLMac, False, sSQLDTMac, bSQLBlnMac, sRtnErrMsg)
                c_iWebLicenseCount = 0
                Dim sItemCode As String = ""
                Dim oTrxCommon As New TrxCommon
                Dim aRow As DataRow
                Dim sModule As String = ""
                c_iNamedUserCount = 0
                If bSQLBlnMac Then

                    For Each aRow In sSQLDTMac.Rows

                        Dim fYourContract As String = ""

                        If Not IsDBNull(aRow.Item("Contract")) Then
                            fYourContract = aRow.Item("Contract").ToString().Trim()
                        End If

                        sItemCode = If(IsDBNull(aRow.Item("ItemCode")) = True, "", aRow.Item("ItemCode").ToString().Trim())
                        sModule = If(IsDBNull(aRow.Item("Module")) = True, "", aRow.Item("Module").ToString().Trim())

                        sModule = sModule.Trim()
                        If sModule.Trim() <> "" And sModule.Trim().ToUpper() <> "INFO" Then
                            Try
                                sModule = oTrxCommon.Decrypt(sModule).ToUpper().Trim()

                            Catch Exc As Exception
                            End Try
                        End If
                        Select Case sItemCode.ToUpper
                            Case "SAP-PES-WL".ToUpper()
                                ' SAP-PES-WL counts only on systems other than PES, and here the
                                ' quantity is taken only when the module contains WEB-LICENSE,
                                ' unlike the PES-WL branch.
                                If c_oSQLMacLockProcessor.SystemType <> TrxEnums.SystemType.PES Then
                                    If InStr(sModule, "WEB-LICENSE".ToUpper()) <> 0 Then
                                        c_bWEB_LICENSE = True
                                        If Not IsDBNull(aRow.Item("Quantity")) = True Then c_iWebLicenseCount = CInt(aRow.Item("Quantity"))
                                    End If
                                End If
                            ' The SAP-prefixed Agility and VFS rows set the same flags as their
                            ' PES counterparts and apply on any system type. The module must equal
                            ' the literal exactly after upper-casing, so AGILITY-DEVELOPER-X would
                            ' not match.
                            Case "SAP-PES-Agility-Developer".ToUpper()
                                If sModule = "AGILITY-DEVELOPER".ToUpper() Then
                                    c_bPES_Agility_Developer = True
                                End If
                            ' A Designer item code grants AgilityAdministrator when the module
                            ' text is AGILITY-ADMINISTRATOR.
                            Case "SAP-PES-Agility-Designer".ToUpper()
                                If sModule = "AGILITY-ADMINISTRATOR".ToUpper() Then
                                    c_bPES_Agility_Administrator = True
                                End If
                            Case "SAP-PES-Agility-Analytics".ToUpper()
                                If sModule = "Agility-Analytics".ToUpper() Then
                                    c_bPES_Agility_Analytics = True
                                End If
                            Case "SAP-PES-SDK-VFS".ToUpper()
                                If sModule = "VFS-SDK".ToUpper() Then
                                    c_bPES_SDK_VFS = True
                                End If

                            Case "PES-WL".ToUpper()
                                ' PES-WL applies only on a PES system, and its quantity is taken
                                ' even when the module lacks WEB-LICENSE.
                                If c_oSQLMacLockProcessor.SystemType = TrxEnums.SystemType.PES Then
                                    If InStr(sModule, "WEB-LICENSE".ToUpper()) <> 0 Then
                                        c_bWEB_LICENSE = True
                                    End If
                                    If Not IsDBNull(aRow.Item("Quantity")) = True Then c_iWebLicenseCount = CInt(aRow.Item("Quantity"))


                                End If
                            ' The PES-prefixed Agility and VFS rows are ignored unless SystemType
                            ' is PES.
                            Case "PES-Agility-Developer".ToUpper()
                                If c_oSQLMacLockProcessor.SystemType = TrxEnums.SystemType.PES Then
                                    If sModule = "AGILITY-DEVELOPER".ToUpper() Then
                                        c_bPES_Agility_Developer = True
                                    End If

                                End If
                            Case "PES-Agility-Designer".ToUpper()
                                If c_oSQLMacLockProcessor.SystemType = TrxEnums.SystemType.PES Then
                                    If sModule = "AGILITY-ADMINISTRATOR".ToUpper() Then
                                        c_bPES_Agility_Administrator = True
                                    End If

                                End If
                            Case "PES-Agility-Analytics".ToUpper()
                                If c_oSQLMacLockProcessor.SystemType = TrxEnums.SystemType.PES Then
                                    If sModule = "Agility-Analytics".ToUpper() Then
                                        c_bPES_Agility_Analytics = True
                                    End If

                                End If
                            Case "PES-SDK-VFS".ToUpper()
                                If c_oSQLMacLockProcessor.SystemType = TrxEnums.SystemType.PES Then
                                    If sModule = "VFS-SDK".ToUpper() Then
                                        c_bPES_SDK_VFS = True
                                    End If
                                End If
                            ' Named users now need a matching module: PES-NU1 counts only with
                            ' NAMED-USER and PES-NU2 only with NAMED-USER2. Repeated rows add up,
                            ' so two NU1 rows of 5 and one NU2 row of 3 give 13.
                            Case "PES-NU1".ToUpper()
                                If Not IsDBNull(aRow.Item("Quantity")) = True Then
                                    If sModule = "Named-User".ToUpper() Then c_iNamedUserCount += CInt(aRow.Item("Quantity"))
                                End If

                            Case "PES-NU2".ToUpper()
                                If Not IsDBNull(aRow.Item("Quantity")) = True Then
                                    If sModule = "Named-User2".ToUpper() Then c_iNamedUserCount += CInt(aRow.Item("Quantity"))
                                End If
                            ' The SDK and remaining module rows below apply on any system type and
                            ' need an exact module match, except APS, which accepts any module
                            ' text containing APSSDK.
                            Case "PES-SDK-DIS".ToUpper()
                                If sModule = "DistributionSDK".ToUpper() Then c_bPES_SDK_DIS = True

                            Case "PES-SDK-POP".ToUpper()
                                If sModule = "POPSDK".ToUpper() Then c_bPES_SDK_POP = True

                            Case "PES-SDK-SFC".ToUpper()
                                If sModule = "SFCSDK".ToUpper() Then c_bPES_SDK_SFC = True

                            Case "PES-SDK-APS".ToUpper()
                                If InStr(sModule, "APSSDK".ToUpper()) <> 0 Then
                                    c_bAPSSDK = True
                                End If

                            Case "PES-Agility-FenbeNex".ToUpper()
                                If sModule = "AGILITY-FENBENEX".ToUpper() Then c_bPES_Agility_FenbeNex = True

                            Case "PES-PPST-HP".ToUpper()
                                If sModule = "PickPackHH".ToUpper() Then c_bPES_PPST_HP = True
                            ' The ES and PROG item codes for PickPack, POP and SFC each check the
                            ' same module text, so one decrypted value can back both variants.
                            Case "PESPIKPAK-ES".ToUpper()
                                If sModule = "PickPack".ToUpper() Then c_bPESPIKPAK_ES = True
                            Case "PESPIKPAK-PROG".ToUpper()
                                If sModule = "PickPack".ToUpper() Then c_bPESPIKPAK_PROG = True
                            Case "PESPOP (ES)".ToUpper()
                                If sModule = "POP".ToUpper() Then c_bPESPOP_ES = True
                            Case "PESPOP (Prog)".ToUpper()
                                If sModule = "POP".ToUpper() Then c_bPESPOP_PROG = True
                            Case "PESSFWCR (ES)".ToUpper()
                                If sModule = "SFC".ToUpper() Then c_bPESSFWCR_ES = True
                            Case "PESSFWCR (Prog)".ToUpper()
                                If sModule = "SFC".ToUpper() Then c_bPESSFWCR_PROG = True


                        End Select

                    Next
                End If
            End Using
        Catch ex As Exception
            ' Flags already set before the exception stay set; sRtnErrMsg carries the method name
            ' followed by the exception text.
            sRtnErrMsg = "ReadLicenseTable:" & ex.Message()
            Return -1
        End Try

    End Function

End Class
