' Shared state and helpers for an updater. The globals hold settings, paths, product flags and
' proxy data, and two DataSets are saved to XML after each change. The report functions add a line
' of machine diagnostics to the text and pass it, with sUpdaterGUID, to Start.Proxy; they return
' -1 if anything throws. ActiveX components are registered either by running RegSvr32 or by
' calling the DLL's own entry point on a native thread. Small SQL helpers set up logins and roles,
' read a value, and double quotes. dsSettings, dsFiles and their XML paths must be set before
' SetMainSetting or SetFileDateTime is called.
Option Explicit On


Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Windows.Forms

Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Net.Sockets
Imports System.Data.SqlClient
Imports Fenbenex.Common.v5
Imports Microsoft.Win32
Imports System.Data
Imports System.IO

Module DLLRegister
#Region "Variables"

    ''' <summary>
    ''' Database names passed to the SQL helpers; GetServerBuildNumber runs its query against
    ''' FenbeNexDB.
    ''' </summary>
    Public Const FenbeNexDB As String = "FENBENEX"
    Public Const MSLLockDB As String = "MSLLockDB"

    Public Const CST_WSCDINSTALL As String = "FenbenexInstall.Xml"
    Public Const CST_WSCDDIR As String = "Program Files\Fenbenex\CD"
    Public Const CST_WSCDDIRFIlES As String = "\Files"

    Public Const CST_WSCDDIRECT As String = "CD"

    Public Const CHUNK_SIZE As Integer = 262144

    Public g_sUpdateURL As String = ""

    Public g_sCompany As String = ""
    Public g_sContract As String = ""
    Public g_sRelease As String = ""
    Public bNonAccelerated As Boolean = False

#Region "Proxy Server Info"
    'Proxy info

    Public g_sProxyAddress As String
    Public g_sProxyPort As String
    Public g_sProxyPassword As String
    Public g_sProxyUser As String
    Public g_bByPassLocal As Boolean
    Public g_bUserPassRequired As Boolean

    'END Proxy
