Imports System.IO
Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports System.Text.Encoding

''' <summary>
''' Checks the client against the wsproductupdater table in MSLLOCKDB and launches the client
''' updater; every public method reports failure by returning -1 and filling its ByRef message,
''' never by throwing.
''' </summary>
Public Class ClientChecker
    Private pStr_SQL As String = ""
    Private Const CLOCKSDB = "MSLLOCKDB"
    Private bUpdate As Boolean = False
    ''' <summary>
    ''' Turns on the clipboard copy and message box for the start query in GetUpdatesCount;
    ''' FillDataSet reads its own flag on ModGlbVars, not this field.
    ''' </summary>
    Private c_bDebugMode As Boolean = False
    Dim sTargetDir As String             'Documents Path
    Dim sESServer As String = ""
    Dim sESDrive As String               'ES Drive
    Dim sESPath As String = ""               'Exact Path
    Dim sProgServer As String = ""
    Dim sProgDrive As String = ""
    Dim sProgPath As String = ""
    ''' <summary>
    ''' Passed to FillDataSet as its first-choice base folder; GetUpdatesCount sets it to "" first,
    ''' so the Exact root read from the registry is used instead.
    ''' </summary>
    Dim sPath As String = ""             'Path in database
    Dim pStr_WinDrive As String = ""
    Dim sMacVersion As String = ""

    Dim pStr_Server As String = ""
    Dim pStr_DB As String = ""
    Dim pStr_User As String = ""
    Dim pStr_Pass As String = ""
    Dim pBol_WinAuth As Boolean = True

    Private pCls_Update As Cls_Update
    ''' <summary>
    ''' Declared WithEvents so this class can handle ProcessingFile, which is raised once per file
    ''' during UpdateClient.
    ''' </summary>
    Private WithEvents pCls_Sql As Cls_SQLControl

    ''' <summary>
    ''' Takes the first three characters of the system directory, e.g. "C:\Windows\system32" gives
    ''' "C:\".
    ''' </summary>
    Public Function GetWinDrive() As String
        Return Mid(System.Environment.SystemDirectory, 1, 3)
    End Function

    ''' <summary>
    ''' Returns 0 once the process has been started and -1 if the executable is missing or fails to
    ''' start; it does not wait for the updater to finish.
    ''' </summary>
    Public Function LaunchClientUpdater(sServer As String, ByRef sRtnErrMsg As String) As Integer
        Dim sPath As String = "program files\fenbenex\bin\FenbeNexClientWorkUpd.exe"
        Dim sConnStr As String = ""

        Try
            sPath = GetWinDrive() + sPath
            ' Pooling is off, so the updater gets its own physical connection using the current
            ' Windows identity.
            sConnStr = "data source=" + sServer + ";initial catalog=" + CLOCKSDB + ";integrated security=SSPI;POOLING=FALSE"
            If Not System.IO.File.Exists(sPath) Then
                sRtnErrMsg = "LaunchClientUpdater:" + sPath + ":Not found"
                Return -1
            End If

            ' The whole connection string is handed to the updater as its command-line argument
            ' text.
            Process.Start(sPath, sConnStr)
        Catch ex As Exception
            sRtnErrMsg = "LaunchClientUpdater:" + sPath + ":" + ex.Message
            Return -1
        End Try
        Return 0
    End Function


    ''' <summary>
    ''' Runs two passes. The first queues and installs only FenbeNexClientWorkUpd.exe if it is
    ''' outdated. The second counts all other outdated items without installing them. Returns that
    ''' second count, or -1 on any failure.
    ''' </summary>
    Public Function GetUpdatesCount(sServer As String, ByRef sRtnErrMsg As String) As Integer
        Dim oUpdatesDS As New DataSet
        Dim iRowCount As Integer = 0
        Dim sConnStr As String = ""
        Dim regKey As Microsoft.Win32.RegistryKey

        sConnStr = "data source=" + sServer + ";initial catalog=" + CLOCKSDB + ";integrated security=SSPI;POOLING=FALSE"

        Try
            pCls_Update = New Cls_Update
            pCls_Sql = New Cls_SQLControl

            pCls_Update.GetSystemDate()
            pCls_Update.GetESInfo(sESServer, sESPath, sESDrive)
            pCls_Update.GetProgressionInfo(sProgServer, sProgPath, sProgDrive)
            pStr_WinDrive = pCls_Update.GetWinDrive
            ' The caller owns this writable key; it is passed to both FillDataSet calls and closed
            ' in the Finally block.
            regKey = pCls_Update.CreateFenbenexReg()
            ' Every query below needs this connection; SetSqlConn returns 0 only when the
            ' connection opened or was already open.
            If pCls_Sql.SetSqlConn(sConnStr, sRtnErrMsg) = 0 Then

                sMacVersion = ""
                ' With an empty version no release filter is added, so this selects only the
                ' updater executable's row.
                pStr_SQL = pCls_Sql.BuildSqlString(sMacVersion, "= 'FenbeNexClientWorkUpd.exe'")

                If c_bDebugMode Then
                    Clipboard.SetText(pStr_SQL)
                    MsgBox("Auto update start query=" + pStr_SQL + vbCrLf + "Select statement has been copied to your clipboard")
                End If

                oUpdatesDS = pCls_Sql.GetDataSetwConn(pStr_SQL)

                If IsNothing(oUpdatesDS) Then
                    sRtnErrMsg = "No data"
                    Return -1
                Else
                    ' Creates the CreateFiles table that FillDataSet fills and UpdateClient reads;
                    ' it must run before FillDataSet and only once for each Cls_SQLControl.
                    pCls_Sql.dataSetHead()
                    If oUpdatesDS.Tables.Count = 0 Then
                        sRtnErrMsg = "Error finding wsproductupdater table"
                        Return -1
                    End If

                    sPath = ""
                    If pCls_Sql.FillDataSet(oUpdatesDS, iRowCount, regKey, pStr_WinDrive, sPath,
                                            sESPath, sProgPath, sRtnErrMsg) = 0 Then
                        ' Downloads the queued updater file and records its version; a failure is
                        ' rethrown and ends up in the Catch as -1.
                        If iRowCount > 0 Then
                            UpdateClient()
                        End If
                    Else
                        Return -1
                    End If
                End If

                ' Second pass over every item except the updater; its result is only counted here.
                pStr_SQL = pCls_Sql.BuildSqlString(sMacVersion, "<> 'FenbeNexClientWorkUpd.exe'")

                oUpdatesDS.Clear()
                oUpdatesDS = pCls_Sql.GetDataSetwConn(pStr_SQL)

                ' Empties the queue but keeps its columns, so the items already installed in the
                ' first pass are not counted again.
                pCls_Sql.dataClear()
                If oUpdatesDS.Tables.Count = 0 Then
                    sRtnErrMsg = "Error finding wsproductupdater table"
                    Return -1
                End If

                ' FillDataSet adds to the ByRef count, so it is reset to make the return value
                ' cover only the second pass.
                iRowCount = 0
                If pCls_Sql.FillDataSet(oUpdatesDS, iRowCount, regKey, pStr_WinDrive, sPath, sESPath, sProgPath, sRtnErrMsg) = 0 Then
                Else
                    Return -1
                End If

            Else
                Return -1
            End If

            Return iRowCount

        Catch ex As Exception
            sRtnErrMsg = "GetUpdatesCount:" + ex.Message
            Return -1
        Finally
            ' Runs on every exit path, including the early Return -1 lines, so the registry key
            ' and SQL connection are always released.
            If regKey IsNot Nothing Then regKey.Close()
            If pCls_Sql IsNot Nothing Then pCls_Sql.CloseSqlConn()
        End Try
    End Function

    ''' <summary>
    ''' Turns the -1 and message from Cls_SQLControl.UpdateClient into an exception, so the caller's
    ''' Catch builds the error text.
    ''' </summary>
    Private Function UpdateClient()
        Dim ps_Err As String = ""

        If pCls_Sql.UpdateClient(pCls_Update, ps_Err) <> 0 Then Throw New Exception(ps_Err)

    End Function

    ''' <summary>
    ''' Reads the whole file with the system default ANSI code page; on error it sets ErrInfo and
    ''' returns Nothing.
    ''' </summary>
    Private Function GetFileContents(ByVal FullPath As String, Optional ByRef ErrInfo As String = "") As String
        Dim strContents As String
        Dim objReader As StreamReader

        Try
            ErrInfo = ""
            objReader = New StreamReader(FullPath, Text.Encoding.Default)
            strContents = objReader.ReadToEnd()
            objReader.Close()
            Return strContents
        Catch Ex As Exception
            ErrInfo = Ex.Message
        End Try
    End Function

