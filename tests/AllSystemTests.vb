Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports Fenbenex.AllPrint
Imports Fenbenex.AllSystem
Imports Fenbenex.AllSystem.TrxEnums
Imports Folder = Fenbenex.AllSystem.TrxCommon.SettingsFolderType

''' <summary>The jobs of 003 (Fenbenex.AllSystem) that need no SQL Server, and its screens.</summary>
Public Class AllSystemTests

    Private Shared Function AppFile(eType As Folder, sName As String, Optional bCommon As Boolean = False) As String
        Dim sFolder As String = "", sErr As String = ""
        If bCommon Then Call New TrxCommon().GetCommonAppFolder(eType, sFolder, sErr) Else Call New TrxCommon().GetFenbenexAppFolder(eType, sFolder, sErr)
        Assert.True(Directory.Exists(sFolder), sErr)
        Return Path.Combine(sFolder, sName)
    End Function

    <Fact>
    Public Sub DebugFlagsFileTakesStagedValuesKeepsOldOnesAndDropsUnknownKeys()
        Dim sFile As String = AppFile(Folder.FenbenexRoot, "DebugOptions.ini")
        Assert.Equal(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Fenbenex", "DebugOptions.ini"), sFile)
        File.WriteAllLines(sFile, {"[SYSTEM]", "connection=1", "Printing=0", "OldSwitch=1", "[PP4]", "DistrCenter=1"})
        Dim sErr As String = ""
        Assert.Equal(0, New DebugFlags With {.DebugPrinting = True, .DebugDistributionCenterCheck = False}.BuildDebugOptionFile(sErr))
        Assert.Equal({"[SYSTEM]", "Connection=1", "CompanyLoad=0", "Printing=1", "Concurrency=0", "[PP4]", "PP4ConfirmShip=0", "DistrCenter=0",
                      "[AGILITY EXPLORER]", "TrxForm=0", "LayoutSizeBypass=0", "LayoutSizeMonitor=0", "[AGILITY DESIGNER]", "TrxDesigner=0"}, File.ReadAllLines(sFile))
        Assert.True(New DebugFlags().DebugConnection)
        Assert.True(New cDebug().DebugPrinting)
    End Sub

    <Fact>
    Public Sub DebugOptionsGridRoundTripsThroughSaveSettings()
        Dim sFile As String = AppFile(Folder.FenbenexRoot, "DebugOptions.ini")
        File.WriteAllLines(sFile, {"[SYSTEM]", "Connection=0", "Printing=1", "[PP4]", "DistrCenter=1"})
        Dim dt As DataTable = Nothing, bFound As Boolean, sErr As String = ""
        Assert.Equal(0, New DebugFlags().ReturnFileDataTable(bFound, dt, sErr))
        Assert.Equal("GROUP VALUE VALUE GROUP VALUE", String.Join(" ", dt.Rows.Cast(Of DataRow).Select(Function(r) r("Type"))))
        Assert.Equal({dt.Rows(0)("RecordID"), dt.Rows(3)("RecordID"), True}, {dt.Rows(2)("Parent"), dt.Rows(4)("Parent"), dt.Rows(2)("SettingValue")})
        dt.Rows(1)("SettingValue") = True
        dt.Rows(2).Delete()
        Assert.Equal(0, New DebugFlags().SaveSettings(dt, sErr))
        Assert.Equal({"[SYSTEM]", "Connection=1", "[PP4]", "DistrCenter=1"}, File.ReadAllLines(sFile))
        ' No file: nothing found, no table, every switch off.
        File.Delete(sFile)
        dt = Nothing
        Assert.Equal(0, New DebugFlags().ReturnFileDataTable(bFound, dt, sErr))
        Assert.True(Not bFound AndAlso dt Is Nothing AndAlso Not New DebugFlags().DebugPrinting)
    End Sub

    <Fact>
    Public Sub AgilitySettingsSaveValueUpdatesASettingByNameAndReadReturnsThem()
        Dim sFile As String = AppFile(Folder.AgilityRoot, "AgilitySettings.xml")
        File.Delete(sFile)
        Dim oSettings As New AgilitySettings, sErr As String = ""
        Assert.Equal(0, oSettings.SaveValue("Theme", "Blue", sErr))
        Assert.Equal(0, oSettings.SaveValue("GridRows", 25, sErr))
        Assert.Equal(0, oSettings.SaveValue(" theme ", "Green", sErr))
        Assert.Equal(0, oSettings.SaveValue("AutoSave", False, sErr))
        Dim dt As DataTable = Nothing, bFound As Boolean
        Assert.Equal(0, New AgilitySettings().Read(bFound, dt, sErr))
        Dim sColumn As New Dictionary(Of String, String) From {{"1", "StringValue"}, {"2", "IntValue"}, {"5", "BooleanValue"}}
        Assert.Equal({"Theme 1 Green", "GridRows 2 25", "AutoSave 5 False"},
                     dt.Rows.Cast(Of DataRow).Select(Function(r) r("SettingName") & " " & r("ValueType") & " " & r(sColumn(r("ValueType")))).ToArray())
    End Sub

    <Fact>
    Public Sub StartupXmlAddsRemovesAndListsServersAndGivesTheHanaPort()
        Dim sCommon As String = AppFile(Folder.AgilityRoot, "Startup.XML", True)
        Dim sRoaming As String = AppFile(Folder.AgilityRoot, "Startup.XML")
        File.Delete(sCommon)
        File.Delete(sRoaming)
        Dim colServers As New Collection, sErr As String = "", dvServers As DataView = Nothing, sPort As String = ""
        colServers.Add("SRV01") : colServers.Add("SRV02")
        Assert.Equal(0, New TrxCommon().CreateServerNameStartupXML(colServers, sErr))
        Dim oStartup As New StartupXml
        Assert.Equal(0, oStartup.AddNewServerToStartupXML(" hana01 ", "HANA", sErr))
        Assert.Equal(0, oStartup.RemoveServerFromStartupXML("srv02", sErr))
        Assert.Equal(0, oStartup.ReadStartupXMLForServers(dvServers, sErr))
        Assert.Equal({"hana01 HANA", "SRV01 MACOLA"}, dvServers.Cast(Of DataRowView).Select(Function(r) r("Server") & " " & r("SystemType")).ToArray())
        ' The client updater records the port of each HANA server.
        dvServers.Table.Columns.Add("Port")
        dvServers(0)("Port") = "30013"
        dvServers.Table.DataSet.WriteXml(sRoaming)
        Assert.Equal(0, oStartup.GetHANAServerPortFromStartupXML("HANA01", sPort, sErr))
        Assert.Equal("30013", sPort)
        ' The most recently used server comes first, also when its date reads lower as text.
        For Each drServer As DataRow In dvServers.Table.Rows
            drServer("LastUsed") = If(drServer("Server") = "SRV01", New Date(2026, 1, 15), New Date(2025, 12, 1))
        Next
        dvServers.Table.DataSet.WriteXml(sRoaming)
        Assert.Equal(0, oStartup.ReadStartupXMLForServers(dvServers, sErr))
        Assert.Equal("SRV01", dvServers(0)("Server"))
    End Sub

    <Fact>
    Public Sub LogFileIsAppendedShownAndDeleted()
        Const LOG As String = "AllSystemTests.log"
        Dim sLog As String = AppFile(Folder.FenbenexRoot, LOG), oLog As New LogFile, lShown As New List(Of String)
        oLog.DeleteLogFile(LOG)
        Assert.Equal(0, oLog.WriteToLogFile(LOG, "first"))
        Assert.Equal(0, oLog.WriteToLogFile(LOG, "second"))
        Assert.Equal({"first", "second"}, File.ReadAllLines(sLog))
        Using oDialogs As New Dialogs(Function(f, s)
                                          lShown.Add(CType(f, frmLogFile).txtMainSql.Text.Replace(vbCr, "").Trim)
                                          Return DialogResult.Cancel
                                      End Function)
            oLog.ShowLogFile(LOG, "Test log")
            File.WriteAllText(sLog, "")
            oLog.ShowLogFile(LOG)
            Assert.Equal("frmLogFile: Test log", oDialogs.Seen(0))
        End Using
        Assert.Equal({"first" & vbLf & "second", "No data found!"}, lShown)
        Assert.Equal(0, oLog.DeleteLogFile(LOG))
        Assert.False(File.Exists(sLog))
        Assert.Equal(0, oLog.DeleteLogFile(LOG))
        ' The error log's text file.
        Dim oErrLog As New cWiErrLog
        Assert.True(oErrLog.SaveTextToFile("Order 42 failed", sLog))
        Assert.Equal({" ", "Order 42 failed "}, File.ReadAllLines(sLog))
        Assert.False(oErrLog.SaveTextToFile("x", Path.Combine(sLog, "such.log")))
        File.Delete(sLog)
    End Sub

    <Fact>
    Public Sub DateHelpersGiveWeekdaysMonthEndsAndRanges()
        Dim oDates As New DateTimeFunctions
        Assert.Equal(#5/20/2024#, oDates.GetDate(#5/17/2024 10:30:00 AM#, DateGetType.TodayPlusWeekday, 1))
        Assert.Equal(#5/17/2024#, oDates.GetDate(#5/20/2024 10:30:00 AM#, DateGetType.TodayPlusWeekday, -1))
        Assert.Equal({#6/3/2024#, #6/28/2024#}, {oDates.GetDate(#6/10/2024#, DateGetType.FirstWeekdayThisMonth, 0), oDates.GetDate(#6/10/2024#, DateGetType.LastWeekdayThisMonth, 0)})
        Assert.Equal(#2/29/2024#, oDates.GetDate(#2/10/2024#, DateGetType.LastDayOfMonth, 0))
        Assert.Equal({#6/10/2024#, #6/14/2024#}, {oDates.GetDate(#6/15/2024#, DateGetType.FirstWeekdayThisWeek, 0), oDates.GetDate(#6/15/2024#, DateGetType.LastWeekdayThisWeek, 0)})
        Dim dToday As Date = Date.Today, dStart As Date, dEnd As Date
        Dim dFirst As New Date(dToday.Year, dToday.Month, 1), dSunday As Date = dToday.AddDays(-dToday.DayOfWeek)
        oDates.GetDateRange(DatePeriodType.LastMonth, dStart, dEnd)
        Assert.Equal({dFirst.AddMonths(-1), dFirst.AddDays(-1)}, {dStart, dEnd})
        oDates.GetDateRange(DatePeriodType.LastWeek, dStart, dEnd)
        Assert.Equal({dSunday.AddDays(-7), dSunday.AddDays(-1)}, {dStart, dEnd})
        oDates.GetDateRange(3, 2, dStart, dEnd)
        Assert.Equal({dToday.AddDays(-3), dToday.AddDays(2)}, {dStart, dEnd})
        ' A saved filter's type code gives its period: "LY" is last year.
        Assert.Equal(DatePeriodType.LastYear, New DataStructures.DateFilterType("LY", "Last year").DateRangeType)
    End Sub

    <Fact>
    Public Sub TimeHelpersGiveElapsedMinutesAndPowerHouseValues()
        Dim oDates As New DateTimeFunctions, iMinutes As Integer
        oDates.GetElapseTime("0830", "1015", iMinutes)
        Assert.Equal(105, iMinutes)
        oDates.GetElapseTime("", "0100", iMinutes)
        Assert.Equal(60, iMinutes)
        Assert.Equal({"090507", "2400", "000000"}, {oDates.TimeToString(#9:05:07 AM#, True, False), oDates.TimeToString(#1/1/2024#, False, True), oDates.TimeToString(#1/1/2024#, True, True)})
        Assert.Equal({20240315L, 90507L, 0L}, {oDates.DateToLongPf(#3/15/2024#), oDates.TimeToLongPf(#1/1/2024 9:05:07 AM#), oDates.DateToLongPf(New Date(100, 1, 1))})
        Assert.Equal({New TimeSpan(9, 5, 7), New TimeSpan(14, 30, 5), New TimeSpan(12, 30, 0), New TimeSpan(0, 15, 0)},
                     {90507L, 143005L, 123000L, 1500L}.Select(Function(l) oDates.LongToTimePf(l).TimeOfDay).ToArray())
    End Sub

    <Fact>
    Public Sub TextHelpersLimitRowsConvertMacolaParmsAndFormatNumbers()
        Dim oCommon As New TrxCommon
        For Each sPair In {"select a FROM t|SELECT TOP 50 a FROM t", "SELECT TOP 10 a FROM t|SELECT TOP 50 a FROM t", "select distinct a FROM t|SELECT DISTINCT TOP 50 a FROM t",
                           "select distinct top 5 a FROM t|SELECT DISTINCT TOP 50 a FROM t", "select a FROM t WHERE b IN (select top 3 c FROM d)|SELECT TOP 50 a FROM t WHERE b IN (select top 3 c FROM d)"}
            Assert.Equal(sPair.Split("|"c)(1), oCommon.ReturnParsedSqlForTopValues(sPair.Split("|"c)(0), 50))
        Next
        Assert.Equal("select * from x where a = @Item and b = @Loc", oCommon.HanaConvertSingleQuoteParmToStdSqlParm("select * from x where a = '@Item' and b = '@Loc'"))
        Assert.Equal({"2.35", "3"}, {oCommon.ReturnFormattedNumber(2.345, 2), oCommon.ReturnFormattedNumber(2.5, 9)})
        Assert.Equal({2.35, 2.34}, {oCommon.RoundDouble(2.345, 2), oCommon.RoundDown(2.349, 2)})
        Assert.True(oCommon.EqualEnough(1.004, 1.0001, 2) AndAlso Not oCommon.EqualEnough(1.0049, 1.0051, 2))
        Assert.Equal({"00000123", "     123", "A12"}, {TrxCommon.FormatOrderNo(MacolaVersion.Version7x, "123"), TrxCommon.FormatOrderNo(MacolaVersion.VersionES, " 123 "),
                                                       TrxCommon.FormatOrderNo(MacolaVersion.VersionES, "A12")})
    End Sub

    <Fact>
    Public Sub SqlProcessorWritesHanaOrSqlServerSql()
        Assert.Equal({"FENBENEX", "[fenbenex].[dbo]"}, {TrxCommon.GetFenbenexDBPrefixForCompanyDB(SystemType.HANA), TrxCommon.GetFenbenexDBPrefixForCompanyDB(SystemType.SAP)})
        ' A DI API query gets the parameters written into its text, quoted by their type.
        Dim oCmd As New SqlCommand("SELECT * FROM OITM WHERE ItemCode = @Item AND OnHand > @Qty AND U_Bin = @Bin AND U_Note = @Note"), sDoQuery As String = "", sErr As String = ""
        oCmd.Parameters.Add("@Item", SqlDbType.NVarChar, 20).Value = "A'1"
        oCmd.Parameters.Add("@Qty", SqlDbType.Decimal).Value = 2.5D
        oCmd.Parameters.Add("@Bin", SqlDbType.Int).Value = "B-1"
        oCmd.Parameters.Add("@Note", SqlDbType.VarChar, 20).Value = DBNull.Value
        Using oSql As New cSqlProcessor(DatabaseType.CompanyData)
            Assert.Equal(0, oSql.BuildDOQueryFromSQLCommand(oCmd, sDoQuery, sErr))
            Assert.Equal("SELECT * FROM OITM WHERE ItemCode = 'A''1' AND OnHand > 2.5 AND U_Bin = 'B-1' AND U_Note = ''", sDoQuery)
            ' @P1 is a prefix of @P10 and @P11; a number with no value is NULL.
            oCmd = New SqlCommand("UPDATE T SET a = @P1, b = @P10, c = @P2 WHERE d = @P11")
            oCmd.Parameters.Add("@P1", SqlDbType.Int).Value = 5
            oCmd.Parameters.Add("@P10", SqlDbType.NVarChar, 5).Value = "x"
            oCmd.Parameters.Add("@P2", SqlDbType.Decimal).Value = DBNull.Value
            oCmd.Parameters.Add("@P11", SqlDbType.Int).Value = 7
            Assert.Equal(0, oSql.BuildDOQueryFromSQLCommand(oCmd, sDoQuery, sErr))
            Assert.Equal("UPDATE T SET a = 5, b = 'x', c = NULL WHERE d = 7", sDoQuery)
        End Using
    End Sub

    <Fact>
    Public Sub MacolaConnectionDoesNotTakeTheOpenOfAnUndeterminedSystem()
        ' OpenFenbenexConnection runs its SQL Server open only for SystemType.Unknown; a connection
        ' already set up as Macola opens nothing there.
        Dim oConn As New ConnectionInfo, sErr As String = ""
        oConn.Parameters("localhost", "DATA_01")
        Assert.Equal(SystemType.Macola, oConn.SystemType)
        Assert.Equal(0, oConn.OpenFenbenexConnection(False, sErr))
        Assert.Equal("", sErr)
    End Sub

    <Fact>
    Public Sub ZplLabelPrintsToPdfAndRepositoryPrintNeedsAJobOrShipment()
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "AllSystemTests"), sErr As String = ""
        Directory.CreateDirectory(sDir)
        File.WriteAllText(Path.Combine(sDir, "ship.zpl"), "^XA^FO50,50^A0N,40,40^FDShip 42^FS^XZ")
        Using oReport As New Report With {.Destination = Report.DestinationEnum.crDTPdf, .PrintJobID = "J7", .PrintToScreenOutputPath = Path.Combine(sDir, "out")}
            oReport.ReportProperties.ReportFullName = "ship.zpl"
            Assert.Equal(0, oReport.ShowReport(sDir, "HANA", sErr))
            oReport.ReportProperties.ReportFullName = "none.zpl"
            Assert.Equal(-1, oReport.ShowReport(sDir, "HANA", sErr))
            Assert.Contains("does not exist", sErr)
        End Using
        Directory.Delete(sDir, True)
        Using oDocs As New cDocuments
            Assert.Equal(-1, oDocs.PrintDocumentFromRepository(New WsRepositoryPrintParameters With {.PackageNo = 3}, sErr))
            Assert.Equal("A Shipment or PrintJob is required", sErr)
        End Using
    End Sub

    Private Shared Function Shown(Of T As Form)(oForm As T) As T
        oForm.Show()
        Application.DoEvents()
        Assert.True(oForm.Visible, oForm.Name)
        Return oForm
    End Function

    Private sDetail As String = ""

    ''' <summary>Closes the modal screens, noting what the error screen and the SAP menu screen show.</summary>
    Private Function Answer(oForm As Form, sText As String) As DialogResult
        Dim fError = TryCast(oForm, frmErrorMessage), fMenu = TryCast(oForm, frmSAPAddToScreenMenu)
        If fError IsNot Nothing Then sDetail = fError.lblErrorMessage.Text & "|" & fError.txtErrorDetail.Text
        If fMenu IsNot Nothing AndAlso fMenu.btNew.Visible AndAlso fMenu.GridControl1.Visible Then sDetail = "menu"
        Return DialogResult.Cancel
    End Function

    <Fact>
    Public Sub ScreensOpenWithTheirControlsAndData()
        Dim dtServers As New DataTable, ds As New DataSet
        dtServers.Columns.Add("Server")
        dtServers.Rows.Add("SRV01") : dtServers.Rows.Add("hana01")
        ' Any dialog but the two modal screens (an error box) fails the check of Seen.
        Using oDialogs As New Dialogs(AddressOf Answer)
            ' frmConnect, frmNewServer and frmPassword test the server or password as focus leaves a box: not here.
            Dim fConnect As New frmConnect With {.DefaultServer = "hana01", .Title = "Agility", .AllowConnectionChange = True}
            fConnect.cmbServers.CausesValidation = False
            Shown(fConnect)
            Assert.Equal({"hana01", "Agility", "True", "False"}, {fConnect.cmbServers.Text, fConnect.lblMainLabel.Text, fConnect.cmdChange.Visible.ToString, fConnect.pnlFenbenexUserInfo.Visible.ToString})
            fConnect.Dispose()

            Dim sCompanies As String = AppFile(Folder.AgilityRoot, "CompanyList.XML")
            Call New frmCompanyLogin().BuildDataSetForCompanyList(ds)
            ds.Tables(0).Rows.Add("SRV01", "SBODEMOUS", "OEC Computers US", #5/1/2024#)
            ds.Tables(0).Rows.Add("SRV01", "SBODEMOCA", "OEC Computers CA", #5/2/2024#)
            ds.WriteXml(sCompanies)
            Using fLogin = Shown(New frmCompanyLogin With {.Package = FenbenexApplication.FormStudio})
                Assert.Equal(2, fLogin.gvCompanyList.RowCount)
                Assert.Equal("SBODEMOCA", fLogin.gvCompanyList.GetDataRow(fLogin.gvCompanyList.FocusedRowHandle)("Database"))
                Assert.NotNull(fLogin.picAgilitySplash.Image)
            End Using

            Using fUser = Shown(New frmUserPassword With {.Title = "SAP HANA", .BackdoorMode = True})
                Assert.True(fUser.txtPassword.Visible AndAlso Not fUser.txtServer.Visible AndAlso fUser.lblMainLabel.Text = "SAP HANA")
            End Using
            Using fNew As New frmNewServer With {.ExistingServers = dtServers.DefaultView}
                Dim txtServerName As Control = fNew.Controls.Find("txtServerName", True).Single()
                txtServerName.CausesValidation = False
                Assert.False(Shown(fNew).cmdOK.Enabled)
                txtServerName.Text = " srv9 "
                Assert.True(fNew.cmdOK.Enabled AndAlso fNew.EnteredServerName = "srv9")
            End Using
            Using fRemove = Shown(New frmServerRemove With {.ServerList = dtServers.DefaultView})
                Assert.Equal({"SRV01", "hana01"}, fRemove.clbServersToRemove.Items.Cast(Of Object).Select(Function(i) fRemove.clbServersToRemove.GetItemText(i)).ToArray())
            End Using
            Dim fPassword As New frmPassword("SRV01", "SBODEMOUS", "manager", "old", New ConnectionInfo) With {.Title = "Change Password"}
            fPassword.txtOldPassword.CausesValidation = False
            Assert.True(Shown(fPassword).Text = "Change Password" AndAlso fPassword.pnlOldPassword.Visible AndAlso fPassword.txtRetypePassword.Visible)
            fPassword.Dispose()

            Using fEmulate = Shown(New frmEmulateUser)
                fEmulate.AssignUserDataTable(dtServers)
                Assert.True(fEmulate.cmdOk.Enabled AndAlso fEmulate.gvUserList.RowCount = 2)
            End Using
            Using fAbout As New frmAbout With {.ServerVersion = "2.0", .ServerBuild = "59", .CurrentSeatLicense = 5, .OverSeatCountMode = LicenseTypeEnum.NamedUser}
                fAbout.SetFormValues("Agility", "5", "2", "1830")
                fAbout.AddFileVersionInfo("Fenbenex.AllSystem.dll", "5.2.1830")
                Shown(fAbout)
                Assert.Equal({"Agility", "5.2  build: 1830", "2.0  build: 59", " You have reached your Named User license limit of 5", "1"},
                             {fAbout.lblAppName.Text, fAbout.lblClientVersionText.Text, fAbout.lblServerVersionText.Text, fAbout.lblSeatViolation.Text, fAbout.gvFileVersions.RowCount.ToString})
            End Using
            Using fHost As New Form, ucAbout As New ucHelpAbout
                ucAbout.SetFormValues("Agility", "5", "2", "1830", "7")
                fHost.Controls.Add(ucAbout)
                Assert.True(Shown(fHost).Controls(0).Visible AndAlso ucAbout.lblClientVersionText.Text = "5.2  build: 1830.7")
            End Using
            Using fPrinter = Shown(New frmChoosePrinter With {.DocumentPrintingMode = True})
                Assert.Equal({"Printer", "Screen"}, fPrinter.icbOutput.Properties.Items.Cast(Of Object).Select(Function(i) CStr(i.Description)).ToArray())
                Assert.True(fPrinter.grpDocumentInfo.Visible AndAlso fPrinter.chkRemember.Checked AndAlso fPrinter.lvPrinters.Visible)
            End Using
            Using fDebug = Shown(New frmDocPrintDebug)
                fDebug.SqlTextDetail = "SELECT * FROM OITM"
                Assert.True(fDebug.txtMainSql.Text.Trim = "SELECT * FROM OITM" AndAlso fDebug.cmdClipBoardDetail.Visible)
            End Using
            Using fMenu As New frmSAPAddToScreenMenu
                fMenu.Load(New ConnectionInfo With {.SqlProcessor = New cSqlProcessor(DatabaseType.Fenbenex)}, "P1")
                Assert.Equal("menu", sDetail)
            End Using

            Dim oStatus As New StatusForm
            oStatus.ShowStatusForm("Loading companies", 0, 4)
            oStatus.IncrementStatus()
            Dim fStatus As frmStatus = Application.OpenForms.OfType(Of frmStatus)().Single()
            Assert.Equal({"Loading companies", "4", "1"}, {fStatus.lblMessage.Text, fStatus.pbMain.Maximum.ToString, fStatus.pbMain.Value.ToString})
            oStatus.Close()

            Dim oTrace As New TrxTrace("Order audit", False, False)
            oTrace.AddTextToAudit(2, frmTrxAudit.AuditImageType.Database, "Read order", New SqlCommand("SELECT * FROM ORDR"))
            Dim fAudit As frmTrxAudit = Application.OpenForms.OfType(Of frmTrxAudit)().Single()
            fAudit.ImageListBoxControl1.SelectedIndex = 0
            Assert.Equal({"Order audit", "  Read order", "SELECT * FROM ORDR"}, {fAudit.lblListName.Text, fAudit.ImageListBoxControl1.Items(0).ToString, fAudit.txtSqlText.Text})
            oTrace.ShutDownAuditWindow()
            ' Text added after the window was shut down opens a new one.
            oTrace.AddTextToAudit(0, frmTrxAudit.AuditImageType.Database, "Saved order")
            Assert.Equal("Saved order", Application.OpenForms.OfType(Of frmTrxAudit)().Single().ImageListBoxControl1.Items(0).ToString)
            oTrace.ShutDownAuditWindow()
            Dim dtOrder As New DataTable, sStatus As String = ""
            dtOrder.Columns.Add("DocNum") : dtOrder.Columns.Add("CardCode")
            oTrace.BuildStatusMessage("Order [DocNum] for [CardCode] saved", dtOrder.Rows.Add("12", "C1"), sStatus)
            Assert.Equal("Order 12 for C1 saved", sStatus)
            oTrace.BuildStatusMessage("Order saved", dtOrder.Rows(0), sStatus)
            Assert.Equal("Order saved", sStatus)

            Dim oInfo As New ConnectionInfo
            oInfo.ErrorObject.UserFriendlyErrorMessage = "The company could not be opened"
            oInfo.ErrorObject.ObjectName = "Orders"
            oInfo.ShowErrorScreen("Login failed", "Fenbenex")
            Assert.Equal({"frmSAPAddToScreenMenu: Add to SAP Screen Menu", "frmErrorMessage: Fenbenex"}, oDialogs.Seen)
        End Using
        Assert.StartsWith("The company could not be opened|Technical message:Login failed", sDetail)
        Assert.Contains("Object:Orders", sDetail)
    End Sub

End Class
