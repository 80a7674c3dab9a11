' Builds the list of items an update run must install by comparing an attachment list against a
' local record of what is already installed. CheckForFiles first saves the contract, company and
' release fields to the settings XML and reloads the local Files.xml record. It then rebuilds
' empty tables for files, runtimes, cleanup items and shortcuts. Next it fetches the attachment
' list from a local install XML, the live server or a dated backup, and checks the returned
' contract status. Finally it walks each attachment row and hands it to AddRowToList,
' AddRuntimeToList, AddShortcutToList or AddCleanupToList. Every failure path shows a message box,
' reports progress -1 through bwCheckFiles and returns False.
Option Strict Off
Option Explicit On

Imports System.IO
Imports Microsoft.Win32
Imports System.Net
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Diagnostics
Imports System.Reflection

Imports System.Web
Imports System.Web.Services.Protocols

Imports Microsoft.VisualBasic.Logging

Imports DevExpress.XtraEditors
Imports ralvaRix.com.fenbenex.updater
Imports Microsoft.VisualBasic
Imports System.Globalization


Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' vForce bypasses the up-to-date test for ordinary files. vCDType picks the source and the
    ''' walk: 1 reads a local XML and filters the rows, 0 asks the server and filters the rows, and
    ''' 2 or 3 queue every row unfiltered from whatever m_dsAttachments the server call returned.
    ''' The result is True unless a check, a lookup or an exception stops the run.
    ''' </summary>
    Public Function CheckForFiles(ByVal vForce As Boolean, ByVal vCDType As Integer) As Boolean

        ' pStr_Drive is filled here, outside the Try, so it is set even if the settings step below
        ' fails.
        pStr_Drive = GetWinDrive()

        ' bGetList is the only value returned. It is left False by each early exit and set True
        ' once the list-building Try starts.
        Dim bGetList As Boolean

        Dim sFilePath As String = ""
        Dim sTargID As String = String.Empty
        Dim drFile As DataRow

        Dim cUserName As String
        cUserName = Environment.UserName

        Dim cWinDrv As String = String.Empty

        ' sStep records how far the settings phase got, so the first error message can show the
        ' failing step.
        Dim sStep As String = String.Empty
        Try

            sStep = "1"
            cWinDrv = GetWinDrive()

            sStep = "1.1"

            ' These trimmed copies are not used again. The settings row below stores the untrimmed
            ' text box values.
            Dim sCompany As String = txtCompany.Text.Trim()
            Dim sContract As String = txtContract.Text().Trim()
            Dim sProdRel As String = txtRelease.Text().Trim()

            ' Row 0 of MainSettings must already exist, because these assignments index it
            ' directly. The three text box values are stored so the next run can restore them.
            dsSettings.Tables("MainSettings").Rows(0)("contract") = txtContract.Text
            dsSettings.Tables("MainSettings").Rows(0)("company") = txtCompany.Text
            dsSettings.Tables("MainSettings").Rows(0)("release") = txtRelease.Text

            ' The install directory is cleared and GAC validation switched off before the settings
            ' are written, so the saved file always carries these values after a check.
            dsSettings.Tables("MainSettings").Rows(0)("InstallDir") = ""
            dsSettings.Tables("MainSettings").Rows(0)("Version") = g_iVerNum
            dsSettings.Tables("MainSettings").Rows(0)("UpdValidateGac") = False

            sStep = "1.2"

            ' Settings are persisted to disk before any network call, so they survive even if the
            ' server check fails.
            dsSettings.WriteXml(g_sAppDataXML)

            sStep = "1.3"

            g_sFileDataXML = g_sAppDataDir + "\Files.xml"

            sStep = "1.4"

            ' InitializeFileSettings runs before the optional ReadXml, so dsFiles is prepared even
            ' when Files.xml does not exist yet.
            InitializeFileSettings()

            sStep = "1.5"

            ' Files.xml holds one record per installed item with its AttachmentDateTime. When the
            ' file is absent, every lookup later finds no record and each item is treated as never
            ' installed.
            If System.IO.File.Exists(g_sAppDataDir + "\Files.xml") Then

                sStep = "1.5.1"
                dsFiles.ReadXml(g_sFileDataXML)
            End If

        Catch ex As Exception

            ' In the settings phase the error text includes sStep and the stack trace, then the
            ' method returns False without contacting the server.
            XtraMessageBox.Show(Me, "Check For Files (" + sStep + "): " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            bGetList = False
            bwCheckFiles.ReportProgress(-1, "Class: " & Me.GetType.Name & " Method: " & MethodBase.GetCurrentMethod().ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Error Point: (" & sStep & ")" & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString)

            Return bGetList
        End Try

        ' The updater client, shell and network helpers are created here. Only webUpd is used
        ' later in this method.
        Dim webUpd As New ProductUpdater()
        Dim cPath As String = ""
        Dim scoData(0) As String
        Dim sAttachDate As String = ""

        Dim sItemVer As String = ""
        Dim sFileName As String = ""
        Dim bAlterData As Boolean = True

        Dim bScan As Boolean = False
        Dim bSupInst As Boolean = False

        Dim oNet As New Cls_NetCom
        Dim pShell As New Cls_Shell
        Dim intExit As Integer = 0
        Dim sMsg As String = ""
        Dim sReadAttachDate As DateTime
        Dim boolCreate As Boolean

        ReDim m_aCompany(0)

        Try

            ' From here on bGetList stays True unless a branch below clears it.
            bGetList = True
            bSQL = False

            ' Each result DataSet is disposed and replaced when it already has tables. Adding a
            ' second table with the same name to a DataSet throws, so without the reset a second
            ' call would fail here.
            If dsFilesToUpdate.Tables.Count > 0 Then dsFilesToUpdate.Dispose() : dsFilesToUpdate = New DataSet

            dsFilesToUpdate.Tables.Add("FilesToUpdate")

            With dsFilesToUpdate.Tables(0).Columns

                .Add("icon", GetType(Image))
                .Add("itemcode")
                .Add("size")
                .Add("ver")
                .Add("date")
                .Add("description")
                .Add("status")
                .Add("update")
                .Add("vers")
                .Add("bytesize")
                .Add("isSet")

            End With

            ' dsRuntimes, dsCleanup and dsShortcuts share one column layout. It adds item,
            ' register, target and release columns to the icon, size, version and status columns
            ' of the files table.
            If dsRuntimes.Tables.Count > 0 Then dsRuntimes.Dispose() : dsRuntimes = New DataSet

            dsRuntimes.Tables.Add("FilesToUpdate")

            With dsRuntimes.Tables(0).Columns

                .Add("icon", GetType(Image))
                .Add("item")
                .Add("itemcode")
                .Add("size")
                .Add("ver")
                .Add("date")
                .Add("description")
                .Add("status")
                .Add("update")
                .Add("vers")
                .Add("bytesize")
                .Add("isSet")
                .Add("register")
                .Add("targetdir")
                .Add("filetype")
                .Add("filelocation")
                .Add("productrelease")
                .Add("contract")
                .Add("attachmentdatetime")
                .Add("version")
                .Add("itemver")
                .Add("targetdirprogression")

            End With

            ' The cleanup table is named FilesToUpdate like the others, so code that reads it by
            ' name must use that name.
            If dsCleanup.Tables.Count > 0 Then dsCleanup.Dispose() : dsCleanup = New DataSet

            dsCleanup.Tables.Add("FilesToUpdate")

            With dsCleanup.Tables(0).Columns

                .Add("icon", GetType(Image))
                .Add("item")
                .Add("itemcode")
                .Add("size")
                .Add("ver")
                .Add("date")
                .Add("description")
                .Add("status")
                .Add("update")
                .Add("vers")
                .Add("bytesize")
                .Add("isSet")
                .Add("register")
                .Add("targetdir")
                .Add("filetype")
                .Add("filelocation")
                .Add("productrelease")
                .Add("contract")
                .Add("attachmentdatetime")
                .Add("version")
                .Add("itemver")
                .Add("targetdirprogression")
            End With

            ' Unlike the other three, this DataSet names its table Shortcuts.
            If dsShortcuts.Tables.Count > 0 Then dsShortcuts.Dispose() : dsShortcuts = New DataSet

            dsShortcuts.Tables.Add("Shortcuts")

            With dsShortcuts.Tables(0).Columns

                .Add("icon", GetType(Image))
                .Add("item")
                .Add("itemcode")
                .Add("size")
                .Add("ver")
                .Add("date")
                .Add("description")
                .Add("status")
                .Add("update")
                .Add("vers")
                .Add("bytesize")
                .Add("isSet")
                .Add("register")
                .Add("targetdir")
                .Add("filetype")
                .Add("filelocation")
                .Add("productrelease")
                .Add("contract")
                .Add("attachmentdatetime")
                .Add("version")
                .Add("itemver")
                .Add("targetdirprogression")
            End With

            Dim cProx As WebProxy
            Dim sServerMsg As String
            Dim cChkAdd As String
            Dim nRet As Integer
            Dim aRet As Integer
            Dim iResults As Integer
            Dim cCred As NetworkCredential

            ' A proxy is configured only when an address is set. With no address, webUpd keeps its
            ' default proxy and timeout.
            If g_sProxyAddress = "" Then
            Else

                ' The address and port are joined as address:port. An empty port leaves the
                ' address unchanged, for example A and P give A:P, and A with no port gives A.
                If g_sProxyPort = "" Then
                    cChkAdd = g_sProxyAddress
                Else
                    cChkAdd = g_sProxyAddress + ":" + g_sProxyPort
                End If

                cProx = New WebProxy(cChkAdd, g_bByPassLocal)


                ' Credentials are attached only when the settings say the proxy needs a user and
                ' password. Otherwise the proxy is used without them.
                If g_bUserPassRequired Then

                    cCred = New NetworkCredential(g_sProxyUser, g_sProxyPassword)

                    cProx.Credentials = cCred

                End If

                webUpd.Proxy = cProx
                ' The timeout is raised only on the proxy path. Direct connections keep the client
                ' default.
                webUpd.Timeout = 300000
            End If
            sServerMsg = ""
            nRet = 0


            ' Type 1 reads the list from the install XML under pStr_CDOUT and clears sServerMsg,
            ' so the contract-status checks below are skipped for it.
            If vCDType = 1 Then
                m_dsAttachments = New DataSet
                m_dsAttachments.ReadXml(pStr_CDOUT & "\FenbenexInstall.Xml")

                sServerMsg = ""
            Else
                ' The company name passes through SQL_Str before being sent to the server, while
                ' contract and release are sent as typed.
                Dim cCompany As String = SQL_Str(txtCompany.Text)

                ' A dBackupDate equal to the default midnight value means no backup was chosen, so
                ' the current server list is requested. Any other date fetches the list as it
                ' stood on that backup.
                If System.DateTime.Compare(dBackupDate, CDate("#12:00:00 AM#")) = 0 Then
                    Dim machineName As String = String.Empty
                    Dim machineVersion As String = String.Empty

                    ' The host name and server build number are sent with the request along with
                    ' the contract, release and company.
                    machineName = System.Net.Dns.GetHostName
                    machineVersion = GetServerBuildNumber()

                    m_dsAttachments = webUpd.GetServerFileListwCheckEnhancedVersion3(txtContract.Text(), txtRelease.Text(),
                                                                               cCompany, sUpdaterGUID, sServerMsg, EnhancedFeedback(Me.ProductVersion), "", machineName,
                                                                               machineVersion, nRet)

                    ' The update URL is the GUID the server call leaves in sUpdaterGUID, wrapped
                    ' in braces.
                    g_sUpdateURL = "{" & sUpdaterGUID & "}"

                    ' A non-zero nRet means sServerMsg holds the server's error text instead of a
                    ' date.
                    If (nRet <> 0) Then

                        XtraMessageBox.Show(sServerMsg, "FenbeNex Product Updater", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        bGetList = False
                        bwCheckFiles.ReportProgress(-1, "")
                        Return bGetList

                    End If

                Else

                    m_dsAttachments = webUpd.GetServerFileListFromBackup(txtContract.Text(), txtRelease.Text(), cCompany, dBackupDate, sServerMsg)
                    ' For backups the URL key is the contract with colons turned into dashes, plus
                    ' the long date form. For example, contract A:B becomes {A-B}/ followed by the
                    ' backup date.
                    g_sUpdateURL = "{" & txtContract.Text.Replace(":", "-") & "}/" & dBackupDate.ToLongDateString

                End If

            End If

            ' A non-empty sServerMsg is the contract status. A leading "Y" is a rejection;
            ' otherwise it must be a date followed by a "12:00..." time.
            If (sServerMsg <> "") Then

                ' Only the first character is tested, so any message starting with Y is refused
                ' before date parsing is tried.
                If (Mid(sServerMsg, 1, 1) = "Y") Then

                    XtraMessageBox.Show(Me, sServerMsg & vbCr & vbCr & "Make sure the company name is spelled exactly as it was sent to you." & vbCr & vbCr & "Please contact the FenbeNex sales office if you are having difficulties.", "FenbeNex Product Updater", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    bGetList = False
                    bwCheckFiles.ReportProgress(-1, "")
                    Return bGetList

                End If

                Dim iTimePos As Short = 0
                ' InStr is one-based and returns 0 when the text is missing. A message without the
                ' time part is shown as a server error.
                iTimePos = InStr(sServerMsg, "12:00")

                If iTimePos = 0 Then

                    XtraMessageBox.Show(Me, "Error on the FenbeNex Server" & vbCr & vbCr & sServerMsg & vbCrLf & vbCrLf & "Please contact FenbeNex support.", "FenbeNex Product Updater", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    bGetList = False
                    bwCheckFiles.ReportProgress(-1, "")
                    Return bGetList

                End If

                ' The date is taken as everything before the space that precedes the time. For a
                ' ten-character M/d/yyyy date the time starts at position 12, so Mid keeps
                ' characters 1 to 10. With a one-digit month and day the date has eight
                ' characters, the time starts at 10 and characters 1 to 8 are kept.
                sServerMsg = Mid(sServerMsg, 1, iTimePos - 2)

                ' ParseExact with the invariant culture accepts only month/day/year order, so a
                ' differently formatted date throws and is caught by the outer handler.
                Dim strDate As DateTime = DateTime.ParseExact(sServerMsg, "M/d/yyyy", CultureInfo.InvariantCulture)

                ' A contract date earlier than today stops the run. A contract ending today still
                ' passes.
                If strDate < Today Then

                    XtraMessageBox.Show(Me, "Contract " & txtContract.Text & " has become inactive - as of " & strDate & vbCrLf & " Please contact Jordan Miles at 555-0100, 555-0101 or email jmiles@vendor.example to re-activate your Contract.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    bGetList = False
                    bwCheckFiles.ReportProgress(-1, "")
                    Return bGetList

                End If

            End If



            ' A missing DataSet and an empty first table both end the run with a message. They
            ' differ only in the wording shown.
            If m_dsAttachments Is Nothing Then

                Dim sAddCompanyConLine As String

                XtraMessageBox.Show(Me, "There are no files to be updated.", "FenbeNex Product Updater", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                bGetList = False
                bwCheckFiles.ReportProgress(-1, "")
                Return bGetList

            Else
                If m_dsAttachments.Tables(0).Rows.Count = 0 Then

                    Dim sAddCompanyConLine As String

                    XtraMessageBox.Show(Me, "There are 0 files to be updated.", "FenbeNex Product Updater", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    bGetList = False
                    bwCheckFiles.ReportProgress(-1, "")
                    Return bGetList

                Else

                    Dim iScannedIndex As Integer = 0
                    Dim iTotalCnt As Integer = m_dsAttachments.Tables(0).Rows.Count
                    Dim iColCnt As Integer
                    Dim sTempRelease As String
                    Dim iOpen As Integer = 0

                    ' pBol_BatchSet is computed from the whole attachment list and the trimmed
                    ' release before any row is examined.
                    pBol_BatchSet = SetCurrBatch(m_dsAttachments, txtRelease.Text.Trim)

                    iColCnt = m_dsAttachments.Tables(0).Columns.Count

                    ' dsCreateFiles collects the ordinary files to install. It is reset here the
                    ' same way as the other tables, so AddRowToList and CheckItem see only this
                    ' run's rows.
                    If dsCreateFiles.Tables.Count > 0 Then dsCreateFiles.Dispose() : dsCreateFiles = New DataSet

                    dsCreateFiles.Tables.Add("CreateFiles")

                    With dsCreateFiles.Tables(0).Columns

                        .Add("item")
                        .Add("register")
                        .Add("targetdir")
                        .Add("filetype")
                        .Add("filelocation")
                        .Add("productrelease")
                        .Add("contract")
                        .Add("attachmentdatetime")
                        .Add("version")
                        .Add("itemver")
                        .Add("description")
                        .Add("targetdirprogression")
                        .Add("itemcode")

                    End With

                    ' The batch column is chosen by release, case-insensitively, from the first
                    ' attachment row only. Any other release leaves sUpdateBatch unchanged.
                    Select Case txtRelease.Text.Trim.ToUpper
                        Case "3.0"
                            sUpdateBatch = m_dsAttachments.Tables(0).Rows(0).Item("Batch_03")
                        Case "3.0C"
                            sUpdateBatch = m_dsAttachments.Tables(0).Rows(0).Item("Batch_03c")
                        Case "3.0D"
                            sUpdateBatch = m_dsAttachments.Tables(0).Rows(0).Item("Batch_03d")
                    End Select

                    ' When the database query returns no value, the batch just read from the
                    ' server is used as the current batch.
                    sCurrentBatch = GetOneValuewDBODBC("select rtrim(fsize) from wshistupdater where Contract = 'PES'", "FENBENEX")

                    If sCurrentBatch = "" Then

                        sCurrentBatch = sUpdateBatch

                    End If

                    ' sMacVersion is the variant this machine accepts. Rows whose itemver differs
                    ' from it are filtered out below unless marked Both.
                    sMacVersion = "SAP"

                    ' GetExactRoot must run before the loop, because sExactRoot is passed to
                    ' GetFileType for every row.
                    GetExactRoot()

                    Try

                        ' iTotalCnt starts at the row count and is decreased for every row that is
                        ' filtered out, already current, not needed, or routed to a shortcut,
                        ' runtime or cleanup list. So it ends as the number of rows passed to
                        ' AddRowToList.
                        Select Case vCDType
                            Case 0, 1
                                For Each drFile In m_dsAttachments.Tables(0).Rows

                                    ' intExit is set at checkpoints along each row's path. The
                                    ' inner error message reports the last checkpoint reached as
                                    ' its Line number.
                                    iOpen = iOpen + 1

                                    bAlterData = True

                                    ' DBNull converts to an empty string, so this test matches a
                                    ' null itemver and also an empty one. Both cases are treated
                                    ' as Both.
                                    If drFile("itemver").ToString = System.DBNull.Value.ToString Then
                                        sItemVer = "Both"
                                    Else

                                        sItemVer = drFile("itemver").ToString

                                        ' A row is kept when its itemver equals sMacVersion or is
                                        ' Both. Any other value clears bAlterData and uncounts the
                                        ' row, so no later step touches it.
                                        If sItemVer <> sMacVersion Then
                                            If sItemVer = "Both" Then

                                                'This file is good for everyone.

                                            Else

                                                bAlterData = False

                                                'line to remove one from total
                                                iTotalCnt = iTotalCnt - 1

                                            End If
                                        End If
                                    End If

                                    If bAlterData = True Then
                                        ' GetFileType works out the install folder cPath and the
                                        ' bScan and bSupInst flags from the file type, target dir
                                        ' and location. A True result means failure, and sMsg
                                        ' holds the reason. cPath is used below to test whether
                                        ' the file already exists.
                                        If GetFileType(drFile.Item("FileType").ToString, drFile.Item("targetdir").ToString, drFile.Item("filelocation").ToString, sMacVersion, sExactRoot, cUserName, cWinDrv, cPath, bScan, bSupInst, sMsg) Then
                                            XtraMessageBox.Show(Me, "Check For Files - " & sMsg & vbNewLine & vbNewLine & "Method: GetFileType", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                            bwCheckFiles.ReportProgress(-1, "Class: " & Me.GetType.Name & " Method: " & "GetFileType" & vbCrLf & "Error: " & sMsg)
                                            bGetList = False
                                            Return bGetList
                                        End If

                                        sAttachDate = ""

                                        ' The lookup key normally ends with the file location. For
                                        ' shortcut types S and M it ends with the type letter
                                        ' instead.
                                        sFilePath = drFile.Item("filelocation").ToString.Trim

                                        ' These Object-to-string comparisons on row items rely on
                                        ' the late binding that Option Strict Off permits.
                                        If drFile.Item("FileType") = "S" Or drFile.Item("FileType") = "M" Then

                                            sFilePath = drFile.Item("FileType").ToString.Trim

                                        End If

                                        ' Installed-file records are keyed by contract, item and
                                        ' location concatenated. For example, contract C, item X
                                        ' and location L give CXL, while a shortcut item X of type
                                        ' S gives CXS.
                                        Dim dr() As DataRow = dsFiles.Tables("Files").Select("File = '" & txtContract.Text & drFile.Item("item") & sFilePath & "'")

                                        ' With no local record, a fixed early date string is used.
                                        ' A server date later than it then fails the up-to-date
                                        ' test and the item is queued.
                                        If dr.Length = 0 Then

                                            sAttachDate = "#12:00:00 AM#"
                                            sAttachDate = "1/1/1753"

                                        Else

                                            ' The stored date is read as text and parsed below
                                            ' with DateFormat.
                                            sAttachDate = dr(0).Item("AttachmentDateTime")

                                        End If

                                        If sAttachDate <> "" Then

                                            intExit = 1

                                            'This will determine if the file has been updated on the server!
                                            Try
                                                ' An unparsable stored date falls back to the
                                                ' default midnight value. That sends the row down
                                                ' the branch that skips the date comparison.
                                                sReadAttachDate = Convert.ToDateTime(sAttachDate, DateFormat)
                                            Catch iEx As Exception
                                                sReadAttachDate = CDate("#12:00:00 AM#")
                                            End Try

                                        Else
                                            intExit = 2
                                            sReadAttachDate = CDate("#12:00:00 AM#")
                                        End If

                                        intExit = 3

                                        ' When a usable local date exists, the server date is
                                        ' compared with it. Otherwise the row goes straight to the
                                        ' duplicate check in the else branch.
                                        If sReadAttachDate <> "#12:00:00 AM#" Then

                                            intExit = 4

                                            ' The next test treats an ordinary file as current
                                            ' only when all of these hold. It is not a shortcut,
                                            ' not forced, the server date is not newer than the
                                            ' local one, and it either exists in cPath or has
                                            ' location d, 5 or p or file type 11. For example, a
                                            ' file dated the same on both sides and present on
                                            ' disk is skipped.
                                            sFileName = drFile.Item("item").ToString

                                            'This will determine whether the file should be overwritten.
                                            If drFile.Item("FileType") <> "S" And drFile.Item("FileType") <> "M" And vForce = False And (Convert.ToDateTime(drFile.Item("attachmentdatetime"), DateFormat) <= sReadAttachDate And (File.Exists(cPath & "\" & sFileName) Or drFile.Item("filelocation") = "d" Or drFile.Item("filelocation") = "5" Or drFile.Item("filelocation") = "p" Or drFile.Item("filetype").ToString = "11")) Then

                                                intExit = 5

                                                iTotalCnt = iTotalCnt - 1

                                            Else

                                                intExit = 6

                                                ' Ordinary items are checked against dsCreateFiles
                                                ' by item name. boolCreate is set only when
                                                ' CheckItem returns False for that item and target.
                                                If drFile.Item("FileType") <> "14" Then

                                                    If CheckItem(dsCreateFiles, drFile.Item("item").ToString, drFile.Item("targetdir"), drFile.Item("targetdirprogression"), drFile.Item("filelocation"), sMacVersion) = False Then
                                                        boolCreate = True
                                                    Else
                                                        boolCreate = False
                                                    End If

                                                Else

                                                    ' Runtime rows, type 14, read the Release value
                                                    ' under CNET4RELKEY and check dsRuntimes by item
                                                    ' code.
                                                    pReg_FileKey = Registry.LocalMachine.OpenSubKey(CNET4RELKEY, False)

                                                    pNetRevision = pReg_FileKey.GetValue("Release")

                                                    If CheckItem(dsRuntimes, drFile.Item("itemcode").ToString, drFile.Item("targetdir"), drFile.Item("targetdirprogression"), drFile.Item("filelocation"), sMacVersion) = False Then
                                                        '.Net Framework prerequisites

                                                        Select Case drFile.Item("itemcode").ToString.ToUpper

                                                            Case "DOTNETFX40_FULL"

                                                                boolCreate = False

                                                            Case "DOTNETFX472_FULL"

                                                                ' The 4.7.2 package is queued only when the registry
                                                                ' release number is below 461808. For example,
                                                                ' 461800 queues it, while 461808 or higher skips it.
                                                                ' The 4.0 package is never queued.
                                                                boolCreate = If(pNetRevision < 461808, True, False)

                                                            Case Else

                                                                boolCreate = True

                                                        End Select

                                                    Else

                                                        boolCreate = False

                                                    End If

                                                End If

                                                ' Shortcuts are always queued once they get here,
                                                ' whatever CheckItem returned.
                                                If drFile.Item("FileType") = "S" Or drFile.Item("FileType") = "M" Then

                                                    boolCreate = True

                                                End If

                                                ' This test runs last, so for type 13 rows and the
                                                ' named DLL the decision depends only on whether the
                                                ' file is absent from both cPath and SYSWOW64 under
                                                ' SYSTEMROOT.
                                                If drFile.Item("FileType").ToString.Trim = "13" Or sFileName.Trim.ToUpper = "U25IDAUTOMATION.DLL" Then

                                                    If File.Exists(cPath & "\" & sFileName) Or File.Exists(Environment.GetEnvironmentVariable("SYSTEMROOT") & "\SYSWOW64\" & sFileName) Then
                                                        boolCreate = False
                                                    Else
                                                        boolCreate = True
                                                    End If

                                                End If

                                                ' Rows not needed are uncounted. Queued rows go to a
                                                ' list chosen by type: S or M to shortcuts, 14 to
                                                ' runtimes, 15 to cleanup, and anything else to
                                                ' files.
                                                If boolCreate = False Then

                                                    iTotalCnt = iTotalCnt - 1

                                                Else

                                                    ' The shortcut, runtime and cleanup helpers are each
                                                    ' given dsRuntimes. After each call iTotalCnt is
                                                    ' reduced, so these rows never count toward the
                                                    ' total of ordinary files.
                                                    If drFile.Item("FileType").ToString.Trim = "S" Or drFile.Item("FileType") = "M" Then

                                                        AddShortcutToList(drFile, sItemVer, bScan, intExit, iTotalCnt, dsRuntimes)
                                                        iTotalCnt = iTotalCnt - 1

                                                    ElseIf drFile.Item("FileType").ToString.Trim = "14" Then

                                                        AddRuntimeToList(drFile, sItemVer, bScan, intExit, iTotalCnt, dsRuntimes)
                                                        iTotalCnt = iTotalCnt - 1
                                                    ElseIf drFile.Item("FileType").ToString.Trim = "15" Then

                                                        AddCleanupToList(drFile, sItemVer, bScan, intExit, iTotalCnt, dsRuntimes)
                                                        iTotalCnt = iTotalCnt - 1

                                                    Else

                                                        ' Only this call leaves the row counted in
                                                        ' iTotalCnt.
                                                        AddRowToList(drFile, sItemVer, bScan, intExit, iTotalCnt, dsCreateFiles)

                                                    End If

                                                End If

                                            End If

                                        Else

                                            ' Without a usable local date there is no up-to-date
                                            ' test and no registry check. Duplicates are checked
                                            ' by item name in both DataSets, even for runtime
                                            ' rows.
                                            If drFile.Item("FileType") <> "14" Then

                                                If CheckItem(dsCreateFiles, drFile.Item("item").ToString, drFile.Item("targetdir"), drFile.Item("targetdirprogression"), drFile.Item("filelocation"), sMacVersion) = False Then
                                                    boolCreate = True
                                                Else
                                                    boolCreate = False
                                                End If

                                            Else

                                                If CheckItem(dsRuntimes, drFile.Item("item").ToString, drFile.Item("targetdir"), drFile.Item("targetdirprogression"), drFile.Item("filelocation"), sMacVersion) = False Then
                                                    boolCreate = True
                                                Else
                                                    boolCreate = False
                                                End If

                                            End If

                                            ' The same routing rules as the dated branch follow.
                                            ' Shortcuts are forced in, unneeded rows are
                                            ' uncounted, and lists are chosen by file type.
                                            If drFile.Item("FileType") = "S" Or drFile.Item("FileType") = "M" Then

                                                boolCreate = True

                                            End If

                                            If boolCreate = False Then

                                                iTotalCnt = iTotalCnt - 1

                                            Else

                                                If drFile.Item("FileType").ToString.Trim = "S" Or drFile.Item("FileType") = "M" Then

                                                    AddShortcutToList(drFile, sItemVer, bScan, intExit, iTotalCnt, dsRuntimes)
                                                    iTotalCnt = iTotalCnt - 1

                                                ElseIf drFile.Item("FileType").ToString.Trim = "14" Then

                                                    AddRuntimeToList(drFile, sItemVer, bScan, intExit, iTotalCnt, dsRuntimes)
                                                    iTotalCnt = iTotalCnt - 1
                                                ElseIf drFile.Item("FileType").ToString.Trim = "15" Then

                                                    AddCleanupToList(drFile, sItemVer, bScan, intExit, iTotalCnt, dsRuntimes)
                                                    iTotalCnt = iTotalCnt - 1

                                                Else

                                                    AddRowToList(drFile, sItemVer, bScan, intExit, iTotalCnt, dsCreateFiles)

                                                End If

                                            End If

                                        End If

                                    End If

                                    ' iScannedIndex counts every row, including filtered ones, but
                                    ' is not read later in this method.
                                    iScannedIndex = iScannedIndex + 1

                                Next

                            Case 2, 3

                                ' For types 2 and 3 every row is queued as an ordinary file with
                                ' its version column as sItemVer. No filtering or counting is
                                ' done.
                                For Each drFile In m_dsAttachments.Tables(0).Rows

                                    sItemVer = drFile("version").ToString

                                    AddRowToList(drFile, sItemVer, bScan, intExit, iTotalCnt, dsCreateFiles)

                                Next

                        End Select

                    Catch ex As Exception

                        ' A failure while filling the lists reports the last intExit checkpoint
                        ' and the date string being parsed. Execution then falls through to the
                        ' final Return with False.
                        XtraMessageBox.Show(Me, "Fill DataSet error: Line # " & intExit & " > sAttachDate > " & sAttachDate & vbCrLf & " Message = " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        bGetList = False
                        bwCheckFiles.ReportProgress(-1, MethodBase.GetCurrentMethod().ToString & " - Fill DataSet error: Line # " & intExit & " > sAttachDate > " & sAttachDate & vbCr & " Message = " & ex.Message)

                    End Try

                End If

            End If

        Catch ex As Exception

            ' An exception anywhere else after settings were saved, such as in the server call or
            ' the status date parse, ends here and returns False.
            XtraMessageBox.Show(Me, "Check For Files - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            bGetList = False
            bwCheckFiles.ReportProgress(-1, "Class: " & Me.GetType.Name & " Method: " & MethodBase.GetCurrentMethod().ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString)

        End Try

        ' True only when the list-building loop finished without an exception and no early check
        ' refused the run.
        Return bGetList

    End Function

End Class