End Class
''' <summary>
''' Reads local install details from the registry and the config file, opens the FenbeNex registry
''' key that stores installed versions, and writes downloaded files to disk.
''' </summary>
Class Cls_Update

    Dim pInt_Found As Integer = 0
    Dim pStr_Dir As String = ""
    Dim pStr_Ret As String = ""
    Dim pReg_FileKey As Microsoft.Win32.RegistryKey

    ''' <summary>
    ''' Exact registry locations: the server is read under HKCU Connection, and the root folder
    ''' under HKLM Paths.
    ''' </summary>
    Private Const CEXACTINFO As String = "Software\Exact\Exact for Windows\4.0\"
    Private Const CEXACTCONN As String = "Connection"   'Exact Connection Key
    Private Const CEXACTSERVER As String = "Server"     'Exact Connection Key value
    Private Const CEXACTPATHS As String = "Paths"       'Exact Paths Key                    
    Private Const CEXACTROOT As String = "Root"         'Exact Paths Key value

    ''' <summary>
    ''' Registry key whose Path value points to the folder that holds Macsql.cfg.
    ''' </summary>
    Private Const CPROGWFE As String = "SOFTWARE\Macola\Versions\Progression Workflow Explorer"
    Private Const CPROGPATH As String = "Path"
    Private Const CPROGLANG As String = "[ENGLISH]"

    Private Const CPROGCFG As String = "Macsql.cfg"

    Public Function GetWinDrive() As String
        Return Mid(System.Environment.SystemDirectory, 1, 3)
    End Function
    ''' <summary>
    ''' Keeps the current time of day but sets the date part to 1/1/1900, then adds one second; e.g.
    ''' 14:30:15 gives 1/1/1900 2:30:16 PM.
    ''' </summary>
    Public Function GetSystemDate() As Date
        'Compensate for posible server default installation date.  
        Dim dATTachdate1 As Date = Format(Now, "1/1/1900 hh:mm:ss tt")
        dATTachdate1 = DateAdd(DateInterval.Second, 1.0, dATTachdate1)
        Return dATTachdate1
    End Function

    ''' <summary>
    ''' Fills the server, root path and drive through ByRef arguments. Returns False if either
    ''' registry key is missing, because GetValue on Nothing throws into the Catch.
    ''' </summary>
    Public Function GetESInfo(ByRef vESServer As String, ByRef vESPath As String, ByRef vESDrive As String) As Boolean
        Dim regKey As Microsoft.Win32.RegistryKey

        Try
            regKey = Registry.CurrentUser.OpenSubKey(CEXACTINFO + CEXACTCONN, False)
            'If the registry entry was not found then try the 32bit version and Vice-versa
            If IsNothing(regKey) Then
                regKey = Registry.CurrentUser.OpenSubKey("Software\Wow6432Node\Exact\Exact for Windows\4.0\Connection", False)
            End If
            ' Reached with Nothing when neither the native nor the Wow6432Node key exists; the
            ' resulting exception makes the function return False.
            vESServer = CType(regKey.GetValue(CEXACTSERVER), String)
            regKey.Close()

            regKey = Registry.LocalMachine.OpenSubKey(CEXACTINFO + CEXACTPATHS, False)
            'If the registry entry was not found then try the 32bit version and Vice-versa
            If IsNothing(regKey) Then
                regKey = Registry.LocalMachine.OpenSubKey("Software\Wow6432Node\Exact\Exact for Windows\4.0\Paths", False)
            End If
            vESPath = CType(regKey.GetValue(CEXACTROOT), String)
            regKey.Close()
            ' Drive is the first three characters of the root, e.g. "D:\Exact" gives "D:\".
            vESDrive = Mid(vESPath, 1, 3)

            If IsNothing(vESPath) Then
                vESDrive = GetWinDrive()
                ' An 8-byte IntPtr means a 64-bit process, where the 32-bit Exact install is
                ' expected under Program Files (x86).
                If IntPtr.Size = 8 Then
                    vESPath = vESDrive + "Program Files (x86)\Exact Software"
                Else
                    vESPath = vESDrive + "Program Files\Exact Software"
                End If
            End If

            If Not IsNothing(vESServer) And Not IsNothing(vESPath) And Not IsNothing(vESDrive) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads the Progression folder from the registry, then takes the server name from the
    ''' [ENGLISH] section of Macsql.cfg in that folder. Any missing key, file or line end makes it
    ''' return False.
    ''' </summary>
    Public Function GetProgressionInfo(ByRef vProgServer As String, ByRef vProgPath As String, ByRef vProgDrive As String) As Boolean
        Dim pFile As String = ""
        Dim iPos As Integer = 0
        Dim iPos1 As Integer = 0
        Dim regKey As Microsoft.Win32.RegistryKey
        Dim sLine As String = ""

        Try
            pFile = System.Environment.SystemDirectory.ToString
            iPos = InStr(1, UCase(pFile), "\S")
            pFile = Mid(pFile, 1, iPos - 1)

            iPos = 0
            iPos1 = 0

            ' Opened read-only; if the key is absent, the next line throws and the function
            ' returns False.
            regKey = Registry.LocalMachine.OpenSubKey(CPROGWFE)
            vProgPath = regKey.GetValue(CPROGPATH).ToString
            regKey.Close()
            vProgDrive = Mid(vProgPath, 1, 3)

            Dim fileReader As String
            Dim sr As System.IO.StreamReader

            sr = New StreamReader(vProgPath + "\" + CPROGCFG)
            fileReader = sr.ReadToEnd
            sr.Close()
            ' Finds the first "Server=" after "[ENGLISH]". For "...[ENGLISH]\r\nServer=SQL01\r\n"
            ' the name starts 7 characters after the match and ends before the next CR, giving
            ' "SQL01". Without a CR the length becomes negative and Mid throws.
            iPos = InStr(1, fileReader, CPROGLANG)
            iPos = InStr(iPos + 1, fileReader, "Server=")
            iPos1 = InStr(iPos + 1, fileReader, vbCr)
            'The server name follows "Server=" up to the end of the line
            vProgServer = Mid(fileReader, iPos + 7, iPos1 - iPos - 7)

            If Not IsNothing(vProgServer) And Not IsNothing(vProgPath) And Not IsNothing(vProgDrive) Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the writable HKLM\SOFTWARE\FenbeNex key, creating it when it is absent. Its value
    ''' names are item codes and its data are installed file versions.
    ''' </summary>
    Public Function CreateFenbenexReg() As Microsoft.Win32.RegistryKey
        Dim regKey As Microsoft.Win32.RegistryKey

        Try
            regKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\FenbeNex", True)
            If IsNothing(regKey) Then
                regKey = Registry.LocalMachine.CreateSubKey("SOFTWARE\FenbeNex")
            End If
        Catch ex As Exception
            ' If opening failed, for example for lack of rights, creation is tried once more; an
            ' exception from here goes to the caller.
            regKey = Registry.LocalMachine.CreateSubKey("SOFTWARE\FenbeNex")
        End Try

        Return regKey
    End Function
    ''' <summary>
    ''' Writes the bytes to the given full file path and returns 0; errors are thrown, not returned.
    ''' </summary>
    Public Function CreateFile(ByVal sTargetDir As String, ByVal sAttachment() As Byte) As Long
        Dim oFileStream As FileStream
        If sAttachment Is Nothing Then Throw New ArgumentNullException("sAttachment")
        ' FileMode.Create truncates an existing file, so the previous version is fully replaced.
        oFileStream = New FileStream(sTargetDir, FileMode.Create, FileAccess.Write)
        Try
            oFileStream.Write(sAttachment, 0, sAttachment.Length)
            oFileStream.Flush()
        Finally
            oFileStream.Close()
        End Try
        Return 0
    End Function

    Public Sub New()
        pInt_Found = 0
    End Sub
End Class

''' <summary>
''' Holds one SQL connection and one reusable command, plus the CreateFiles queue of items found to
''' be outdated; it raises ProcessingFile for each file it installs.
''' </summary>
Class Cls_SQLControl

    ''' <summary>
    ''' Queue shared by dataSetHead, FillDataSet, dataClear and UpdateClient; all of them use
    ''' Tables(0).
    ''' </summary>
    Dim dsFiles As DataSet
    Dim sAttachDate As String

    Private pCls_Conn As SqlConnection
    Private pCls_Cmd As SqlCommand
    ''' <summary>
    ''' True only after a successful SetSqlConn; GetDataSetwConn and GetAttachment do nothing
    ''' without it.
    ''' </summary>
    Private cBol_Conn As Boolean = False

    ''' <summary>
    ''' Returns Nothing when not connected; otherwise it runs the SQL on the shared command and
    ''' returns a new DataSet.
    ''' </summary>
    Public Function GetDataSetwConn(ByVal sSQL As String) As DataSet
        Dim oDtAdp As New SqlDataAdapter
        Dim oDTSet As DataSet

        If cBol_Conn Then
            pCls_Cmd.CommandText = sSQL
            oDtAdp.SelectCommand = pCls_Cmd
            oDTSet = New DataSet
            ' Fill opens no connection of its own here, because the command's connection is
            ' already open.
            oDtAdp.Fill(oDTSet)

            Return oDTSet
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Uses Windows authentication when vWinAuth is set, otherwise SQL login with vUser and vPass;
    ''' then connects via SetSqlConn.
    ''' </summary>
    Public Function SetSqlConnwDB(ByVal vServer As String, ByVal vCatalog As String, ByVal vUser As String, ByVal vPass As String,
                                  ByVal vWinAuth As Boolean, ByRef sRtnErrMsg As String) As Integer
        Dim vConnStr As String = ""

        If vWinAuth Then
            vConnStr = "data source=" + vServer + ";initial catalog=" + vCatalog + ";integrated security=SSPI;POOLING=FALSE"
        Else
            vConnStr = "data source=" + vServer + ";initial catalog=" + vCatalog + ";User ID=" + vUser + ";Password=" + vPass + ";POOLING=FALSE"
        End If

        Return (SetSqlConn(vConnStr, sRtnErrMsg))
    End Function

    ''' <summary>
    ''' Returns 0 on success by default, since there is no Return on that path. Once connected,
    ''' later calls ignore vConnStr and keep the existing connection.
    ''' </summary>
    Public Function SetSqlConn(ByVal vConnStr As String, ByRef sRtnErrMsg As String) As Integer
        Try
            ' The command is created once and reused by every query, so its parameters persist
            ' until cleared.
            If Not cBol_Conn Then
                pCls_Conn.ConnectionString = vConnStr
                pCls_Conn.Open()
                pCls_Cmd = pCls_Conn.CreateCommand()
                pCls_Cmd.Connection = pCls_Conn
            End If
            cBol_Conn = True
        Catch ex As Exception
            cBol_Conn = False
            sRtnErrMsg = ex.Message
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Returns the connection flag after closing: False after a normal close or a SqlException,
    ''' unchanged after any other exception.
    ''' </summary>
    Public Function CloseSqlConn() As Boolean
        Try
            If cBol_Conn AndAlso pCls_Conn.State = ConnectionState.Open Then
                pCls_Conn.Close()
            End If
            cBol_Conn = False
            Exit Function
        Catch SqlEx As SqlException
            cBol_Conn = False
            Exit Function
        Catch ex As Exception
            Exit Function
        Finally
            ' Assigning the function name in Finally sets the return value that the Exit Function
            ' lines leave with.
            CloseSqlConn = cBol_Conn
        End Try
    End Function

    ''' <summary>
    ''' Returns 0 with oAttachment unchanged when not connected, and 0 after a successful fetch. A
    ''' query error returns -1.
    ''' </summary>
    Public Function GetAttachment(ByVal sSQL As String, ByRef oAttachment() As Byte, ByRef sRtnErrMsg As String) As Integer
        Try
            If cBol_Conn Then
                pCls_Cmd.CommandText = sSQL
                ' The scalar object is converted to a byte array; a missing row yields Nothing,
                ' which CreateFile rejects with ArgumentNullException.
                oAttachment = pCls_Cmd.ExecuteScalar()
            End If
        Catch ex As Exception
            sRtnErrMsg = "GetAttachment:" + ex.Message
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Selects rows with filetype 'w' or '6', optionally filtered by release and by an itemcode
    ''' condition. E.g. ("", "= 'X'") gives "... where (filetype = 'w' or filetype = '6') and
    ''' itemcode = 'X' order by itemcode".
    ''' </summary>
    Public Function BuildSqlString(ByVal vVersion As String, Optional ByVal vExclude As String = "") As String
        Dim sSQL As String = ""
        sSQL = "select itemcode,fileversion,targetdir,register from wsproductupdater" + _
                " where (filetype = 'w' or filetype = '6') "
        ' Only "ES" and "Progression" add a release filter; any other value adds none.
        If vVersion.Length > 0 Then
            If vVersion = "ES" Then
                sSQL += "and release = 'ES' "
            ElseIf vVersion = "Progression" Then
                sSQL += "and release = 'Prog' "
            End If
        End If
        ' vExclude is appended verbatim, so it must be a complete comparison such as "<> 'name'".
        If vExclude.Length > 0 Then
            sSQL += "and itemcode " + vExclude
        End If
        sSQL += " order by itemcode"

        Return sSQL
    End Function

    ''' <summary>
    ''' Removes rows only; the CreateFiles table and its columns stay, so dataSetHead must not be
    ''' called again on this instance.
    ''' </summary>
    Public Function dataClear() As Long
        dsFiles.Clear()
        Return 0
    End Function

    ''' <summary>
    ''' Adding a second table with the same name would throw, so this runs once per instance.
    ''' </summary>
    Public Function dataSetHead() As Long
        dsFiles.Tables.Add("CreateFiles")
        dsFiles.Tables(0).Columns.Add("itemcode")
        dsFiles.Tables(0).Columns.Add("targetdir")
        dsFiles.Tables(0).Columns.Add("fileversion")
        dsFiles.Tables(0).Columns.Add("register")
        Return 0
    End Function

    ''' <summary>
    ''' For each row of vDataSet.Tables(0), compares the version stored in the registry under the
    ''' item code with fileversion and checks that the file exists. Outdated rows are queued with
    ''' their resolved folder, and vCount rises by one for each. Returns 0, or -1 on any error.
    ''' </summary>
    Public Function FillDataSet(ByRef vDataSet As DataSet, ByRef vCount As Integer, ByVal vreg As Microsoft.Win32.RegistryKey,
                                ByVal vWinDrive As String, ByVal vPath As String, ByVal vESPath As String, ByVal vProgPath As String,
                                ByRef sRtnErrMsg As String) As Integer
        Dim ii As DataRow
        Dim jj As DataRow
        Dim sRegDate As String = ""
        Dim sDir As String = ""
        Dim sGDir As String = ""
        Dim dAttachDate As Date
        Dim bNeedsUpdated As Boolean = False

        Try
            ' Base folder order: vPath, then the Exact root, then the Progression path.
            If vPath.Length > 0 Then
                sGDir = vPath
            ElseIf vESPath.Length > 0 Then
                sGDir = vESPath
            Else
                sGDir = vProgPath
            End If

            If ModGlbVars.c_bDebugMode Then
                MsgBox("Number of rows returned from updater query=" + vDataSet.Tables(0).Rows.Count.ToString)
            End If

            For Each ii In vDataSet.Tables(0).Rows
                ' A missing registry value comes back as Nothing, which compares equal to "" and
                ' so takes the midnight sentinel branch.
                sRegDate = vreg.GetValue(Trim(ii("itemcode")))
                If sRegDate <> "" Then
                    dAttachDate = CType(sRegDate, DateTime)
                Else
                    dAttachDate = CType("#12:00:00 AM#", DateTime)
                End If

                ' A null targetdir gives "" here, as does an empty one, so both use the base
                ' folder.
                If ii("targetdir").ToString = DBNull.Value.ToString Then
                    sDir = sGDir
                ElseIf Left(ii("targetdir"), 2) = "\\" Then
                    sDir = vWinDrive + Right(ii("targetdir"), Len(ii("targetdir")) - 2)
                Else
                    ' A relative folder goes under the base, e.g. "bin" gives base + "\bin"; one
                    ' starting with a single "\" is used as is.
                    If ii("targetdir") <> "" And Mid(ii("targetdir"), 1, 1) <> "\" Then
                        sDir = sGDir + "\" & ii("targetdir")
                    Else
                        sDir = ii("targetdir")
                    End If
                End If
                sDir = sDir.Trim
                bNeedsUpdated = False

                ' The sentinel means the item was never recorded, so it is always queued;
                ' otherwise it is current only if the dates match and the file exists.
                If dAttachDate <> CType("#12:00:00 AM#", DateTime) Then
                    'Determine if the file should be out of date.  The register date is birthdate of the file and must match
                    'the date in the update table.  We will need to confirm if only the updater table is to be used or
                    'rely on file comparison as well.
                    If CDate(ii("fileversion")) = dAttachDate And System.IO.File.Exists(sDir + "\" + ii("itemcode").ToString.Trim) Then
                    Else
                        If ModGlbVars.c_bDebugMode Then
                            MsgBox("This item needs updated:" + ii("itemcode").ToString.Trim + " dAttachDate=" + dAttachDate.ToString)
                        End If
                        bNeedsUpdated = True
                    End If
                Else
                    If ModGlbVars.c_bDebugMode Then
                        MsgBox("This item needs updated:" + ii("itemcode").ToString.Trim + " dAttachDate=" + dAttachDate.ToString)
                    End If
                    bNeedsUpdated = True
                End If

                If bNeedsUpdated Then
                    vCount += 1
                    jj = dsFiles.Tables(0).NewRow()

                    ' Codes are stored trimmed so that UpdateClient builds file names and registry
                    ' value names without padding.
                    jj.Item("itemcode") = IIf(Trim(ii("itemcode").ToString) = "", "", Trim(ii("itemcode")))
                    jj.Item("targetdir") = sDir
                    jj.Item("fileversion") = ii("fileversion")
                    jj.Item("register") = ii("register")
                    dsFiles.Tables(0).Rows.Add(jj)
                End If
            Next
        Catch ex As Exception
            sRtnErrMsg = "FillDataSet:" + ex.Message
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' For each queued row, fetches the attachment by item code, creates the folder, writes the
    ''' file, and then records fileversion in the registry. The first failure stops the loop with
    ''' -1; items already done keep their entries.
    ''' </summary>
    Public Function UpdateClient(ByRef vCls_Update As Cls_Update, ByRef sRtnErrMsg As String) As Integer
        Dim pCls_Sql As String = ""
        Dim rowData As DataSet = New DataSet
        Dim oAttachment() As Byte
        Dim regKey As Microsoft.Win32.RegistryKey

        Try
            Dim ii As DataRow
            ' Writable key; if it does not exist, SetValue throws and the method returns -1.
            regKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\FenbeNex", True)

            For Each ii In dsFiles.Tables(0).Rows
                'Notify of file
                RaiseEvent ProcessingFile(ii("itemcode"))

                'Get Attachment
                pCls_Sql = "select attachment from wsproductupdater where itemcode = @itemcode and (filetype = 'w' or filetype = '6') "
                ' Parameters are cleared each time because the shared command keeps them from the
                ' previous item.
                If pCls_Cmd IsNot Nothing Then
                    pCls_Cmd.Parameters.Clear()
                    pCls_Cmd.Parameters.AddWithValue("@itemcode", ii("itemcode").ToString)
                End If

                If GetAttachment(pCls_Sql, oAttachment, sRtnErrMsg) = 0 Then
                Else
                    Return -1
                End If

                'Test for existing directory
                If Not Directory.Exists(ii("targetdir").ToString.Trim) Then
                    ' Creates any missing parent folders as well.
                    System.IO.Directory.CreateDirectory(ii("targetdir").ToString.Trim)
                End If

                'Update File with Attachment
                If vCls_Update.CreateFile(ii("targetdir").ToString.Trim + "\" + ii("itemcode").ToString.Trim, oAttachment) = 0 Then

                Else

                End If

                ' Written only after CreateFile returned without throwing, so the next FillDataSet
                ' treats this item as current.
                regKey.SetValue(ii("itemcode"), ii("fileversion"))
            Next
            Return 0
        Catch ex As Exception
            sRtnErrMsg = "UpdateClient:" + ex.Message
            Return -1
        Finally
            If regKey IsNot Nothing Then regKey.Close()
        End Try
    End Function

    ''' <summary>
    ''' Only the connection object is created here; SetSqlConn must still be called before any
    ''' query.
    ''' </summary>
    Public Sub New()
        dsFiles = New DataSet
        cBol_Conn = False
        pCls_Conn = New SqlConnection
    End Sub

    ''' <summary>
    ''' Raised with the item code before each file is fetched and written.
    ''' </summary>
    Event ProcessingFile(ByVal vFile As String)

End Class
