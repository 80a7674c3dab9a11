Imports System.ComponentModel
Imports System.Globalization
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Xml
Imports Microsoft.Win32
Imports ralvaRix

''' <summary>
''' The install steps of the update worker. The update service's contract answer stays refused, so the test starts
''' behind it: after Update Current has shown the refusal, it lists the stand-in's files (list.xml) as CheckForFiles
''' lists them after an accepted contract and reports the check done, as bwCheckFiles does; the worker then fetches
''' each file from the update-service stand-in and runs its step.
''' </summary>
Public Class InstallJobsTests

    Private Const CONTRACT As String = "FNX-INSTALL"
    Private Shared ReadOnly sToolsLog As String = Environment.GetEnvironmentVariable("WINTOOLS_STANDIN_LOG")

    ''' <summary>What the user answers, on the thread that shows the dialog: the stand-in's login in File > Connect, No
    ''' to updating the updater, Ignore to a failed download, the first button of other messages (Yes, OK) and Cancel to other windows.</summary>
    Private Shared Function Answer(oForm As Form, sText As String) As DialogResult
        Dim eResult As DialogResult = DialogResult.Cancel
        If TypeOf oForm Is frmSQLConnect Then
            MainWindowTests.TypeStandInLogin(CType(oForm, frmSQLConnect))
            CType(oForm, frmSQLConnect).btOK.PerformClick()
            Return DialogResult.OK
        ElseIf sText.Contains("newer version of FenbeNex Product Updater") Then
            eResult = DialogResult.No
        ElseIf sText.StartsWith("Failed to download") Then
            eResult = DialogResult.Ignore
        ElseIf oForm.GetType().Name = "MessageBoxForm" Then
            Dim oButtons As Object = oForm.GetType().GetField("buttons", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oForm)
            eResult = CType([Enum].Parse(GetType(DialogResult), CType(oButtons, Button()).First(Function(b) b IsNot Nothing).Text.Replace("&", "")), DialogResult)
        End If
        If Not oForm.InvokeRequired Then Return eResult
        oForm.BeginInvoke(New MethodInvoker(Sub() oForm.DialogResult = eResult))
        Return DialogResult.None
    End Function

    ''' <summary>The contract's files as the service lists them: the stand-in's list.xml (updater roles aside) and
    ''' one listed file that the service's folder lacks.</summary>
    Private Shared Function ServedFiles() As DataTable
        Dim sFolder As String = Environment.GetEnvironmentVariable("PRODUCTUPDATER_STANDIN_FILES")
        Dim dtFiles As New DataTable("Files")
        For Each sColumn As String In {"item", "itemcode", "description", "filetype", "register", "targetdir", "targetdirprogression", "filelocation",
                                       "productrelease", "contract", "version", "itemver", "attachment", "attachmentdatetime"}
            dtFiles.Columns.Add(sColumn)
        Next
        Dim oList As New XmlDocument
        oList.Load(Path.Combine(sFolder, "list.xml"))
        Dim oMissing As XmlElement = oList.CreateElement("File")
        For Each sAttribute As String In {"item=FenbeNexMissing.txt", "filetype=7", "targetdir=\\Program Files\FenbeNex\Docs", "filelocation=w", "itemver=Both", "date=2025-01-15T09:30:00"}
            oMissing.SetAttribute(sAttribute.Split("="c)(0), sAttribute.Split("="c)(1))
        Next
        For Each f As XmlElement In oList.SelectNodes("/Files/File[not(@updater)]").Cast(Of XmlElement).Concat({oMissing})
            Dim sFile As String = Path.Combine(sFolder, f.GetAttribute("item"))
            dtFiles.Rows.Add(f.GetAttribute("item"), f.GetAttribute("itemcode"), f.GetAttribute("description"), f.GetAttribute("filetype"), f.GetAttribute("register"),
                             f.GetAttribute("targetdir"), f.GetAttribute("targetdir"), f.GetAttribute("filelocation"), "SAP", CONTRACT, If(f.HasAttribute("version"), f.GetAttribute("version"), "SAP"), f.GetAttribute("itemver"),
                             If(File.Exists(sFile), New FileInfo(sFile).Length, 10),
                             Date.ParseExact(f.GetAttribute("date"), "yyyy-MM-dd'T'HH:mm:ss", CultureInfo.InvariantCulture).ToString(New CultureInfo("en-US")))
        Next
        Return dtFiles
    End Function

    Private Shared Function ToolLines(lStart As Long) As String
        Using oStream As New FileStream(sToolsLog, FileMode.OpenOrCreate, FileAccess.Read, FileShare.ReadWrite)
            oStream.Position = Math.Min(lStart, oStream.Length)
            Return New StreamReader(oStream).ReadToEnd()
        End Using
    End Function

    <Fact>
    Public Sub UpdateBehindTheContractCheckDownloadsTheFilesAndRunsTheirSteps()
        Dim sDrive As String = DLLRegister.GetWinDrive()
        Dim sFenbeNex As String = sDrive & "Program Files\FenbeNex"
        Dim aInstalled As String() = {"Docs\FenbeNexReadme.txt", "Settings\FenbeNexSettings.reg", "Bin\FenbeNexCommon.dll", "Bin\FenbeNexLegacy.ocx",
                                      "SAP\Flex\FenbeNexTax.xml", "Setup\FenbeNexSetup.vbs", "Tools\FenbeNexTool.exe"}
        For Each sFile As String In aInstalled
            File.Delete(sFenbeNex & "\" & sFile)
        Next
        File.Delete(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), "FenbeNex Tool.lnk"))
        Registry.LocalMachine.CreateSubKey("SOFTWARE\FenbeNex").Close()    ' FenbeNex is installed on this machine
        Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\FenbeNex\Flex", False)
        Dim lLog As Long = If(File.Exists(sToolsLog), New FileInfo(sToolsLog).Length, 0)
        Using oDialogs As New Dialogs(AddressOf Answer)
            Dim oForm As frmMain = TablesJobsTests.ConnectedMain(oDialogs)
            oForm.txtContract.Text = CONTRACT
            oForm.txtCompany.Text = "OEC Computers US"
            oForm.txtRelease.Text = "9.3"
            oForm.GetType().GetMethod("mnuUpdateCurrent_ItemClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oForm, {Nothing, Nothing})
            Assert.True(Dialogs.WaitUntil(Function() oForm.menuUpdate.Enabled AndAlso Not oForm.bwCheckFiles.IsBusy, 60), "Update Current did not end")
            Assert.Contains("Your contract " & CONTRACT & " is not active", oDialogs.SeenText())
            Assert.False(File.Exists(sFenbeNex & "\Bin\FenbeNexCommon.dll"), "installed without the contract answer")

            ' Behind the check: the lists of an accepted contract, then the check's report.
            Dim dtServed As DataTable = ServedFiles()
            Dim dsCreateFiles As New DataSet
            dsCreateFiles.Tables.Add(dtServed.Clone())
            GetType(frmMain).GetField("dsCreateFiles", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(oForm, dsCreateFiles)
            Dim iLine, iCount As Integer
            For Each oRow As DataRow In dtServed.Rows
                If oRow("filetype") = "S" Then
                    oForm.AddShortcutToList(oRow, oRow("itemver"), False, iLine, iCount, Nothing)
                Else
                    oForm.AddRowToList(oRow, oRow("itemver"), False, iLine, iCount, dsCreateFiles)
                End If
            Next
            DLLRegister.g_sUpdateURL = "{" & DLLRegister.sUpdaterGUID & "}"
            DLLRegister.sMacVersion = "SAP"
            GetType(frmMain).GetMethod("GetExactRoot", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oForm, Nothing)
            oDialogs.Seen.Clear()
            oForm.GetType().GetMethod("bwCheckFiles_ProgressChanged", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oForm, {Nothing, New ProgressChangedEventArgs(100, Nothing)})
            Assert.True(Dialogs.WaitUntil(Function() oForm.menuUpdate.Enabled AndAlso Not oForm.bwUpdate.IsBusy, 90), "the update did not end")
            Dim sSeen As String = oDialogs.SeenText()
            Assert.Contains("There are 10 files that need to be updated.", sSeen)
            Assert.Contains("Failed to download and write file [FenbeNexMissing.txt]", sSeen)
            Assert.Contains("Successfully Updated Files" & vbCrLf & vbCrLf & "There is 1 Runtime to Install", sSeen)
            Assert.DoesNotContain("problem>", sSeen)
            Assert.True(Dialogs.WaitUntil(Function() ToolLines(lLog).Contains("cscript.exe"), 10), "the runtime script was not run")
            oForm.Close()
        End Using

        For Each sFile As String In aInstalled
            Assert.True(File.Exists(sFenbeNex & "\" & sFile), sFile & " not installed")
        Next
        Assert.False(File.Exists(sFenbeNex & "\Docs\FenbeNexMissing.txt"))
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

        Dim dsFiles As New DataSet
        dsFiles.ReadXml(DLLRegister.g_sFileDataXML)
        Dim aStamped As String() = dsFiles.Tables(0).Rows.Cast(Of DataRow).Where(Function(r) r("AttachmentDateTime").ToString = "1/15/2025 9:30:00 AM").Select(Function(r) r("File").ToString).ToArray()
        For Each sKey As String In {"FenbeNexReadme.txtw", "FenbeNexCommon.dllw", "FenbeNexLegacy.ocxw", "FenbeNexTax.xmls", "FenbeNexSetup.vbsw"}
            Assert.Contains(CONTRACT & sKey, aStamped)
        Next
        Assert.DoesNotContain(CONTRACT & "FenbeNexMissing.txtw", aStamped)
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
