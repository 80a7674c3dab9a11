Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.Reflection
Imports System.Windows.Forms
Imports Fenbenex.AllSystem
Imports ralvaRix

''' <summary>
''' File > Connect and the jobs that run on HANA after it (View > Last Update, Tools > Update FenbeNex Security,
''' Set Clients Auto-Update flag), and 003's HANA Fenbenex connection, on the HANA stand-in (stubs/hana).
''' </summary>
Public Class HanaJobsTests

    Private Const HANA_ODBC As String = "DRIVER={HDBODBC};servernode=localhost:30015;uid=SYSTEM;pwd=Manager1;"

    Private m_sPassword As String = "Manager1"
    Private ReadOnly m_lConnectShown As New List(Of Form)
    Private m_fJobForm As Func(Of Form, DialogResult) = Function(f) DialogResult.Cancel

    ''' <summary>Runs HANA SQL with "?" parameters on the stand-in (test data) and gives the first value.</summary>
    Friend Shared Function Hana(sSql As String, ParamArray aValues() As Object) As Object
        Using oConn As New OdbcConnection(HANA_ODBC)
            oConn.Open()
            Using oCmd As New OdbcCommand(sSql, oConn)
                For Each oValue As Object In aValues
                    oCmd.Parameters.AddWithValue("p", oValue)
                Next
                Return oCmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' The user's answers: File > Connect gets the stand-in's host, port, user and m_sPassword typed in and OK
    ''' pressed (once: shown again after its error, it is cancelled); message boxes get OK; the job's own form
    ''' goes to m_fJobForm.
    ''' </summary>
    Private Function Answer(oForm As Form, sText As String) As DialogResult
        If TypeOf oForm Is frmSQLConnect Then
            If m_lConnectShown.Contains(oForm) Then Return DialogResult.Cancel
            m_lConnectShown.Add(oForm)
            Dim oConnect As frmSQLConnect = CType(oForm, frmSQLConnect)
            MainWindowTests.TypeStandInLogin(oConnect, m_sPassword)
            oConnect.BeginInvoke(New MethodInvoker(AddressOf oConnect.btOK.PerformClick))
            Return DialogResult.None
        End If
        If oForm.GetType().Name = "MessageBoxForm" Then Return DialogResult.OK
        Return m_fJobForm(oForm)
    End Function

    ''' <summary>The main window as Start.Main makes it, after File > Connect (the menu's connectDB).</summary>
    Private Shared Function ConnectedMain(oDialogs As Dialogs) As frmMain
        MainWindowTests.RecordServedUpdater()
        SQLControl.sHANAServer = ""
        SQLControl.sHANAUser = ""
        SQLControl.sHANAPass = ""
        Dim oForm As New frmMain(False)
        oForm.Show()
        oDialogs.Seen.Clear()
        Assert.False(oForm.connectDB(), oDialogs.SeenText())
        Return oForm
    End Function

    Private Shared Sub ClickItem(oForm As frmMain, sHandler As String)
        oForm.GetType().GetMethod(sHandler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oForm, {Nothing, Nothing})
    End Sub

    <Fact>
    Public Sub ConnectWithTheStandInsLoginEnablesTheMenusAndSavesIt()
        ' The server list of an older version has only Server and Port; the connect adds this server to it.
        Dim sStartup As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Fenbenex", "Agility", "Startup.xml")
        Dim dtOld As New DataTable("CompanyServers"), dsOld As New DataSet
        dtOld.Columns.Add("Server")
        dtOld.Columns.Add("Port")
        dtOld.Rows.Add("otherhost", "30015")
        dsOld.Tables.Add(dtOld)
        Directory.CreateDirectory(Path.GetDirectoryName(sStartup))
        dsOld.WriteXml(sStartup, XmlWriteMode.WriteSchema)
        Using oDialogs As New Dialogs(AddressOf Answer)
            Dim oForm As frmMain = ConnectedMain(oDialogs)
            Try
                Dim dsStartup As New DataSet
                dsStartup.ReadXml(sStartup)
                Assert.Equal({"otherhost|", "localhost|HANA"}, dsStartup.Tables("CompanyServers").Rows.Cast(Of DataRow).Select(Function(r) r("Server") & "|" & r("SystemType")).ToArray())
                Assert.True(oForm.menuUpdate.Enabled AndAlso oForm.menuView.Enabled AndAlso oForm.btGetFiles.Enabled)
                Assert.False(oForm.mnuConnect.Enabled)
                Assert.Equal("Server: localhost:30015", oForm.txtSQLServer.Caption)
                Assert.Equal("User: SYSTEM", oForm.txtLoginName.Caption)
                Assert.Equal({"frmSQLConnect: HANA Credentials"}, oDialogs.Seen.Distinct().ToArray())
                Dim dsSaved As New DataSet
                dsSaved.ReadXml(DLLRegister.g_sAppDataXML)
                Dim oSaved As DataRow = dsSaved.Tables("MainSettings").Rows(0)
                Assert.Equal("localhost|30015|SYSTEM|Manager1", String.Join("|", oSaved("HANAHostName"), oSaved("HANAPort"), oSaved("HANAUser"), Encryption.Decrypt(oSaved("HANAPass").ToString)))
            Finally
                oForm.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ConnectWithAWrongPasswordShowsTheDriversErrorAndKeepsTheMenusLocked()
        m_sPassword = "NotThePassword"
        Using oDialogs As New Dialogs(AddressOf Answer)
            MainWindowTests.RecordServedUpdater()
            SQLControl.sHANAUser = ""
            SQLControl.sHANAPass = ""
            Dim oForm As New frmMain(False)
            oForm.Show()
            Try
                Assert.True(oForm.connectDB())
                Assert.Contains(oDialogs.Seen, Function(s) s.Contains("Error connecting to HANA") AndAlso s.Contains("authentication failed"))
                Assert.Contains("MessageBoxForm: Unable to connect to HANA", oDialogs.Seen)
                Assert.False(oForm.menuUpdate.Enabled OrElse oForm.menuView.Enabled)
            Finally
                oForm.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub LastUpdateShowsTheContractsHistoryRows()
        Dim sContract As String = "HJ" & Guid.NewGuid().ToString("N").Substring(0, 12)
        Using oDialogs As New Dialogs(AddressOf Answer)
            Dim oForm As frmMain = ConnectedMain(oDialogs)
            Try
                SQLControl.CreateHistDB("FENBENEX")
                Const INSERT As String = "INSERT INTO ""FENBENEX"".""WSHISTUPDATER"" (CONTRACT, FNAME, FSIZE, FVERSION, FDATE, FDESC, FSTATUS, FDONE) VALUES (?, ?, ?, ?, '', ?, '', ?)"
                Hana(INSERT, sContract, "Fenbenex.AllSystem.dll", "2048", "4.1.561", "Core library", "2024-05-01")
                Hana(INSERT, sContract, "ralvaRix.exe", "1024", "2.0.7", "Product Updater", "2024-05-02")
                Hana(INSERT, sContract & "X", "Other.dll", "1", "1", "Other contract", "2024-05-03")
                oForm.txtContract.Text = sContract
                ClickItem(oForm, "mnuLastUpdate_ItemClick")
                Assert.Empty(oDialogs.Seen.Where(Function(s) Not s.StartsWith("frmSQLConnect")))
                Dim lRows As List(Of String) = CType(oForm.gcFiles.DataSource, DataTable).Rows.Cast(Of DataRow).Select(
                    Function(r) String.Join("|", {"itemcode", "size", "ver", "date", "description", "status"}.Select(Function(c) r(c).ToString.Trim))).ToList()
                lRows.Sort()
                Assert.Equal({"Fenbenex.AllSystem.dll|2048|4.1.561|2024-05-01|Core library|History",
                              "ralvaRix.exe|1024|2.0.7|2024-05-02|Product Updater|History"}, lRows.ToArray())
            Finally
                Hana("DELETE FROM ""FENBENEX"".""WSHISTUPDATER"" WHERE CONTRACT IN (?, ?)", sContract, sContract & "X")
                oForm.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub UpdateSecurityCreatesTheTwoUsersWithGrantsOnTheChosenCompany()
        ' The stand-in's own SQL (PostgreSQL): start without the two users.
        For Each sUser As String In {"wisyslabels", "wisysuser"}
            Hana("DO $$ BEGIN IF EXISTS (SELECT 1 FROM pg_roles WHERE rolname = '" & sUser & "') THEN DROP OWNED BY " & sUser & "; DROP ROLE " & sUser & "; END IF; END $$")
        Next
        Dim sContract As String = "HJ" & Guid.NewGuid().ToString("N").Substring(0, 12)
        Dim iStage As Integer = 0
        Dim iTicks As Integer = 0
        m_fJobForm = Function(oForm)
                         Dim oChoose As frmChooseCompany = TryCast(oForm, frmChooseCompany)
                         iTicks += 1
                         If oChoose Is Nothing OrElse iTicks > 300 Then Return DialogResult.Cancel
                         Dim iRow As Integer = Enumerable.Range(0, oChoose.gvCompanies.RowCount).First(Function(i) oChoose.gvCompanies.GetRowCellValue(i, "name").ToString = "SBODEMOUS")
                         If oChoose.bwConnect.IsBusy Then Return DialogResult.None
                         If iStage = 0 Then
                             ' Choose the company, give its SAP login and test it.
                             oChoose.gvCompanies.SetRowCellValue(iRow, "selected", True)
                             oChoose.gvCompanies.SetRowCellValue(iRow, "userid", "manager")
                             oChoose.gvCompanies.SetRowCellValue(iRow, "password", "manager")
                             oChoose.BeginInvoke(New MethodInvoker(AddressOf oChoose.btRefresh.PerformClick))
                             iStage = 1
                         ElseIf oChoose.gvCompanies.GetRowCellValue(iRow, "error").ToString = "" Then
                             ' Tested: OK (again, if it unselected untested rows chosen before).
                             oChoose.BeginInvoke(New MethodInvoker(AddressOf oChoose.btOK.PerformClick))
                         End If
                         Return DialogResult.None
                     End Function
        Using oDialogs As New Dialogs(AddressOf Answer)
            Dim oForm As frmMain = ConnectedMain(oDialogs)
            Try
                oForm.txtContract.Text = sContract
                ClickItem(oForm, "mnuAddApproles_ItemClick")
                Assert.Contains("MessageBoxForm: Successfully Updated FenbeNex Security.", oDialogs.Seen)
            Finally
                Hana("DELETE FROM FENBENEX.WSCOMPANIESUPDATER WHERE CONTRACT = ?", sContract)
                oForm.Close()
            End Try
        End Using
        Assert.Equal(2, CInt(Hana("SELECT COUNT(*) FROM SYS.USERS WHERE USER_NAME IN ('WISYSLABELS', 'WISYSUSER')")))
        Dim sPassword As String = CStr(GetType(SQLControl).GetField("m_sSQL_LOGIN_PASS", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing))
        For Each sUser As String In {"WISYSLABELS", "WISYSUSER"}
            Using oConn As New OdbcConnection("DRIVER={HDBODBC};servernode=localhost:30015;uid=" & sUser & ";pwd=" & sPassword & ";")
                oConn.Open()
                Assert.Equal("OEC Computers US", New OdbcCommand("SELECT ""CompnyName"" FROM SBODEMOUS.OADM", oConn).ExecuteScalar())
                Assert.Throws(Of OdbcException)(Sub() Call New OdbcCommand("SELECT ""CompnyName"" FROM SBODEMOCA.OADM", oConn).ExecuteScalar())
            End Using
        Next
    End Sub

    <Fact>
    Public Sub ClientsAutoUpdateFlagIsSavedAndReadBack()
        Dim lShown As New List(Of Form)
        Dim lShownChecked As New List(Of Boolean)
        Dim iTicks As Integer = 0
        m_fJobForm = Function(oForm)
                         Dim oFlag As frmAutoUpdateWorkstations = TryCast(oForm, frmAutoUpdateWorkstations)
                         iTicks += 1
                         If oFlag Is Nothing OrElse iTicks > 300 Then Return DialogResult.Cancel
                         If lShown.Contains(oFlag) Then Return If(lShown.Count > 1, DialogResult.Cancel, DialogResult.None)
                         lShown.Add(oFlag)
                         lShownChecked.Add(oFlag.chkKillSwitch.Checked)
                         If lShown.Count > 1 Then Return DialogResult.Cancel
                         ' Tick the box (as a click does, which shows Save) and save.
                         oFlag.chkKillSwitch.CheckState = CheckState.Checked
                         oFlag.BeginInvoke(New MethodInvoker(AddressOf oFlag.btnSave.PerformClick))
                         Return DialogResult.None
                     End Function
        Using oDialogs As New Dialogs(AddressOf Answer)
            Dim oForm As frmMain = ConnectedMain(oDialogs)
            Try
                SQLControl.CreateCompaniesDB()
                Hana("DELETE FROM FENBENEX.WSCOMPANIESUPDATER WHERE CONTRACT = 'AUTO'")
                ClickItem(oForm, "mnuSetAutoUpdateFlag_ItemClick")
                ClickItem(oForm, "mnuSetAutoUpdateFlag_ItemClick")
                Assert.Equal({False, True}, lShownChecked.ToArray())
                Assert.Contains(oDialogs.Seen, Function(s) s.StartsWith("MessageBoxForm: Success"))
                Assert.Equal(1, CInt(Hana("SELECT COUNT(*) FROM FENBENEX.WSCOMPANIESUPDATER WHERE CONTRACT = 'AUTO' AND VERSION IS NULL AND SELECTED = 1")))
            Finally
                oForm.Close()
            End Try
        End Using
    End Sub

    ''' <summary>003's HANA Fenbenex database needs a company in wsCompany (the stand-in's seed makes it empty; the first Update Tables fills it).</summary>
    Private Shared Sub RegisterACompany()
        If CInt(Hana("SELECT COUNT(*) FROM FENBENEX.WSCOMPANY")) = 0 Then
            Hana("INSERT INTO FENBENEX.WSCOMPANY (COMPANYDB, COMPANYNAME, SYSTEMTYPE, LOGINSSO, DISABLEDBLOGIN) VALUES ('SBODEMOUS', 'OEC Computers US', 'HANA', 0, 0)")
        End If
    End Sub

    <Fact>
    Public Sub ConnectionInfoOpensTheHanaFenbenexDatabaseAndItsProcessorRunsSql()
        RegisterACompany()
        Dim sTable As String = "HJ" & Guid.NewGuid().ToString("N").Substring(0, 12).ToUpper
        Dim oConn As New ConnectionInfo
        Dim sErr As String = ""
        Assert.Equal(0, oConn.OpenConnectionForFenbenexDbHANA("localhost", "30015", "30015", False, sErr))
        ' The open read the licence table, which the stand-in doesn't have: no licence is granted.
        Assert.Contains("FENBENEXLICENSE", sErr.ToUpper)
        With oConn.LicenseCodeRights
            Assert.False(.AgilityMasterDeveloper OrElse .AgilityDeveloper OrElse .AgilityAdministrator OrElse .Distribution_SDK OrElse .WebLicense)
        End With
        Dim oSql As cSqlProcessor = oConn.SqlProcessor
        Try
            Assert.Equal(0, oSql.ProcessSQL(New SqlCommand("CREATE COLUMN TABLE " & sTable & " (ITEM NVARCHAR(20), QTY INTEGER)"), False, sErr))
            Dim oInsert As New SqlCommand("INSERT INTO " & sTable & " (QTY, ITEM) VALUES (@Qty, @Item)")
            oInsert.Parameters.Add("@Item", SqlDbType.NVarChar, 20).Value = "A-100"
            oInsert.Parameters.Add("@Qty", SqlDbType.Int).Value = 7
            Assert.Equal(0, oSql.ProcessSQL(oInsert, False, sErr))
            ' The processor's HANA forms (IFNULL, the FENBENEX schema) make SQL that HANA runs.
            Dim oSelect As New SqlCommand("SELECT ITEM, " & oSql.ISNULL & "(QTY, 0) AS QTY FROM " & oSql.WISYSDB & "." & sTable & " WHERE ITEM = @Item")
            oSelect.Parameters.Add("@Item", SqlDbType.NVarChar, 20).Value = "A-100"
            Dim dtRows As New DataTable
            Dim bFound As Boolean
            Assert.Equal(0, oSql.ReturnValues(oSelect, False, dtRows, bFound, sErr))
            Assert.True(bFound, sErr)
            Assert.Equal("A-100|7", String.Join("|", dtRows.Rows(0).ItemArray))
            Dim oRow As DataRow = Nothing
            Assert.Equal(0, oSql.ReturnSingleRow(oSelect, False, oRow, bFound, sErr))
            Assert.Equal(7, CInt(oRow("QTY")))
            Dim bValid As Boolean
            oSelect.Parameters("@Item").Value = "B-200"
            Assert.Equal(0, oSql.Validate(oSelect, False, bValid, sErr))
            Assert.False(bValid)
        Finally
            oSql.ProcessSQL(New SqlCommand("DROP TABLE " & sTable), False, sErr)
            Assert.Equal(0, oConn.CloseFenbenexConnection(TrxEnums.TransactionAction.Commit, sErr))
        End Try
    End Sub

End Class
