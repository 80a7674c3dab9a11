Imports System.Data.SqlClient
''' <summary>
''' Groups checks that find Macola and Progression settings through the registry and ini files, and
''' checks that open SQL Server connections to test versions and users. Most methods return 0 on
''' success and a negative code on failure, and pass a message back through the ByRef sRtnErrMsg.
''' Most also write a pass or fail line to fenbenexConnect.log in a Finally block. That line reads
''' as failed whenever sRtnErrMsg is non-blank, and only the first method clears it, so callers
''' should pass it in empty.
''' </summary>
Class cUserCheck


    ''' <summary>
    ''' Opens a connection built from sServer and sDatabase. It returns 0 if the connection reaches
    ''' the Open state, or -1 with a message otherwise. A Return inside Try still runs Finally, so
    ''' the log line written there already sees any message set in the Catch.
    ''' </summary>
    Public Function CheckDatebaseForAppRoleSecurity_noLongerUsed(ByVal sServer As String, _
                                                         ByVal sDatabase As String, _
                                                         ByRef sRtnErrMsg As String) As Integer

        'This Function tests that All users can make a Windows authenticated connection to the Macola database


        Dim iSQLErrorNum As Int32
        Dim sSQLErrorMsg As String
        Dim bWarningRaised As Boolean
        Dim sSource As String
        Dim sWarningMessage As String
        Dim sServerDefault As String
        Dim sDbName As String

        ' Cleared first because the Finally block below picks the failure or Passed log line by
        ' testing this ByRef value.
        sRtnErrMsg = ""


        Dim oConnect As New SqlConnection
        Dim sConnectionString As String = ""

        Dim oLogFile As New LogFile

        Try

            ' The connection string is built with an empty user name and password and a False
            ' flag. Every connection in this class is built with this same call shape.
            sConnectionString = BuildConnectionString(sServer, sDatabase, "", "", False)


            oConnect.ConnectionString = sConnectionString
            ' Open throws on an unreachable server or a refused login. That lands in the Catch,
            ' which adds the exception text to the message.
            oConnect.Open()
            If oConnect.State = System.Data.ConnectionState.Open Then
                Dim oCommand1 As New SqlClient.SqlCommand
                oCommand1.Connection = oConnect
                Return 0

            Else
                sRtnErrMsg = "Failed to make Windows Authenticated connection to server " & sServer & " database " & sDatabase & ".  See your system administrator"

                Return -1
            End If
        Catch ex As Exception
            sRtnErrMsg = "Failed to make Windows Authenticated connection to server " & sServer & " database " & sDatabase & ".  See your system administrator" & vbCrLf
            sRtnErrMsg = sRtnErrMsg & ex.Message
            Return -1
        Finally
            If sRtnErrMsg.Trim <> "" Then
                ' Log lines carry the prefix CheckDatebaseForAppRoleSecurity, not the method's
                ' full name, so searches of fenbenexConnect.log must use that text.
                oLogFile.WriteToLogFile("fenbenexConnect.log", "CheckDatebaseForAppRoleSecurity:" & sRtnErrMsg)
            Else
                oLogFile.WriteToLogFile("fenbenexConnect.log", "CheckDatebaseForAppRoleSecurity:Passed")
            End If
            ' The LogFile is disposed before the connection is closed. Close sits in its own Try
            ' so that an exception while closing cannot replace the return value already chosen.
            oLogFile.Dispose()
            Try
                oConnect.Close()
            Catch ex As Exception

            End Try
        End Try

    End Function

    ''' <summary>
    ''' Returns -5 when the scalar query finds no 'wisysuser' database user whose sid matches a
    ''' server login, or when anything in the Try fails. Otherwise it reaches End Function and
    ''' returns the Integer default 0. No log line is written here, and the connection is closed in
    ''' Finally on every path through the Try.
    ''' </summary>
    Public Function CheckSqlSecurity(ByVal sServer As String, _
                                        ByVal sDatabase As String, _
                                        ByRef sRtnErrMsg As String) As Integer


        Dim sSql As String
        Dim oCommand As SqlClient.SqlCommand


        Dim sConnectionString As String = ""

        sConnectionString = BuildConnectionString(sServer, sDatabase, "", "", False)

        ' Created outside the Try, so an exception from BuildConnectionString or the SqlConnection
        ' constructor reaches the caller instead of becoming -5.
        Dim oConnect As New SqlConnection(sConnectionString)

        Try


            ' The query joins the database's sysusers to the server's master.dbo.syslogins on sid.
            ' A user that exists in the database without a matching login therefore still yields
            ' no row.
            sSql = "select UID from sysusers u "
            sSql = sSql & "inner join master.dbo.syslogins l "
            sSql = sSql & "on l.sid = u.sid "
            sSql = sSql & "where u.name = 'wisysuser' "

            oCommand = New SqlClient.SqlCommand(sSql)

            oCommand.Connection = oConnect
            ' Opens only when not already open; the command shares oConnect, which the Finally
            ' closes.
            If oCommand.Connection.State <> ConnectionState.Open Then oCommand.Connection.Open()

            ' ExecuteScalar returns Nothing when no row matches, and appending "" turns that into
            ' an empty string. A missing user and a blank UID both take the -5 path.
            If CStr(oCommand.ExecuteScalar & "").Trim = "" Then
                sRtnErrMsg = "Unable to Connect to Database :" & sDatabase & vbCrLf
                sRtnErrMsg = sRtnErrMsg & "Please open FenbeNex Product Updater and click Tools -> Update FenbeNex Security"
                Return -5
            End If

        Catch ex As Exception
            ' This message carries the full ex.ToString, stack trace included, where the other
            ' methods use ex.Message.
            sRtnErrMsg = "Unable to Connect to Database :" & sDatabase & ex.ToString & vbCrLf
            sRtnErrMsg = sRtnErrMsg & "Please open FenbeNex Product Updater and click Tools -> Update FenbeNex Security"
            Return -5
        Finally
            oConnect.Close()

        End Try
    End Function

    Public Function CheckDatebaseForWinAuthConnection(ByVal sServer As String, _
                                                         ByVal sDatabase As String, _
                                                         ByRef sRtnErrMsg As String) As Integer

    End Function
    ''' <summary>
    ''' Decides the Macola version by whether a table named humres exists. If it does, the result is
    ''' VersionES with the company name from bedryf; if not, Version7x with the display_name from
    ''' compfile_sql. A failure of the 7x company query only downgrades the version to Undetermined
    ''' and still returns 0. A failure to connect or to run the humres probe returns -1 with
    ''' ex.Message.
    ''' </summary>
    Public Function CheckDatabaseVersion(ByVal sServer As String, _
                                         ByVal sDatabase As String, _
                                         ByRef eRtnVersion As TrxEnums.MacolaVersion, _
                                         ByRef sRtnCompanyName As String, _
                                         ByRef sRtnErrMsg As String) As Integer

        'This function tests the version of Macola

        Dim oConnect As New SqlConnection
        Dim sConnectionString As String = ""

        Dim oLogFile As New LogFile

        Try
            sConnectionString = BuildConnectionString(sServer, sDatabase, "", "", False)

            oConnect.ConnectionString = sConnectionString
            oConnect.Open()
            If oConnect.State = System.Data.ConnectionState.Open Then
                Dim oCommand As New SqlClient.SqlCommand
                oCommand = New SqlClient.SqlCommand
                oCommand.Connection = oConnect
                ' INFORMATION_SCHEMA.tables lists only the connected database's tables, so the
                ' ES-or-7x answer is per database. The scalar is either the table name or Nothing,
                ' and both sides are upper-cased so the stored name's case does not matter.
                oCommand.CommandText = "select table_name from INFORMATION_SCHEMA.tables where table_name = 'humres'"
                If CStr(oCommand.ExecuteScalar & "").Trim.ToUpper = "humres".ToUpper Then
                    eRtnVersion = TrxEnums.MacolaVersion.VersionES
                    ' TOP 1 returns only the first row the server yields; with no ORDER BY, the
                    ' query does not fix which bedryf row that is.
                    oCommand.CommandText = "select top 1 bedrnm as CompanyName from bedryf"
                    sRtnCompanyName = oCommand.ExecuteScalar & ""
                    sRtnCompanyName = sRtnCompanyName.Trim
                Else
                    eRtnVersion = TrxEnums.MacolaVersion.Version7x
                    ' A nested Try, so an error in this query leaves the method on its success
                    ' path with version Undetermined instead of returning -1. sRtnCompanyName then
                    ' keeps whatever value it already had.
                    Try
                        oCommand.CommandText = "select display_name from compfile_sql where comp_key_1 = 1"
                        sRtnCompanyName = oCommand.ExecuteScalar & ""
                        sRtnCompanyName = sRtnCompanyName.Trim
                    Catch ex As Exception
                        'It probably just dbnull
                        eRtnVersion = TrxEnums.MacolaVersion.Undetermined
                    End Try
                End If
                ' Reached for ES and 7x results alike, and also for Undetermined after the inner
                ' Catch.
                Return 0

            Else
                Return -1
            End If
        Catch ex As Exception
            sRtnErrMsg = ex.Message
            Return -1
        Finally
            If sRtnErrMsg.Trim <> "" Then
                oLogFile.WriteToLogFile("fenbenexConnect.log", "CheckDatabaseVersion:" & sRtnErrMsg)
            Else
                oLogFile.WriteToLogFile("fenbenexConnect.log", "CheckDatabaseVersion:Passed")
            End If
            oLogFile.Dispose()
            Try
                oConnect.Close()
            Catch ex As Exception

            End Try
        End Try
    End Function

    ''' <summary>
    ''' Looks up the trimmed sUserName in humres.usr_id through a parameter. It sets bRtnUserValid
    ''' when the returned value equals sUserName, ignoring case and surrounding spaces. Any
    ''' exception returns -1; otherwise the method reaches End Function and returns 0 whether or not
    ''' the user was found, so callers must read bRtnUserValid for the answer. bRtnUserValid is not
    ''' preset, so after an exception it keeps the caller's value.
    ''' </summary>
    Public Function CheckIfEsUser(ByVal sServer As String, _
                                   ByVal sDatabase As String, _
                                   ByVal sUserName As String, _
                                   ByRef bRtnUserValid As Boolean, _
                                   ByRef sRtnErrMsg As String) As Integer

        'This function checks the validity of an ES user and returns 0 if successful.
        'bRtnUserValid returns true if the user can make a Windows authenticated connection to SQL Server

        Dim oConnect As New SqlConnection
        Dim sConnectionString As String = ""


        Dim oLogFile As New LogFile

        Try
            sConnectionString = BuildConnectionString(sServer, sDatabase, "", "", False)

            oConnect.ConnectionString = sConnectionString
            ' No state check follows Open; a failed Open throws into the Catch, which returns -1.
            oConnect.Open()


            Dim oCommand As New SqlClient.SqlCommand
            Dim sEsUser As String
            oCommand = New SqlClient.SqlCommand
            oCommand.Connection = oConnect
            oCommand.CommandText = "select usr_id from humres where usr_id = @usr_id"
            ' The parameter carries the trimmed name, so " jdoe " matches a stored "jdoe".
            ' CheckDatabaseVersion treats a database without humres as 7x, and on such a database
            ' this query fails into the Catch.
            oCommand.Parameters.AddWithValue("@usr_id", sUserName.Trim)
            sEsUser = oCommand.ExecuteScalar & ""


            ' The code compares again itself, because the SQL match depends on the column's
            ' collation. Only an equal value after upper-casing and trimming both sides counts as
            ' valid.
            If sEsUser.Trim.ToUpper = sUserName.Trim.ToUpper Then
                bRtnUserValid = True
            Else
                bRtnUserValid = False
            End If

        Catch ex As Exception
            sRtnErrMsg = "CheckIfEsUser:" & ex.Message
            Return -1
        Finally
            If sRtnErrMsg.Trim <> "" Then
                oLogFile.WriteToLogFile("fenbenexConnect.log", "CheckIfEsUser:" & sRtnErrMsg)
            Else
                oLogFile.WriteToLogFile("fenbenexConnect.log", "CheckIfEsUser:Passed")
            End If
            oLogFile.Dispose()
            Try
                oConnect.Close()
            Catch ex As Exception

            End Try
        End Try
    End Function

    ''' <summary>
    ''' Finds the Progression screens database name in three steps. It reads the Macola root path
    ''' from the registry (LocalMachine, then CurrentUser), then the menu language from Macola7.ini,
    ''' then the DATABASE= entry under that language's section of MacSql.cfg in the root folder.
    ''' Registry failures return -1 before the logging Try begins, so only the later steps write to
    ''' fenbenexConnect.log.
    ''' </summary>
    Public Function GetScreensDatabaseName(ByVal sMacSqlPath As String, ByRef sRtnScreensDb As String, ByRef sRtnErrMsg As String) As Integer
        Dim sMacolaRoot As String = ""
        Dim oSR As IO.StreamReader
        Dim oUserProfileInfo As IO.DirectoryInfo
        Dim sWinDir As String = ""
        Dim sMacSqlCfg As String = ""
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim sLang As String = ""

        Dim oLogFile As New LogFile

        ' This function attempts to find the Screens Database
        ' Exception Strings and the associated return code define the caller flow of logic.


        'This will find the path to MacSql and open it, search for the define screens database and return it in sRtnScreens

        'Get the Macola Root path from the registry

        Try
            '
            ' Get Value of macola path from registry: 
            ' Start by checking the Local machine key
            '
            sMacolaRoot = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Macola\Versions\Progression Workflow Explorer").GetValue("Path").ToString()


            ' OpenSubKey returns Nothing when the key is missing, and GetValue returns Nothing
            ' when the value is missing. Either one makes the chained call above throw, which
            ' sends control to the CurrentUser attempt in the Catch. A key present with a blank
            ' Path does not throw, so the root stays blank and only the debug message notes it.
            If sMacolaRoot.Trim <> "" Then
                If (c_bDebugMode = True) Then
                    MsgBox("GetScreensDatabaseName:Found Macola root in reg key:LocalMachine(SOFTWARE\Macola\Versions\Progression Workflow Explorer: Path =" & sMacolaRoot)
                End If

            Else
                If (c_bDebugMode = True) Then
                    MsgBox("GetScreensDatabaseName:Failed to find Macola root in reg key:LocalMachine(SOFTWARE\Macola\Versions\Progression Workflow Explorer")
                End If
            End If

        Catch ex As Exception
            '
            ' Get Value of macola path from registry: 
            ' Now check the Current User key
            '
            Try
                ' The same lookup under CurrentUser; if it throws too, the method returns -1 with
                ' the registry error.
                sMacolaRoot = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\Macola\Versions\Progression Workflow Explorer").GetValue("Path").ToString()


                If sMacolaRoot.Trim <> "" Then
                    If (c_bDebugMode = True) Then
                        MsgBox("GetScreensDatabaseName:Found Macola root in reg key:CurrentUser(SOFTWARE\Macola\Versions\Progression Workflow Explorer: Path =" & sMacolaRoot)
                    End If

                Else
                    If (c_bDebugMode = True) Then
                        MsgBox("GetScreensDatabaseName:Failed to find Macola root in reg key:CurrentUser(SOFTWARE\Macola\Versions\Progression Workflow Explorer")
                    End If
                End If


            Catch ex_cu As Exception
                sRtnErrMsg = "Error reading Registry for SOFTWARE\Macola\Versions\Progression Workflow Explorer:" & ex_cu.Message
                Return -1
            End Try
        End Try

        Try
            ' The full Windows folder path, e.g. C:\Windows, is checked to exist before it is used
            ' to build the Macola7.ini path.
            sWinDir = New IO.DirectoryInfo(System.Environment.ExpandEnvironmentVariables("%WinDir%")).FullName

            ' does the windows file exist

            If Not New IO.DirectoryInfo(sWinDir).Exists Then
                ' This -1 is still logged, because the Return sits inside the Try whose Finally
                ' writes the log.
                sRtnErrMsg = "Windows directory could not be determined:" & sWinDir
                Return -1
            End If


            ' Look in the ProgramData\Progression\Settings directory for Macola7.ini
            Dim sMacola7IniProgramData = GetWinDrive() & "ProgramData\Progression\Settings\Macola7.ini"
            ' Now lets find the Macola7.ini file and find the language.
            If System.IO.File.Exists(sWinDir & "\Macola7.ini") Then
                ' The copy in the Windows folder wins over the ProgramData copy when both exist.
                ' GetWinDrive supplies the drive root, e.g. C:\, for the ProgramData path.
                If (c_bDebugMode = True) Then
                    MsgBox("Macola7.ini used from location:" & sWinDir & "\Macola7.ini")
                End If
                oSR = New System.IO.StreamReader(sWinDir & "\Macola7.ini")
            ElseIf (System.IO.File.Exists(sMacola7IniProgramData)) Then
                If (c_bDebugMode = True) Then
                    MsgBox("Macola7.ini used from location:" & sMacola7IniProgramData)
                End If
                oSR = New System.IO.StreamReader(sMacola7IniProgramData)
            Else
                'Macola7.ini file could not be found in standard  locations
                sRtnErrMsg = "Macola7.ini file could not be found:" & sWinDir & "\Macola7.ini"
                Return -1
            End If

            ' sMacSqlCfg holds the Macola7.ini text for now; it is overwritten with MacSql.cfg's
            ' text further down.
            sMacSqlCfg = oSR.ReadToEnd
            oSR.Close()

            ' find out which language Macola7 is using
            Dim sLanguage As String = ""
            Try
                ' Searches an upper-cased copy so the key matches in any case, but cuts the value
                ' from the original text so its case is kept. Example: "Language=Spanish" followed
                ' by CR, with "L" at 1, gives j = 17 and Mid(text, 10, 17 - 1 - 9) = "Spanish". If
                ' the key is missing, i is 0 and InStr with a start of 0 throws, so the empty
                ' Catch leaves sLanguage blank.
                i = InStr(1, UCase(sMacSqlCfg), "Language=".ToUpper)
                j = InStr(i, UCase(sMacSqlCfg), vbCr)
                ' When no CR follows the key, j becomes one past the last character, so the value
                ' runs to the end of the text.
                If j = 0 Then j = Len(sMacSqlCfg) + 1
                sLanguage = Mid(sMacSqlCfg, i + 9, j - i - 9)
            Catch ex As Exception
            End Try
            If (sLanguage.Trim = "") Then
                ' A missing or blank Language entry falls back to the ENGLISH section.
                sLanguage = "ENGLISH"
            End If


            'Open the Macola.cfg and retrieve information.
            Try
                If (c_bDebugMode = True) Then
                    MsgBox("Value 2:Getting ready to read macSQL.cfg at:" & sMacolaRoot)
                End If
                Dim oFI As New System.IO.FileInfo(sMacolaRoot & "\MacSql.cfg")
                oSR = oFI.OpenText()
                sMacSqlCfg = oSR.ReadToEnd
                ' The whole MacSql.cfg is read into memory and the reader closed before any
                ' parsing starts.
                oSR.Close()

            Catch ex As Exception
                sRtnErrMsg = "GetScreensDatabaseName:Error reading MacSql.cfg :" & ex.Message
                Return -1
            End Try

            'Extract the database from the cfg file
            Try
                ' Finds the section header, e.g. "[ENGLISH]", then the first "DATABASE=" at or
                ' after it, skipping the key's nine characters: "DATABASE=Db1" yields "Db1". The
                ' search is not bounded by the next header, so a section without the key takes a
                ' later section's value. A missing header makes i 0 and the next InStr throw,
                ' leaving sRtnScreensDb as the caller passed it.
                i = InStr(1, UCase(sMacSqlCfg), "[" & sLanguage.ToUpper & "]".ToUpper)
                i = InStr(i, UCase(sMacSqlCfg), "DATABASE=".ToUpper)
                j = InStr(i, UCase(sMacSqlCfg), vbCr)
                If j = 0 Then j = Len(sMacSqlCfg) + 1
                sRtnScreensDb = Mid(sMacSqlCfg, i + 9, j - i - 9)
            Catch ex As Exception
            End Try
            If sRtnScreensDb.Trim = "" Then
                ' The file actually read lives under the registry root; sMacSqlPath is used only
                ' in this message text.
                sRtnErrMsg = "No entry for DATABASE= found in the " & sMacSqlPath & "\MacSql.cfg file under language " & sLanguage
                Return -1
            End If


        Catch ex As Exception
            sRtnErrMsg = "Error getting Progression Screens Database:" & ex.Message
            Return -1
        Finally
            If sRtnErrMsg.Trim <> "" Then
                oLogFile.WriteToLogFile("fenbenexConnect.log", "GetScreensDatabaseName:" & sRtnErrMsg)
            Else
                oLogFile.WriteToLogFile("fenbenexConnect.log", "GetScreensDatabaseName:Passed")
            End If
            oLogFile.Dispose()
        End Try

        ' Reached only after every step succeeded; the Finally above has already logged Passed.
        Return 0
    End Function

    ''' <summary>
    ''' Takes the first three characters of the system directory, e.g. "C:\Windows\system32" gives
    ''' "C:\". The ProgramData ini paths are appended to this drive root.
    ''' </summary>
    Public Function GetWinDrive() As String
        ' Returns the d:\windows  d:\ windows part of the Window path.
        Return Mid(System.Environment.SystemDirectory, 1, 3)
    End Function

    ''' <summary>
    ''' Resolves the Macola root folder into sRtnMacSqlConfigPath. It tries the Progression Workflow
    ''' Explorer Path value first (LocalMachine, then CurrentUser), then the Progression key, and as
    ''' a last resort the folder named in vtools.ini's MENU DATA entry. A registry path must exist
    ''' as a directory or -1 is returned. Success reaches End Function and returns 0, and this
    ''' overload writes nothing to the log.
    ''' </summary>
    Public Function ReadVtoolsAndUserFile(ByRef sRtnMacSqlConfigPath As String, ByRef sRtnErrMsg As String) As Integer
        'This function obtains the information needed to either read values from the userfile (not yet implemented) or the sql security tables.
        Dim sVtools As String = ""

        Dim oRegkey As Microsoft.Win32.RegistryKey
        Dim sWindowsDir As String = ""
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim sMacolaRoot As String = ""
        Dim sVtoolsUserProfile As String = ""
        Dim sMacSqlCfg As String = ""

        Dim oSR As System.IO.StreamReader

        Try

            '
            ' Get Value of macola path from registry: 
            ' Start by checking the Local machine key
            '
            oRegkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Macola\Versions\Progression Workflow Explorer")
            ' A missing key or value throws here and falls to the CurrentUser lookup. When that
            ' also throws, -1 is returned at once, so the Progression-key fallback below is
            ' reached only when a Workflow Explorer Path value was read but is blank.
            sRtnMacSqlConfigPath = oRegkey.GetValue("Path").ToString()


            If sRtnMacSqlConfigPath.Trim <> "" Then
                If (c_bDebugMode = True) Then
                    MsgBox("ReadVtoolsAndUserFile:Found Macola root in reg key:LocalMachine(SOFTWARE\Macola\Versions\Progression Workflow Explorer: Path =" & sRtnMacSqlConfigPath)
                End If

            Else
                If (c_bDebugMode = True) Then
                    MsgBox("ReadVtoolsAndUserFile:Failed to find Macola root in reg key:LocalMachine(SOFTWARE\Macola\Versions\Progression Workflow Explorer")
                End If
            End If

        Catch ex As Exception
            '
            ' Get Value of macola path from registry: 
            ' Now check the Current User key
            '
            Try
                oRegkey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\Macola\Versions\Progression Workflow Explorer")
                sRtnMacSqlConfigPath = oRegkey.GetValue("Path").ToString()


                If sRtnMacSqlConfigPath.Trim <> "" Then
                    If (c_bDebugMode = True) Then
                        MsgBox("ReadVtoolsAndUserFile:Found Macola root in reg key:CurrentUser(SOFTWARE\Macola\Versions\Progression Workflow Explorer: Path =" & sRtnMacSqlConfigPath)
                    End If

                Else
                    If (c_bDebugMode = True) Then
                        MsgBox("ReadVtoolsAndUserFile:Failed to find Macola root in reg key:CurrentUser(SOFTWARE\Macola\Versions\Progression Workflow Explorer")
                    End If
                End If


            Catch ex_cu As Exception
                sRtnErrMsg = "Error reading Registry for SOFTWARE\Macola\Versions\Progression Workflow Explorer:" & ex_cu.Message
                Return -1
            End Try
        End Try
        '
        ' Get Value of macola path from registry: 
        ' PEW path was not found.  Try to look for Progression path
        Try

            ' Runs only when the Workflow Explorer lookups produced a blank path. The Progression
            ' key is tried in the same LocalMachine-then-CurrentUser order.
            If sRtnMacSqlConfigPath.Trim = "" Then
                Try
                    '
                    ' Get Value of macola path from registry: 
                    ' Start by checking the Local machine key
                    '
                    oRegkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Macola\Versions\Progression")
                    sRtnMacSqlConfigPath = oRegkey.GetValue("Path").ToString()


                    If sRtnMacSqlConfigPath.Trim <> "" Then
                        If (c_bDebugMode = True) Then
                            MsgBox("ReadVtoolsAndUserFile:Found Macola root in reg key:LocalMachine(SOFTWARE\Macola\Versions\Progression: Path =" & sRtnMacSqlConfigPath)
                        End If

                    Else
                        If (c_bDebugMode = True) Then
                            MsgBox("ReadVtoolsAndUserFile:Failed to find Macola root in reg key:LocalMachine(SOFTWARE\Macola\Versions\Progression")
                        End If
                    End If

                Catch ex As Exception
                    '
                    ' Get Value of macola path from registry: 
                    ' Now check the Current User key
                    '
                    Try
                        oRegkey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\Macola\Versions\Progression")
                        sRtnMacSqlConfigPath = oRegkey.GetValue("Path").ToString()


                        If sRtnMacSqlConfigPath.Trim <> "" Then
                            If (c_bDebugMode = True) Then
                                MsgBox("ReadVtoolsAndUserFile:Found Macola root in reg key:CurrentUser(SOFTWARE\Macola\Versions\Progression: Path =" & sRtnMacSqlConfigPath)
                            End If

                        Else
                            If (c_bDebugMode = True) Then
                                MsgBox("ReadVtoolsAndUserFile:Failed to find Macola root in reg key:CurrentUser(SOFTWARE\Macola\Versions\Progression")
                            End If
                        End If


                    Catch ex_cu As Exception
                        sRtnErrMsg = "Error reading Registry for SOFTWARE\Macola\Versions\Progression Workflow Explorer:" & ex_cu.Message
                        Return -1
                    End Try

                End Try
            End If

        Catch ex As Exception
            sRtnErrMsg = "Error reading Registry for SOFTWARE\Macola\Versions\Progression Workflow Explorer:" & ex.Message
            Return -1
        End Try

        ' A path from the registry is accepted only if that directory exists. vtools.ini is
        ' consulted only when no registry path was found.
        If sRtnMacSqlConfigPath.Trim <> "" Then
            If (New IO.DirectoryInfo(sRtnMacSqlConfigPath).Exists = False) Then
                If (c_bDebugMode = True) Then
                    MsgBox("Macola root directory defined in Registry does not exist:" & sRtnMacSqlConfigPath)
                End If
                sRtnErrMsg = "Macola root directory defined in Registry does not exist:" & sRtnMacSqlConfigPath
                Return -1


            End If

        Else


            Try


                ' The registry entry didn't find the path of MacSql.cfg.  Look in Vtools.ini

                Dim sVtoolsProgressData As String = GetWinDrive() & "ProgramData\Progression\Settings\vtools.ini"
                ' Check vtools.ini in progress common folder
                Dim oWindowsDirInfo As New IO.DirectoryInfo(System.Environment.ExpandEnvironmentVariables("%WinDir%"))

                ' vtools.ini is searched in this order: the per-user copy under Documents and
                ' Settings, then %WinDir%\vtools.ini, then the ProgramData settings folder. The
                ' first file that exists is read. The per-user path uses only the profile folder's
                ' name, so a profile at C:\Users\abc gives C:\Documents and
                ' Settings\abc\Windows\vtools.ini.
                Dim oUserProfileInfo As IO.DirectoryInfo = New IO.DirectoryInfo(System.Environment.ExpandEnvironmentVariables("%UserProfile%"))
                sWindowsDir = oWindowsDirInfo.FullName
                ' Try to get the path from the current user profile
                sVtoolsUserProfile = Mid(sWindowsDir, 1, 3) & "Documents and Settings\" & oUserProfileInfo.Name & "\Windows\vtools.ini"
                If System.IO.File.Exists(sVtoolsUserProfile) Then
                    If (c_bDebugMode = True) Then
                        MsgBox("vtools.ini used from location:" & sVtoolsUserProfile)
                        MsgBox("p_oUserProfile.FullName :" & oUserProfileInfo.FullName)
                    End If
                    oSR = New System.IO.StreamReader(sVtoolsUserProfile)
                Else
                    If (c_bDebugMode = True) Then
                        MsgBox("Failed to find vtools.ini in:" & sVtoolsUserProfile)
                        MsgBox("p_oUserProfile.FullName :" & oUserProfileInfo.FullName)
                    End If
                    If System.IO.File.Exists(sWindowsDir & "\vtools.ini") Then
                        If (c_bDebugMode = True) Then
                            MsgBox("vtools.ini used from location:" & sWindowsDir & "\vtools.ini")
                        End If
                        oSR = New System.IO.StreamReader(sWindowsDir & "\vtools.ini")
                    Else
                        If (c_bDebugMode = True) Then
                            MsgBox("Failed to find vtools.ini in:" & sWindowsDir & "\vtools.ini")
                        End If
                        If (System.IO.File.Exists(sVtoolsProgressData)) Then
                            If (c_bDebugMode = True) Then
                                MsgBox("vtools.ini used from location:" & sVtoolsProgressData)
                            End If
                            oSR = New System.IO.StreamReader(sVtoolsProgressData)
                        Else
                            sRtnErrMsg = "vtools.ini not found in:" & sWindowsDir & " or " & sVtoolsProgressData
                            Return -1
                        End If

                    End If
                End If

                ' ReadToEnd loads the whole ini file, and the reader is closed at once, before
                ' parsing.
                sVtools = oSR.ReadToEnd
                oSR.Close()


                'Extract MacSql.cfg Path
                Try
                    ' The needle is already upper case and the text is upper-cased, so a binary
                    ' compare still matches "Menu Data=" in any case. The value begins ten
                    ' characters after i.
                    i = InStr(1, UCase(sVtools), "MENU DATA=", vbBinaryCompare)
                    If i = 0 Then
                        sRtnErrMsg = "Error reading vtools.ini, no entry for MENU DATA found."
                        Return -1
                    End If
                    j = InStr(i, UCase(sVtools), vbCr)
                    If j = 0 Then j = Len(sVtools) + 1
                    sMacSqlCfg = Mid(sVtools, i + 10, j - i - 10)

                    ' Starting at position 4 skips the drive root's backslash, so the first
                    ' backslash found ends the top-level folder. "C:\Macola\MacSql.cfg" gives j =
                    ' 10 and a path of "C:\Macola"; deeper paths are cut to their first folder the
                    ' same way. With no backslash after the root, j is 0 and Mid with a length of
                    ' -1 throws into the Catch.
                    j = InStr(4, sMacSqlCfg, "\", vbBinaryCompare)
                    sRtnMacSqlConfigPath = Mid(sMacSqlCfg, 1, j - 1)

                    ' The derived folder is checked on disk the same way a registry path is.
                    If New IO.DirectoryInfo(sRtnMacSqlConfigPath).Exists = False Then
                        sRtnErrMsg = "Macola root directory defined in Vtools.ini does not exist:" & sRtnMacSqlConfigPath
                        Return -1

                    End If


                Catch ex As Exception
                    sRtnErrMsg = "Error getting MacSql.cfg path from vtools.ini :" & ex.Message
                    Return -1
                End Try

            Catch ex As Exception
                sRtnErrMsg = "Error reading vtools.ini :" & ex.Message
                Return -1
            End Try

        End If


    End Function
    Public Function ReadVtoolsAndUserFile(ByRef sRtnServer As String, ByRef sRtnDatabase As String, ByRef sRtnMacSqlConfigPath As String, ByRef sRtnProgUser As String, ByRef sRtnErrMsg As String) As Integer
        Dim sVtools As String = ""

        Dim oRegkey_lm As Microsoft.Win32.RegistryKey
        Dim oRegkey_current As Microsoft.Win32.RegistryKey
        Dim sWindowsDir As String = ""
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim sMacolaRoot As String = ""
        Dim sVtoolsUserProfile As String = ""
        Dim sMacSqlCfg As String = ""
        Dim sUser As String = ""

        Dim oSR As System.IO.StreamReader
        Dim oLogFile As New LogFile
        Dim sVtoolsPath As String = ""
        'This function obtains the information needed to either read values from the userfile or the sql security tables.

        If c_bDebugMode Then
            MsgBox("getting ready to read vtoolsini and user file")
        End If
        Try


            '
            ' Get Value of macola path from registry: 
            ' Start by checking the Local machine key
            '
            Try
                sMacolaRoot = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Macola\Versions\Progression Workflow Explorer").GetValue("Path").ToString()


                If sMacolaRoot.Trim <> "" Then
                    If (c_bDebugMode = True) Then
                        MsgBox("Found Macola root in reg key:LocalMachine(SOFTWARE\Macola\Versions\Progression Workflow Explorer: Path =" & sMacolaRoot)
                    End If

                Else
                    If (c_bDebugMode = True) Then
                        MsgBox("Failed to find Macola root in reg key:LocalMachine(SOFTWARE\Macola\Versions\Progression Workflow Explorer")
                    End If
                End If

            Catch ex As Exception
                '
                ' Get Value of macola path from registry: 
                ' Now check the Current User key
                '
                Try
                    sMacolaRoot = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\Macola\Versions\Progression Workflow Explorer").GetValue("Path").ToString()


                    If sMacolaRoot.Trim <> "" Then
                        If (c_bDebugMode = True) Then
                            MsgBox("Found Macola root in reg key:CurrentUser(SOFTWARE\Macola\Versions\Progression Workflow Explorer: Path =" & sMacolaRoot)
                        End If

                    Else
                        If (c_bDebugMode = True) Then
                            MsgBox("Failed to find Macola root in reg key:CurrentUser(SOFTWARE\Macola\Versions\Progression Workflow Explorer")
                        End If
                    End If


                Catch ex_cu As Exception
                    sRtnErrMsg = "Error reading Registry for SOFTWARE\Macola\Versions\Progression Workflow Explorer:" & ex_cu.Message
                    Return -1
                End Try
            End Try
            ' A blank root does not stop the method; it only shows in debug mode. The user file
            ' path built later then starts directly with "\Users\".
            If sMacolaRoot.Trim = "" Then
                If (c_bDebugMode = True) Then
                    MsgBox("Failed to find path for macola root")
                End If

            End If

            ' Now lets find the vtools.ini file and find the User

            Try


                Dim sVtoolsProgressData As String = GetWinDrive() & "ProgramData\Progression\Settings\vtools.ini"
                ' Check vtools.ini in progress common folder

                sWindowsDir = New IO.DirectoryInfo(System.Environment.ExpandEnvironmentVariables("%WinDir%")).FullName

                ' Uses the same three-location search order as the other overload. sVtoolsPath is
                ' filled for the per-user and Windows-folder copies and goes into the final log
                ' line.
                Dim oUserProfileInfo_personalsetting As New IO.DirectoryInfo(System.Environment.ExpandEnvironmentVariables("%UserProfile%"))

                ' Start by checking the customary vtools.ini.

                sVtoolsUserProfile = Mid(sWindowsDir, 1, 3) & "Documents and Settings\" & oUserProfileInfo_personalsetting.Name & "\Windows\vtools.ini"

                If System.IO.File.Exists(sVtoolsUserProfile) Then
                    If (c_bDebugMode = True) Then
                        MsgBox("vtools.ini used from location:" & sVtoolsUserProfile)
                    End If
                    sVtoolsPath = sVtoolsUserProfile
                    oSR = New System.IO.StreamReader(sVtoolsUserProfile)
                Else
                    If (c_bDebugMode = True) Then
                        MsgBox("Failed to find vtools.ini in:" & sVtoolsUserProfile)
                        MsgBox("p_oUserProfile.FullName :" & oUserProfileInfo_personalsetting.FullName)
                    End If
                    If System.IO.File.Exists(sWindowsDir & "\vtools.ini") Then


                        sVtoolsPath = sWindowsDir & "\vtools.ini"
                        If (c_bDebugMode = True) Then
                            MsgBox("vtools.ini used from location:" & sVtoolsPath)
                        End If
                        oSR = New System.IO.StreamReader(sWindowsDir & "\vtools.ini")


                    Else


                        If (c_bDebugMode = True) Then
                            MsgBox("Failed to find vtools.ini in:" & sWindowsDir & "\vtools.ini")
                        End If
                        If (System.IO.File.Exists(sVtoolsProgressData)) Then
                            If (c_bDebugMode = True) Then
                                MsgBox("vtools.ini used from location:" & sVtoolsProgressData)
                            End If

                            oSR = New System.IO.StreamReader(sVtoolsProgressData)

                        Else
                            sRtnErrMsg = "vtools.ini not found in:" & sWindowsDir & " or " & sVtoolsProgressData
                            Return -1
                        End If


                    End If
                End If

                sVtools = oSR.ReadToEnd
                oSR.Close()
                'Extract User from the cfg file
                Dim sUserFile As String
                Try
                    ' "USER=" is five characters, and exactly four characters after it are taken
                    ' as the user number. "USER=0012" gives "0012" and later the file
                    ' user0012.cfg. Characters beyond four are ignored.
                    i = InStr(1, UCase(sVtools), "USER=", vbBinaryCompare)
                    If i = 0 Then
                        sRtnErrMsg = "Error reading vtools.ini, no entry for USER found."
                        Return -1
                    End If

                    sUser = Mid(sVtools, i + 5, 4)
                Catch ex As Exception
                    sRtnErrMsg = "Error getting User number from vtools.ini :" & ex.Message
                    Return -1
                End Try

                'Extract the MacSql.cfg path from the cfg file
                Try
                    i = InStr(1, UCase(sVtools), "MENU DATA=", vbBinaryCompare)
                    If i = 0 Then
                        sRtnErrMsg = "Error reading vtools.ini, no entry for MENU DATA found."
                        Return -1
                    End If
                    ' The entry ends at the next CR, or one past the text's end when none follows.
                    j = InStr(i, UCase(sVtools), vbCr)
                    If j = 0 Then j = Len(sVtools) + 1
                    sMacSqlCfg = Mid(sVtools, i + 10, j - i - 10)

                    ' Unlike the other overload, this keeps the path up to and including "MacSql".
                    ' For "C:\Macola\MacSql.cfg", "MACSQL" starts at 11, j becomes 17, and
                    ' Mid(value, 1, 16) is "C:\Macola\MacSql". If "MACSQL" is absent, j is 0 + 6
                    ' and the first five characters are returned.
                    j = InStr(4, sMacSqlCfg.ToUpper, "MacSql".ToUpper, vbBinaryCompare)
                    j = j + 6

                    sRtnMacSqlConfigPath = Mid(sMacSqlCfg, 1, j - 1)

                Catch ex As Exception
                    sRtnErrMsg = "Error getting MacSql.cfg path from vtools.ini :" & ex.Message
                    Return -1
                End Try

                'Read the user file
                sUserFile = sMacolaRoot & "\Users\user" & sUser & ".cfg"
                Try
                    If (c_bDebugMode = True) Then
                        MsgBox("User file used:" & sUserFile)
                    End If
                    oSR = New System.IO.StreamReader(sUserFile)
                    sVtools = oSR.ReadToEnd
                    oSR.Close()
                Catch ex As Exception
                    sRtnErrMsg = "You must have Progression loaded when only using the -V7 option:" & ex.Message
                    ' The distinct -100 code marks a missing or unreadable user file, letting
                    ' callers tell this case from the -1 failures.
                    Return -100
                End Try

                'Extract server, database and login from the user file
                i = InStr(1, UCase(sVtools), "A_MSSQL_DEFAULT_CONNECTION ", vbBinaryCompare)
                If i = 0 Then
                    sRtnErrMsg = "Error reading " & sUserFile.Trim & ", no entry for A_MSSQL_DEFAULT_CONNECTION found."
                    Return -1
                End If
                j = InStr(i, UCase(sVtools), vbCr)
                If j = 0 Then j = Len(sVtools) + 1
                ' Each key is matched with its trailing space, and its full length is skipped: 27
                ' characters for "A_MSSQL_DEFAULT_CONNECTION ", 17 for "A_MSSQL_DATABASE " and 14
                ' for "A-MSSQL-LOGIN ". The value runs to the next CR or the end of the text and
                ' is not trimmed, so extra spaces stay in the returned strings.
                sRtnServer = Mid(sVtools, i + 27, j - i - 27)

                i = InStr(1, UCase(sVtools), "A_MSSQL_DATABASE ", vbBinaryCompare)
                If i = 0 Then
                    sRtnErrMsg = "Error reading " & sUserFile.Trim & ", no entry for A_MSSQL_DATABASE found."
                    Return -1
                End If
                j = InStr(i, UCase(sVtools), vbCr)
                If j = 0 Then j = Len(sVtools) + 1
                sRtnDatabase = Mid(sVtools, i + 17, j - i - 17)

                ' This key uses hyphens where the two before it use underscores.
                i = InStr(1, UCase(sVtools), "A-MSSQL-LOGIN ", vbBinaryCompare)
                If i = 0 Then
                    sRtnErrMsg = "Error reading " & sUserFile.Trim & ", no entry for A-MSSQL-LOGIN found."
                    Return -1
                End If
                j = InStr(i, UCase(sVtools), vbCr)
                If j = 0 Then j = Len(sVtools) + 1
                sRtnProgUser = Mid(sVtools, i + 14, j - i - 14)
                If (c_bDebugMode = True) Then
                    MsgBox("Getting value from A-MSSQL-LOGIN")
                End If
                If (c_bDebugMode = True) Then
                    MsgBox("value found = " & sRtnProgUser)
                End If

            Catch ex As Exception
                sRtnErrMsg = "Error getting Progression Server and Database:" & ex.Message
                Return -1
            End Try


        Catch ex As Exception
        Finally
            ' Writing sVtoolsPath next to the result shows in the log which candidate file was
            ' read.
            If sRtnErrMsg.Trim <> "" Then
                oLogFile.WriteToLogFile("fenbenexConnect.log", "ReadVtoolsAndUserFile:" & sRtnErrMsg & " " & sVtoolsPath)
            Else
                oLogFile.WriteToLogFile("fenbenexConnect.log", "ReadVtoolsAndUserFile:Passed " & sVtoolsPath)
            End If
            oLogFile.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Opens a connection to the given server and database and checks syspass_sql for a pass_user
    ''' equal to sProgressionUser, ignoring case and surrounding spaces. bRtnUserValid starts False
    ''' and is set True only on a match. A connection failure returns -1 from the first Try without
    ''' a log line, and a query failure returns -1 and is logged. Otherwise End Function returns 0
    ''' whatever the lookup found.
    ''' </summary>
    Public Function CheckIfProgressionUser(ByVal sServer As String, _
                                   ByVal sDatabase As String, _
                                   ByVal sProgressionUser As String, _
                                   ByRef bRtnUserValid As Boolean, _
                                   ByRef sRtnErrMsg As String) As Integer

        Dim oConnect As New SqlConnection
        Dim sConnectionString As String = ""
        Dim oCommand As New SqlClient.SqlCommand

        Dim oLogFile As New LogFile

        bRtnUserValid = False

        Try
            sConnectionString = BuildConnectionString(sServer, sDatabase, "", "", False)

            oConnect.ConnectionString = sConnectionString
            oConnect.Open()


            oCommand.Connection = oConnect

        Catch ex As Exception
            sRtnErrMsg = "CheckIfProgressionUser:Error setting approle security :" & ex.Message
            bRtnUserValid = False
            Return -1
        End Try


        Try

            ' Parameterized, so sProgressionUser reaches SQL Server as a value rather than being
            ' pasted into the query text.
            oCommand.CommandText = "select top 1 pass_user from syspass_sql where pass_user = @pass_user"
            ' Appending "" gives the parameter a String value even when sProgressionUser is
            ' Nothing.
            oCommand.Parameters.AddWithValue("@pass_user", sProgressionUser & "")
            ' The code compares again itself, because the WHERE match follows the column's
            ' collation; the row counts only if the returned pass_user equals the argument after
            ' upper-casing and trimming both.
            If (CStr(oCommand.ExecuteScalar & "")).ToUpper.Trim = sProgressionUser.ToUpper.Trim Then
                bRtnUserValid = True
            End If


        Catch ex As Exception
            sRtnErrMsg = "CheckIfProgressionUser:Error reading Screens database :" & ex.Message
            bRtnUserValid = False
            Return -1
        Finally
            If sRtnErrMsg.Trim <> "" Then
                oLogFile.WriteToLogFile("fenbenexConnect.log", "CheckIfProgressionUser:" & sRtnErrMsg)
            Else
                oLogFile.WriteToLogFile("fenbenexConnect.log", "CheckIfProgressionUser:Passed")
            End If
            oLogFile.Dispose()
            Try
                oConnect.Close()
            Catch ex As Exception

            End Try
        End Try


    End Function
    ''' <summary>
    ''' Performs the same user lookup as the four-argument overload, and also fetches
    ''' pass_user_password into a DataSet to compare with sProgressionPassword, ignoring case and
    ''' surrounding spaces. bRtnUserValid is True whenever a row exists, even if the password
    ''' differs, so callers need both flags. Both flags start False. Any exception returns -1 and is
    ''' logged; otherwise the method returns 0.
    ''' </summary>
    Public Function CheckIfProgressionUser(ByVal sServer As String, _
                        ByVal sDatabase As String, _
                        ByVal sProgressionUser As String, _
                        ByVal sProgressionPassword As String, _
                        ByRef bRtnUserValid As Boolean, _
                        ByRef bRtnUserPasswordValid As Boolean, _
                        ByRef sRtnErrMsg As String) As Integer

        'This function checks the ES userid and password of a PEW user.  It returns 
        '    0 if successful
        '   bRtnUserValid returns True if the user has a record in the syspass_sql file.
        '   bRtnUserPasswordValid returns true if the user's password on file matches what was passed in

        Dim oConnect As New SqlConnection
        Dim sConnectionString As String = ""


        Dim oLogFile As New LogFile

        bRtnUserValid = False
        bRtnUserPasswordValid = False

        Try
            sConnectionString = BuildConnectionString(sServer, sDatabase, "", "", False)

            oConnect.ConnectionString = sConnectionString
            oConnect.Open()


            Dim oCommand As New SqlClient.SqlCommand
            oCommand = New SqlClient.SqlCommand
            oCommand.Connection = oConnect
            oCommand.CommandText = "select top 1 pass_user, pass_user_password from syspass_sql where pass_user = @pass_user"
            oCommand.Parameters.AddWithValue("@pass_user", sProgressionUser & "")
            oCommand.Connection = oConnect
            ' Fill uses oConnect, already open, and leaves it open for the Finally to close. TOP 1
            ' limits the result to at most one row, so the loop below runs zero or one time.
            Dim oDA As New SqlClient.SqlDataAdapter
            oDA.SelectCommand = oCommand
            Dim oDs As New DataSet("Records")


            oDA.Fill(oDs)
            If oDs.Tables.Count > 0 Then
                If oDs.Tables(0).Rows.Count > 0 Then
                    For Each oRow As DataRow In oDs.Tables(0).Rows
                        ' Both sides are upper-cased and trimmed, so "Secret " and "SECRET" are
                        ' treated as the same password.
                        If (CStr(oRow("pass_user_password") & "")).ToUpper.Trim = sProgressionPassword.ToUpper.Trim Then
                            bRtnUserPasswordValid = True
                        End If
                    Next
                    ' Set after the loop because a found row alone makes the user valid; only
                    ' bRtnUserPasswordValid depends on the password compare.
                    bRtnUserValid = True
                Else
                    bRtnUserValid = False
                End If
            Else
                bRtnUserValid = False
            End If
            ' Exit Try jumps straight to the Finally. With no Return on this path, the method ends
            ' returning 0.
            Exit Try

        Catch ex As Exception
            sRtnErrMsg = "CheckIfProgressionUser:" & ex.Message
            bRtnUserValid = False
            Return -1
        Finally
            If sRtnErrMsg.Trim <> "" Then
                oLogFile.WriteToLogFile("fenbenexConnect.log", "CheckIfProgressionUser:" & sRtnErrMsg)
            Else
                oLogFile.WriteToLogFile("fenbenexConnect.log", "CheckIfProgressionUser:Passed")
            End If
            oLogFile.Dispose()
            Try
                oConnect.Close()
            Catch ex As Exception

            End Try
        End Try
    End Function


End Class
