Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports ralvaRix

''' <summary>
''' Update from CD and Create CD of the main window, run as a user runs them (File > Connect, then the menu item)
''' with the sample install folder of tests/data/install put on the program's local drive (GetWinDrive, the folder
''' above the stand-ins' SYSTEMROOT), where Update from CD reads it when there is no CD drive.
''' </summary>
Public Class InstallJobsTests

    Private Const CONTRACT As String = "FNX-CD"
    Private Shared ReadOnly sSample As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "tests", "data", "install")
    Private Shared ReadOnly sToolsLog As String = Environment.GetEnvironmentVariable("WINTOOLS_STANDIN_LOG")

    ''' <summary>What the user answers: the stand-in's login in File > Connect, Ignore when no CD drive is
    ''' ready, No to updating the updater, the first button of other messages (Yes, OK) and Cancel to other
    ''' windows.</summary>
    Private Shared Function Answer(oForm As Form, sText As String) As DialogResult
        If TypeOf oForm Is frmSQLConnect Then
            MainWindowTests.TypeStandInLogin(CType(oForm, frmSQLConnect))
            CType(oForm, frmSQLConnect).btOK.PerformClick()
            Return DialogResult.OK
        ElseIf sText.StartsWith("Drive ") Then
            Return DialogResult.Ignore
        ElseIf sText.Contains("newer version of FenbeNex Product Updater") Then
            Return DialogResult.No
        ElseIf oForm.GetType().Name = "MessageBoxForm" Then
            Dim oButtons As Object = oForm.GetType().GetField("buttons", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oForm)
            Return CType([Enum].Parse(GetType(DialogResult), CType(oButtons, Button()).First(Function(b) b IsNot Nothing).Text.Replace("&", "")), DialogResult)
        End If
        Return DialogResult.Cancel
    End Function

    ''' <summary>The install folder on the local drive, without the file named sLeaveOut; the installed copies,
    ''' the shortcut and the Flex registry value of an earlier run removed.</summary>
    Private Shared Function PutInstallFolder(Optional sLeaveOut As String = "") As String
        Dim sDrive As String = DLLRegister.GetWinDrive()
        File.Copy(Path.Combine(sSample, "FenbenexInstall.Xml"), sDrive & "FenbenexInstall.Xml", True)
        If Directory.Exists(sDrive & "Files") Then Directory.Delete(sDrive & "Files", True)
        Directory.CreateDirectory(sDrive & "Files")
        For Each sFile As String In Directory.GetFiles(Path.Combine(sSample, "Files"))
            Dim sName As String = Path.GetFileName(sFile)
            If sName <> sLeaveOut Then File.Copy(sFile, sDrive & "Files/" & sName)
            For Each sDir As String In {"Docs", "Settings", "Bin", "SAP/Flex", "Setup"}
                File.Delete(sDrive & "Program Files/FenbeNex/" & sDir & "/" & sName)
            Next
            File.Delete(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), sName))
        Next
        Registry.LocalMachine.CreateSubKey("SOFTWARE\FenbeNex").Close()    ' FenbeNex is installed on this machine
        Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\FenbeNex\Flex", False)
        Return sDrive
    End Function

    ''' <summary>The main window as Start.Main opens it, connected through File > Connect.</summary>
    Private Shared Function ConnectedMain() As frmMain
        MainWindowTests.RecordServedUpdater()
        Dim bReRegisterDLLs As Boolean = False
        Dim oForm As New frmMain(bReRegisterDLLs)
        oForm.Show()
        Application.DoEvents()
        Assert.False(oForm.connectDB(), "File > Connect failed")
        oForm.txtContract.Text = CONTRACT
        oForm.txtCompany.Text = "OEC Computers US"
        oForm.txtRelease.Text = "9.3"
        Return oForm
    End Function

    Private Shared Function ToolLines(lStart As Long) As String
        Using oStream As New FileStream(sToolsLog, FileMode.OpenOrCreate, FileAccess.Read, FileShare.ReadWrite)
            oStream.Position = Math.Min(lStart, oStream.Length)
            Return New StreamReader(oStream).ReadToEnd()
        End Using
    End Function

    Private Shared Function ToolsLogLength() As Long
        Return If(File.Exists(sToolsLog), New FileInfo(sToolsLog).Length, 0)
    End Function

    ''' <summary>Clicks a menu item of the main window and waits (at most 90 s) until its workers are done and the
    ''' menus are enabled again.</summary>
    Private Shared Sub RunJob(oForm As frmMain, sHandler As String)
        oForm.GetType().GetMethod(sHandler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oForm, {Nothing, Nothing})
        Assert.True(Dialogs.WaitUntil(Function() oForm.menuUpdate.Enabled AndAlso Not oForm.bwCheckFiles.IsBusy AndAlso Not oForm.bwUpdate.IsBusy, 90), sHandler & " did not end")
    End Sub

    Private Shared Function UpdateFromCD() As frmMain
        Dim oForm As frmMain = ConnectedMain()
        RunJob(oForm, "MnuUpdateFromCD_ItemClick")
        Return oForm
    End Function

    <Fact>
    Public Sub UpdateFromCDInstallsTheFilesAndRunsTheirSteps()
        Dim sDrive As String = PutInstallFolder()
        Dim sFenbeNex As String = sDrive & "Program Files\FenbeNex"
        Dim lLog As Long = ToolsLogLength()
        Using oDialogs As New Dialogs(AddressOf Answer)
            Dim oForm As frmMain = UpdateFromCD()
            Dim sSeen As String = oDialogs.SeenText()
            Assert.Contains("There are 7 files that need to be updated.", sSeen)
            Assert.Contains("MessageBoxForm: Successfully Updated Files" & vbCrLf & vbCrLf & "There is 1 Runtime to Install", sSeen)
            Assert.DoesNotContain("File not found", sSeen)
            Assert.DoesNotContain("problem>", sSeen)
            Assert.Contains("Cannot locate license", sSeen)                 ' the licence stays refused
            Dim lRows As New List(Of String)
            For i As Integer = 0 To oForm.gvFiles.RowCount - 1
                lRows.Add(oForm.gvFiles.GetRowCellValue(i, "itemcode").ToString & "=" & oForm.gvFiles.GetRowCellValue(i, "ver").ToString)
            Next
            Assert.Equal({"FenbeNexReadme.txt=Complete", "FenbeNexSettings.reg=Complete", "FenbeNexCommon.dll=Complete", "FenbeNexService.dll=Complete",
                          "FenbeNexLegacy.ocx=Complete", "FenbeNexTax.xml=Complete", "FenbeNexSetup.vbs=Complete"}, lRows.ToArray())
            Assert.Empty(Application.OpenForms.OfType(Of frmStatusWait)().Where(Function(f) f.Visible))
            Assert.True(Dialogs.WaitUntil(Function() ToolLines(lLog).Contains("cscript.exe"), 10), "the runtime script was not run")
            oForm.Close()
        End Using

        For Each sFile As String In {"Docs\FenbeNexReadme.txt", "Settings\FenbeNexSettings.reg", "Bin\FenbeNexCommon.dll", "Bin\FenbeNexLegacy.ocx", "SAP\Flex\FenbeNexTax.xml", "Setup\FenbeNexSetup.vbs"}
            Assert.True(File.Exists(sFenbeNex & "\" & sFile), sFile & " not installed")
        Next
        Dim sLink As String = File.ReadAllText(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), "FenbeNex Tool.lnk"))
        Assert.Contains("TargetPath=C:\Program Files\FenbeNex\Tools\FenbeNexTool.exe", sLink)   ' (x86) dropped on 32-bit Windows

        Dim sLog As String = ToolLines(lLog)
        Dim sBin As String = sFenbeNex & "\Bin\"
        For Each sLine As String In {"regedit.exe /S " & sDrive & "FenbeNexSettings.reg",
                                     "GACUTIL.exe /if " & sBin & "FenbeNexCommon.dll",
                                     "REGASM.exe " & sBin & "FenbeNexCommon.dll /tlb:" & sBin & "FenbeNexCommon.Tlb",
                                     "INSTALLUTIL.exe " & sBin & "FenbeNexService.dll /tlb:" & sBin & "FenbeNexService.Tlb",
                                     "RegSvr32 " & sBin & "FenbeNexLegacy.ocx /s",
                                     "cscript.exe " & sFenbeNex & "\Setup\FenbeNexSetup.vbs"}
            Assert.Contains(sLine, sLog)
        Next

        Using oFlex As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\FenbeNex\Flex\Progression\SalesTax")
            Assert.Equal("", oFlex.GetValue("FenbeNexTax.xml"))
        End Using
        Using oFolders As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\.NETFramework\AssemblyFolders\FenbeNex")
            Assert.Equal(sDrive & "Program Files\FenbeNex\Bin", oFolders.GetValue(""))
        End Using

        Dim dsFiles As New DataSet
        dsFiles.ReadXml(DLLRegister.g_sFileDataXML)
        Dim aStamped As String() = dsFiles.Tables(0).Rows.Cast(Of DataRow).Where(Function(r) r("AttachmentDateTime").ToString = "1/15/2025 9:30:00 AM").Select(Function(r) r("File").ToString).ToArray()
        For Each sKey As String In {"FenbeNexReadme.txtw", "FenbeNexCommon.dllw", "FenbeNexService.dllw", "FenbeNexLegacy.ocxw", "FenbeNexTax.xmls", "FenbeNexSetup.vbsw"}
            Assert.Contains(CONTRACT & sKey, aStamped)
        Next
    End Sub

    <Fact>
    Public Sub UpdateFromCDReportsAListedFileMissingFromFiles()
        Dim sDrive As String = PutInstallFolder("FenbeNexTax.xml")
        Using oDialogs As New Dialogs(AddressOf Answer)
            Dim oForm As frmMain = UpdateFromCD()
            oForm.Close()
            Dim sSeen As String = oDialogs.SeenText()
            Assert.Contains("MessageBoxForm: File not found " & sDrive & "\Files\FenbeNexTax.xml", sSeen)
            Assert.Contains("Successfully Updated Files", sSeen)
        End Using
        Assert.False(File.Exists(sDrive & "Program Files/FenbeNex/SAP/Flex/FenbeNexTax.xml"))
        Assert.Null(Registry.LocalMachine.OpenSubKey("SOFTWARE\FenbeNex\Flex\Progression\SalesTax"))
        Assert.True(File.Exists(sDrive & "Program Files/FenbeNex/Docs/FenbeNexReadme.txt"))
    End Sub

    <Fact>
    Public Sub CreateCDStopsAtTheContractRefusal()
        Dim sDrive As String = PutInstallFolder()
        Dim iFiles As Integer = Directory.GetFiles(sDrive & "Files").Length
        Using oDialogs As New Dialogs(AddressOf Answer)
            Dim oForm As frmMain = ConnectedMain()
            RunJob(oForm, "mnuCreateCD_ItemClick")
            Dim sSeen As String = oDialogs.SeenText()
            Assert.Contains("Your contract " & CONTRACT & " is not active", sSeen)
            Assert.DoesNotContain("Successfully Created", sSeen)
            Assert.Empty(Application.OpenForms.OfType(Of frmStatusWait)())
            oForm.Close()
        End Using
        Assert.Equal(iFiles, Directory.GetFiles(sDrive & "Files").Length)
    End Sub

    ''' <summary>With Tools > Validate GAC Install checked, the GAC step reads what the tools print, which the
    ''' stand-ins do not: the install reports the registration error.</summary>
    <Fact>
    Public Sub ValidateGacMakesTheGacStepCheckTheToolsOutput()
        PutInstallFolder()
        Using oDialogs As New Dialogs(AddressOf Answer)
            Dim oForm As frmMain = ConnectedMain()
            oForm.chkValidateGAC.Checked = True
            Try
                RunJob(oForm, "MnuUpdateFromCD_ItemClick")
            Finally
                oForm.chkValidateGAC.Checked = False
                oForm.Close()
            End Try
            Assert.True(oDialogs.SeenText().Contains("<.NET install and register problem>: REGASM error encountered"), oDialogs.SeenText())
        End Using
    End Sub

    ''' <summary>On 64-bit Windows a System32 target becomes SysWOW64 in the folder GetFileType hands back.</summary>
    <Fact>
    Public Sub GetFileTypeRedirectsSystem32OnA64BitWindows()
        MainWindowTests.RecordServedUpdater()
        Dim bReRegisterDLLs As Boolean = False
        Using oDialogs As New Dialogs(AddressOf Answer)
            Dim oForm As New frmMain(bReRegisterDLLs)
            Dim sTarget As String = ""
            Dim bShortcut, bMainLink As Boolean
            DLLRegister.g_b64BitDetected = True
            Try
                Assert.Equal(0S, oForm.GetFileType("1", "\\Windows\System32", "w", "SAP", "C:\Program Files\FenbeNex", "user", "C:\", sTarget, bShortcut, bMainLink, ""))
            Finally
                DLLRegister.g_b64BitDetected = False
            End Try
            Assert.Equal("C:\Windows\SysWOW64", sTarget)
            oForm.Dispose()
        End Using
    End Sub

End Class
