Imports System.IO
Imports DevExpress.XtraEditors
Imports Fenbenex.Common.v5
Imports Fenbenex.AllSystem.v5
Imports Fenbenex.AgilitySkins.v5

Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Runs one update pass. In modes 0 and 1 each non-deleted dsCreateFiles row is placed on disk:
    ''' mode 1 only reads it from pStr_CDOUT\Files, while mode 0 downloads it, stores it back
    ''' through UpdateAttachment and stamps it; both modes then act on the row at once or sort it
    ''' into queue tables. Modes 2 and 3 fetch each file through Start.Proxy and write it under
    ''' pStr_CDOUT. The queues are then drained in a fixed order, followed by shortcuts, cleanup
    ''' scripts, licensing, history and batch records. Most helpers return True on failure, which
    ''' shows a message, reports -1 with text through bwUpdate and ends the method; ePntr names the
    ''' last step reached for the final Catch.
    ''' </summary>
    Public Sub UpdateFiles(ByVal vForce As Boolean, ByVal vCDType As Integer)
        ' ePntr is a breadcrumb: each step stores a label such as "3.14" before it runs, so when
        ' anything throws the outer Catch can show and report which step was reached.
        Dim ePntr As String = String.Empty
        Dim oDR As DataRow
        ' The Windows logon name is passed to each GetFileType call together with the drive and
        ' root values.
        Dim WinUserName As String = Environment.UserName
        Dim oReg As DataRow
        Dim oEnv As DataRow
        ' bOK is set True for every row that reaches the queuing step in modes 0 and 1; in modes 2
        ' and 3 it holds the CreateFile result instead.
        Dim bOK As Boolean = False
        ' bReturn is reset to True for each row in modes 0 and 1 and only turns False when a mode
        ' 1 source file is missing, which skips the queuing block for that row.
        Dim bReturn As Boolean = True
        Dim sStatus As String = ""
        Dim oFont As DataRow
        Dim oSQL As DataRow
        Dim oProj As DataRow
        Dim oShortcut As DataRow
        ' bRegister becomes True only when a row with FileType "1" is handled outside locations w,
        ' d, 5 and p; it makes CreateVirtualDir run near the end.
        Dim bRegister As Boolean = False
        ' bNetInstall records that at least one Register 3, 4 or 5 row reached the .NET install
        ' branch; at the end it triggers ending every aspnet_wp process.
        Dim bNetInstall As Boolean = False
        Dim sTempDir As String = ""
        Dim sFileName As String = ""
        ' bSetDrive marks shortcut rows (FileType S or M), whose date stamp keys use the file type
        ' instead of the file location as suffix.
        Dim bSetDrive As Boolean = False
        ' bCustomN and bByPass are passed to each GetFileType call and, for downloaded files,
        ' decide whether SetDriveToAttachment runs.
        Dim bCustomN As Boolean = False
        Dim bByPass As Boolean = False
        Dim oBINData As MemoryStream = New MemoryStream
        Dim iFileSize As Integer
        ' bSkipInsert is handed to CreateFile in modes 2 and 3 and is not changed in this method.
        Dim bSkipInsert As Boolean = False
        Dim dTotalMsgSize As Double = GetTotalBytes()
        Dim sRetMsg As String = String.Empty
        ' bAttachment carries the current file's bytes between steps; it is reallocated to the
        ' exact file length each time a file is read back.
        Dim bAttachment() As Byte

        Try
            ePntr = "1"
            ' Both drive fields start from GetWinDrive: pStr_WinDrive prefixes the Program Files
            ' paths built below, while pStr_Drive feeds the C drive check before
            ' SetDriveToAttachment and the final CreateVirtualDir call.
            pStr_Drive = GetWinDrive()
            pStr_WinDrive = GetWinDrive()
            Dim oNet As New Cls_NetCom
            Dim oShell As New Cls_Shell
            ePntr = "2"
            ' The status bar caption records the start time of this pass using Now.
            bsiLastUpdate.Caption = "Last Updated: " & Now
            ' lCnt counts processed rows in the first loop and doubles as the gvFiles row index
            ' and the progress value; it is reset to 1 later to count shortcuts.
            Dim lCnt As Integer = 0

            iComplete = -1
            ' Runs before the first loop, which adds rows to the queue datasets drained below; a
            ' True result means failure, and the run stops before any file is touched.
            If InitializeStorageDatasets(sRetMsg) Then
                XtraMessageBox.Show("Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: InitializeStorageDatasets", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                bwUpdate.ReportProgress(-1, "Method: InitializeStorageDatasets()" & vbCrLf & "Error: " & sRetMsg)
                Exit Sub
            End If

            ePntr = "3"
            Dim oRow As DataRow
            Dim oUDFRow As DataRow
            Dim oTermRow As DataRow
            Dim oImageRow As DataRow
            Dim oSAPLogin As DataRow
            Dim oCleanup As DataRow

            ' Rows in the Deleted state are skipped because reading their fields throws; lCnt is
            ' not advanced for them, so the row index counts only live rows.
            For Each oDR In dsCreateFiles.Tables(0).Rows
                If oDR.RowState <> DataRowState.Deleted Then
                    Select Case vCDType
                        ' Modes 0 and 1 install files locally; mode 1 takes file contents from the
                        ' CD output folder and skips the download, write-back, stamping and drive
                        ' steps, going straight to queuing.
                        Case 0, 1
                            ePntr = "3.1"

                            ' The progress value is the zero-based index of the row about to be
                            ' processed.
                            bwUpdate.ReportProgress(lCnt)
                            bReturn = True
                            ePntr = "3.2"
                            ' pStr_TestLoc is a shared field holding the row's location code, for
                            ' example "w" or "d"; most branches below test it.
                            pStr_TestLoc = oDR.Item("filelocation")
                            ePntr = "3.3"

                            ' GetFileType receives the row's type, target directory and location;
                            ' the code below then relies on sTargetDir, bCustomN and bByPass for
                            ' this row. True means failure and aborts the whole run.
                            If GetFileType(oDR.Item("FileType").ToString, oDR.Item("targetdir").ToString, oDR.Item("filelocation").ToString, sMacVersion, sExactRoot, WinUserName, pStr_WinDrive, sTargetDir, bCustomN, bByPass, sRetMsg) Then
                                XtraMessageBox.Show(Me, "Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: GetFileType", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: GetFileType()" & vbCrLf & "Error: " & sRetMsg)
                                Exit Sub
                            End If
                            ePntr = "3.5"

                            ' Location codes w and s install into sTargetDir; every other code
                            ' installs into a Device folder under Program Files, or under Program
                            ' Files (x86) when g_b64BitDetected is set.
                            If pStr_TestLoc = "w" Or pStr_TestLoc = "s" Then
                                If Not Directory.Exists(sTargetDir) Then
                                    Directory.CreateDirectory(sTargetDir)
                                End If
                            Else
                                ePntr = "3.6"
                                If g_b64BitDetected Then
                                    If Not Directory.Exists(pStr_WinDrive & "\Program Files (x86)\FenbeNex\Device") Then
                                        Directory.CreateDirectory(pStr_WinDrive & "\Program Files (x86)\FenbeNex\Device")
                                    End If
                                Else
                                    If Not Directory.Exists(pStr_WinDrive & "\Program Files\FenbeNex\Device") Then
                                        Directory.CreateDirectory(pStr_WinDrive & "\Program Files\FenbeNex\Device")
                                    End If
                                End If
                            End If

                            ePntr = "3.7"
                            ' sFileName is the row's item column and names the file in every path
                            ' built for this row.
                            sFileName = oDR.Item("item").ToString
                            If vCDType = 1 Then
                                ePntr = "3.8"
                                ' A missing CD file only sets bReturn False after a warning; the
                                ' loop continues with the next row, and nothing is queued for this
                                ' one.
                                If File.Exists(pStr_CDOUT & "\Files\" & sFileName) Then
                                    bAttachment = File.ReadAllBytes(pStr_CDOUT & "\Files\" & sFileName)
                                Else
                                    XtraMessageBox.Show(Me, "File not found " & pStr_CDOUT & "\Files\" & sFileName, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    bReturn = False
                                End If
                            Else

                                ePntr = "3.9"
                                ePntr = "3.10"
                                ' The byte size comes from the gvFiles grid at row lCnt, so the
                                ' grid's row order has to match the live rows of dsCreateFiles.
                                iFileSize = gvFiles.GetRowCellValue(lCnt, "bytesize")
                                ePntr = "3.11"
                                ' bNonAccelerated chooses between the sized download through
                                ' GetFileFromServer and GetFileFromServerNonAccelerated; only the
                                ' sized path prepares the Updater\Temp folder first.
                                If Not bNonAccelerated Then

                                    If g_b64BitDetected Then
                                        ePntr = "3.12"
                                        ' The Temp folder sits under the Program Files folder
                                        ' matching the detected bitness, the same rule used for
                                        ' the Device folder above.
                                        If Not Directory.Exists(pStr_WinDrive & "\Program Files (x86)\FenbeNex\Updater\Temp") Then
                                            Directory.CreateDirectory(pStr_WinDrive & "\Program Files (x86)\FenbeNex\Updater\Temp")
                                        End If
                                    Else
                                        ePntr = "3.13"
                                        If Not Directory.Exists(pStr_WinDrive & "\Program Files\FenbeNex\Updater\Temp") Then
                                            Directory.CreateDirectory(pStr_WinDrive & "\Program Files\FenbeNex\Updater\Temp")
                                        End If
                                    End If

                                    'read byte array from server
                                    OffSet = 0
                                    ' OffSet, a shared field, is reset to 0 just above before each
                                    ' sized download.
                                    Dim iRet As Short = 0
                                    ePntr = "3.14"
                                    ' GetFileFromServer returns a code: -3 stops the whole run, -2
                                    ' reports the row as failed by sending its index negated (row
                                    ' 4 reports -4) and skips it, and any other value continues.
                                    ' lCnt must still advance on -2 so the grid row index stays
                                    ' aligned with later rows.
                                    iRet = GetFileFromServer(oDR, lCnt, pStr_TestLoc, iFileSize, sRetMsg)
                                    If iRet = -3 Then
                                        bwUpdate.ReportProgress(lCnt * -1, "Class: " & Me.GetType().Name & " Method: GetFileFromServer()" & vbCrLf & "Error: " & sRetMsg)
                                        Exit Sub
                                    ElseIf iRet = -2 Then
                                        bwUpdate.ReportProgress(lCnt * -1, "Class: " & Me.GetType().Name & " Method: GetFileFromServer()" & vbCrLf & "Error: " & sRetMsg)
                                        lCnt = lCnt + 1
                                        Continue For
                                    End If
                                Else
                                    ePntr = "3.15"
                                    ' The non-accelerated download returns True on failure, which
                                    ' ends the run.
                                    If GetFileFromServerNonAccelerated(oDR, sRetMsg) Then
                                        XtraMessageBox.Show(Me, "Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: GetFileFromServerNonAccelerated", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                        bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: GetFileFromServerNonAccelerated()" & vbCrLf & "Error: " & sRetMsg)
                                        Exit Sub
                                    End If

                                End If

                                ePntr = "3.16"
                                ' Only locations w, d, 5 and p are recorded through
                                ' CreateIteminwsProductUpdater, and none at all while
                                ' bNoTableUpdate is set; the call passes the row's raw column
                                ' values.
                                If (pStr_TestLoc = "w" Or pStr_TestLoc = "d" Or pStr_TestLoc = "5" Or pStr_TestLoc = "p") And Not bNoTableUpdate Then
                                    If CreateIteminwsProductUpdater(oDR.Item("item").ToString.Trim,
                                                                    oDR.Item("attachmentdatetime").ToString.Trim,
                                                                    oDR.Item("version"),
                                                                    oDR.Item("register"),
                                                                    oDR.Item("targetdir"),
                                                                    oDR.Item("targetdirprogression"),
                                                                    oDR.Item("contract"),
                                                                    oDR.Item("filelocation"),
                                                                    oDR.Item("filetype"),
                                                                    sRetMsg) Then
                                        XtraMessageBox.Show(Me, "Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: CreateIteminwsProductUpdater", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                        bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: CreateIteminwsProductUpdater()" & vbCrLf & "Error: " & sRetMsg)
                                        Exit Sub
                                    End If
                                End If

                                Dim fInfo As FileInfo
                                ePntr = "3.17"
                                ' The file is reopened from where it was written: sTargetDir for w
                                ' and s, otherwise the Device folder chosen by bitness, mirroring
                                ' the directory creation above.
                                If pStr_TestLoc = "w" Or pStr_TestLoc = "s" Then
                                    ePntr = "3.18"
                                    fInfo = New FileInfo(sTargetDir & "\" & sFileName)
                                Else
                                    ePntr = "3.19"
                                    If g_b64BitDetected Then
                                        fInfo = New FileInfo(pStr_WinDrive & "\Program Files (x86)\FenbeNex\Device\" & sFileName)
                                    Else
                                        fInfo = New FileInfo(pStr_WinDrive & "\Program Files\FenbeNex\Device\" & sFileName)
                                    End If
                                End If
                                ePntr = "3.20"
                                ' Reads the installed file back in full so its bytes can be stored
                                ' by UpdateAttachment; a zero-length file skips both the read and
                                ' the UpdateAttachment call.
                                Using fStream As FileStream = fInfo.OpenRead
                                    Dim lLen As Long = fStream.Length
                                    ePntr = "3.21"
                                    If lLen > 0 Then
                                        ' ReDim takes the upper bound, so length minus one gives
                                        ' an array of exactly lLen bytes; a 2,048-byte file gives
                                        ' indices 0 to 2047.
                                        ReDim bAttachment(lLen - 1)
                                        ePntr = "3.22"
                                        fStream.Read(bAttachment, 0, lLen)
                                        fStream.Close()
                                        Dim sFileType As String = ""

                                        ePntr = "3.23"
                                        ' Same location and bNoTableUpdate condition as the
                                        ' CreateIteminwsProductUpdater call above, so only rows
                                        ' recorded there get their bytes stored.
                                        If (pStr_TestLoc = "w" Or pStr_TestLoc = "d" Or pStr_TestLoc = "5" Or pStr_TestLoc = "p") And Not bNoTableUpdate Then
                                            ePntr = "3.24"
                                            ' Chooses the type passed to UpdateAttachment: file
                                            ' types 6, 7, 9, S and M pass through, type 13 becomes
                                            ' "f", and any other type uses the location code
                                            ' instead. Example: type "2" at location "w" is stored
                                            ' with "w"; type "13" is stored with "f".
                                            If oDR.Item("filetype").ToString.Trim = "6" Or oDR.Item("filetype").ToString.Trim = "7" Or oDR.Item("filetype").ToString.Trim = "9" Or oDR.Item("filetype").ToString.Trim = "S" Or oDR.Item("filetype").ToString.Trim = "M" Then
                                                ePntr = "3.25"
                                                sFileType = oDR.Item("filetype")
                                            ElseIf oDR.Item("filetype").ToString.Trim = "13" Then
                                                ePntr = "3.26"
                                                sFileType = "f"
                                            Else
                                                ePntr = "3.27"
                                                sFileType = oDR.Item("filelocation")
                                            End If
                                            ePntr = "3.28"

                                            'Update inwsProduct Attacments tables in files
                                            ePntr = "3.29"
                                            ' UpdateAttachment receives the item, the derived
                                            ' type, the contract, sMacVersion and the bytes; True
                                            ' means failure and ends the run.
                                            If UpdateAttachment(oDR.Item("item").ToString.Trim, sFileType, oDR.Item("contract"), sMacVersion, bAttachment, False, sRetMsg) Then
                                                XtraMessageBox.Show(Me, "Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: UpdateAttachment", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                                bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: UpdateAttachment()" & vbCrLf & "Error: " & sRetMsg)
                                                Exit Sub
                                            End If
                                        End If
                                    End If
                                End Using
                                ePntr = "3.31"
                                ' iComplete is returned to -1 after each file, the same value it
                                ' is given before the loop.
                                iComplete = -1
                                ePntr = "3.32"
                                ' sTempDir defaults to the location code and becomes the suffix of
                                ' the date stamp keys and the filelocation of queued rows;
                                ' shortcut rows replace it below.
                                sTempDir = oDR.Item("filelocation").ToString.Trim
                                bSetDrive = False

                                ' Shortcut rows (FileType S or M) have their shortcut edited in
                                ' place. Unlike the other helpers, EditShortCut returns True on
                                ' success, so the check is negated.
                                If oDR.Item("FileType") = "S" Or oDR.Item("FileType") = "M" Then

                                    ePntr = "3.33"
                                    'Edit shortcut

                                    If Not EditShortCut(sTargetDir & "\" & oDR.Item("item").ToString.Trim, sRetMsg) Then
                                        XtraMessageBox.Show(Me, "Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: EditShortCut", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                        bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: EditShortCut()" & vbCrLf & "Error: " & sRetMsg)
                                        Exit Sub
                                    End If

                                    ePntr = "3.34"
                                    ' For shortcuts the file type replaces the location as suffix,
                                    ' and bSetDrive switches to the two-key date stamp below.
                                    sTempDir = oDR.Item("FileType").ToString.Trim
                                    bSetDrive = True
                                End If

                                ePntr = "3.35"
                                ' Shortcuts are stamped twice, once under item plus type and once
                                ' with the contract prefix; other files are stamped once under the
                                ' bare item. Example: contract "K1", item "App.lnk", type "S"
                                ' gives keys "App.lnkS" and "K1App.lnkS".
                                If bSetDrive Then
                                    If SetFileDateTime(oDR.Item("item").ToString.Trim & sTempDir, oDR.Item("attachmentdatetime"), sRetMsg) Then
                                        XtraMessageBox.Show(Me, "Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: SetFileDateTime", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                        bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: SetFileDateTime()" & vbCrLf & "Error: " & sRetMsg)
                                        Exit Sub
                                    End If
                                    ePntr = "3.36"
                                    If SetFileDateTime(g_sContract.Trim & oDR.Item("item") & sTempDir, oDR.Item("attachmentdatetime"), sRetMsg) Then
                                        XtraMessageBox.Show(Me, "Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: SetFileDateTime", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                        bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: SetFileDateTime()" & vbCrLf & "Error: " & sRetMsg)
                                        Exit Sub
                                    End If
                                Else
                                    ePntr = "3.37"
                                    If SetFileDateTime(oDR.Item("item"), oDR.Item("attachmentdatetime"), sRetMsg) Then
                                        XtraMessageBox.Show(Me, "Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: SetFileDateTime", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                        bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: SetFileDateTime()" & vbCrLf & "Error: " & sRetMsg)
                                        Exit Sub
                                    End If
                                End If

                                ePntr = "3.38"
                                ' When GetFileType set bCustomN or bByPass, the bytes also go to
                                ' SetDriveToAttachment, but only if pStr_Drive does not start with
                                ' C, checked case-insensitively: "D:" runs it, "c:" skips it.
                                If bCustomN Or bByPass Then
                                    If Mid(pStr_Drive, 1, 1).ToUpper <> "C" Then
                                        If SetDriveToAttachment(pStr_Drive, bAttachment, sRetMsg) Then
                                            XtraMessageBox.Show(Me, "Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: SetDriveToAttachment", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                            bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & "Method: SetDriveToAttachment()" & vbCrLf & "Error: " & sRetMsg)
                                            Exit Sub
                                        End If
                                    End If
                                End If
                            End If
                            ePntr = "3.39"
                            ' Queuing step. Rows are either acted on at once or added to queue
                            ' tables drained later in order; queued register, font, import, term
                            ' and view field rows get their contract-prefixed date stamp when
                            ' drained rather than here.
                            If bReturn = True Then
                                bOK = True
                                ' Locations d, 5 and p never add to dsEXE; elsewhere file types 6
                                ' and 8 are added to dsEXE with their full path, item, code,
                                ' description and type.
                                If oDR.Item("filelocation") = "d" Or oDR.Item("filelocation") = "5" Or oDR.Item("filelocation") = "p" Then
                                    ePntr = "3.40"
                                Else
                                    ePntr = "3.41"
                                    If UCase(oDR.Item("FileType").ToString.Trim) = "6" Or UCase(oDR.Item("FileType").ToString.Trim) = "8" Then
                                        oEnv = dsEXE.Tables(0).NewRow
                                        oEnv.Item("FileName") = sTargetDir & "\" & sFileName
                                        oEnv.Item("item") = sFileName
                                        oEnv.Item("itemcode") = oDR.Item("itemcode")
                                        oEnv.Item("description") = oDR.Item("description")
                                        oEnv.Item("FileType") = oDR.Item("FileType")
                                        dsEXE.Tables(0).Rows.Add(oEnv)
                                    End If
                                End If

                                ePntr = "3.42"
                                ' Re-read from the row so the branch choice below uses this row's
                                ' location whatever the download step left in the shared field.
                                pStr_TestLoc = oDR.Item("filelocation")
                                ' Locations w, d, 5 and p pick at most one action per row:
                                ' registry import, font queue, registration queue or immediate
                                ' date stamp. Other locations may queue registration and also run
                                ' the file type dispatch below.
                                If pStr_TestLoc = "w" Or pStr_TestLoc = "d" Or pStr_TestLoc = "5" Or pStr_TestLoc = "p" Then
                                    ePntr = "3.43"
                                    If oDR.Item("FileType").ToString = "12" Then
                                        ePntr = "3.44"
                                        ' The registry file is copied to a path made of
                                        ' pStr_WinDrive and the item name, imported silently with
                                        ' regedit /S while waiting for it to finish (the True
                                        ' argument to Shell), and the copy is deleted afterwards;
                                        ' the wait keeps the delete from running before the import
                                        ' ends.
                                        File.Copy(sTargetDir & "\" & oDR.Item("item").ToString, pStr_WinDrive & oDR.Item("item").ToString)
                                        Shell("regedit.exe /S """ & pStr_WinDrive & oDR.Item("item").ToString & """", AppWinStyle.Hide, True)
                                        File.Delete(pStr_WinDrive & oDR.Item("item").ToString)
                                    ElseIf oDR.Item("FileType").ToString = "13" Then
                                        ePntr = "3.45"
                                        oFont = dsFonts.Tables(0).NewRow
                                        oFont.Item("FileName") = sTargetDir & "\" & oDR.Item("item").ToString
                                        ' The font name is the item minus its last four
                                        ' characters, for example "Arial.ttf" (9 characters) gives
                                        ' "Arial"; an item shorter than four characters gives a
                                        ' negative length, which Mid rejects with an exception.
                                        oFont.Item("Name") = Mid(oDR.Item("item"), 1, Len(oDR.Item("item")) - 4)
                                        oFont.Item("item") = sFileName
                                        oFont.Item("filelocation") = sTempDir
                                        oFont.Item("attachmentdatetime") = oDR.Item("attachmentdatetime")
                                        dsFonts.Tables(0).Rows.Add(oFont)
                                    ElseIf oDR.Item("Register") = "1" Or oDR.Item("Register") = "3" Or oDR.Item("Register") = "4" Or oDR.Item("Register") = "5" Then
                                        ePntr = "3.46"
                                        oReg = dsRegisterDLL.Tables(0).NewRow
                                        oReg.Item("FileName") = sTargetDir & "\" & oDR.Item("item").ToString
                                        oReg.Item("Register") = oDR.Item("Register")
                                        oReg.Item("item") = sFileName
                                        oReg.Item("filelocation") = sTempDir
                                        oReg.Item("attachmentdatetime") = oDR.Item("attachmentdatetime")
                                        dsRegisterDLL.Tables(0).Rows.Add(oReg)
                                    Else
                                        ePntr = "3.47"
                                        ' Date stamp key example: contract "K1", item "a.dll",
                                        ' location "w" gives "K1a.dllw"; the drain loops below
                                        ' build their keys the same way.
                                        If SetFileDateTime(g_sContract.Trim & oDR.Item("item") & oDR.Item("FileLocation").ToString.Trim, oDR.Item("attachmentdatetime"), sRetMsg) Then
                                            XtraMessageBox.Show(Me, "Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: SetFileDateTime", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                            bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: SetFileDateTime()" & vbCrLf & "Error: " & sRetMsg)
                                            Exit Sub
                                        End If
                                    End If
                                Else
                                    ePntr = "3.48"
                                    ' Outside w, d, 5 and p the registration check is independent,
                                    ' so a row can be queued here and still match a file type
                                    ' branch below.
                                    If oDR.Item("Register") = "1" Or oDR.Item("Register") = "3" Or oDR.Item("Register") = "4" Or oDR.Item("Register") = "5" Then
                                        oReg = dsRegisterDLL.Tables(0).NewRow
                                        oReg.Item("FileName") = sTargetDir & "\" & oDR.Item("item").ToString
                                        oReg.Item("Register") = oDR.Item("Register")
                                        oReg.Item("item") = sFileName
                                        oReg.Item("filelocation") = sTempDir
                                        oReg.Item("attachmentdatetime") = oDR.Item("attachmentdatetime")
                                        dsRegisterDLL.Tables(0).Rows.Add(oReg)
                                    End If
                                    ePntr = "3.49"
                                    ' File type 1 is stamped now and sets bRegister, which makes
                                    ' CreateVirtualDir run after all queues are drained.
                                    If oDR.Item("FileType").ToString = "1" Then
                                        ePntr = "3.50"
                                        bRegister = True
                                        If SetFileDateTime(g_sContract.Trim & oDR.Item("item") & oDR.Item("FileLocation").ToString.Trim, oDR.Item("attachmentdatetime"), sRetMsg) Then
                                            XtraMessageBox.Show(Me, "Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: SetFileDateTime", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                            bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: SetFileDateTime()" & vbCrLf & "Error: " & sRetMsg)
                                            Exit Sub
                                        End If
                                    ElseIf oDR.Item("FileType").ToString = "13" Then
                                        ePntr = "3.51"
                                        oFont = dsFonts.Tables(0).NewRow
                                        oFont.Item("FileName") = sTargetDir & "\" & oDR.Item("item").ToString
                                        oFont.Item("Name") = Mid(oDR.Item("item"), 1, Len(oDR.Item("item")) - 4)
                                        oFont.Item("item") = sFileName
                                        oFont.Item("filelocation") = sTempDir
                                        oFont.Item("attachmentdatetime") = oDR.Item("attachmentdatetime")
                                        dsFonts.Tables(0).Rows.Add(oFont)
                                    ElseIf oDR.Item("FileType").ToString = "2" Or oDR.Item("FileType").ToString = "4" Then
                                        ePntr = "3.52"
                                        ' pStr_LocVer takes the row's version, defaulting to "ES"
                                        ' when blank.
                                        pStr_LocVer = oDR.Item("version").ToString
                                        If pStr_LocVer.Length = 0 Then
                                            pStr_LocVer = "ES"
                                        End If
                                        ' SQL rows are queued only when m_aCompany holds a first
                                        ' entry; otherwise the row is neither queued nor stamped.
                                        If Not IsNothing(m_aCompany(0)) Then
                                            oSQL = dsSQL.Tables(0).NewRow
                                            oSQL.Item("FileName") = sTargetDir & "\" & oDR.Item("item").ToString
                                            oSQL.Item("FileType") = oDR.Item("FileType").ToString
                                            oSQL.Item("item") = oDR.Item("item").ToString
                                            oSQL.Item("itemcode") = oDR.Item("itemcode").ToString
                                            oSQL.Item("FileLocation") = oDR.Item("Filelocation").ToString
                                            oSQL.Item("attachmentdatetime") = oDR.Item("attachmentdatetime").ToString
                                            dsSQL.Tables(0).Rows.Add(oSQL)
                                        End If
                                    ElseIf oDR.Item("FileType").ToString = "3" Then
                                        ePntr = "3.53"
                                        ' bTaxUpdate is a shared flag set for any type 3 row; the
                                        ' Progression registry write happens only when the version
                                        ' text is exactly "Progression".
                                        bTaxUpdate = True
                                        'write tax information to the registry
                                        If oDR.Item("version").ToString = "Progression" Then
                                            UpdateProgressionRegistry(oDR.Item("description"), oDR.Item("item"))
                                        End If
                                        If SetFileDateTime(g_sContract.Trim & oDR.Item("item") & oDR.Item("FileLocation").ToString.Trim, oDR.Item("attachmentdatetime"), sRetMsg) Then
                                            XtraMessageBox.Show(Me, "Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: SetFileDateTime", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                            bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: SetFileDateTime()" & vbCrLf & "Error: " & sRetMsg)
                                            Exit Sub
                                        End If
                                    ElseIf oDR.Item("FileType").ToString = "10" Then
                                        ePntr = "3.54"
                                        oProj = dsProjects.Tables(0).NewRow
                                        oProj.Item("FileName") = sTargetDir & "\" & oDR.Item("item").ToString
                                        oProj.Item("FileType") = oDR.Item("FileType").ToString
                                        oProj.Item("item") = oDR.Item("item").ToString
                                        oProj.Item("itemcode") = oDR.Item("itemcode").ToString
                                        oProj.Item("FileLocation") = oDR.Item("Filelocation").ToString
                                        oProj.Item("attachmentdatetime") = oDR.Item("attachmentdatetime").ToString
                                        dsProjects.Tables(0).Rows.Add(oProj)
                                    ElseIf oDR.Item("FileType").ToString = "12" Then ' update registry
                                        ePntr = "3.55"
                                        ' This registry import starts regedit without waiting for
                                        ' it, and the file stays in sTargetDir.
                                        Diagnostics.Process.Start("regedit.exe", "/S """ & sTargetDir & "\" & oDR.Item("item").ToString & """")
                                    ElseIf oDR.Item("FileType").ToString = "17" Then
                                        ePntr = "3.56"
                                        ' Types 17 to 21 each feed their own queue with the same
                                        ' six columns: 17 table imports, 18 terms, 19 view fields,
                                        ' 20 field imports, 21 images.
                                        oRow = dsSAPTableImport.Tables(0).NewRow
                                        oRow.Item("FileName") = sTargetDir & "\" & oDR.Item("item").ToString
                                        oRow.Item("FileType") = oDR.Item("FileType").ToString
                                        oRow.Item("item") = oDR.Item("item").ToString
                                        oRow.Item("itemcode") = oDR.Item("itemcode").ToString
                                        oRow.Item("FileLocation") = oDR.Item("Filelocation").ToString
                                        oRow.Item("attachmentdatetime") = oDR.Item("attachmentdatetime").ToString
                                        dsSAPTableImport.Tables(0).Rows.Add(oRow)
                                    ElseIf oDR.Item("FileType").ToString = "18" Then
                                        ePntr = "3.57"
                                        oTermRow = dsTerms.Tables(0).NewRow
                                        oTermRow.Item("FileName") = sTargetDir & "\" & oDR.Item("item").ToString
                                        oTermRow.Item("FileType") = oDR.Item("FileType").ToString
                                        oTermRow.Item("item") = oDR.Item("item").ToString
                                        oTermRow.Item("itemcode") = oDR.Item("itemcode").ToString
                                        oTermRow.Item("FileLocation") = oDR.Item("Filelocation").ToString
                                        oTermRow.Item("attachmentdatetime") = oDR.Item("attachmentdatetime").ToString
                                        dsTerms.Tables(0).Rows.Add(oTermRow)
                                    ElseIf oDR.Item("FileType").ToString = "19" Then
                                        ePntr = "3.57"
                                        oTermRow = dsViewFields.Tables(0).NewRow
                                        oTermRow.Item("FileName") = sTargetDir & "\" & oDR.Item("item").ToString
                                        oTermRow.Item("FileType") = oDR.Item("FileType").ToString
                                        oTermRow.Item("item") = oDR.Item("item").ToString
                                        oTermRow.Item("itemcode") = oDR.Item("itemcode").ToString
                                        oTermRow.Item("FileLocation") = oDR.Item("Filelocation").ToString
                                        oTermRow.Item("attachmentdatetime") = oDR.Item("attachmentdatetime").ToString
                                        dsViewFields.Tables(0).Rows.Add(oTermRow)
                                    ElseIf oDR.Item("FileType").ToString = "20" Then
                                        ePntr = "3.58"
                                        oUDFRow = dsSAPUDFImport.Tables(0).NewRow
                                        oUDFRow.Item("FileName") = sTargetDir & "\" & oDR.Item("item").ToString
                                        oUDFRow.Item("FileType") = oDR.Item("FileType").ToString
                                        oUDFRow.Item("item") = oDR.Item("item").ToString
                                        oUDFRow.Item("itemcode") = oDR.Item("itemcode").ToString
                                        oUDFRow.Item("FileLocation") = oDR.Item("Filelocation").ToString
                                        oUDFRow.Item("attachmentdatetime") = oDR.Item("attachmentdatetime").ToString
                                        dsSAPUDFImport.Tables(0).Rows.Add(oUDFRow)
                                    ElseIf oDR.Item("FileType").ToString = "21" Then
                                        ePntr = "3.59"
                                        oImageRow = dsImageImport.Tables(0).NewRow
                                        oImageRow.Item("FileName") = sTargetDir & "\" & oDR.Item("item").ToString
                                        oImageRow.Item("FileType") = oDR.Item("FileType").ToString
                                        oImageRow.Item("item") = oDR.Item("item").ToString
                                        oImageRow.Item("itemcode") = oDR.Item("itemcode").ToString
                                        oImageRow.Item("FileLocation") = oDR.Item("Filelocation").ToString
                                        oImageRow.Item("attachmentdatetime") = oDR.Item("attachmentdatetime").ToString
                                        dsImageImport.Tables(0).Rows.Add(oImageRow)
                                    Else
                                        ePntr = "3.56.5"
                                        ' Any file type not matched above is stamped immediately.
                                        If SetFileDateTime(g_sContract.Trim & oDR.Item("item") & oDR.Item("FileLocation").ToString.Trim, oDR.Item("attachmentdatetime"), sRetMsg) Then
                                            XtraMessageBox.Show(Me, "Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: SetFileDateTime", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                            bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: SetFileDateTime()" & vbCrLf & "Error: " & sRetMsg)
                                            Exit Sub
                                        End If
                                    End If
                                End If
                            End If

                            lCnt = lCnt + 1
                        ' Modes 2 and 3 build the CD output: each item's bytes come from
                        ' Start.Proxy.GetFile by the contract and release text boxes and the item
                        ' code, then are written under pStr_CDOUT\Files.
                        Case 2, 3
                            ePntr = "3.57"
                            bAttachment = Start.Proxy.GetFile(txtContract.Text, txtRelease.Text, oDR.Item("itemcode"))

                            ' "X" is only a non-empty starter so the loop runs at least once. The
                            ' loop repeats while pStr_TestLoc is non-empty after CreateFile,
                            ' showing its text as a Retry/Cancel prompt; Cancel empties it to
                            ' leave.
                            pStr_TestLoc = "X"
                            Do While pStr_TestLoc.Length > 0
                                ePntr = "3.58"
                                bOK = CreateFile(pStr_TestLoc, pStr_CDOUT & "\Files\" & oDR.Item("item"), bAttachment, bSkipInsert, sRetMsg)
                                ' A False result from CreateFile, unlike most helpers here, is the
                                ' failure case and ends the run.
                                If Not bOK Then
                                    XtraMessageBox.Show(Me, "Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: CreateFile", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: CreateFile()" & vbCrLf & "Error: " & sRetMsg)
                                    Exit Sub
                                End If
                                ePntr = "3.59"
                                If pStr_TestLoc.Length > 0 Then
                                    If XtraMessageBox.Show(Me, pStr_TestLoc, Text, MessageBoxButtons.RetryCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Cancel Then
                                        pStr_TestLoc = ""
                                    End If
                                End If
                            Loop
                            ePntr = "3.60"

                            ePntr = "3.61"
                            ' In these modes progress is reported after the file is written rather
                            ' than before.
                            bwUpdate.ReportProgress(lCnt)

                            lCnt = lCnt + 1
                    End Select
                End If
            Next

            ePntr = "4"

            ' Progress value 1000 marks the start of post-processing and is sent only if
            ' registration, font or SQL work is queued.
            If dsRegisterDLL.Tables(0).Rows.Count > 0 Or dsFonts.Tables(0).Rows.Count > 0 Or dsSQL.Tables(0).Rows.Count > 0 Then
                bwUpdate.ReportProgress(1000)
            End If

            ' Later progress values encode the stage: 2000 plus n for registration, 3000 plus n
            ' for fonts, 5000 plus n for shortcuts, then fixed 6000, 7000, 7001 and 8001 markers.
            Dim iCntr As Short = 1
            Dim bExecuteOK As Boolean = True
            ePntr = "4.1"
            For Each oDR In dsRegisterDLL.Tables(0).Rows
                bwUpdate.ReportProgress(2000 + iCntr)
                ePntr = "4.2"
                ' Register code 1 goes through DllRegServer: any prior registration is removed
                ' first, with failures ignored so a file not registered before does not stop the
                ' run, then Register is called, and any exception it throws falls to the outer
                ' Catch.
                If oDR.Item("Register") = "1" Then
                    ePntr = "4.3"
                    Dim regDLL As New DllRegServer(oDR.Item("FileName").ToString.Trim)
                    Try

                        regDLL.UnRegister()
                    Catch ex As Exception
                        ePntr = "4.4"
                    End Try
                    ePntr = "4.5"
                    regDLL.Register()   'should throw an exception if fails
                    regDLL = Nothing

                    ePntr = "4.6"
                    ' Code 1 rows are stamped here and again after the branch when bExecuteOK is
                    ' True, with the same key.
                    If SetFileDateTime(g_sContract.Trim & oDR.Item("item") & oDR.Item("FileLocation").ToString.Trim, oDR.Item("attachmentdatetime"), sRetMsg) Then
                        ePntr = "4.7"
                        XtraMessageBox.Show(Me, "Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: SetFileDateTime", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: SetFileDateTime()" & vbCrLf & "Error: " & sRetMsg)
                        Exit Sub
                    End If
                    ePntr = "4.8"
                ElseIf oDR.Item("Register") = "3" Or oDR.Item("Register") = "4" Or oDR.Item("Register") = "5" Then
                    ePntr = "4.9"
                    With oNet
                        If g_b64BitDetected Then
                            .FenbeNexNetFolder = "Program Files (x86)\FenbeNex\Bin"
                        Else
                            .FenbeNexNetFolder = "Program Files\FenbeNex\Bin"
                        End If
                        ePntr = "4.10"
                        bNetInstall = True
                        If Not .IsGacAvailable(gacVer.NET2, sStatus) Then
                            XtraMessageBox.Show(Me, "<.NET gacutil not found >: " & sStatus, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            ' These checks only warn and clear bExecuteOK, which suppresses the
                            ' date stamp after the branch; the loop continues with the next row.
                            bExecuteOK = False
                        End If
                        ePntr = "4.11"
                        If Not .IsAvailable(netVer.NET4, sStatus) Then
                            XtraMessageBox.Show(Me, "<.NET install not found problem>: " & sStatus, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            bExecuteOK = False
                        ElseIf Not .ProcessFile(CInt(Val(oDR.Item("Register"))), oDR.Item("FileName").ToString.Trim, bValidateGAC, sStatus) Then
                            XtraMessageBox.Show(Me, "<.NET install and register problem>: " & sStatus, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            bExecuteOK = False
                        End If
                    End With
                End If

                ePntr = "4.12"
                If bExecuteOK Then
                    If SetFileDateTime(g_sContract.Trim & oDR.Item("item") & oDR.Item("FileLocation").ToString.Trim, oDR.Item("attachmentdatetime"), sRetMsg) Then
                        XtraMessageBox.Show(Me, "Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: SetFileDateTime", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: SetFileDateTime()" & vbCrLf & "Error: " & sRetMsg)
                        Exit Sub
                    End If
                End If

                iCntr = iCntr + 1
            Next
            ePntr = "5"
            iCntr = 1
            For Each oDR In dsFonts.Tables(0).Rows
                bwUpdate.ReportProgress(3000 + iCntr)
                ' InstallFont receives the full path and the name derived from the item; True
                ' means failure. Each installed font is then stamped.
                If FontHelper.InstallFont(oDR.Item("FileName").ToString.Trim, oDR.Item("Name").ToString.Trim, sRetMsg) Then
                    XtraMessageBox.Show(Me, "Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: InstallFont", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: InstallFont()" & vbCrLf & "Error: " & sRetMsg)
                    Exit Sub
                End If
                ePntr = "5.1"
                iCntr = iCntr + 1

                If SetFileDateTime(g_sContract.Trim & oDR.Item("item") & oDR.Item("FileLocation").ToString.Trim, oDR.Item("attachmentdatetime"), sRetMsg) Then
                    XtraMessageBox.Show(Me, "Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: SetFileDateTime", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: SetFileDateTime()" & vbCrLf & "Error: " & sRetMsg)
                    Exit Sub
                End If
            Next

            ePntr = "6"

            ' Table import files are merged into one DataSet written as Merge.xml beside the first
            ' file, so each company login receives a single import.
            Dim sMergeDocPath As String = ""
            Dim oFullDSSAP As New DataSet
            Dim oTempDSSAP As New DataSet
            Dim sSAPTableName As String = ""

            If dsSAPTableImport.Tables(0).Rows.Count > 0 Then
                For Each oRow In dsSAPTableImport.Tables(0).Rows
                    ' The first file is read whole, schema and all, and becomes the base; its
                    ' folder fixes the merge path, e.g. "D:\Upd\T1.xml" gives "D:\Upd\Merge.xml".
                    If oFullDSSAP.Tables.Count = 0 Then
                        oFullDSSAP.ReadXml(oRow.Item("filename"))
                        sMergeDocPath = oRow.Item("filename")
                        sMergeDocPath = Path.GetDirectoryName(sMergeDocPath) & "\Merge.xml"
                    Else
                        If IsNothing(oTempDSSAP) Then
                            oTempDSSAP = New DataSet
                        End If
                        oTempDSSAP.ReadXml(oRow.Item("filename"))
                        ' Each later file names its table in its first TableNames row; the name is
                        ' appended to the base TableNames, and the table, its "_Keys" table and
                        ' one table per key name are copied in. Example: table "ABC" with key "K1"
                        ' adds "ABC", "ABC_Keys" and "ABC_K1".
                        sSAPTableName = oTempDSSAP.Tables("TableNames").Rows(0).Item("tablename")
                        oDR = oFullDSSAP.Tables("TableNames").NewRow
                        oDR.Item("tablename") = sSAPTableName
                        oFullDSSAP.Tables("TableNames").Rows.Add(oDR)

                        ' Copy is needed because a DataTable can belong to only one DataSet;
                        ' adding the original would throw.
                        oFullDSSAP.Tables.Add(oTempDSSAP.Tables(sSAPTableName).Copy)
                        If oTempDSSAP.Tables.Contains(sSAPTableName & "_Keys") Then
                            oFullDSSAP.Tables.Add(oTempDSSAP.Tables(sSAPTableName & "_Keys").Copy)
                            For Each oDR In oTempDSSAP.Tables(sSAPTableName & "_Keys").Rows
                                If oTempDSSAP.Tables.Contains(sSAPTableName & "_" & oDR.Item("name")) Then
                                    oFullDSSAP.Tables.Add(oTempDSSAP.Tables(sSAPTableName & "_" & oDR.Item("name")).Copy)
                                End If
                            Next
                        End If
                        ' Setting oTempDSSAP to Nothing forces a fresh DataSet for the next file
                        ' through the IsNothing check above, so tables of the previous file cannot
                        ' collide.
                        If Not IsNothing(oTempDSSAP) Then
                            oTempDSSAP = Nothing
                        End If
                    End If
                Next
                ' WriteXml writes the merged data to Merge.xml, replacing any file of that name
                ' already in the folder.
                oFullDSSAP.WriteXml(sMergeDocPath)
                ' One modal import dialog is shown per row of dtSAPCompanyLogininfo, each with the
                ' merged file, the shared server and database credentials, and that row's name,
                ' user and password; each dialog is disposed after it closes.
                For Each oSAPLogin In dtSAPCompanyLogininfo.Rows
                    Dim oImportSAPTables As New frmImportSAPTables
                    With oImportSAPTables
                        .ExecutionType = frmImportSAPTables.c_eExecutionType.File
                        .ImportType = frmImportSAPTables.c_eImportType.UDT
                        .FileName = sMergeDocPath
                        .Server = sHANAServer
                        .CompanyDB = oSAPLogin("name")
                        .DBUserName = sHANAUser
                        .DBPassword = sHANAPass
                        .SAPUser = oSAPLogin("userid")
                        .SAPPassword = oSAPLogin("password")
                        .ShowDialog()
                        .Dispose()
                    End With

                Next

                ' All table import rows are stamped after the imports, and the result of
                ' SetFileDateTime is not checked here.
                For Each oRow In dsSAPTableImport.Tables(0).Rows
                    SetFileDateTime(g_sContract.Trim & oRow.Item("item") & oRow.Item("FileLocation").ToString.Trim, oRow.Item("attachmentdatetime"), sRetMsg)
                Next
            End If

            ' Field imports repeat the merge with fresh DataSets, but copy each later file's UDF
            ' rows into the base UDF table, then run the dialogs with import type UDF.
            If dsSAPUDFImport.Tables(0).Rows.Count > 0 Then
                If Not oFullDSSAP Is Nothing Then
                    oFullDSSAP.Dispose()
                End If
                oFullDSSAP = New DataSet
                If Not oTempDSSAP Is Nothing Then
                    oTempDSSAP.Dispose()
                End If
                oTempDSSAP = New DataSet
                For Each oUDFRow In dsSAPUDFImport.Tables(0).Rows
                    If oFullDSSAP.Tables.Count = 0 Then
                        oFullDSSAP.ReadXml(oUDFRow.Item("filename"))
                        sMergeDocPath = oUDFRow.Item("filename")
                        sMergeDocPath = Path.GetDirectoryName(sMergeDocPath) & "\Merge.xml"
                    Else
                        If IsNothing(oTempDSSAP) Then
                            oTempDSSAP = New DataSet
                        End If
                        oTempDSSAP.ReadXml(oUDFRow.Item("filename"))
                        For Each oDR In oTempDSSAP.Tables("UDF").Rows
                            ' Rows are rebuilt with NewRow rather than moved because a DataRow
                            ' belongs to one table; the base UDF table must have all six columns.
                            Dim oRecRow As DataRow = oFullDSSAP.Tables("UDF").NewRow
                            oRecRow.Item("tablename") = oDR.Item("tablename")
                            oRecRow.Item("columnname") = oDR.Item("columnname")
                            oRecRow.Item("columndescription") = oDR.Item("columndescription")
                            oRecRow.Item("datatype") = oDR.Item("datatype")
                            oRecRow.Item("size") = oDR.Item("size")
                            oRecRow.Item("delete") = oDR.Item("delete")
                            oFullDSSAP.Tables("UDF").Rows.Add(oRecRow)
                        Next
                        If Not IsNothing(oTempDSSAP) Then
                            oTempDSSAP = Nothing
                        End If
                    End If
                Next
                oFullDSSAP.WriteXml(sMergeDocPath)
                For Each oSAPLogin In dtSAPCompanyLogininfo.Rows
                    Dim oImportSAPTables As New frmImportSAPTables
                    With oImportSAPTables
                        .ExecutionType = frmImportSAPTables.c_eExecutionType.File
                        .ImportType = frmImportSAPTables.c_eImportType.UDF
                        .FileName = sMergeDocPath
                        .Server = sHANAServer
                        .CompanyDB = oSAPLogin("name")
                        .DBUserName = sHANAUser
                        .DBPassword = sHANAPass
                        .SAPUser = oSAPLogin("userid")
                        .SAPPassword = oSAPLogin("password")
                        .ShowDialog()
                        .Dispose()
                    End With

                Next

                For Each oUDFRow In dsSAPUDFImport.Tables(0).Rows
                    SetFileDateTime(g_sContract.Trim & oUDFRow.Item("item") & oUDFRow.Item("FileLocation").ToString.Trim, oUDFRow.Item("attachmentdatetime"), sRetMsg)
                Next
            End If

            ' Queued SQL rows, the target directory, version and company array are loaded into a
            ' frmUpdateTables instance of type SQLTable.
            If dsSQL.Tables(0).Rows.Count > 0 Then

                Dim oUpdateTables As New frmUpdateTables
                With oUpdateTables
                    .sTitle = "Updating Tables"
                    .sTargetDir = sTargetDir
                    .sMacVersion = sMacVersion
                    .Companies = m_aCompany
                    .UpdateType = frmUpdateTables.UpdateEnum.SQLTable
                    .LoadSQLTable(dsSQL.Tables(0))
                    .LoadCompanies()
                End With
            End If

            ePntr = "7"
            ' Each terms file is imported with ImportTermsXML (True means failure, ending the
            ' run), then stamped; a failed stamp here leaves only this loop, and the method
            ' continues.
            For Each oDR In dsTerms.Tables(0).Rows
                bwUpdate.ReportProgress(7001)
                If ImportTermsXML(oDR.Item("FileName").ToString.Trim, sRetMsg) Then

                    XtraMessageBox.Show(Me, "Import Terms - " & sRetMsg & vbCrLf & vbCrLf & "Method: ImportTermsXML", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: ImportTermsXML()" & vbCrLf & "Error: " & sRetMsg)
                    Exit Sub
                End If
                If SetFileDateTime(g_sContract.Trim & oDR.Item("item") & oDR.Item("FileLocation").ToString.Trim, oDR.Item("attachmentdatetime"), sRetMsg) Then
                    XtraMessageBox.Show(Me, "Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: SetFileDateTime", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: SetFileDateTime()" & vbCrLf & "Error: " & sRetMsg)
                    Exit For
                End If
            Next

            ' View field files follow the same pattern as terms, with ImportViewFieldsXML and
            ' progress value 8001.
            For Each oDR In dsViewFields.Tables(0).Rows
                bwUpdate.ReportProgress(8001)
                If ImportViewFieldsXML(oDR.Item("FileName").ToString.Trim, sRetMsg) Then

                    XtraMessageBox.Show(Me, "Import View Fields - " & sRetMsg & vbCrLf & vbCrLf & "Method: ImportViewFieldsXML", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: ImportViewFieldsXML()" & vbCrLf & "Error: " & sRetMsg)
                    Exit Sub
                End If
                If SetFileDateTime(g_sContract.Trim & oDR.Item("item") & oDR.Item("FileLocation").ToString.Trim, oDR.Item("attachmentdatetime"), sRetMsg) Then
                    XtraMessageBox.Show(Me, "Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: SetFileDateTime", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: SetFileDateTime()" & vbCrLf & "Error: " & sRetMsg)
                    Exit For
                End If
            Next

            ' When unprotected custom layouts are found the user chooses whether to mark them
            ' protected; No leaves them as they are.
            If CustomLayoutsDetectUnprotected() Then
                If XtraMessageBox.Show("One or more unprotected Custom Layout(s) have been detected." & vbCrLf & "Do you want to mark them as protected?", "Custom Layouts", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    CustomLayoutsMarkProtected()
                End If
            End If

            ePntr = "8"
            ' Projects load their queue into frmUpdateTables the same way as SQL rows, with update
            ' type ProjectTable; images below use update type Images.
            If dsProjects.Tables(0).Rows.Count > 0 Then
                Dim oUpdateTables As New frmUpdateTables
                With oUpdateTables
                    .sTitle = "Updating Projects"
                    .sTargetDir = sTargetDir
                    .sMacVersion = sMacVersion
                    .Companies = m_aCompany
                    .UpdateType = frmUpdateTables.UpdateEnum.ProjectTable
                    .LoadProjectTable(dsProjects.Tables(0))
                    .LoadCompanies()
                End With
            End If

            ' ***** 
            ' ***** Images
            ' ***** 
            ePntr = "9"
            If dsImageImport.Tables(0).Rows.Count > 0 Then
                Dim oUpdateTables As New frmUpdateTables
                With oUpdateTables
                    .sTitle = "Updating Tables"
                    .sTargetDir = sTargetDir
                    .sMacVersion = sMacVersion
                    .Companies = m_aCompany
                    .UpdateType = frmUpdateTables.UpdateEnum.Images
                    .LoadImages(dsImageImport.Tables(0))
                    .LoadCompanies()
                End With
            End If

            iCntr = 1
            lCnt = 1
            ' The interop library is fetched into the current directory when absent, before the
            ' shortcut loop starts; failure ends the run.
            If Not File.Exists(Environment.CurrentDirectory & "\Interop.IWshRuntimeLibrary.dll") Then
                If GetiWshRuntimeLibraryFromServer(sRetMsg) Then
                    XtraMessageBox.Show("Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: GetiWshRuntimeLibraryFromServer", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: GetiWshRuntimeLibraryFromServer()" & vbCrLf & "Error: " & sRetMsg)
                    Exit Sub
                End If
            End If

            ePntr = "10"
            ' Shortcut rows are resolved, recorded, downloaded, read back and stored much like
            ' installed files, but all into sTargetDir and without location filtering.
            For Each oShortcut In dsShortcuts.Tables(0).Rows
                bwUpdate.ReportProgress(5000 + lCnt)
                ePntr = "10.1"

                If GetFileType(oShortcut.Item("FileType").ToString, oShortcut.Item("targetdir").ToString, oShortcut.Item("filelocation").ToString, sMacVersion, sExactRoot, WinUserName, pStr_WinDrive, sTargetDir, bCustomN, bByPass, sRetMsg) Then
                    XtraMessageBox.Show(Me, "Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: GetFileType", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: GetFileType()" & vbCrLf & "Error: " & sRetMsg)
                    Exit Sub
                End If
                ePntr = "10.3"
                If Not Directory.Exists(sTargetDir) Then
                    Directory.CreateDirectory(sTargetDir)
                End If
                iFileSize = oShortcut.Item("bytesize")
                pStr_TestLoc = oShortcut.Item("filelocation")
                ePntr = "10.4"
                If CreateIteminwsProductUpdater(oShortcut.Item("item").ToString.Trim,
                                                oShortcut.Item("attachmentdatetime").ToString.Trim,
                                                oShortcut.Item("version"),
                                                oShortcut.Item("register"),
                                                oShortcut.Item("targetdir"),
                                                oShortcut.Item("targetdirprogression"),
                                                oShortcut.Item("contract"),
                                                oShortcut.Item("filelocation"),
                                                oShortcut.Item("filetype"),
                                                sRetMsg) Then
                    XtraMessageBox.Show(Me, "Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: CreateIteminwsProductUpdater", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: CreateIteminwsProductUpdater()" & vbCrLf & "Error: " & sRetMsg)
                    Exit Sub
                End If

                ePntr = "10.5"
                ' A failed shortcut download reports through bwUpdate only, with no message box,
                ' and ends the run.
                If GetShortcutFromServer(oShortcut, sRetMsg) Then
                    bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: GetShortcutFromServer()" & vbCrLf & "Error: " & sRetMsg)
                    Exit Sub
                End If

                ePntr = "10.6"
                Dim fInfo As FileInfo = New FileInfo(sTargetDir & "\" & oShortcut.Item("item").ToString.Trim)

                ePntr = "10.7"
                Using fStream As FileStream = fInfo.OpenRead
                    Dim lLen As Long = fStream.Length
                    If lLen > 0 Then
                        ReDim bAttachment(lLen - 1)
                        ePntr = "10.8"
                        fStream.Read(bAttachment, 0, lLen)
                        fStream.Close()
                        Dim sFileType As String = ""
                        sFileType = oShortcut.Item("filetype")
                        ' The version tag passed to UpdateAttachment is "ES" when sMacVersion is
                        ' "ES" and "Prog" for any other value.
                        If sMacVersion = "ES" Then
                            ePntr = "10.9"
                            If UpdateAttachment(oShortcut.Item("item").ToString.Trim, sFileType, oShortcut.Item("contract"), "ES", bAttachment, False, sRetMsg) Then
                                XtraMessageBox.Show(Me, "Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: UpdateAttachment", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: UpdateAttachment()" & vbCrLf & "Error: " & sRetMsg)
                                Exit Sub
                            End If
                        Else
                            'Update inwsProduct Attacments tables in files
                            ePntr = "10.10"
                            If UpdateAttachment(oShortcut.Item("item").ToString.Trim, sFileType, oShortcut.Item("contract"), "Prog", bAttachment, False, sRetMsg) Then
                                XtraMessageBox.Show(Me, "Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: UpdateAttachment", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: UpdateAttachment()" & vbCrLf & "Error: " & sRetMsg)
                                Exit Sub
                            End If
                        End If
                    End If
                End Using
                ePntr = "10.11"
                lCnt = lCnt + 1
            Next

            ePntr = "11"
            bwUpdate.ReportProgress(6000)

            ' Cleanup rows pick the root by sMacVersion: "ES" uses targetdir and sExactRoot,
            ' "Progression" uses targetdirprogression with "V7" and sProgressionRoot; any other
            ' value skips GetFileType, and sTargetDir keeps the value from the previous row or
            ' loop.
            For Each oCleanup In dsCleanup.Tables(0).Rows
                If sMacVersion = "ES" Then
                    ePntr = "11.1"
                    If GetFileType(oCleanup.Item("FileType").ToString, oCleanup.Item("targetdir").ToString, oCleanup.Item("filelocation").ToString, "ES", sExactRoot, WinUserName, pStr_WinDrive, sTargetDir, bCustomN, bByPass, sRetMsg) Then
                        XtraMessageBox.Show(Me, "Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: GetFileType", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: GetFileType()" & vbCrLf & "Error: " & sRetMsg)
                        Exit Sub
                    End If
                ElseIf sMacVersion = "Progression" Then
                    ePntr = "11.2"
                    If GetFileType(oCleanup.Item("FileType").ToString, oCleanup.Item("targetdirprogression").ToString, oCleanup.Item("filelocation").ToString, "V7", sProgressionRoot, WinUserName, pStr_WinDrive, sTargetDir, bCustomN, bByPass, sRetMsg) Then
                        XtraMessageBox.Show(Me, "Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: GetFileType", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: GetFileType()" & vbCrLf & "Error: " & sRetMsg)
                        Exit Sub
                    End If
                End If

                If Not Directory.Exists(sTargetDir) Then
                    ePntr = "11.3"
                    Directory.CreateDirectory(sTargetDir)
                End If
                ePntr = "11.4"
                ePntr = "11.5"
                iFileSize = oCleanup.Item("bytesize")

                ePntr = "11.6"
                pStr_TestLoc = oCleanup.Item("filelocation")

                ePntr = "11.7"
                ePntr = "11.8"
                ePntr = "11.9"
                If CreateIteminwsProductUpdater(oCleanup.Item("item").ToString.Trim,
                                                oCleanup.Item("attachmentdatetime").ToString.Trim,
                                                oCleanup.Item("version"),
                                                oCleanup.Item("register"),
                                                oCleanup.Item("targetdir"),
                                                oCleanup.Item("targetdirprogression"),
                                                oCleanup.Item("contract"),
                                                oCleanup.Item("filelocation"),
                                                oCleanup.Item("filetype"),
                                                sRetMsg) Then
                    XtraMessageBox.Show(Me, "Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: CreateIteminwsProductUpdater", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: CreateIteminwsProductUpdater()" & vbCrLf & "Error: " & sRetMsg)
                    Exit Sub
                End If
                ePntr = "11.10"
                ' read and put in file
                OffSet = 0
                ' The batch number text is parsed with the invariant culture: "569" gives 569 and
                ' triggers ConvertProjectsToVer5, "568.5" does not, and unparsable text yields 0.
                ' The check runs once per cleanup row.
                Double.TryParse(sUpdateBatch, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, dUpdateBatch)
                'converted all project to budgeting when update batch 569
                If dUpdateBatch >= 569 Then
                    ConvertProjectsToVer5(m_aCompany, sRetMsg)
                End If

                ' GetCleanupFileFromServer returns True on failure; on success the file is read
                ' below from sTargetDir under its item name.
                If GetCleanupFileFromServer(oCleanup, sRetMsg) Then
                    XtraMessageBox.Show("Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: GetFileFromServerNonAccelerated", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: GetFileFromServerNonAccelerated()" & vbCrLf & "Error: " & sRetMsg)
                    Exit Sub
                End If
                ePntr = "11.11"
                'put in file
                Dim fInfo As FileInfo = New FileInfo(sTargetDir & "\" & oCleanup.Item("item").ToString.Trim)
                ePntr = "11.12"
                Using fStream As FileStream = fInfo.OpenRead
                    Dim lLen As Long = fStream.Length
                    If lLen > 0 Then
                        ReDim bAttachment(lLen - 1)
                        ePntr = "11.13"
                        fStream.Read(bAttachment, 0, lLen)
                        fStream.Close()
                        'Update inwsProduct Attachments tables in files
                        Dim sFileType As String = ""
                        sFileType = oCleanup.Item("filetype")
                        If sMacVersion = "ES" Then
                            ePntr = "11.14"
                            ' Cleanup scripts are stored with the fixed type "C", whatever their
                            ' filetype column holds.
                            If UpdateAttachment(oCleanup.Item("item").ToString.Trim, "C", oCleanup.Item("contract"), "ES", bAttachment, False, sRetMsg) Then
                                XtraMessageBox.Show("Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: UpdateAttachment", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: UpdateAttachment()" & vbCrLf & "Error: " & sRetMsg)
                                Exit Sub
                            End If
                        Else
                            ePntr = "11.15"
                            If UpdateAttachment(oCleanup.Item("item").ToString.Trim, "C", oCleanup.Item("contract"), "Prog", bAttachment, False, sRetMsg) Then
                                XtraMessageBox.Show("Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: UpdateAttachment", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: UpdateAttachment()" & vbCrLf & "Error: " & sRetMsg)
                                Exit Sub
                            End If
                        End If
                    End If
                End Using
                ePntr = "11.16"
                ePntr = "11.17"
                Dim dsScript As DataSet = New DataSet
                ' The cleanup file is XML read as a DataSet by table position: table 0 lists
                ' items, table 1 folders, and a third table, when present, global assemblies; at
                ' least two tables are required.
                dsScript.ReadXml(fInfo.FullName)
                ePntr = "11.18"
                Dim oScriptRow As DataRow
                For Each oScriptRow In dsScript.Tables(0).Rows
                    ' All database removals finish before the first file deletion; a failure in
                    ' either pass ends the run.
                    If DeleteFileFromDatabase(oScriptRow.Item("Item").ToString.Trim, sRetMsg) Then
                        XtraMessageBox.Show("Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: DeleteFile", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & "Method: DeleteFile()" & vbCrLf & "Error: " & sRetMsg)
                        Exit Sub
                    End If
                Next

                For Each oScriptRow In dsScript.Tables(0).Rows
                    If DeleteFile(oScriptRow.Item("Item").ToString.Trim, sRetMsg) Then
                        XtraMessageBox.Show("Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: DeleteFile", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & "Method: DeleteFile()" & vbCrLf & "Error: " & sRetMsg)
                        Exit Sub
                    End If
                Next
                ePntr = "11.19"
                For Each oScriptRow In dsScript.Tables(1).Rows
                    If DeleteFolder(oScriptRow.Item("Folder").ToString.Trim, sRetMsg) Then
                        XtraMessageBox.Show("Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: DeleteFolder", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: DeleteFolder()" & vbCrLf & "Error: " & sRetMsg)
                        Exit Sub
                    End If
                Next
                ePntr = "11.20"
                If dsScript.Tables.Count > 2 Then
                    For Each oScriptRow In dsScript.Tables(2).Rows
                        ' Each assembly is identified by name, version, culture, public key token
                        ' and processor architecture; a failure shows ePntr in the message and
                        ' ends the run without a bwUpdate report.
                        If DeleteGlobalAssembly(oScriptRow.Item("Name").ToString.Trim, oScriptRow.Item("Version").ToString.Trim, oScriptRow.Item("Culture").ToString.Trim, oScriptRow.Item("PublicKeyToken").ToString.Trim, oScriptRow.Item("ProcessorArchitecture").ToString.Trim, sRetMsg) Then
                            XtraMessageBox.Show("(" & ePntr & ") Update Files." & vbCrLf & vbCrLf & "Method: DeleteGlobalAssembly" & vbCrLf & sRetMsg, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Sub
                        End If
                    Next
                End If
            Next

            ePntr = "12"
            ' After the cleanup loop the server is told to drop the folder for sUpdaterGUID.
            bwUpdate.ReportProgress(7000)
            'remove it from database at the end
            Start.Proxy.RemoveGuidFolder(sUpdaterGUID)

            ePntr = "13"

            ' InStr returns 0 when ":75" is absent, so licensing and the devices database run for
            ' any contract without it; "ABC:75" gives 4 and skips all three.
            If InStr(g_sContract.Trim, ":75") <= 0 Then
                ePntr = "13.1"
                If GetLicense(sRetMsg) Then
                    XtraMessageBox.Show("Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: GetLicense")
                    bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: GetLicense()" & vbCrLf & "Error: " & sRetMsg)
                    Exit Sub
                End If

                ePntr = "13.2"
                If GetLicenseNew(sRetMsg) Then
                    XtraMessageBox.Show("Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: GetLicenseNew")
                    bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: GetLicenseNew()" & vbCrLf & "Error: " & sRetMsg)
                    Exit Sub
                End If

                ePntr = "13.3"
                If CreateDevicesDB(sRetMsg) Then
                    XtraMessageBox.Show("Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: CreateDevicesDB")
                    bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: CreateDevicesDB()" & vbCrLf & "Error: " & sRetMsg)
                    Exit Sub
                End If
            End If

            ePntr = "14"
            ' After any .NET install, every running aspnet_wp process is ended.
            If bNetInstall Then
                Dim aProc As Process() = Process.GetProcessesByName("aspnet_wp")
                Dim p As Process
                For Each p In aProc
                    p.Kill()
                Next
            End If

            ePntr = "15"
            ' bRegister means a type 1 file was handled, so the virtual directory is created on
            ' pStr_Drive.
            If bRegister Then
                CreateVirtualDir(pStr_Drive)
            End If

            ePntr = "16"
            ' The history record is written for the trimmed contract; True ends the run.
            If UpdateHistory(g_sContract.Trim, sRetMsg) Then
                XtraMessageBox.Show("Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: UpdateHistory")
                bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: UpdateHistory()" & vbCrLf & "Error: " & sRetMsg)
                Exit Sub
            End If
            ePntr = "17"
            ' Batch recording has its own Try, so an exception here is reported as an
            ' UpdateCurrBatch error without the ePntr dialog.
            Try
                If pBol_BatchSet Then
                    If UpdateCurrBatch(g_StrAssortCode, g_StrCurrVer, g_StrCurrBatch, g_StrCurrBDate, g_StrUpdateDate, sRetMsg) Then
                        XtraMessageBox.Show("Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: UpdateCurrBatch")
                        bwUpdate.ReportProgress(-1, "Method: UpdateCurrBatch()" & vbCrLf & "Error: " & sRetMsg)
                        Exit Sub
                    End If
                    ePntr = "17.1"
                    ' Each company in m_aCompany, index 0 to UBound, gets CreateSAPHistDB and its
                    ' own batch record; the loop is skipped when the first entry is Nothing.
                    If Not IsNothing(m_aCompany(0)) Then
                        For s As Integer = 0 To UBound(m_aCompany)
                            CreateSAPHistDB(m_aCompany(s))
                            If UpdateCurrBatchDb(g_StrAssortCode, g_StrCurrVer, g_StrCurrBatch, g_StrCurrBDate, g_StrUpdateDate, m_aCompany(s), sRetMsg) Then
                                XtraMessageBox.Show("Update Files - " & sRetMsg & vbCrLf & vbCrLf & "Method: UpdateCurrBatchDb")
                                bwUpdate.ReportProgress(-1, "Method: UpdateCurrBatchDb()" & vbCrLf & "Error: " & sRetMsg)
                                Exit Sub
                            End If
                        Next
                    End If
                End If
            Catch ex As Exception
                ePntr = "17.2"
                XtraMessageBox.Show("Update Files - " & ex.Message & vbCrLf & vbCrLf & "Method: UpdateCurrBatch")
                bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & " Method: UpdateCurrBatch()" & vbCrLf & "Error: " & ex.Message)
            End Try
        Catch ex1 As Exception
            ' The error point is shown first, so the failing step is known before the detailed
            ' message appears.
            MessageBox.Show("Error Point: " & ePntr)
            sRetMsg = ex1.Message
            Dim sInnerException As String = String.Empty
            ' The inner exception's message is added to the report only when present;
            ' sInnerException then begins with the outer message as well.
            If ex1.InnerException IsNot Nothing Then
                sInnerException = sRetMsg & vbCrLf & "Inner: " & ex1.InnerException.Message
            End If
            XtraMessageBox.Show("Update Files - " & ex1.Message & vbCrLf & vbCrLf & ex1.StackTrace.ToString)
            ' The -1 report combines class, method, ePntr, inner message, message and stack trace,
            ' so the progress handler receives the full context.
            bwUpdate.ReportProgress(-1, "Class: " & Me.GetType().Name & "::UpdateFiles() " & "ErrorPoint=" & ePntr & " " & sInnerException & vbCrLf & "Error: " & ex1.Message & vbCrLf & "Stack Trace: " & ex1.StackTrace.ToString)
        End Try

    End Sub

End Class
