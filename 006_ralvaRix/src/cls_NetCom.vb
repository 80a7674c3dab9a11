' Finds the framework's REGASM and INSTALLUTIL folders through the registry and GACUTIL under a
' product folder, then runs these tools to add assemblies to the GAC, register or unregister them,
' and writes each tool's output to a log file. IsAvailable and IsGacAvailable each search once and
' cache the folders they find in instance fields. ProcessFile picks the tool runs from a numeric
' type code, and RunProg launches each tool and reads its output to decide success. ProcessFile
' reads the REGASM and INSTALLUTIL folders from the fields IsAvailable fills, so IsAvailable must
' run first on the same instance. CreateFenbenexNetReg records the product folder under the
' AssemblyFolders registry keys.
Imports System.IO

Class Cls_NetCom
    ''' <summary>
    ''' Search state for IsAvailable: 0 means not yet searched, -1 means searched and REGASM not
    ''' found, and 1 means found. Any nonzero value stops the search from running again.
    ''' </summary>
    Private pInt_Found As Integer = 0
    ''' <summary>
    ''' The same three states as pInt_Found, used by IsGacAvailable for GACUTIL.
    ''' </summary>
    Private pInt_GacFnd As Integer = 0

    ''' <summary>
    ''' Framework install root, read from the INSTALLROOT registry value. Paths are built by plain
    ''' concatenation, so a trailing backslash is expected.
    ''' </summary>
    Private pStr_Dir As String = ""
    ''' <summary>
    ''' Matching 32-bit framework root, set only when the install root contains "64" and REGASM also
    ''' exists there; otherwise empty.
    ''' </summary>
    Private pStr_D32 As String = ""
    ''' <summary>
    ''' Name of the versioned subfolder under pStr_Dir where REGASM was found. ProcessFile reuses it
    ''' to build the REGASM and INSTALLUTIL paths.
    ''' </summary>
    Private pStr_Ret As String = ""
    ''' <summary>
    ''' Folder that holds GACUTIL, with no trailing backslash, so CGACUTIL adds one.
    ''' </summary>
    Private pStr_GacDir As String = ""

    ''' <summary>
    ''' Shared registry handle that IsAvailable reuses for two keys in turn.
    ''' </summary>
    Private pReg_FileKey As Microsoft.Win32.RegistryKey

    Private Const CNETKEY As String = "SOFTWARE\Microsoft\.NETFramework"
    Private Const CNET4RELKEY As String = "SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full"
    Private Const C64NETKEY As String = "SOFTWARE\Wow6432Node\Microsoft\.NETFramework"

    'This is the real string
    Private Const CINSROOT As String = "INSTALLROOT"

    Private Const CGACUTIL As String = "\GACUTIL.exe"
    Private Const CREGASM As String = "\REGASM.exe"
    Private Const CINSTALLUTIL As String = "\INSTALLUTIL.exe"

    Private Const CNETFOLDER As String = "SOFTWARE\Microsoft\.NETFramework\AssemblyFolders"
    Private Const C64NETFOLDER As String = "SOFTWARE\Wow6432Node\Microsoft\.NETFramework\AssemblyFolders"

    ''' <summary>
    ''' Product folder path relative to the prefix that GetWinDrive returns. IsGacAvailable and
    ''' CreateFenbenexNetReg both join the two.
    ''' </summary>
    Private c_sWISYSNETFOLDER As String = "Program Files\Fenbenex\Bin"

    ''' <summary>
    ''' Set this before the first IsGacAvailable call, because the GACUTIL folder is cached then.
    ''' CreateFenbenexNetReg reads the current value on every call.
    ''' </summary>
    Public Property FenbeNexNetFolder As String
        Get
            Return c_sWISYSNETFOLDER
        End Get
        Set(value As String)
            c_sWISYSNETFOLDER = value
        End Set
    End Property

    ''' <summary>
    ''' Resets both search states so that the first call to each availability check does a real
    ''' search.
    ''' </summary>
    Public Sub New()
        pInt_Found = 0
        pInt_GacFnd = 0
    End Sub

    ' *************************************************************************
    ' * Name: IsAvailable
    ' * Date: 30th June 2005
    ' *************************************************************************
    Public Function IsAvailable(ByVal vType As Integer, ByRef vResult As String) As Boolean
        Dim l_Str As String


        If pInt_Found = 0 Then
            'Set a default logic
            pInt_Found = -1


            pStr_D32 = ""
            pReg_FileKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(CNETKEY, False)

            If Not pReg_FileKey Is Nothing Then
                'The key exists so check for Env Variable
                pStr_Dir = CStr(pReg_FileKey.GetValue(CINSROOT))
                If pStr_Dir.Length > 0 Then
                    'The variable exists so look for Regasm.exe
                    pStr_Ret = Dir$(pStr_Dir & "V4*", vbDirectory)
                    If String.IsNullOrEmpty(pStr_Ret) Then
                        pStr_Ret = Dir$(pStr_Dir & "V2*", vbDirectory)
                    End If

                    ' Steps through the matches with Dir$() until one holds REGASM.exe. pStr_Ret
                    ' keeps that subfolder name, or ends empty when none match.
                    While Not String.IsNullOrEmpty(pStr_Ret)
                        If File.Exists(pStr_Dir & pStr_Ret & CREGASM) Then
                            pInt_Found = 1
                            'Store the directory for future use
                            l_Str = pStr_Dir
                            If l_Str.Contains("64") Then
                                ' Strips the last three characters and adds a backslash. For
                                ' example, "C:\Windows\Microsoft.NET\Framework64\" loses "64\" and
                                ' becomes "C:\Windows\Microsoft.NET\Framework\".
                                pStr_D32 = l_Str.Remove(l_Str.Length - 3) & "\"
                                ' The 32-bit root is kept only if the same versioned subfolder
                                ' there also holds REGASM.
                                If Not File.Exists(pStr_D32 & pStr_Ret & CREGASM) Then
                                    pStr_D32 = ""
                                End If
                            End If
                            Exit While
                        Else
                            pStr_Ret = Dir$()
                        End If
                    End While

                    If pInt_Found <> 1 Then
                        vResult = "Regasm.exe not found at " & pStr_Dir
                    End If

                    pReg_FileKey.Close()
                    ' Next checks the full v4 setup key. A missing key, a missing Release value,
                    ' or a Release below 461808 sets the v4.7.2 message. The return value depends
                    ' only on pInt_Found, so REGASM can be found while vResult still holds this
                    ' message.
                    pReg_FileKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(CNET4RELKEY, False)
                    If pReg_FileKey Is Nothing OrElse pReg_FileKey.GetValue("Release") Is Nothing Then
                        vResult = ".Net v4.7.2 Framework not registered"
                    Else
                        ' Stores the Release number in the shared DLLRegister.pNetRevision for use
                        ' elsewhere.
                        DLLRegister.pNetRevision = CInt(pReg_FileKey.GetValue("Release"))
                        If DLLRegister.pNetRevision < 461808 Then
                            vResult = ".Net v4.7.2 Framework not registered"
                        End If
                    End If
                Else
                    vResult = ".Net Framework Install Directory not registered"
                End If
            Else
                vResult = ".Net Framework not registered"
            End If
            ' Closes whichever key is still open: the v4 setup key or, on the INSTALLROOT failure
            ' path, the framework key.
            If pReg_FileKey IsNot Nothing Then pReg_FileKey.Close()
        End If

        Return (pInt_Found = 1)
    End Function

    ' *************************************************************************
    ' * Name: IsGacAvailable
    ' * Date: 30th June 2005
    ' *************************************************************************
    Public Function IsGacAvailable(ByVal vType As Integer, ByRef vResult As String) As Boolean
        Dim l_Str As String

        If pInt_GacFnd = 0 Then

            'Set a default logic
            pInt_GacFnd = -1

            'Look in local System32 Folder
            l_Str = GetWinDrive()
            If File.Exists(l_Str & c_sWISYSNETFOLDER & CGACUTIL) Then
                pStr_GacDir = (l_Str & c_sWISYSNETFOLDER)
                pInt_GacFnd = 1
            End If

            If pInt_GacFnd <> 1 Then
                ' The message shows the full path that was tested, so the missing file is easy to
                ' find.
                vResult = " Gacutil not found :" & l_Str & c_sWISYSNETFOLDER & CGACUTIL
            End If
        End If

        Return (pInt_GacFnd = 1)
    End Function

    ''' <summary>
    ''' Runs the tools for a type code: 3 reinstalls in the GAC, 4 does the GAC install and then
    ''' REGASM registration, 5 runs INSTALLUTIL, and 6 uninstalls from the GAC. Nothing runs unless
    ''' GACUTIL is available. vValidate decides whether tool output is checked and logged.
    ''' </summary>
    Public Function ProcessFile(ByVal vType As Integer, ByVal vFileName As String, ByVal vValidate As Boolean, ByRef vResult As String) As Boolean

        Dim l_FnameOut As String = ""
        Dim l_ShortName As String = ""
        Dim l_Ret As Boolean = False
        Dim l_Flg As Boolean = False
        ' Cleared so that a run with no messages returns an empty result.
        vResult = ""

        If IsGacAvailable(vType, vResult) Then
            If File.Exists(vFileName) Then
                ' Log base name is the file path minus its last three characters. For example,
                ' "C:\x\Lib.dll" becomes "C:\x\Lib.", and the suffixes below give log files such
                ' as "C:\x\Lib.GAC".
                l_FnameOut = Left(vFileName, vFileName.Length - 3)
                Try
                    'If this is for the GAC, process it
                    If vType = 3 Or vType = 4 Then

                        If vType = 3 Then
                            ' Type 3 first removes any existing GAC copy by assembly name.
                            ' "Lib.dll" (length 7, more than 4) becomes "Lib" once its
                            ' four-character extension is cut off.
                            l_ShortName = New FileInfo(vFileName).Name
                            If l_ShortName.Length > 4 Then
                                ' The uninstall result is overwritten by the install run below.
                                ' vValidate is passed as False here, so the uninstall's output is
                                ' not checked.
                                l_Ret = RunProg(pStr_GacDir & CGACUTIL, " /u " & Chr(34) & Mid(l_ShortName, 1, l_ShortName.Length - 4) & Chr(34), l_FnameOut & "UNG", 3, False, vResult)
                            End If
                        End If

                        ' "/if" is passed for both types 3 and 4, so the GAC install must succeed
                        ' before type 4 registration counts.
                        l_Ret = RunProg(pStr_GacDir & CGACUTIL, " /if " & Chr(34) & vFileName & Chr(34), l_FnameOut & "GAC", 3, vValidate, vResult)


                        ' Records the product folder in the AssemblyFolders keys after each GAC
                        ' install. Its -1 or 0 result does not change what ProcessFile returns.
                        CreateFenbenexNetReg()

                    End If


                Catch ex As Exception
                    l_Ret = False
                    vResult = ex.ToString
                End Try

                ' l_Flg holds the GAC step's result. At the end a False flag forces a False
                ' return, so type 4 fails if either the GAC step or REGASM fails.
                l_Flg = l_Ret   'Set local Return Code

                If vType = 4 Then
                    Try
                        ' REGASM steps are skipped when the install root contains "WINNT". l_Ret
                        ' then keeps the GAC result. pStr_Dir and pStr_Ret come from IsAvailable;
                        ' if it has not run, they are empty and the path is just "\REGASM.exe".
                        If InStr(UCase(pStr_Dir), "WINNT") = 0 Then
                            'Remove Interop Dll Registration as the file Shud now exist
                            RunProg(pStr_Dir & pStr_Ret & CREGASM, " /u " & Chr(34) & vFileName & Chr(34), "", vType, False, vResult)
                            ' Registers and exports a type library to the base name plus "Tlb".
                            ' Output is logged to the "TXT" file and checked for the REGASM
                            ' success line.
                            l_Ret = RunProg(pStr_Dir & pStr_Ret & CREGASM, Chr(34) & vFileName & Chr(34) & " /tlb:" & Chr(34) & l_FnameOut & "Tlb" & Chr(34), l_FnameOut & "TXT", vType, vValidate, vResult)
                            If pStr_D32.Length > 0 Then
                                ' When a 32-bit framework root was found, registration is repeated
                                ' with the 32-bit REGASM, writing "T32" and "x86" files. Its
                                ' result does not affect the return value.
                                RunProg(pStr_D32 & pStr_Ret & CREGASM, Chr(34) & vFileName & Chr(34) & " /tlb:" & Chr(34) & l_FnameOut & "T32" & Chr(34), l_FnameOut & "x86", vType, vValidate, vResult)
                            End If
                        End If
                    Catch ex As Exception
                        l_Ret = False
                        vResult = ex.ToString
                    End Try
                End If

                If vType = 5 Then
                    Try
                        ' Forces the flag to True so that only the INSTALLUTIL result decides the
                        ' return value for type 5.
                        l_Flg = True     'Set local Return Code
                        RunProg(pStr_Dir & pStr_Ret & CINSTALLUTIL, " /u " & Chr(34) & vFileName & Chr(34), "", vType, False, vResult)
                        l_Ret = RunProg(pStr_Dir & pStr_Ret & CINSTALLUTIL, Chr(34) & vFileName & Chr(34) & " /tlb:" & Chr(34) & l_FnameOut & "Tlb" & Chr(34), l_FnameOut & "TXT", vType, vValidate, vResult)
                    Catch ex As Exception
                        l_Ret = False
                        vResult = ex.ToString
                    End Try
                End If
            Else
                ' For types 3 to 5 with a missing file, l_Flg stays False, so the call returns
                ' False with this message.
                vResult = "ProcessFile:File Not Found :" & vFileName
            End If

            'Reset process
            Try
                ' Type 6 runs even when the file is missing. The full path is passed to "/u"
                ' without validation, so RunProg goes through Shell and returns True unless an
                ' exception is thrown.
                If vType = 6 Then
                    Try
                        l_Ret = RunProg(pStr_GacDir & CGACUTIL, " /u " & Chr(34) & vFileName & Chr(34), l_FnameOut, vType, False, vResult)
                    Catch ex As Exception
                        l_Ret = False
                        vResult = ex.ToString
                    End Try
                    l_Flg = l_Ret   'Set local Return Code
                End If
            Catch ex As Exception
                l_Ret = False
                vResult = ex.ToString
            End Try
        End If

        ' Any other type code leaves l_Flg False and returns False with no message.
        If l_Flg = False Then l_Ret = False

        Return l_Ret

    End Function

    ''' <summary>
    ''' Runs one tool. Without validation, it goes through Shell, waits, and reports success
    ''' whenever no exception occurs. With validation and a non-empty vOut, it redirects output,
    ''' copies every stdout line to vOut, and looks for a success line chosen by vtype.
    ''' </summary>
    Private Function RunProg(ByVal vExeName As String, ByVal vArg As String, ByVal vOut As String, ByVal vtype As Integer, ByVal vValidate As Boolean, ByRef vResult As String) As Boolean

        Dim l_Process As New System.Diagnostics.Process
        Dim l_SrO As System.IO.StreamReader
        Dim l_SwO As System.IO.StreamWriter
        Dim l_Str As String
        Dim l_IntRet As Integer = 0

        Dim l_Linecount As Integer = 0
        Dim l_Ret As Boolean = False

        Try
            If vValidate Then
                With l_Process
                    .StartInfo.FileName = vExeName
                    .StartInfo.Arguments = vArg
                    .StartInfo.UseShellExecute = False
                    ' Both streams are redirected only when there is a log file to write. With an
                    ' empty vOut, the process is waited on and counted as a success.
                    If vOut.Length > 0 Then
                        .StartInfo.RedirectStandardOutput = True
                        .StartInfo.RedirectStandardError = True
                    End If
                    .StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                    Dim l_ErrTask As System.Threading.Tasks.Task(Of String) = Nothing
                    .Start()
                    If vOut.Length > 0 Then
                        ' Stderr is read asynchronously while stdout is read line by line below.
                        ' This keeps the child from blocking on a full stderr pipe while the
                        ' parent waits on stdout.
                        l_ErrTask = .StandardError.ReadToEndAsync()
                    Else
                        .WaitForExit(-1)
                    End If


                    l_Ret = True   'Default to TRUE for validation
                    If vOut.Length > 0 Then
                        l_Ret = False   'Set a sensible default
                        l_SrO = .StandardOutput
                        If Not l_SrO Is Nothing Then
                            ' Any earlier log with the same name is replaced, not appended to.
                            If File.Exists(vOut) Then File.Delete(vOut)
                            l_SwO = File.CreateText(vOut)

                            l_Str = l_SrO.ReadLine
                            While Not l_Str Is Nothing
                                'increment linecount
                                l_Linecount += 1

                                l_SwO.WriteLine(l_Str)
                                ' REGASM success requires the exact success text on the fourth
                                ' stdout line. Any other line number or wording leaves l_Ret
                                ' False.
                                If vtype = 4 And l_Linecount = 4 Then
                                    If l_Str = "Types registered successfully" Then l_Ret = True
                                    If l_Str = "Types unregistered successfully" Then l_Ret = True
                                End If

                                If vtype = 3 Then
                                    If l_Linecount = 4 Then
                                        If l_Str = "Assembly successfully added to the cache" Then l_Ret = True
                                    End If
                                    If l_Linecount = 5 Then
                                        If InStr(l_Str, "Assembly: ") > 0 Then l_Ret = True
                                    End If
                                End If

                                If vtype = 5 Then
                                    ' For INSTALLUTIL, the completion text may appear on any line.
                                    If l_Str = "The transacted install has completed." Then l_Ret = True
                                End If

                                l_Str = l_SrO.ReadLine
                            End While

                            ' Only types 3, 4 and 5 get a failure message. Other types with a log
                            ' file fail silently with vResult unchanged.
                            If l_Ret = False Then
                                If vtype = 3 Then
                                    vResult = "GACUTIL error encountered, see file for details :" & Chr(13) & vOut
                                ElseIf vtype = 4 Then
                                    vResult = "REGASM error encountered, see file for details :" & Chr(13) & vOut
                                ElseIf vtype = 5 Then
                                    vResult = "INSTALLUTIL error encountered, see file for details :" & Chr(13) & vOut
                                End If
                            End If

                            ' Standard error is collected while standard output is read, and is
                            ' used once standard output has been read to the end. Any non-blank
                            ' error text makes the run fail and is appended to both vResult and
                            ' the log.
                            l_Str = l_ErrTask.Result
                            ' Waiting here comes after both streams are drained, so waiting cannot
                            ' block on unread output.
                            .WaitForExit(-1)
                            If l_Str IsNot Nothing AndAlso l_Str.Trim().Length > 0 Then
                                l_Ret = False
                                vResult &= Chr(13) & l_Str
                                l_SwO.WriteLine(l_Str)
                            End If

                            l_SrO.Close()
                            l_SwO.Close()
                        End If
                    End If
                    .Close()
                    .Dispose()
                End With
            Else
                ' Shell runs the command hidden and waits for it. The return is True and vResult
                ' is cleared, which also erases any message set by an earlier run in the same
                ' ProcessFile call.
                l_IntRet = Shell(vExeName & " " & vArg, AppWinStyle.Hide, True)
                vResult = ""
                l_Ret = True
            End If
        Catch ex As Exception
            ' Any exception, such as a missing executable, becomes a False return with the
            ' exception text in vResult.
            l_Ret = False
            vResult = ex.ToString
        End Try

        Return l_Ret

    End Function
    ''' <summary>
    ''' Same success rules and messages as RunProg. It waits for the process to exit before reading
    ''' stdout, then reads stderr to the end with a blocking call.
    ''' </summary>
    Private Function RunProgBAK(ByVal vExeName As String, ByVal vArg As String, ByVal vOut As String, ByVal vtype As Integer, ByVal vValidate As Boolean, ByRef vResult As String) As Boolean

        Dim l_Process As New System.Diagnostics.Process
        Dim l_SrO As System.IO.StreamReader
        Dim l_SwO As System.IO.StreamWriter
        Dim l_Str As String
        Dim l_IntRet As Integer = 0

        Dim l_Linecount As Integer = 0
        Dim l_Ret As Boolean = False

        Try
            If vValidate Then
                With l_Process
                    .StartInfo.FileName = vExeName
                    .StartInfo.Arguments = vArg
                    .StartInfo.UseShellExecute = False
                    If vOut.Length > 0 Then
                        .StartInfo.RedirectStandardOutput = True
                        .StartInfo.RedirectStandardError = True
                    End If
                    .StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                    .Start()
                    ' Output is read only after the process has exited, unlike RunProg, which
                    ' reads while the process runs.
                    .WaitForExit(-1)


                    l_Ret = True   'Default to TRUE for validation
                    If vOut.Length > 0 Then
                        l_Ret = False   'Set a sensible default
                        l_SrO = .StandardOutput
                        If Not l_SrO Is Nothing Then
                            If File.Exists(vOut) Then File.Delete(vOut)
                            l_SwO = File.CreateText(vOut)

                            l_Str = l_SrO.ReadLine
                            While Not l_Str Is Nothing
                                'increment linecount
                                l_Linecount += 1

                                l_SwO.WriteLine(l_Str)
                                If vtype = 4 And l_Linecount = 4 Then
                                    If l_Str = "Types registered successfully" Then l_Ret = True
                                    If l_Str = "Types unregistered successfully" Then l_Ret = True
                                End If

                                If vtype = 3 Then
                                    If l_Linecount = 4 Then
                                        If l_Str = "Assembly successfully added to the cache" Then l_Ret = True
                                    End If
                                    If l_Linecount = 5 Then
                                        If InStr(l_Str, "Assembly: ") > 0 Then l_Ret = True
                                    End If
                                End If

                                If vtype = 5 Then
                                    If l_Str = "The transacted install has completed." Then l_Ret = True
                                End If

                                l_Str = l_SrO.ReadLine
                            End While

                            If l_Ret = False Then
                                If vtype = 3 Then
                                    vResult = "GACUTIL error encountered, see file for details :" & Chr(13) & vOut
                                ElseIf vtype = 4 Then
                                    vResult = "REGASM error encountered, see file for details :" & Chr(13) & vOut
                                ElseIf vtype = 5 Then
                                    vResult = "INSTALLUTIL error encountered, see file for details :" & Chr(13) & vOut
                                End If
                            End If

                            ' Stderr is read synchronously after stdout is exhausted. Any
                            ' non-blank text fails the run, just as in RunProg.
                            l_Str = .StandardError.ReadToEnd
                            If l_Str IsNot Nothing AndAlso l_Str.Trim().Length > 0 Then
                                l_Ret = False
                                vResult &= Chr(13) & l_Str
                                l_SwO.WriteLine(l_Str)
                            End If

                            l_SrO.Close()
                            l_SwO.Close()
                        End If
                    End If
                    .Close()
                    .Dispose()
                End With
            Else
                l_IntRet = Shell(vExeName & " " & vArg, AppWinStyle.Hide, True)
                vResult = ""
                l_Ret = True
            End If
        Catch ex As Exception
            l_Ret = False
            vResult = ex.ToString
        End Try

        Return l_Ret

    End Function

    ''' <summary>
    ''' This points the default value of a FenbeNex subkey to the product library folder, under four
    ''' AssemblyFolders keys: native and Wow6432Node, each at the framework root and under
    ''' v2.0.50727. It returns 0 on success. Any exception, such as having no write access to HKLM,
    ''' stops at that key, leaves later keys untouched, and returns -1.
    ''' </summary>
    Public Function CreateFenbenexNetReg() As Long

        Try
            'Does the AllSystem Link Exist in the Software\MS\..\AssemblyFolders Hive ?
            Dim RegKey As Microsoft.Win32.RegistryKey
            Dim KeyValue As String
            Dim l_WindDir As String
            ' Opening with write access is what lets SetValue succeed below. A handle opened
            ' read-only would throw there and give -1.
            RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(CNETFOLDER & "\FenbeNex", True)
            If IsNothing(RegKey) Then
                ' If the parent AssemblyFolders key does not exist, OpenSubKey returns Nothing and
                ' CreateSubKey throws. The method then returns -1 before reaching the other three
                ' keys.
                RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(CNETFOLDER, True)
                ' The subkey is created through the parent and then reopened, so the writable
                ' handle used below always points at the FenbeNex key.
                RegKey.CreateSubKey("FenbeNex")
                RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(CNETFOLDER & "\FenbeNex", True)
            End If
            If Not IsNothing(RegKey) Then
                'Get and Check the existing Value against expected
                KeyValue = CStr(RegKey.GetValue(""))
                l_WindDir = GetWinDrive()
                ' Writes only when the stored path differs. The target is the GetWinDrive prefix
                ' joined to the folder field read at call time.
                If KeyValue <> l_WindDir & c_sWISYSNETFOLDER Then
                    RegKey.SetValue("", l_WindDir & c_sWISYSNETFOLDER)
                End If
                RegKey.Close()
            End If

            'Does the AllSystem Link Exist in the Software\MS\..\AssemblyFolders Hive ?

            RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\.NETFramework\v2.0.50727\AssemblyFolders\FenbeNex", True)
            If IsNothing(RegKey) Then
                ' The v2.0.50727 branch can also create the AssemblyFolders level, but it needs
                ' the v2.0.50727 key itself to exist.
                RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\.NETFramework\v2.0.50727\AssemblyFolders", True)
                If IsNothing(RegKey) Then
                    RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\.NETFramework\v2.0.50727", True)
                    RegKey.CreateSubKey("AssemblyFolders")
                    RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\.NETFramework\v2.0.50727\AssemblyFolders", True)
                End If
                RegKey.CreateSubKey("FenbeNex")
                RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\.NETFramework\v2.0.50727\AssemblyFolders\FenbeNex", True)
            End If
            If Not IsNothing(RegKey) Then
                'Get and Check the existing Value against expected
                KeyValue = CStr(RegKey.GetValue(""))
                l_WindDir = (GetWinDrive())
                If KeyValue <> l_WindDir & c_sWISYSNETFOLDER Then
                    RegKey.SetValue("", l_WindDir & c_sWISYSNETFOLDER)
                End If
                RegKey.Close()
            End If

            'Does the AllSystem Link Exist in the Software\Wow6432Node\MS\..\AssemblyFolders Hive ?
            RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(C64NETFOLDER & "\FenbeNex", True)
            If IsNothing(RegKey) Then
                RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(C64NETFOLDER, True)
                RegKey.CreateSubKey("FenbeNex")
                RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(C64NETFOLDER & "\FenbeNex", True)
            End If
            If Not IsNothing(RegKey) Then
                'Get and Check the existing Value against expected
                KeyValue = CStr(RegKey.GetValue(""))
                l_WindDir = GetWinDrive()
                If KeyValue <> l_WindDir & c_sWISYSNETFOLDER Then
                    RegKey.SetValue("", l_WindDir & c_sWISYSNETFOLDER)
                End If
                RegKey.Close()
            End If

            'Does the AllSystem Link Exist in the Software\Wow6432Node\MS\..\AssemblyFolders Hive ?
            RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Wow6432Node\Microsoft\.NETFramework\v2.0.50727\AssemblyFolders\FenbeNex", True)
            If IsNothing(RegKey) Then
                RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Wow6432Node\Microsoft\.NETFramework\v2.0.50727\AssemblyFolders", True)
                If IsNothing(RegKey) Then
                    RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Wow6432Node\Microsoft\.NETFramework\v2.0.50727", True)
                    RegKey.CreateSubKey("AssemblyFolders")
                    RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Wow6432Node\Microsoft\.NETFramework\v2.0.50727\AssemblyFolders", True)
                End If
                RegKey.CreateSubKey("FenbeNex")
                RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Wow6432Node\Microsoft\.NETFramework\v2.0.50727\AssemblyFolders\FenbeNex", True)
            End If
            If Not IsNothing(RegKey) Then
                'Get and Check the existing Value against expected
                KeyValue = CStr(RegKey.GetValue(""))
                l_WindDir = (GetWinDrive())
                If KeyValue <> l_WindDir & c_sWISYSNETFOLDER Then
                    RegKey.SetValue("", l_WindDir & c_sWISYSNETFOLDER)
                End If
                RegKey.Close()
            End If

        Catch ex As Exception
            ' Keys updated before the failure keep their new values. Nothing is rolled back.
            Return -1
        End Try

        Return 0

    End Function

End Class
