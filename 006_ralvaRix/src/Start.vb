' Starts the updater. Main picks a skin, records whether the machine is 64-bit, and stops unless
' the process runs as an administrator. It then fills the shared DLLRegister install-folder
' settings for that bitness and shows the main form modally. ApplyProxySettings configures the
' module-level Proxy from the stored DLLRegister proxy settings. CheckForMacola reads
' g_b64BitDetected, so it picks the right registry view only after Main has set that flag.
Imports DevExpress.LookAndFeel
Imports DevExpress.Skins
Imports DevExpress.UserSkins
Imports System.Security.Principal

Module Start

  ''' <summary>
  ''' Shared updater object; ApplyProxySettings dereferences it, so it must be assigned before that
  ''' call.
  ''' </summary>
  Public Proxy As com.fenbenex.updater.ProductUpdater

  ''' <summary>
  ''' Gives Proxy the proxy server of the DLLRegister settings (Tools > Proxy Server), or none when
  ''' no address is set.
  ''' </summary>
  Public Sub ApplyProxySettings()
    If DLLRegister.g_sProxyAddress = "" Then
      Proxy.Proxy = Nothing
      Exit Sub
    End If
    Proxy.Proxy = New System.Net.WebProxy(If(DLLRegister.g_sProxyPort = "", DLLRegister.g_sProxyAddress, DLLRegister.g_sProxyAddress & ":" & DLLRegister.g_sProxyPort), DLLRegister.g_bByPassLocal)
    If DLLRegister.g_bUserPassRequired Then Proxy.Proxy.Credentials = New System.Net.NetworkCredential(DLLRegister.g_sProxyUser, DLLRegister.g_sProxyPassword)
    Proxy.Timeout = 300000 '(5 minutes)
  End Sub

  Public g_oCurrentLookAndFeel As New UserLookAndFeel(VariantType.Null)

  <STAThread()>
  Sub Main()

    Try
      ' A fresh GUID is made on every launch, so each run has its own identifier.
      DLLRegister.sUpdaterGUID = System.Guid.NewGuid().ToString()

      ' The default DevExpress skin is Office-2013.
      DevExpress.UserSkins.OfficeSkins.Register()
      SkinManager.EnableFormSkins()

      Application.EnableVisualStyles()

      ' Register all available skin assemblies.
      SkinManager.Default.RegisterAssembly(GetType(DevExpress.UserSkins.FenbenexAgilitySkins).Assembly)

      UserLookAndFeel.Default.SkinName = "Office 2013"
      UserLookAndFeel.Default.UseWindowsXPTheme = False

      Dim sCurrentAppDir As String =
          System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
      Dim di As New System.IO.DirectoryInfo(sCurrentAppDir)
      Dim UpdaterBasePath = sCurrentAppDir & "\Fenbenex\Updater"

      Try
        ' If Is64Bit fails, it shows a message and reaches End Function without a Return, so it
        ' yields False and the 32-bit paths are used.
        If Is64Bit() = True Then
          DLLRegister.g_b64BitDetected = True
        Else
          DLLRegister.g_b64BitDetected = False
        End If
      Catch ex As Exception

      End Try

      Dim identity = WindowsIdentity.GetCurrent()
      Dim principal = New WindowsPrincipal(identity)

      ' The elevation check runs before any path setup or form, so a run without administrator
      ' rights ends here with only the warning.
      DLLRegister.g_isElevated = principal.IsInRole(WindowsBuiltInRole.Administrator)
      If (Not DLLRegister.g_isElevated) Then
        DevExpress.XtraEditors.XtraMessageBox.Show("Product Updater requires administrative privileges to run." & vbCrLf & vbCrLf & "Please right-click the Product Updater icon then choose Run As Administrator.", "FenbeNex Product Updater", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Exit Sub
      End If

      ' These paths carry no drive letter. 64-bit Windows puts 32-bit programs under "Program
      ' Files (x86)", so the folder names follow the detected bitness.
      If DLLRegister.g_b64BitDetected = True Then
        DLLRegister.CST_WSESDIR = "Program Files (x86)\FenbeNex\B1_SQL"
        DLLRegister.CST_WSPRDIR = "Program Files (x86)\FenbeNex\V7"
        DLLRegister.CST_WSUDT = "Program Files (x86)\FenbeNex\UDT"
        DLLRegister.CST_WSESFORMSDIR = "Program Files (x86)\FenbeNex\forms\ES"
        DLLRegister.CST_WSPRFORMSDIR = "Program Files (x86)\FenbeNex\forms\V7"
        DLLRegister.CST_WSPROJECTDIR = "Program Files (x86)\FenbeNex\projects"
        DLLRegister.CST_WSESFLEXDIR = "Program Files (x86)\FenbeNex\ES\Flex"
        DLLRegister.CST_WSPRFLEXDIR = "Program Files (x86)\FenbeNex\V7\Flex"
      Else
        DLLRegister.CST_WSESDIR = "Program Files\FenbeNex\B1_SQL"
        DLLRegister.CST_WSPRDIR = "Program Files\FenbeNex\V7"
        DLLRegister.CST_WSUDT = "Program Files\FenbeNex\UDT"
        DLLRegister.CST_WSESFORMSDIR = "Program Files\FenbeNex\forms\ES"
        DLLRegister.CST_WSPRFORMSDIR = "Program Files\FenbeNex\forms\V7"
        DLLRegister.CST_WSPROJECTDIR = "Program Files\FenbeNex\projects"
        DLLRegister.CST_WSESFLEXDIR = "Program Files\FenbeNex\ES\Flex"
        DLLRegister.CST_WSPRFLEXDIR = "Program Files\FenbeNex\V7\Flex"
      End If

      Dim bReRegisterDLLs As Boolean = False
      Dim frm As New frmMain(bReRegisterDLLs)
      ' The local is passed to the constructor, so it can only become True if frmMain takes it
      ' ByRef. In that case the form is never shown.
      If bReRegisterDLLs = True Then Exit Sub
      'Show them the main form.
      frm.ShowDialog()
    Catch ex As Exception
      ' Any exception that escapes startup ends Main with a message box, which adds the inner
      ' message when there is one.
      If ex.InnerException IsNot Nothing Then
        MsgBox(ex.Message & vbCrLf & vbCrLf & ex.InnerException.Message)
      Else
        MsgBox(ex.Message)
      End If
    End Try

  End Sub 'Main

  ''' <summary>
  ''' A 32-bit process on 64-bit Windows sees a PROGRAMFILES value containing "(x86)". The check is
  ''' made on the lowercased value.
  ''' </summary>
  Private Function IsWoW64() As Boolean

    Dim programFilesPath As String = String.Empty

    Try
      programFilesPath = Environment.GetEnvironmentVariable("PROGRAMFILES")
      If (Not String.IsNullOrEmpty(programFilesPath) AndAlso LCase(programFilesPath).Contains("(x86)")) Then
        Return True
      End If
    Catch ex As Exception
      MsgBox("Unable to determine WoW64 mode." & vbCrLf & ex.Message, MsgBoxStyle.Critical)
    End Try

    Return False

  End Function

  Private Function Is64Bit() As Boolean

    Try
      ' GetWinDrive gives the drive root of the Windows system folder, e.g. "C:\", so this checks
      ' "C:\Program Files (x86)"; that folder exists only on 64-bit Windows.
      If System.IO.Directory.Exists(DLLRegister.GetWinDrive() & "Program Files (x86)") Then
        Return True
      Else
        Return False
      End If
    Catch ex As Exception
      MsgBox("Unable to determine 64-bit mode." & vbCrLf & ex.Message, MsgBoxStyle.Critical)
    End Try

  End Function

  ''' <summary>
  ''' Returns True when either of two HKLM keys exists, checking the first before the second. On
  ''' 64-bit Windows it reads the Wow6432Node copies, where the keys of 32-bit programs live. Each
  ''' opened key is closed before returning.
  ''' </summary>
  Public Function CheckForMacola() As Boolean

    Dim oKey As Microsoft.Win32.RegistryKey
    If Not DLLRegister.g_b64BitDetected Then
      oKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Exact\Exact for Windows\4.0")
    Else
      oKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Wow6432Node\Exact\Exact for Windows\4.0")
    End If
    If Not IsNothing(oKey) Then
      oKey.Close()
      Return True
    Else
      If Not DLLRegister.g_b64BitDetected Then
        oKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Macola\Versions\Progression")
      Else
        oKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Wow6432Node\Macola\Versions\Progression")
      End If
      If Not IsNothing(oKey) Then
        oKey.Close()
        Return True
      Else
        Return False
      End If
    End If

  End Function

End Module