#End Region

    ''' <summary>
    ''' Holds a "MainSettings" table whose row 0 stores one value per column; SetMainSetting writes
    ''' it back to g_sAppDataXML after every change.
    ''' </summary>
    Public dsSettings As New DataSet("UpdaterSettings")
    ''' <summary>
    ''' Holds the table named by g_sFileDataXMLName, one row per file with its attachment date-time;
    ''' SetFileDateTime saves it to g_sFileDataXML.
    ''' </summary>
    Public dsFiles As New DataSet("Files")
    Public dBackupDate As Date

    'Flex Changes
    ' Global AppData Path for Updaters
    Public pStr_WinDrive As String
    ''' <summary>
    ''' Sent with every report through Start.Proxy, so all messages from one updater run share this
    ''' identifier.
    ''' </summary>
    Public sUpdaterGUID As String    ' Generated GUID for Updater
    Public g_sAppDataDir As String
    Public g_sAppDataXML As String
    Public g_sFileDataXML As String
    Public Const g_sFileDataXMLName As String = "Files"
    Public UpdateImage As Image

    Public sExactRoot As String
    Public sSynergyRoot As String
    Public sProgressionRoot As String
    Public sPath As String
    Public sDrive As String
    Public sMenuServer As Object
    Public ScreensDB As String
    Public sESServer As String
    Public sESDrive As String
    Public sESPath As String
    Public sProgServer As String
    Public sProgDrive As String
    Public sProgPath As String
    Public sMacVersion As String = ""
    ''' <summary>
    ''' Kept as text and compared with the exact string "True" in GetMacVersion; any other value,
    ''' even "true", makes it ask the user.
    ''' </summary>
    Public g_sVersionDontAsk As String = "False"
    ''' <summary>
    ''' In GetMacVersion, 0 selects the ES folder and 1 the Progression folder when the user is not
    ''' asked; other values select neither.
    ''' </summary>
    Public g_iVerNum As Integer
    Public sCompany As String
    Public sFlexDir As String
    Public aScreens As String()
    Public aUser As String()
    Public aResID As String()
    Public sFlexProduct As String

    Public Const FENBENEX_USER As String = "wisysapprole"
    Public Const FENBENEX_PASS As String = "APP_ROLE_PASSWORD"

    Public bDist As Boolean
    Public bPickPack As Boolean
    Public bShipping As Boolean
    Public bSFC As Boolean
    Public bPOP As Boolean
    ''' <summary>
    ''' A connection-string fragment that turns off ADO.NET connection pooling when appended.
    ''' </summary>
    Public f_sPoolingVal As String = ";POOLING=FALSE"

    Public CST_WSESDIR As String = ""
    Public CST_WSPRDIR As String = ""
    Public CST_WSUDT As String = ""

    Public CST_WSESFORMSDIR As String = ""
    Public CST_WSPRFORMSDIR As String = ""
    Public CST_WSPROJECTDIR As String = ""

    Public CST_WSESFLEXDIR As String = ""
    Public CST_WSPRFLEXDIR As String = ""

    Public bNoTableUpdate As Boolean = False
    Public dtSAPCompanyLogininfo As DataTable

    Public g_StrAssortCode As String
    Public g_StrCurrVer As String
    Public g_StrCurrBatch As String
    Public g_StrCurrBDate As String
    Public g_StrUpdateDate As String

#End Region

    Private Enum stRegisterStatus
        stFileCouldNotBeLoadedIntoMemorySpace = 1
        stNotAValidActiveXComponent = 2
        stActiveXComponentRegistrationFailed = 3
        stActiveXComponentRegistrationSuccessful = 4
        stActiveXComponentUnRegisterSuccessful = 5
        stActiveXComponentUnRegistrationFailed = 6
        stNoFileProvided = 7
    End Enum

    ' Constants used in the processes
    Private Const STATUS_WAIT_0 As Integer = &H0
    Private Const WAIT_OBJECT_0 As Integer = 0
    ''' <summary>
    ''' Zero test for a failed handle or address returned by LoadLibrary, GetProcAddress and
    ''' CreateThread.
    ''' </summary>
    Private Const NOERRORS As Long = 0

    ''' <summary>
    ''' The ANSI entry points are used, so paths are passed as ANSI strings.
    ''' </summary>
    Private Declare Function LoadLibraryRegister Lib "KERNEL32" Alias "LoadLibraryA" (ByVal lpLibFileName As String) As IntPtr
    Private Declare Function FreeLibraryRegister Lib "KERNEL32" Alias "FreeLibrary" (ByVal hLibModule As IntPtr) As Integer
    Private Declare Function CloseHandle Lib "KERNEL32" (ByVal hObject As IntPtr) As Integer
    Private Declare Function GetProcAddressRegister Lib "KERNEL32" Alias "GetProcAddress" (ByVal hModule As IntPtr, ByVal lpProcName As String) As IntPtr
    Private Declare Function CreateThreadForRegister Lib "KERNEL32" Alias "CreateThread" (ByVal lpThreadAttributes As IntPtr, ByVal dwStackSize As IntPtr, ByVal lpStartAddress As IntPtr, ByVal lpparameter As IntPtr, ByVal dwCreationFlags As Integer, ByRef lpThreadID As Integer) As IntPtr
    Private Declare Function WaitForSingleObject Lib "KERNEL32" (ByVal hHandle As IntPtr, ByVal dwMilliseconds As Integer) As Integer
    Private Declare Function GetExitCodeThread Lib "KERNEL32" (ByVal hThread As IntPtr, ByRef lpExitCode As Integer) As Integer
    Private Declare Sub ExitThread Lib "KERNEL32" (ByVal dwExitCode As Integer)
    Private Declare Function TerminateThread Lib "KERNEL32" (ByVal hThread As IntPtr, ByVal dwExitCode As Integer) As Integer

    ''' <summary>
    ''' ANSI form: the caller supplies a preallocated string buffer and its size, and the API
    ''' returns the length it wrote.
    ''' </summary>
    Private Declare Function GetShortPathName Lib "kernel32" Alias "GetShortPathNameA" (ByVal longPath As String, ByVal shortPath As String, ByVal shortBufferSize As Integer) As Integer

    Public g_b64BitDetected As Boolean = False

    Private ThreadLocal As Thread

    Public g_oCompany As New SAPbobsCOM.Company
    Public pNetRevision As Integer = 0

    'Start kit changes
    Public Const g_sHistUpdater As String = "WSHISTUPDATER"
    Public g_isElevated As Boolean = False
    'End Start kit changes
    'Flex - Telemetry
    Public Function IsWoW64() As Boolean
        Dim sProgramFiles As String = String.Empty
        Try
            ' A 32-bit process on 64-bit Windows sees PROGRAMFILES pointing at the "(x86)" folder;
            ' a missing variable or any error counts as False.
            sProgramFiles = Environment.GetEnvironmentVariable("PROGRAMFILES")
            If Not String.IsNullOrEmpty(sProgramFiles) Then
                If LCase(sProgramFiles).Contains("(x86)") Then Return True
            End If
        Catch ex As Exception
            'do nothing
        End Try
        Return False
    End Function
    'Flex - Telemetry
    Public Function Is64Bit() As Boolean
        Dim iBit As Integer = 0
        Try
            ' IntPtr.Size reports the bitness of the running process, not of the OS: 8 bytes is
            ' 64-bit, 4 is 32-bit.
            iBit = IntPtr.Size
            If iBit = 8 Then Return True
            If iBit = 4 Then Return False
        Catch ex As Exception
            'do nothing
        End Try
        Return False
    End Function
    Public Function EnhancedFeedback(sProductVersion As String) As String
        Dim rValue As PingReply = Nothing
        Dim sMessage As String = String.Empty
        Try
            Dim vPing As New Ping
            ' A timeout still returns a reply; an exception, such as a failed name lookup, empties
            ' the whole message, so callers then send their text with no diagnostics.
            rValue = vPing.Send("updater.example", 300)
            ' The IP address comes from GetIPv4Address and the SQL server from SQLControl.sDB.
            sMessage = "User: " & System.Environment.UserName & ". Ping time: " & rValue.RoundtripTime.ToString & "ms. Updater ver: " & sProductVersion & ". Hostname: " & System.Net.Dns.GetHostName() & ".  IP Address: " & GetIPv4Address() & ".  SQLServer: " & SQLControl.sDB & ". OS Version: " & Environment.OSVersion.VersionString & ". OS 64-bit: " & Is64Bit().ToString & ". OS WoW64: " & IsWoW64().ToString & ". "
        Catch ex As Exception
            sMessage = String.Empty
        End Try
        Return sMessage
    End Function
    Public Function ReportError(sCompany As String, sContract As String, sRelease As String, sError As String, ByRef sRtnErr As String, Optional sProductVersion As String = "") As Short
        Dim iRtnValue As Short = 0
        Try
            Dim rValue As PingReply = Nothing
            Dim vPing As New Ping
            rValue = vPing.Send("updater.example", 300)
            'Flex - Telemetry
            sError = EnhancedFeedback(sProductVersion) & sError
            ' Returns the proxy's own code; sRtnErr is passed through ByRef so the proxy can fill
            ' it in.
            iRtnValue = Start.Proxy.ReportError(sCompany, sContract, sRelease, sUpdaterGUID, sError, sRtnErr)
        Catch ex As Exception
            ' Any failure, including the ping, gives -1 and leaves sRtnErr as the proxy set it or
            ' unchanged.
            iRtnValue = -1
        End Try
        Return iRtnValue
    End Function
    Public Function ReportToWorkflow(sCompany As String, sContract As String, sRelease As String, sMessage As String, ByRef sRtnErr As String, Optional sProductVersion As String = "") As Short
        Dim iRtnValue As Short = 0
        Try
            Dim rValue As PingReply = Nothing
            Dim vPing As New Ping
            rValue = vPing.Send("updater.example", 300)
            'Flex - Telemetry
            sMessage = EnhancedFeedback(sProductVersion) & sMessage
            'Flex - Telemetry
            iRtnValue = Start.Proxy.ReportToWorkflow(sCompany, sContract, sRelease, sUpdaterGUID, sMessage, sRtnErr)
        Catch ex As Exception
            iRtnValue = -1
        End Try
        Return iRtnValue
    End Function
    Public Function GetServerBuildNumber() As String
        Dim sBuildNumber As String = String.Empty
        Try
            ' Takes the FSize column of the marker row Fdate = 'Update', Contract = 'PES' as the
            ' build number; an error gives an empty string.
            sBuildNumber = SQLControl.GetOneValuewDBODBC("  SELECT FSize FROM wsHistUpdater WHERE Fdate = 'Update' AND Contract = 'PES'", FenbeNexDB)
        Catch ex As Exception
            sBuildNumber = String.Empty
        End Try
        Return sBuildNumber
    End Function

    Public Function ReportToWorkflowEnhanced(sCompany As String, sContract As String, sRelease As String, sMessage As String, ByRef sRtnErr As String, sProductVersion As String, sTitle As String, sHostname As String, sBuild As String) As Short
        Dim iRtnValue As Short = 0
        Try
            Dim rValue As PingReply = Nothing
            Dim vPing As New Ping
            rValue = vPing.Send("updater.example", 300)
            sMessage = EnhancedFeedback(sProductVersion) & sMessage
            ' Blank values are filled in here: the local host name, and the build number from the
            ' server table, which costs an extra SQL query.
            If String.IsNullOrEmpty(sHostname) Then sHostname = System.Net.Dns.GetHostName()
            If String.IsNullOrEmpty(sBuild) Then sBuild = GetServerBuildNumber()
            iRtnValue = Start.Proxy.ReportToWorkflowEnhanced(sCompany, sContract, sRelease, sUpdaterGUID, sMessage, sRtnErr, sTitle, sHostname, sBuild)
        Catch ex As Exception
            iRtnValue = -1
        End Try
        Return iRtnValue
    End Function

    Public Function ReportToWorkflowSurvey(sCompany As String, sContract As String, sRelease As String, sMessage As String, ByRef sRtnErr As String, sProductVersion As String, sTitle As String, sHostname As String, sBuild As String, iProductionServer As Integer) As Short
        Dim iRtnValue As Short = 0
        Try
            Dim rValue As PingReply = Nothing
            Dim vPing As New Ping
            rValue = vPing.Send("updater.example", 300)
            sMessage = EnhancedFeedback(sProductVersion) & sMessage
            ' Same defaults as ReportToWorkflowEnhanced; iProductionServer is passed through
            ' unchanged.
            If String.IsNullOrEmpty(sHostname) Then sHostname = System.Net.Dns.GetHostName()
            If String.IsNullOrEmpty(sBuild) Then sBuild = GetServerBuildNumber()
            iRtnValue = Start.Proxy.ReportToWorkflowSurvey(sCompany, sContract, sRelease, sUpdaterGUID, sMessage, sRtnErr, sTitle, sHostname, sBuild, iProductionServer)
        Catch ex As Exception
            iRtnValue = -1
        End Try
        Return iRtnValue
    End Function
    Private Function GetIPv4Address() As String
        Dim localIP As String = String.Empty
        Dim strHostName As String = String.Empty
        Try
            For Each IPA As IPAddress In Dns.GetHostEntry(Dns.GetHostName).AddressList
                If IPA.AddressFamily = AddressFamily.InterNetwork Then
                    localIP = IPA.ToString
                End If
            Next
        Catch ex As Exception
            localIP = "0.0.0.0"
        End Try
        Return localIP
    End Function
    Public Function SetFileDateTime(ByVal sFile As String, sAttachmentDateTime As String, ByRef sRtnErr As String) As Short
        Dim tRowFile As DataRow
        Try
            SetFileDateTime = 0

            For Each tRowFile In dsFiles.Tables(g_sFileDataXMLName).Rows
                ' Compares names without regard to case, trimming only the stored name; the first
                ' match is updated and the whole dataset is written at once.
                If tRowFile.Item("File").ToString.Trim.ToUpper = sFile.ToString.ToUpper Then
                    tRowFile.Item("attachmentdatetime") = sAttachmentDateTime
                    dsFiles.WriteXml(g_sFileDataXML)
                    Exit Function
                End If
            Next
            'We don't have a record for this file, create one
            tRowFile = dsFiles.Tables(g_sFileDataXMLName).NewRow
            tRowFile.Item("File") = sFile
            tRowFile.Item("AttachmentDateTime") = sAttachmentDateTime
            dsFiles.Tables(g_sFileDataXMLName).Rows.Add(tRowFile)
            dsFiles.WriteXml(g_sFileDataXML)

        Catch Error1 As Exception
            ' On failure returns -1 with the message and stack trace in sRtnErr; 0 means the row
            ' was written.
            SetFileDateTime = -1
            sRtnErr = Error1.Message & vbCrLf & vbCrLf & Error1.StackTrace
        End Try
    End Function

    Public Sub SetMainSetting(sSetting As String, sValue As String)
        Dim oColumn As DataColumn
        ' Finds the column whose name matches without regard to case; an unknown setting is
        ' skipped silently and nothing is saved.
        For Each oColumn In dsSettings.Tables("MainSettings").Columns
            If oColumn.ColumnName.ToUpper = sSetting.ToUpper Then
                ' Needs at least one row in MainSettings; only row 0 is ever written.
                dsSettings.Tables("MainSettings").Rows(0).Item(oColumn) = sValue
                dsSettings.WriteXml(g_sAppDataXML)
                Exit Sub
            End If
        Next
    End Sub
    Public Sub SetCulturetoUS()
        Try
            ' Changes the culture of the calling thread only, so date and number formats on other
            ' threads are not affected.
            System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
        Catch Error1 As Exception
            MsgBox(Error1.Message, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkCancel)
        End Try
    End Sub


    Public Function RegisterDLL(sPath As String, bUnReg As Boolean)
        Dim iLen As Integer = Len(sPath)
        ' The buffer is one character longer than the long path, since a short path is never
        ' longer.
        Dim sShortPath As String = Space(iLen + 1)
        Try
            ' Returns the length written, or the size needed if the buffer is too small; 0 means
            ' failure.
            iLen = GetShortPathName(sPath, sShortPath, iLen + 1)
        Catch ex As DllNotFoundException
            ' No kernel32 (not Windows): no short path, so the full path is used.
            iLen = 0
        End Try
        ' The short path is kept only if it fits in the buffer, e.g. a length of 8 for
        ' "C:\PROGRA~1"-style text; otherwise the long path is used.
        If iLen > 0 AndAlso iLen <= Len(sShortPath) Then sShortPath = Left(sShortPath, iLen) Else sShortPath = sPath
        If bUnReg = True Then
            ' Shell with style 0 runs RegSvr32 hidden and -1 waits for it to end; /s stops its
            ' dialogs and /u unregisters.
            Call Shell("RegSvr32 """ & sShortPath & """ /s /u", 0, -1)
        Else
            Call Shell("RegSvr32 """ & sShortPath & """ /s", 0, -1)
        End If
    End Function
    Public Function GetMacVersion(vES As String, vProg As String, ByRef vTargetDir As String, ByRef vMacVersion As String) As Long

        ' A version already set by the caller is kept and returns 0 at once.
        If vMacVersion = "" Then
            'Call the Version form to determine which version to load if not asking for the version

            If (g_sVersionDontAsk = "True") Then
                If g_iVerNum = 0 Then
                    vTargetDir = vES
                    vMacVersion = "ES"
                ElseIf g_iVerNum = 1 Then
                    vTargetDir = vProg
                    vMacVersion = "Progression"
                End If
            Else

                ' When both folders exist, the form is shown again until it returns a value; "Can"
                ' returns 1, leaving vMacVersion as "Can" and vTargetDir unchanged.
                If Directory.Exists(vES) = True And Directory.Exists(vProg) = True Then
                    Do While vMacVersion = ""
                        Dim NewMac As New frmMacolaVersion
                        vMacVersion = NewMac.LoadVersions(g_iVerNum)
                        If vMacVersion = "ES" Then
                            vTargetDir = vES
                        ElseIf vMacVersion = "Progression" Then
                            vTargetDir = vProg
                        ElseIf vMacVersion = "Can" Then
                            GetMacVersion = 1
                            Exit Function
                        End If
                    Loop
                    ' Saves g_iVerNum to the registry once the user has picked a version.
                    SetVerKey(g_iVerNum)
                ElseIf Directory.Exists(vES) = True Then
                    vTargetDir = vES
                    vMacVersion = "ES"
                ElseIf Directory.Exists(vProg) = True Then
                    vTargetDir = vProg
                    vMacVersion = "Progression"
                End If
            End If
        End If
        Return 0
    End Function

    Public Sub SetVerKey(vvalue As Integer)
        Try
            Dim regKey As RegistryKey
            regKey = Registry.LocalMachine
            ' OpenSubKey returns Nothing for a missing key; the SetValue call then throws, and
            ' that error, like a lack of rights on LocalMachine, is ignored.
            regKey = regKey.OpenSubKey("SOFTWARE\FenbeNex", True)
            regKey.SetValue("Version", vvalue)
        Catch ex As Exception
        End Try
    End Sub
    Public Function GetWinDrive() As String
        Try
            ' Takes the first three characters of the system folder, e.g. "C:\Windows\system32"
            ' gives "C:\"; after an error a message is shown and Nothing is returned.
            GetWinDrive = Mid(Environment.SystemDirectory, 1, 3)
            ' Mono has no system folder (""): the drive is then the folder that holds SYSTEMROOT,
            ' the Windows folder, e.g. "/srv/c/Windows" gives "/srv/c/".
            If GetWinDrive = "" Then GetWinDrive = Path.GetDirectoryName(Environment.GetEnvironmentVariable("SYSTEMROOT")) & Path.DirectorySeparatorChar
        Catch Error1 As Exception
            MsgBox(Error1.Message, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkCancel)
        End Try
    End Function


    ' Function:     RegSvr32 Sub
    ' Description:  The purpose of this sub allow a developer to create a thread 
    ' 	            to register an ActiveX component within the developers application.
    ' Inputs:	    FileName - Path to OCX to be registered
    '               bUnReg - Unregister OCX
    ' Returns:	    Success	
    Public Function RegSvr32(ByVal FileName As String, ByVal bUnReg As Boolean) As Boolean

        Dim ExitCode As Long
        Dim lngLibrary As Long
        Dim lngAddress As Long
        Dim lngThread As Long
        Dim lngThreadID As Long
        Dim bLoadResult As Boolean
        Dim strFunctionName As String

        ' Picks which export to run, as RegSvr32 would, from the same DLL.
        strFunctionName = IIf(bUnReg = True, "DllUnregisterServer", "DllRegisterServer")
        ' A missing file skips everything and returns the default False.
        If Dir(FileName) <> "" Then

            ' Loads the DLL into this process so its export can be called directly.
            lngLibrary = LoadLibraryRegister(FileName)
            If lngLibrary = NOERRORS Then
                ' File Could Not Be Loaded
                Exit Function
            End If

            ' Get Address of DLLRegisterServer entry point
            lngAddress = GetProcAddressRegister(lngLibrary, strFunctionName)

            If lngAddress = NOERRORS Then
                ' Not a Valid ActiveX DLL
                Call FreeLibraryRegister(lngLibrary)
                Exit Function
            End If

            Try
                ' Create Thread and execute register
                lngThread = CreateThreadForRegister(0, 0, lngAddress, 0, 0, lngThreadID)
                If lngThread = NOERRORS Then
                    ' ActiveX Component Registration Failed
                    Exit Function
                End If

                ' Wait for exit of thread (up to 10 seconds)
                If WaitForSingleObject(lngThread, 10000) <> STATUS_WAIT_0 Then
                    ' Thread did not finish in time, get the exit code
                    Call GetExitCodeThread(lngThread, ExitCode)
                    ' Now lets exit that thread
                    Call TerminateThread(lngThread, ExitCode)
                    bLoadResult = False ' ECTST_REGISTER_FAIL
                    Exit Function
                Else
                    ' Thread has finished running
                    bLoadResult = True ' ECTST_REGISTER_OK
                    'Close Handle since it will not close by itself.
                    Call CloseHandle(lngThread)
                    ' Now Free the library
                    Call FreeLibraryRegister(lngLibrary)

                End If

            Catch ex As Exception
                ' An error is shown to the user, and the result stays as set so far, False unless
                ' the wait had already finished.
                MsgBox(ex.Message)
            End Try

            RegSvr32 = bLoadResult

        End If

    End Function


    'Function:      AddGuest Sub
    'Description:   Add guest user for access
    'Inputs:        None
    'Outputs:       None
    'Returns:       None
    'Created:       01/10/2001 (PTS 3072)
    Public Sub addGuest(ByVal conn As SqlConnection)
        ' PTS 3072

        Dim cmd As New SqlCommand()
        Dim strGuest As String
        ' Add a guest 
        Try
            ' The connection must already be open for ExecuteNonQuery to run.
            cmd.Connection = conn
            strGuest = "exec sp_addlogin 'guest'"
            cmd.CommandText = strGuest
            cmd.ExecuteNonQuery()
            Exit Sub

        Catch sqle As SqlException
            ' SQL errors from creating the login, such as an existing login, are read into i and
            ' otherwise ignored, so the grant below still runs.
            Dim i As Integer
            i = sqle.Number
        Catch Error1 As Exception
            MsgBox("AddGuest error:" & Error1.Message)
        Finally
            Try
                ' The Finally block runs on every path, including the Exit Sub after success, so
                ' database access is always attempted and its errors are ignored.
                strGuest = "exec sp_grantdbaccess 'guest'"
                cmd.CommandText = strGuest
                cmd.ExecuteNonQuery()
            Catch sqle As SqlException

            Catch sqx As Exception

            End Try
        End Try
    End Sub

    Public Sub GetScreensDB()
        Dim SReader As StreamReader
        Dim sLine As String
        Try
            'Setup path for macro reading ini file
            SReader = File.OpenText(sProgressionRoot & "\macsql.cfg")
            While SReader.Peek <> -1
                sLine = SReader.ReadLine()
                If sLine.ToUpper = "[ENGLISH]" Then
                    ' Skips the line right after the "[ENGLISH]" header and checks the second line
                    ' after it for the DATABASE key.
                    sLine = SReader.ReadLine()
                    sLine = SReader.ReadLine()
                    If Mid(sLine, 1, 8).ToUpper = "DATABASE" Then
                        ' Takes the text after "DATABASE=", e.g. "DATABASE=Screens" (16 chars)
                        ' gives Mid from position 10 for 8 characters, which is "Screens".
                        ScreensDB = Mid(sLine, 10, Len(sLine) - 8)
                    End If
                End If
            End While
            SReader.Close()
        Catch Error1 As Exception
            ScreensDB = ""
        End Try
    End Sub

    Public Function setapprole(ByVal conn As SqlConnection) As Integer
        setapprole = 0
        Try
            Dim cmd As New SqlCommand()
            cmd.Connection = conn
            Dim strrole As String
            Dim strrolemem As String
            ' Creates the application role and then makes it a db_owner member; both run on the
            ' caller's open connection.
            strrole = "exec sp_addapprole 'wisysapprole', 'APP_ROLE_PASSWORD'"
            cmd.CommandText = strrole
            cmd.ExecuteNonQuery()

            strrolemem = "exec sp_addrolemember 'db_owner', 'wisysapprole'"
            cmd.CommandText = strrolemem
            cmd.ExecuteNonQuery()

        Catch dbea As SqlException
            ' Returns 1 for this specific SQL error code and 2 for any other SQL error; 0 means
            ' success, or a non-SQL error, which is ignored.
            If dbea.ErrorCode = -2146232060 Then
                setapprole = 1
            Else
                setapprole = 2
            End If
        Catch Error1 As Exception
        End Try
    End Function

    ''' <summary>
    ''' Doubles each single quote so the text can sit inside a SQL string literal; text with no
    ''' quote is returned unchanged.
    ''' </summary>
    Public Function SQL_Str(ByVal vLine As String) As String
        Dim s_tmp As String
        Dim s_Seperator As String
        Dim lStart As Long
        Dim lEnd As Long

        On Error GoTo GetOut
        'Get just the company name string
        s_tmp = vLine
        lStart = 1
        s_Seperator = "'"

        'Get the end of the company value
        lEnd = InStr(lStart, vLine, s_Seperator, CompareMethod.Text)

        If lEnd = 0 Then
            'No more separators left
            SQL_Str = vLine
            Exit Function
        End If

        SQL_Str = ""

        Do While lEnd > 0
            ' Copies up to and including the quote, then adds a second one; e.g. "O'Brien" gives
            ' "O'" then "O''", and lStart moves to 3.
            SQL_Str = SQL_Str & Mid(vLine, lStart, lEnd - lStart + 1)
            SQL_Str = SQL_Str & s_Seperator
            lStart = lEnd + 1
            lEnd = InStr(lStart, vLine, s_Seperator, CompareMethod.Text)
            ' With no quote left, the rest is appended, finishing "O''Brien"; the loop then ends
            ' because lEnd is 0.
            If lEnd = 0 Then
                SQL_Str = SQL_Str & Mid(vLine, lStart)
            End If
        Loop
        Exit Function
GetOut:
        ' Any runtime error returns the input unchanged.
        SQL_Str = vLine
    End Function

End Module
