Imports System.Reflection
Imports System.Reflection.Emit
Imports System.Windows.Forms
Imports ralvaRix

''' <summary>
''' The settings jobs of the Product Updater's main window (Tools > Proxy Server, Set Debug Flags)
''' and its self-update check, run from the Tools menu as the user runs them; a "next start" is a new frmMain over
''' fresh settings, as a new process has them. The settings files the jobs write are put back afterwards.
''' </summary>
Public Class SettingsJobsTests
    Implements IDisposable

    Private Shared ReadOnly sAppData As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Fenbenex"
    Private Shared ReadOnly sFilesXml As String = sAppData & "\Updater\Files.xml"
    Private Shared ReadOnly sUpdaterXml As String = sAppData & "\Updater\Updater.xml"
    Private ReadOnly dSaved As New Dictionary(Of String, Byte())
    Private ReadOnly lFolders As New List(Of String)
    Private ReadOnly sCurrentDir As String = Environment.CurrentDirectory

    Public Sub New()
        For Each sFile As String In {sUpdaterXml, sFilesXml, sAppData & "\DebugOptions.ini"}
            dSaved(sFile) = If(IO.File.Exists(sFile), IO.File.ReadAllBytes(sFile), Nothing)
        Next
        ' A first start (no settings yet) records no updater and asks for the self-update: these start from settings.
        IO.Directory.CreateDirectory(sAppData & "\Updater")
        If dSaved(sUpdaterXml) Is Nothing Then IO.File.WriteAllText(sUpdaterXml, "<UpdaterSettings><MainSettings><contract /></MainSettings></UpdaterSettings>")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each oForm As Form In Application.OpenForms.Cast(Of Form)().ToList()
            oForm.Close()
        Next
        DLLRegister.g_sProxyAddress = ""
        DLLRegister.g_sProxyPort = ""
        DLLRegister.g_bByPassLocal = False
        DLLRegister.g_bUserPassRequired = False
        DLLRegister.bNonAccelerated = False
        DLLRegister.dsSettings = New DataSet("UpdaterSettings")
        If Start.Proxy IsNot Nothing Then Start.Proxy.Proxy = Nothing
        Environment.CurrentDirectory = sCurrentDir
        For Each oSaved As KeyValuePair(Of String, Byte()) In dSaved
            If oSaved.Value Is Nothing Then IO.File.Delete(oSaved.Key) Else IO.File.WriteAllBytes(oSaved.Key, oSaved.Value)
        Next
        For Each sFolder As String In lFolders
            IO.Directory.Delete(sFolder, True)
        Next
    End Sub

    Private Function NewFolder() As String
        Dim sFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), "settings-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(sFolder)
        lFolders.Add(sFolder)
        Return sFolder
    End Function

    ''' <summary>
    ''' A start as Start.Main makes it, with the served updater recorded (so no self-update question); with
    ''' sRunFolder the window then runs (Load) from that folder. The start's messages go to lSeen, else there are none.
    ''' </summary>
    Private Shared Function StartUpdater(Optional sRunFolder As String = Nothing, Optional lSeen As List(Of String) = Nothing) As frmMain
        DLLRegister.dsSettings = New DataSet("UpdaterSettings")
        DLLRegister.bNonAccelerated = False
        MainWindowTests.RecordServedUpdater()
        Using oDialogs As New Dialogs()
            Dim bReRegisterDLLs As Boolean = False
            Dim oForm As New frmMain(bReRegisterDLLs)
            Assert.False(bReRegisterDLLs)
            If sRunFolder IsNot Nothing Then Environment.CurrentDirectory = sRunFolder
            oForm.Show()
            Application.DoEvents()
            If lSeen Is Nothing Then Assert.Empty(oDialogs.Seen) Else lSeen.AddRange(oDialogs.Seen)
            Return oForm
        End Using
    End Function

    ''' <summary>The entry with this caption in the main window's Tools menu.</summary>
    Private Shared Function ToolsItem(oControl As Control, sCaption As String) As ToolStripMenuItem
        For Each oChild As Control In oControl.Controls
            Dim oMenu As MenuStrip = TryCast(oChild, MenuStrip)
            If oMenu IsNot Nothing Then
                Dim oTools As ToolStripMenuItem = oMenu.Items.OfType(Of ToolStripMenuItem)().First(Function(i) i.Text.Replace("&", "") = "Tools")
                Return oTools.DropDownItems.OfType(Of ToolStripMenuItem)().First(Function(i) i.Text.Replace("&", "") = sCaption)
            End If
            Dim oItem As ToolStripMenuItem = ToolsItem(oChild, sCaption)
            If oItem IsNot Nothing Then Return oItem
        Next
        Return Nothing
    End Function

    ''' <summary>Tools > Proxy Server: notes what the form shows (address:port), types the new values, OK.</summary>
    Private Shared Function SaveProxy(oForm As frmMain, sAddress As String, sPort As String) As String
        Dim sShown As String = Nothing
        Using New Dialogs(Function(oDialog, sText)
                              Dim oProxy As frmProxyServer = TryCast(oDialog, frmProxyServer)
                              If oProxy Is Nothing Then Return DialogResult.OK
                              If sShown Is Nothing Then sShown = oProxy.txtAddress.Text & ":" & oProxy.txtPort.Text
                              oProxy.txtAddress.Text = sAddress
                              oProxy.txtPort.Text = sPort
                              oProxy.btOK.PerformClick()
                              Return DialogResult.OK
                          End Function)
            ToolsItem(oForm, "Proxy Server").PerformClick()
        End Using
        Return sShown
    End Function

    Private Shared Function SavedSetting(sName As String) As String
        Dim dsFile As New DataSet
        dsFile.ReadXml(sUpdaterXml)
        Return dsFile.Tables("MainSettings").Rows(0)(sName).ToString
    End Function

    <Fact>
    Public Sub ProxyServerIsSavedUsedByTheWebCallsAndReadBackAtTheNextStart()
        Dim oForm As frmMain = StartUpdater()
        SaveProxy(oForm, "127.0.0.1", "9")
        Assert.Equal({"127.0.0.1", "9", "False"}, {SavedSetting("ProxyAddress"), SavedSetting("ProxyPort"), SavedSetting("ProxyByPassLocal")})
        oForm.Close()

        Dim lSeen As New List(Of String)
        oForm = StartUpdater(lSeen:=lSeen)
        Assert.Contains("CheckUpdater - Error: ConnectFailure", String.Join(vbLf, lSeen))
        Assert.Equal("127.0.0.1:9", SaveProxy(oForm, "", ""))
    End Sub

    <Fact>
    Public Sub RalvaRixRenewGoesThroughTheProxyTheUpdaterSaved()
        SaveProxy(StartUpdater(), "127.0.0.1", "9")
        ' A working folder of its own: were the proxy not read, the renewal would write the updater there.
        Environment.CurrentDirectory = NewFolder()
        Using oDialogs As New Dialogs()
            Dim oRenew As New RalvaRixRenew.frmRenew
            oRenew.GetProxy()
            oRenew.UpdaterRenew()
            Assert.Single(oDialogs.Seen)
            Assert.StartsWith("MessageBoxForm: Error while trying to update the Product Updater.", oDialogs.Seen(0))
            Assert.Contains("ConnectFailure", oDialogs.Seen(0))
        End Using
    End Sub

    ''' <summary>
    ''' Set Debug Flags shows from build 561 of the product's library (..\bin\Fenbenex.AllSystem.v4.1.dll); a flag set
    ''' there is in DebugOptions.ini and ticked on reopening, and the flags that only 003's DebugFlags knows stay.
    ''' </summary>
    <Fact>
    Public Sub DebugFlagSetInSetDebugFlagsIsInTheFileAndShownOnReopening()
        IO.File.Delete(sAppData & "\DebugOptions.ini")
        Dim oFlags003 As New Fenbenex.AllSystem.DebugFlags With {.DebugCompanyLoad = True}
        Assert.Equal(0, oFlags003.BuildDebugOptionFile(""))
        Dim sBin As String = IO.Directory.CreateDirectory(IO.Path.Combine(NewFolder(), "bin")).FullName
        Dim oLibrary As AssemblyBuilder = AppDomain.CurrentDomain.DefineDynamicAssembly(New AssemblyName("Fenbenex.AllSystem.v4.1"), AssemblyBuilderAccess.Save, sBin)
        oLibrary.SetCustomAttribute(New CustomAttributeBuilder(GetType(AssemblyFileVersionAttribute).GetConstructor({GetType(String)}), {"4.1.0.600"}))
        oLibrary.DefineDynamicModule("Fenbenex.AllSystem.v4.1", "Fenbenex.AllSystem.v4.1.dll")
        oLibrary.DefineVersionInfoResource()
        oLibrary.Save("Fenbenex.AllSystem.v4.1.dll")

        Dim oItem As ToolStripMenuItem = ToolsItem(StartUpdater(sBin), "Set Debug flags")
        Assert.True(oItem.Available)
        Dim lTicked As New List(Of String)
        For Each sSet As String In {"Printing", Nothing}
            lTicked.Clear()
            Dim bAnswered As Boolean = False
            Using New Dialogs(Function(oDialog, sText)
                                  Dim oDebug As frmDebug = TryCast(oDialog, frmDebug)
                                  If oDebug Is Nothing OrElse bAnswered Then Return DialogResult.Cancel
                                  bAnswered = True
                                  lTicked.AddRange(oDebug.clbFlags.CheckedItems.Cast(Of Object).Select(Function(o) o.ToString))
                                  If sSet Is Nothing Then Return DialogResult.Cancel
                                  oDebug.clbFlags.SetItemChecked(oDebug.clbFlags.Items.IndexOf(sSet), True)
                                  oDebug.btSave.PerformClick()
                                  Return DialogResult.OK
                              End Function)
                oItem.PerformClick()
            End Using
        Next
        Assert.Equal({"CompanyLoad", "Printing"}, lTicked)
        Dim sLines As String() = IO.File.ReadAllLines(sAppData & "\DebugOptions.ini")
        Assert.Contains("Printing=1", sLines)
        Assert.Contains("CompanyLoad=1", sLines)
    End Sub

    ''' <summary>
    ''' The start asks for the self-update only when the service has a newer updater than Files.xml records (as 006
    ''' or 007 record the date); Yes hands over to RalvaRixRenew, which CheckUpdaterRenew first fetches and records.
    ''' </summary>
    <Fact>
    Public Sub SelfUpdateIsAskedOnlyForANewerUpdaterAndFetchesTheRenewal()
        Dim oForm As frmMain = StartUpdater()
        Dim oCommons As New cUpdaterCommons
        Dim oServed As DataRow = New com.fenbenex.updater.ProductUpdater().CheckSAPHANAUpdater().Tables(0).Rows(0)
        Dim oServedRenew As DataRow = New com.fenbenex.updater.ProductUpdater().CheckSAPHANAUpdaterRenew().Tables(0).Rows(0)
        Using oDialogs As New Dialogs(Function(oDialog, sText) DialogResult.Yes)
            ' The date as RalvaRixRenew records it (the served value's text).
            oCommons.StoreValueToFilesXml(sFilesXml, "ralvaRix.exe", oServed("attachmentdatetime").ToString)
            Assert.False(oForm.CheckUpdater())
            Assert.Empty(oDialogs.Seen)
            oCommons.StoreValueToFilesXml(sFilesXml, "ralvaRix.exe", "1/1/2000 12:00:00 AM")
            Assert.True(oForm.CheckUpdater())
            Assert.Equal({"MessageBoxForm: A newer version of FenbeNex Product Updater is available." & vbCrLf & vbCrLf & "Would you like to update now?"}, oDialogs.Seen)

            oCommons.StoreValueToFilesXml(sFilesXml, "RalvaRixRenew.exe", "1/1/2000 12:00:00 AM")
            Environment.CurrentDirectory = NewFolder()
            Assert.True(oForm.CheckUpdaterRenew())
        End Using
        Dim sServedFile As String = IO.Path.Combine(Environment.GetEnvironmentVariable("PRODUCTUPDATER_STANDIN_FILES"), "RalvaRixRenew.exe")
        Assert.Equal(IO.File.ReadAllBytes(sServedFile), IO.File.ReadAllBytes(IO.Path.Combine(Environment.CurrentDirectory, "RalvaRixRenew.exe")))
        Assert.Equal(CDate(oServedRenew("attachmentdatetime")), CDate(oCommons.FilesXmlFindValue(sFilesXml, "RalvaRixRenew.exe", "AttachmentDateTime")))
    End Sub

End Class
