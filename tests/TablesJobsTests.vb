Imports System.Data.Odbc
Imports System.Reflection
Imports System.Windows.Forms
Imports Fenbenex.AllSystem
Imports ralvaRix

''' <summary>
''' Update Tables, Update Projects and Post-upgrade of the main window, and the image import through 005, run as
''' a user runs them (File > Connect, then the menu item) against the HANA and DI API stand-ins, with the sample
''' install files of tests/data/tables put where the program reads them.
''' </summary>
Public Class TablesJobsTests

    Private Shared ReadOnly sSamples As String = Path.Combine(MainWindowTests.sBin, "..", "tests", "data", "tables")

    Private Shared Function Count(sSql As String, ParamArray aValues() As Object) As Integer
        Return CInt(HanaJobsTests.Hana(sSql, aValues))
    End Function

    ''' <summary>Clean-up statements: what is not there yet is not an error.</summary>
    Private Shared Sub HanaIfThere(ParamArray aSql() As String)
        For Each sSql As String In aSql
            Try
                HanaJobsTests.Hana(sSql)
            Catch ex As OdbcException
            End Try
        Next
    End Sub

    ''' <summary>
    ''' The install folders as Start.Main names them, under the program's root (GetWinDrive), holding the samples.
    ''' </summary>
    Private Shared Sub InstallSamples()
        DLLRegister.CST_WSESDIR = "Program Files\FenbeNex\B1_SQL"
        DLLRegister.CST_WSUDT = "Program Files\FenbeNex\UDT"
        DLLRegister.CST_WSPROJECTDIR = "Program Files\FenbeNex\projects"
        For Each aFolder As String() In {({"B1_SQL", DLLRegister.CST_WSESDIR}), ({"UDT", DLLRegister.CST_WSUDT}), ({"projects", DLLRegister.CST_WSPROJECTDIR})}
            Dim sTarget As String = DLLRegister.GetWinDrive() & aFolder(1)
            If Directory.Exists(sTarget) Then Directory.Delete(sTarget, True)
            Directory.CreateDirectory(sTarget)
            For Each sFile As String In Directory.GetFiles(Path.Combine(sSamples, aFolder(0)))
                File.Copy(sFile, Path.Combine(sTarget, Path.GetFileName(sFile)))
            Next
        Next
    End Sub

    ''' <summary>The main window as Start.Main opens it, connected through File > Connect.</summary>
    Friend Shared Function ConnectedMain(oDialogs As Dialogs) As frmMain
        MainWindowTests.RecordServedUpdater()
        ' The settings as a new start of the program finds them (not those of an earlier window of this process).
        DLLRegister.dsSettings = New DataSet("UpdaterSettings")
        Dim bReRegisterDLLs As Boolean = False
        Dim oForm As New frmMain(bReRegisterDLLs)
        oForm.Show()
        Application.DoEvents()
        Assert.False(oForm.connectDB(), "File > Connect failed: " & oDialogs.SeenText())
        Return oForm
    End Function

    Private Shared Sub ClickMenu(oForm As frmMain, sHandler As String)
        oForm.GetType().GetMethod(sHandler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oForm, {Nothing, Nothing})
    End Sub

    ''' <summary>
    ''' What the user answers in the job's windows: the stand-in's login in File > Connect, the companies and their
    ''' SAP login (tested with Test Connection) in the company list, every row in error opened (frmSQLError) once a
    ''' run is over, OK to messages. A window still open after two minutes is cancelled, so no test hangs.
    ''' </summary>
    Private Class User
        Private ReadOnly aCompanies As String()
        Private ReadOnly dOpened As New Dictionary(Of Form, Date)
        Private ReadOnly lTested As New List(Of Form)

        Public Sub New(ParamArray aCompanies() As String)
            Me.aCompanies = aCompanies
        End Sub

        Public Function Answer(oForm As Form, sText As String) As DialogResult
            If Not dOpened.ContainsKey(oForm) Then dOpened(oForm) = Now
            If Now > dOpened(oForm).AddMinutes(2) Then Return DialogResult.Cancel
            If TypeOf oForm Is frmSQLConnect Then
                MainWindowTests.TypeStandInLogin(CType(oForm, frmSQLConnect))
                CType(oForm, frmSQLConnect).btOK.PerformClick()
                Return DialogResult.OK
            ElseIf TypeOf oForm Is frmChooseCompany Then
                Return ChooseCompanies(CType(oForm, frmChooseCompany))
            ElseIf TypeOf oForm Is frmUpdateTables Then
                Return OpenErrors(CType(oForm, frmUpdateTables))
            ElseIf TypeOf oForm Is frmImportSAPTables Then
                Return DialogResult.None
            ElseIf TypeOf oForm Is FrmError Then
                Return DialogResult.Cancel
            End If
            Return DialogResult.OK
        End Function

        Private Function ChooseCompanies(oChoose As frmChooseCompany) As DialogResult
            If oChoose.bwConnect.IsBusy Then Return DialogResult.None
            If Not lTested.Contains(oChoose) Then
                lTested.Add(oChoose)
                With oChoose.gvCompanies
                    For i As Integer = 0 To .RowCount - 1
                        .SetRowCellValue(i, "selected", aCompanies.Contains(.GetRowCellValue(i, "name").ToString))
                        .SetRowCellValue(i, "userid", "manager")
                        .SetRowCellValue(i, "password", "manager")
                    Next
                End With
                oChoose.btRefresh.PerformClick()
                Return DialogResult.None
            End If
            oChoose.btOK.PerformClick()
            Return DialogResult.OK
        End Function

        ''' <summary>The rows in error are double-clicked one by one after the answer returns (their window is modal).</summary>
        Private Function OpenErrors(oUpdate As frmUpdateTables) As DialogResult
            If Not oUpdate.btClose.Enabled Then Return DialogResult.None
            If Not lTested.Contains(oUpdate) Then
                lTested.Add(oUpdate)
                oUpdate.BeginInvoke(New Action(
                    Sub()
                        For i As Integer = 0 To oUpdate.gvFiles.RowCount - 1
                            If oUpdate.gvFiles.GetRowCellValue(i, "status").ToString = "Error" Then
                                oUpdate.gvFiles.FocusedRowHandle = i
                                oUpdate.GetType().GetMethod("gcFiles_DoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oUpdate, {oUpdate.gcFiles, EventArgs.Empty})
                            End If
                        Next
                        oUpdate.DialogResult = DialogResult.Cancel
                    End Sub))
            End If
            Return DialogResult.None
        End Function
    End Class

    <Fact>
    Public Sub UpdateTablesRunsScriptsAddsUserTablesAndRecordsTheBatch()
        InstallSamples()
        For Each sCompany As String In {"SBODEMOUS", "SBODEMOCA"}
            HanaIfThere("DROP TABLE IF EXISTS """ & sCompany & """.""WSSAMPLEPROJECTS""",
                        "DROP VIEW IF EXISTS """ & sCompany & """.""WSSAMPLEQUEUE""",
                        "DROP TABLE IF EXISTS """ & sCompany & """.""@AGYSAMPLEQUEUE""",
                        "DELETE FROM """ & sCompany & """.""OUTB"" WHERE ""TableName"" = 'AGYSAMPLEQUEUE'",
                        "DELETE FROM """ & sCompany & """.""CUFD"" WHERE ""TableID"" = '@AGYSAMPLEQUEUE'",
                        "DELETE FROM """ & sCompany & """.""OUKD"" WHERE ""TableName"" = '@AGYSAMPLEQUEUE'",
                        "DELETE FROM """ & sCompany & """.""WSHISTUPDATER"" WHERE ""CONTRACT"" = 'SAMPLEASSORT'")
        Next
        ' The company list links its logins to their companies only while no administrator is recorded yet.
        HanaJobsTests.Hana("DELETE FROM FENBENEX.WSUSERS WHERE SECURITYLVL >= 50")
        HanaJobsTests.Hana("DELETE FROM FENBENEX.WSUSERCOMPANY WHERE USERNAME = 'manager'")
        Try
            Dim oUser As New User("SBODEMOUS", "SBODEMOCA")
            Using oDialogs As New Dialogs(AddressOf oUser.Answer)
                Dim oForm As frmMain = ConnectedMain(oDialogs)
                ' The batch the program last installed (in the history table an install makes), which Update Tables records in each company.
                SQLControl.CreateHistDB("FENBENEX")
                HanaJobsTests.Hana("INSERT INTO ""FENBENEX"".""WSHISTUPDATER"" (""CONTRACT"", ""FNAME"", ""FSIZE"", ""FVERSION"", ""FDATE"", ""FDESC"", ""FSTATUS"", ""FDONE"") VALUES ('SAMPLEASSORT', '2024-05-01', '42', '3.0', 'Update', '2024-05-02', 'Update', '')")
                oForm.txtRelease.Text = "3.0"
                ClickMenu(oForm, "mnuUpdateTables_ItemClick")
                oForm.Close()
                Dim sSeen As String = oDialogs.SeenText()
                Assert.Contains("MessageBoxForm: Successfully Updated Tables", sSeen)
                Assert.Contains("frmSQLError: Error in Script : 02_SampleWithError.sql - DB: ", sSeen)
                Assert.Matches("frmSQLError: [^\n]*SBODEMOUS", sSeen)
                Assert.Matches("frmSQLError: [^\n]*SBODEMOCA", sSeen)
            End Using
            For Each sCompany As String In {"SBODEMOUS", "SBODEMOCA"}
                Assert.Equal(1, Count("SELECT COUNT(*) FROM """ & sCompany & """.""WSSAMPLEPROJECTS"" WHERE ""PROJECTID"" = 'BASE'"))
                Assert.Equal(2, Count("SELECT COUNT(*) FROM SYS.TABLE_COLUMNS WHERE SCHEMA_NAME = ? AND TABLE_NAME = '@AGYSAMPLEQUEUE' AND COLUMN_NAME IN ('U_ITEMCODE', 'U_QTY')", sCompany))
                Assert.Equal(1, Count("SELECT COUNT(*) FROM SYS.TABLE_COLUMNS WHERE SCHEMA_NAME = ? AND TABLE_NAME = '@AGYSAMPLEQUEUE' AND COLUMN_NAME = 'Code' AND GENERATION_TYPE = 'BY DEFAULT AS IDENTITY'", sCompany))
                Assert.Equal(1, Count("SELECT COUNT(*) FROM """ & sCompany & """.""OUKD"" WHERE ""TableName"" = '@AGYSAMPLEQUEUE' AND ""Elements"" = 'ITEMCODE'"))
                Assert.Equal(1, Count("SELECT COUNT(*) FROM SYS.VIEWS WHERE SCHEMA_NAME = ? AND VIEW_NAME = 'WSSAMPLEQUEUE'", sCompany))
                Assert.Equal("42", HanaJobsTests.Hana("SELECT ""FSIZE"" FROM """ & sCompany & """.""WSHISTUPDATER"" WHERE ""CONTRACT"" = 'SAMPLEASSORT' AND ""FDATE"" = 'Update'").ToString.Trim)
                Assert.Equal(1, Count("SELECT COUNT(*) FROM FENBENEX.WSUSERCOMPANY WHERE USERNAME = 'manager' AND COMPANYDB = ?", sCompany))
            Next
        Finally
            HanaIfThere("DELETE FROM ""FENBENEX"".""WSHISTUPDATER"" WHERE ""CONTRACT"" = 'SAMPLEASSORT'")
        End Try
    End Sub

    <Fact>
    Public Sub UpdateProjectsAppliesTheProjectFilesToEachCompany()
        InstallSamples()
        For Each sCompany As String In {"SBODEMOUS", "SBODEMOCA"}
            HanaJobsTests.Hana("CREATE TABLE IF NOT EXISTS """ & sCompany & """.""WSSAMPLEPROJECTS"" (""PROJECTID"" NVARCHAR(50) PRIMARY KEY, ""DESCRIPTION"" NVARCHAR(100))")
            HanaJobsTests.Hana("DELETE FROM """ & sCompany & """.""WSSAMPLEPROJECTS"" WHERE ""PROJECTID"" = 'SAMPLE'")
        Next
        Dim oUser As New User("SBODEMOUS", "SBODEMOCA")
        Using oDialogs As New Dialogs(AddressOf oUser.Answer)
            Dim oForm As frmMain = ConnectedMain(oDialogs)
            ClickMenu(oForm, "mnuUpdateProjects_ItemClick")
            Assert.Contains("MessageBoxForm: Successfully Updated Projects", oDialogs.SeenText())
            Assert.DoesNotContain("An error occurred updating projects", oDialogs.SeenText())
            ' A listed project run through UpdateAllCurrentSQL is stamped with its date.
            oForm.InitializeFileSettings()
            oForm.Close()
            Dim dtProjects As New DataTable
            For Each sColumn As String In {"FileName", "FileType", "item", "FileLocation", "attachmentdatetime"}
                dtProjects.Columns.Add(sColumn)
            Next
            dtProjects.Rows.Add(Path.Combine(sSamples, "projects", "SampleProject.xml"), "10", "SampleProject.xml", "S", "2024-05-03")
            Using oUpdate As New frmUpdateTables With {.Companies = {"SBODEMOUS"}}
                oUpdate.LoadProjectTable(dtProjects)
                ' Run as the worker would, on a window that has its handle but has not started its own job.
                Assert.NotEqual(IntPtr.Zero, oUpdate.Handle)
                oUpdate.bwUpdateTables.WorkerReportsProgress = True
                oUpdate.UpdateAllCurrentSQL()
            End Using
            Assert.Equal("2024-05-03", DLLRegister.dsFiles.Tables("Files").Select("File = 'SampleProject.xml'").Single()("AttachmentDateTime"))
        End Using
        For Each sCompany As String In {"SBODEMOUS", "SBODEMOCA"}
            Assert.Equal("Sample project", HanaJobsTests.Hana("SELECT ""DESCRIPTION"" FROM """ & sCompany & """.""WSSAMPLEPROJECTS"" WHERE ""PROJECTID"" = 'SAMPLE'"))
        Next
        ' The query processor the projects are read through: a text query as its first call, and a parameter used twice.
        Dim oQP As New cQueryProcessor, dsFound As DataSet = Nothing, oFound As Object = Nothing, sErr As String = ""
        Assert.Equal(0, oQP.ConnectionString("Server=" & SQLControl.sHANAServer & ";UserID=" & SQLControl.sHANAUser & ";Password=" & SQLControl.sHANAPass, "SBODEMOUS", sErr))
        Assert.Equal(0, oQP.ProcessSqlHANA("SELECT ""DESCRIPTION"" FROM ""WSSAMPLEPROJECTS"" WHERE ""PROJECTID"" = 'SAMPLE'", False, dsFound, sErr))
        Assert.Equal("Sample project", dsFound.Tables(0).Rows(0)(0))
        Dim oCmd As New SqlClient.SqlCommand("SELECT COUNT(*) FROM ""WSSAMPLEPROJECTS"" WHERE ""PROJECTID"" = @ID OR ""DESCRIPTION"" = @ID")
        oCmd.Parameters.AddWithValue("@ID", "SAMPLE")
        Assert.Equal(0, oQP.ProcessSqlHANA(oCmd, False, oFound, sErr))
        Assert.Equal(1, CInt(oFound))
    End Sub

    <Fact>
    Public Sub PostUpgradeMakesCodeAnIdentityColumnInTheChosenCompanyOnly()
        For Each sCompany As String In {"SBODEMOUS", "SBODEMOCA"}
            HanaJobsTests.Hana("DROP TABLE IF EXISTS """ & sCompany & """.""@AGYSAMPLEFIX""")
            HanaJobsTests.Hana("CREATE COLUMN TABLE """ & sCompany & """.""@AGYSAMPLEFIX"" (""Code"" NVARCHAR(50) PRIMARY KEY, ""Name"" NVARCHAR(100))")
            HanaJobsTests.Hana("INSERT INTO """ & sCompany & """.""@AGYSAMPLEFIX"" (""Code"", ""Name"") VALUES ('A', 'first')")
        Next
        Try
            Dim oUser As New User("SBODEMOUS")
            Using oDialogs As New Dialogs(AddressOf oUser.Answer)
                Dim oForm As frmMain = ConnectedMain(oDialogs)
                ClickMenu(oForm, "btPostUpgrade_ItemClick")
                oForm.Close()
            End Using
            Dim sIdentity As String = "SELECT COUNT(*) FROM SYS.TABLE_COLUMNS WHERE SCHEMA_NAME = ? AND TABLE_NAME = '@AGYSAMPLEFIX' AND COLUMN_NAME = 'Code' AND GENERATION_TYPE = 'BY DEFAULT AS IDENTITY'"
            Assert.Equal(1, Count(sIdentity, "SBODEMOUS"))
            Assert.Equal(1, Count("SELECT COUNT(*) FROM ""SBODEMOUS"".""@AGYSAMPLEFIX"" WHERE ""Code"" IS NOT NULL AND ""Name"" = 'first'"))
            Assert.Equal(0, Count(sIdentity, "SBODEMOCA"))
        Finally
            For Each sCompany As String In {"SBODEMOUS", "SBODEMOCA"}
                HanaJobsTests.Hana("DROP TABLE IF EXISTS """ & sCompany & """.""@AGYSAMPLEFIX""")
            Next
        End Try
    End Sub

    ''' <summary>
    ''' The version 5 project conversion that the update runs for each HANA company (after its contract check): a
    ''' designer object and a form of version 4 in wsProcess are converted once, and the company marked converted.
    ''' </summary>
    <Fact>
    Public Sub ProjectsAreConvertedToVersion5OnceOnHana()
        Dim dsDesigner As New DataSet
        dsDesigner.Tables.Add("Header").Columns.Add("ObjectFullName")
        dsDesigner.Tables("Header").Columns.Add("AttachmentPath")
        dsDesigner.Tables("Header").Rows.Add("FenbeNex.SAPDocument, Version=1.0.0.0, Culture=neutral, PublicKeyToken=null", "C:\Forms\FenbeNex.SAPDocument.dll")
        Dim oDesigner As New StringWriter
        dsDesigner.WriteXml(oDesigner, XmlWriteMode.WriteSchema)
        Dim sForm As String = "<NewDataSet><Actions><ActionID>A1</ActionID><ActionType>Agility Obj Trx</ActionType>" &
            "<AgilityTrxObject>FenbeNex.SAPInventory, Version=1.0.0.0, Culture=neutral, PublicKeyToken=null</AgilityTrxObject></Actions></NewDataSet>"
        HanaIfThere("DROP TABLE IF EXISTS ""SBODEMOUS"".""WSPROCESS""", "DROP TABLE IF EXISTS ""SBODEMOUS"".""WSSETTINGS_SQL""")
        HanaJobsTests.Hana("CREATE COLUMN TABLE ""SBODEMOUS"".""WSPROCESS"" (""PROCESSID"" NVARCHAR(36), ""PROJECTID"" NVARCHAR(36), ""TYPE"" NVARCHAR(20), ""NAME"" NVARCHAR(100), ""DESCRIPTION"" NVARCHAR(254), ""SUBTYPE"" SMALLINT, ""VISIBLE"" SMALLINT, ""XML"" NCLOB)")
        HanaJobsTests.Hana("CREATE COLUMN TABLE ""SBODEMOUS"".""WSSETTINGS_SQL"" (""SETTINGGROUP"" NVARCHAR(50), ""SETTINGNAME"" NVARCHAR(50), ""VALUETYPE"" SMALLINT, ""STRINGVALUE"" NVARCHAR(254), ""INTVALUE"" INTEGER, ""DECIMALVALUE"" DECIMAL(19,6), ""DATEVALUE"" TIMESTAMP, ""LONGVALUE"" NCLOB, ""DBLVALUE"" DOUBLE)")
        Dim sXml As String = "SELECT ""XML"" FROM ""SBODEMOUS"".""WSPROCESS"" WHERE ""PROCESSID"" = ?"
        Dim sReset As String = "UPDATE ""SBODEMOUS"".""WSPROCESS"" SET ""XML"" = ? WHERE ""PROCESSID"" = ?"
        Try
            HanaJobsTests.Hana("INSERT INTO ""SBODEMOUS"".""WSPROCESS"" VALUES ('D1', 'P1', 'EXTERNAL', 'Designer object', '', NULL, 1, ?)", oDesigner.ToString)
            HanaJobsTests.Hana("INSERT INTO ""SBODEMOUS"".""WSPROCESS"" VALUES ('F1', 'P1', 'UserForm', 'Form', '', 4, 1, ?)", sForm)
            Dim oUser As New User("SBODEMOUS")
            Using oDialogs As New Dialogs(AddressOf oUser.Answer)
                Dim oForm As frmMain = ConnectedMain(oDialogs)
                oForm.bwUpdate.WorkerReportsProgress = True
                Dim oConvert As MethodInfo = GetType(frmMain).GetMethod("ConvertProjectsToVer5", BindingFlags.NonPublic Or BindingFlags.Instance)
                Assert.Equal(0, oConvert.Invoke(oForm, {New String() {"SBODEMOUS"}, ""}))
                Assert.Contains("<ObjectFullName>FenbeNex.SAPDocument.v5.0, Version=5.0.0.0, Culture=neutral, PublicKeyToken=null</ObjectFullName>", HanaJobsTests.Hana(sXml, "D1").ToString)
                Assert.Contains("<AgilityTrxObject>FenbeNex.SAPInventory.v5.0, Version=5.0.0.0, Culture=neutral, PublicKeyToken=null</AgilityTrxObject>", HanaJobsTests.Hana(sXml, "F1").ToString)
                ' Run again on version 4 rows: the company is marked converted, so they stay as they are.
                HanaJobsTests.Hana(sReset, oDesigner.ToString, "D1")
                HanaJobsTests.Hana(sReset, sForm, "F1")
                Assert.Equal(0, oConvert.Invoke(oForm, {New String() {"SBODEMOUS"}, ""}))
                oForm.Close()
                Assert.Equal(oDesigner.ToString, HanaJobsTests.Hana(sXml, "D1"))
                Assert.Equal(sForm, HanaJobsTests.Hana(sXml, "F1"))
                Assert.Equal(1, Count("SELECT COUNT(*) FROM ""SBODEMOUS"".""WSSETTINGS_SQL"" WHERE ""SETTINGGROUP"" = 'SYSTEM' AND ""SETTINGNAME"" = 'OBJECTCONVERTEDTO5' AND ""INTVALUE"" = 1"))
            End Using
        Finally
            HanaIfThere("DROP TABLE IF EXISTS ""SBODEMOUS"".""WSPROCESS""", "DROP TABLE IF EXISTS ""SBODEMOUS"".""WSSETTINGS_SQL""")
        End Try
    End Sub

    ''' <summary>
    ''' An image project (file type 21) imported as UpdateFiles hands it to frmUpdateTables, into the tables
    ''' that the update creates; then read and deleted through 005.
    ''' </summary>
    <Fact>
    Public Sub ImageProjectIsImportedThenReadAndDeletedThroughImageCore()
        Dim sErr As String = ""
        Dim oUser As New User("SBODEMOUS")
        Using oDialogs As New Dialogs(AddressOf oUser.Answer)
            Dim oForm As frmMain = ConnectedMain(oDialogs)
            Assert.Equal(0, oForm.CreateWsImages(sErr))
            Assert.Equal(0, oForm.CreateWsImageThemesAndTags(sErr))
            HanaIfThere("DELETE FROM ""FENBENEX"".""WSIMAGETAGLINK"" WHERE ""IMAGEID"" = 9001",
                        "DELETE FROM ""FENBENEX"".""WSIMAGES"" WHERE ""IMAGEID"" IN (9001, 9002)",
                        "DELETE FROM ""FENBENEX"".""WSIMAGETAG"" WHERE ""NAME"" LIKE 'SampleTag%'",
                        "DELETE FROM ""FENBENEX"".""WSIMAGETHEME"" WHERE ""NAME"" LIKE 'SampleTheme%'")
            ' The installed-files list as CheckForFiles reads it before UpdateFiles runs.
            oForm.InitializeFileSettings()
            DLLRegister.dsFiles.ReadXml(DLLRegister.g_sFileDataXML)
            Dim dtImages As New DataTable
            For Each sColumn As String In {"FileName", "FileType", "item", "itemcode", "FileLocation", "attachmentdatetime"}
                dtImages.Columns.Add(sColumn)
            Next
            dtImages.Rows.Add(Path.Combine(sSamples, "images", "SampleImages.xml"), "21", "SampleImages.xml", "SampleImages.xml", "S", Now.ToString)
            Dim oUpdate As New frmUpdateTables With {.sTitle = "Updating Tables", .sTargetDir = Path.Combine(sSamples, "images"), .sMacVersion = "SAP",
                .Companies = {"SBODEMOUS", "SBODEMOCA"}, .UpdateType = frmUpdateTables.UpdateEnum.Images}
            oUpdate.LoadImages(dtImages)
            oUpdate.LoadCompanies()
            oForm.Close()
            Assert.Equal("Complete", oUpdate.gvFiles.GetRowCellValue(0, "status"))
            Assert.Equal("", oUpdate.gvFiles.GetRowCellValue(0, "error"))
            ' Retry imports the focused image project again.
            HanaJobsTests.Hana("DELETE FROM ""FENBENEX"".""WSIMAGETHEME"" WHERE ""NAME"" = 'SampleTheme'")
            oUpdate.gvFiles.FocusedRowHandle = 0
            oUpdate.Retry()
            Assert.Equal("Complete", oUpdate.gvFiles.GetRowCellValue(0, "status"))
        End Using
        Assert.Equal(1, Count("SELECT COUNT(*) FROM ""FENBENEX"".""WSIMAGETHEME"" WHERE ""NAME"" = 'SampleTheme'"))
        Assert.Equal(1, Count("SELECT COUNT(*) FROM ""FENBENEX"".""WSIMAGETAG"" WHERE ""NAME"" = 'SampleTag'"))
        Assert.Equal(1, Count("SELECT COUNT(*) FROM ""FENBENEX"".""WSIMAGETAGLINK"" WHERE ""IMAGEID"" = 9001 AND ""TAGNAME"" = 'SampleTag'"))
        ' The second image leaves out its other densities and its size.
        Assert.Equal(1, Count("SELECT COUNT(*) FROM ""FENBENEX"".""WSIMAGES"" WHERE ""IMAGEID"" = 9002 AND ""HDPI"" IS NULL AND ""WIDTH"" = 0"))
        HanaJobsTests.Hana("DELETE FROM ""FENBENEX"".""WSIMAGES"" WHERE ""IMAGEID"" = 9002")

        Dim oConnection As New ConnectionInfo
        Assert.Equal(0, oConnection.OpenConnectionForFenbenexDbHANA("localhost", "30015", "30015", False, sErr))
        Try
            Dim bFound As Boolean = False
            Dim oRow As DataRow = Nothing
            Dim oImage As New Fenbenex.ImageCore.WsImages
            oImage.Connection(oConnection)
            Assert.Equal(0, oImage.Read(9001, "SampleTheme", False, bFound, oRow, sErr))
            Assert.True(bFound, sErr)
            Assert.Equal(Convert.FromBase64String("iVBORw0KGgo="), oImage.MDPI)
            Assert.Null(oImage.HDPI)
            Assert.Equal(1S, oImage.Width)
            Dim oLink As New Fenbenex.ImageCore.WsImageTagLink
            oLink.Connection(oConnection)
            bFound = False
            Assert.Equal(0, oLink.Read(9001, "SampleTag", False, bFound, oRow, sErr))
            Assert.True(bFound, sErr)
            Dim oTag As New Fenbenex.ImageCore.WsImageTag
            oTag.Connection(oConnection)
            Dim oTheme As New Fenbenex.ImageCore.WsImageTheme
            oTheme.Connection(oConnection)
            bFound = False
            Assert.Equal(0, oTheme.Read("SampleTheme", False, bFound, oRow, sErr))
            Assert.True(bFound AndAlso oTheme.IsEnabled = True, sErr)
            ' Update changes the theme it is given, not the one the instance held, and renames a tag to its Name.
            Assert.Equal(0, oTheme.Insert("SampleTheme2", False, sErr))
            oTheme.IsEnabled = False
            Assert.Equal(0, oTheme.Update("SampleTheme", False, sErr))
            Assert.Equal(0, oTheme.Read("SampleTheme", False, bFound, oRow, sErr))
            Assert.False(oTheme.IsEnabled)
            oTag.Name = "SampleTag2"
            Assert.Equal(0, oTag.Update("SampleTag", False, sErr))
            Assert.Equal(0, oTag.Read("SampleTag2", False, bFound, oRow, sErr))
            Assert.True(bFound, sErr)

            Assert.Equal(0, oLink.Delete(9001, "SampleTag", False, sErr))
            Assert.Equal(0, oImage.Delete(9001, "SampleTheme", False, sErr))
            Assert.Equal(0, oTag.Delete("SampleTag2", False, sErr))
            Assert.Equal(0, oTheme.Delete("SampleTheme", False, sErr))
            Assert.Equal(0, oTheme.Delete("SampleTheme2", False, sErr))
            bFound = True
            Assert.Equal(0, oImage.Read(9001, "SampleTheme", False, bFound, oRow, sErr))
            Assert.False(bFound)
        Finally
            oConnection.CloseFenbenexConnection(TrxEnums.TransactionAction.Commit, sErr)
        End Try
        Assert.Equal(0, Count("SELECT COUNT(*) FROM ""FENBENEX"".""WSIMAGETAGLINK"" WHERE ""IMAGEID"" = 9001"))
        Assert.Equal(0, Count("SELECT COUNT(*) FROM ""FENBENEX"".""WSIMAGETAG"" WHERE ""NAME"" = 'SampleTag'"))
        Assert.Equal(0, Count("SELECT COUNT(*) FROM ""FENBENEX"".""WSIMAGETHEME"" WHERE ""NAME"" = 'SampleTheme'"))
    End Sub

End Class
