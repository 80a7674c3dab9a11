Imports System.Windows.Forms
Imports ralvaRix

''' <summary>
''' The jobs of the Product Updater (006) and of its renewal (007) that call the update service, run through the
''' handlers their menu items call, against the update-service stand-in (which refuses contracts and licences).
''' </summary>
Public Class ServiceJobsTests

    Private Const Refusal As String = "is not active for company"

    ''' <summary>The main window as Start.Main makes it, connected to HANA as connectDB leaves it, with a contract.</summary>
    Private Shared Function MainWindow() As frmMain
        MainWindowTests.RecordServedUpdater()
        SQLControl.sHANAServer = "localhost:30015"
        SQLControl.sHANAUser = "SYSTEM"
        SQLControl.sHANAPass = "Manager1"
        SQLControl.sHANAODBCConnectionString = "DRIVER={HDBODBC};servernode=localhost:30015;uid=SYSTEM;pwd=Manager1;"
        Dim oForm As New frmMain(False)
        oForm.Show()
        oForm.txtCompany.Text = "OEC Computers US"
        oForm.txtContract.Text = "C-1001"
        oForm.txtRelease.Text = "SAP"
        Return oForm
    End Function

    Private Shared Sub Click(oForm As Form, sHandler As String)
        oForm.GetType().GetMethod(sHandler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oForm, {Nothing, Nothing})
    End Sub

    ''' <summary>
    ''' Answers a dialog with eResult on the thread that shows it: the file check (CheckForFiles) shows its messages
    ''' from the bwCheckFiles worker, whose modal loop wakes up only for its own thread's messages.
    ''' </summary>
    Private Shared Function Answer(oDialog As Form, eResult As DialogResult) As DialogResult
        If Not oDialog.InvokeRequired Then Return eResult
        oDialog.BeginInvoke(New MethodInvoker(Sub() oDialog.DialogResult = eResult))
        Return DialogResult.None
    End Function

    Private Shared Function StandInFile(sName As String) As String
        Return IO.Path.Combine(Environment.GetEnvironmentVariable("PRODUCTUPDATER_STANDIN_FILES"), sName)
    End Function

    <Fact>
    Public Sub UpdateCurrentAndUpdateAllShowTheContractRefusal()
        Using oDialogs As New Dialogs(Function(oDialog, sText) Answer(oDialog, DialogResult.OK))
            Dim oForm As frmMain = MainWindow()
            For Each sHandler As String In {"mnuUpdateCurrent_ItemClick", "mnuUpdateAll_ItemClick"}
                oDialogs.Seen.Clear()
                Click(oForm, sHandler)
                Assert.True(Dialogs.WaitUntil(Function() oForm.btClose.Enabled AndAlso Not oForm.bwCheckFiles.IsBusy, 60), sHandler)
                Assert.Contains("Your contract C-1001 " & Refusal & " OEC Computers US", oDialogs.SeenText())
                Assert.False(Application.OpenForms.OfType(Of GettingFiles)().Any(Function(f) f.Visible), sHandler & ": the wait form stays")
                Assert.Equal(0, oForm.gvFiles.RowCount)
            Next
            oForm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub UpdateLicenseShowsTheLicenceRefusal()
        Using oDialogs As New Dialogs()
            Dim oForm As frmMain = MainWindow()
            Click(oForm, "mnuUpdateLicense_ItemClick")
            Assert.Contains("Cannot locate license from Fenbenex.GetLicenseNew for contract:C-1001", oDialogs.SeenText())
            Assert.Contains("Cannot locate license.", oDialogs.SeenText())
            oForm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub HelpAboutOpensAndItsContractInfoShowsTheRefusal()
        Dim bAsked, bAnswered As Boolean
        Dim oAbout As frmHelpAbout = Nothing
        Dim dGiveUp As Date = Now.AddSeconds(60)
        Using oDialogs As New Dialogs(
            Function(oDialog, sText)
                If TypeOf oDialog Is frmHelpAbout Then oAbout = CType(oDialog, frmHelpAbout)
                If oDialog IsNot oAbout Then bAnswered = True : Return DialogResult.OK
                If bAnswered OrElse Now > dGiveUp Then Return DialogResult.Cancel
                If Not bAsked Then oAbout.BeginInvoke(New MethodInvoker(AddressOf oAbout.CmdContractInfo.PerformClick))
                bAsked = True
                Return DialogResult.None
            End Function)
            Dim oForm As frmMain = MainWindow()
            Click(oForm, "mnuHelpAbout_ItemClick")
            Assert.True(bAsked)
            Dim sBox As String = Assert.Single(oDialogs.Seen.Where(Function(s) Not s.StartsWith("frmHelpAbout: ")).Distinct())
            Assert.Contains("Your contract C-1001 " & Refusal & " OEC Computers US", sBox)
            oForm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub UpdateClientUpdaterWritesTheTwoClientExecutables()
        Using oDialogs As New Dialogs(Function(oDialog, sText) If(sText.Contains("Do you want to retry?"), DialogResult.Cancel, DialogResult.OK))
            Dim oForm As frmMain = MainWindow()
            Dim sFolder As String = DLLRegister.pStr_WinDrive & "Program Files\FenbeNex\Client Updater\"
            If IO.Directory.Exists(sFolder) Then IO.Directory.Delete(sFolder, True)
            Click(oForm, "mnuUpdateClient_ItemClick")
            Assert.Equal({"MessageBoxForm: Successfully Updated Client Updater"}, oDialogs.Seen)
            For Each sName As String In {"FenbeNexClientUpdater.exe", "FenbeNexClientRenew.exe"}
                Assert.Equal(IO.File.ReadAllBytes(StandInFile(sName)), IO.File.ReadAllBytes(sFolder & sName))
            Next
            Assert.Equal("2", SQLControl.GetOneValuewDBODBC("select count(*) from wsProductUpdater where contract = 'C-1001' and itemcode in ('FenbeNexClientUpdater.exe', 'FenbeNexClientRenew.exe')", "FENBENEX"))
            oForm.Close()
        End Using
    End Sub

    ''' <summary>The process this one started whose loaded files include sFile (read from /proc), or 0.</summary>
    Private Shared Function StartedProcessWith(sFile As String) As Integer
        For Each sProc As String In IO.Directory.GetDirectories("/proc")
            Try
                Dim sStat As String = IO.File.ReadAllText(sProc & "/stat")
                If CInt(sStat.Substring(sStat.LastIndexOf(")"c) + 2).Split(" "c)(1)) = Diagnostics.Process.GetCurrentProcess().Id AndAlso IO.File.ReadAllText(sProc & "/maps").Contains(sFile) Then Return CInt(IO.Path.GetFileName(sProc))
            Catch ex As Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is UnauthorizedAccessException OrElse TypeOf ex Is InvalidCastException
            End Try
        Next
        Return 0
    End Function

    ''' <summary>
    ''' 007 in a working folder that holds the updater's libraries: fetches the updater the service serves, records it,
    ''' says so and starts it (which runs with an empty settings folder of its own and is ended here).
    ''' </summary>
    <Fact>
    Public Sub RalvaRixRenewFetchesRecordsAndStartsTheUpdater()
        Dim sWork As String = IO.Path.Combine(IO.Path.GetTempPath(), "renew-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(sWork)
        For Each sDll As String In IO.Directory.GetFiles(MainWindowTests.sBin, "*.dll")
            IO.File.Copy(sDll, IO.Path.Combine(sWork, IO.Path.GetFileName(sDll)))
        Next
        Dim sFilesXml As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Fenbenex\Updater\Files.xml"
        Call New cUpdaterCommons().StoreValueToFilesXml(sFilesXml, "ralvaRix.exe", "1/1/2000 12:00:00 AM")
        Dim sLoaded As String = IO.Path.Combine(sWork, "DevExpress.StandIn.dll")
        Dim sBack As String = Environment.CurrentDirectory
        Dim sConfig As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        Dim iStarted As Integer = 0
        Try
            Environment.CurrentDirectory = sWork
            Using oDialogs As New Dialogs()
                Dim oRenew As New RalvaRixRenew.frmRenew
                Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", sWork)
                oRenew.GetProxy()
                oRenew.UpdaterRenew()
                Assert.Equal({"MessageBoxForm: FenbeNex Product Updater is now up to date."}, oDialogs.Seen)
            End Using
            Dialogs.WaitUntil(Function() StartedProcessWith(sLoaded) <> 0, 30)
            iStarted = StartedProcessWith(sLoaded)
            Assert.NotEqual(0, iStarted)
            Assert.Equal(IO.File.ReadAllBytes(StandInFile("ralvaRix.exe")), IO.File.ReadAllBytes(IO.Path.Combine(sWork, "ralvaRix.exe")))
            Dim oServed As DataRow = New com.fenbenex.updater.ProductUpdater().CheckUpdater().Tables(0).Rows(0)
            Assert.Equal(CDate(oServed("attachmentdatetime")), Date.Parse(New cUpdaterCommons().FilesXmlFindValue(sFilesXml, "ralvaRix.exe", "AttachmentDateTime")))
        Finally
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", sConfig)
            If iStarted <> 0 Then Diagnostics.Process.GetProcessById(iStarted).Kill()
            Environment.CurrentDirectory = sBack
            IO.Directory.Delete(sWork, True)
        End Try
    End Sub

    <Fact>
    Public Sub RalvaRixRenewWithTheServiceStoppedShowsItsErrorAndEnds()
        Dim oSettings As RalvaRixRenew.My.MySettings = RalvaRixRenew.My.MySettings.Default
        Const sSetting As String = "RalvaRixRenew_com_fenbenex_updater_ProductUpdater"
        Dim sUrl As String = oSettings(sSetting)
        Try
            oSettings(sSetting) = "http://127.0.0.1:9/wsproductupdater/wsproductupdater.asmx"
            Using oDialogs As New Dialogs()
                Dim oRenew As New RalvaRixRenew.frmRenew
                oRenew.GetProxy()
                oRenew.UpdaterRenew()
                Assert.Single(oDialogs.Seen)
                Assert.StartsWith("MessageBoxForm: Error while trying to update the Product Updater.", oDialogs.Seen(0))
                Assert.True(oRenew.IsDisposed)
            End Using
        Finally
            oSettings(sSetting) = sUrl
        End Try
    End Sub

End Class
