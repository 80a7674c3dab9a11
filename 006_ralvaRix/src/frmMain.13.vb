Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Reflection
Imports System.Windows.Forms.ComponentModel.Com2Interop
Imports DevExpress.XtraEditors
Imports IWshRuntimeLibrary
Imports FenbenexXpressParts
Imports Fenbenex.AllSystem

Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Returns 0 on success and -1 on any failure, with the exception message in p_sRtnErr. It
    ''' first fetches the attachment list into m_dsAttachments and sets g_sUpdateURL, then downloads
    ''' from the folder that g_sUpdateURL names. The list comes either live for the current machine
    ''' or from a saved backup, depending on dBackupDate.
    ''' </summary>
    Public Function GetiWshRuntimeLibraryFromServerBAK(ByRef p_sRtnErr As String) As Short

        GetiWshRuntimeLibraryFromServerBAK = 0
        Dim sFileLocation As String = String.Empty
        Dim sRtnErr As String = String.Empty
        Dim iTargetFileSize As Integer = 0

        Try
            Dim sCompany = SQL_Str(txtCompany.Text)

            ' CDate of a bare midnight time yields the default date (1 Jan 0001, 00:00), so this
            ' branch runs when no backup date has been chosen and asks for the live file list.
            If dBackupDate = CDate("#12:00:00 AM#") Then


                Dim CompName As String = String.Empty
                Dim sBuildServer As String = String.Empty
                CompName = Dns.GetHostName()
                sBuildServer = GetServerBuildNumber()

                ' The host name and server build number are sent with the contract, release and
                ' escaped company. g_sUpdateURL is then built from sUpdaterGUID wrapped in braces,
                ' giving the download folder for this updater.
                m_dsAttachments = Start.Proxy.GetServerFileListwCheckEnhancedVersion3(txtContract.Text, txtRelease.Text, sCompany, sUpdaterGUID, sRtnErr, EnhancedFeedback(Me.ProductVersion), "", CompName, sBuildServer, iTargetFileSize)
                g_sUpdateURL = "{" & sUpdaterGUID & "}"
            Else
                m_dsAttachments = Start.Proxy.GetServerFileListFromBackup(txtContract.Text, txtRelease.Text, sCompany, dBackupDate, sRtnErr)
                ' For a backup, colons in the contract become hyphens, and the long date string is
                ' appended as a subfolder. For example, contract "AB:12" gives "{AB-12}/" followed
                ' by the culture-formatted long date of dBackupDate.
                g_sUpdateURL = "{" & txtContract.Text.Replace(":", "-") & "}" + "/" & dBackupDate.ToLongDateString
            End If

            ' Both branches feed g_sUpdateURL, so the file is taken from either the GUID folder or
            ' the contract/backup-date folder.
            sFileLocation = "https://downloads.example/Download/" & g_sUpdateURL & "/interop.IWshRuntimeLibrary.dll.zip"

            Dim webClient As New WebClient

            ' The file is written into the process's current working directory, not a fixed
            ' install path.
            webClient.DownloadFile(sFileLocation, Environment.CurrentDirectory & "\Interop.IWshRuntimeLibrary.dll")

        Catch exc As Exception
            ' Any exception from the list request, URL building or download lands here.
            GetiWshRuntimeLibraryFromServerBAK = -1
            p_sRtnErr = exc.Message
        End Try

    End Function

    ''' <summary>
    ''' Opens the .lnk at sShortcut. WshShell.CreateShortcut loads an existing shortcut or starts an
    ''' empty one, and nothing reaches disk until Save. Empty target or working-directory values are
    ''' replaced with defaults under pStr_WinDrive. On 64-bit systems both paths are moved into
    ''' "Program Files (x86)". Returns False with message and stack trace on any error.
    ''' </summary>
    Public Function FixUpdaterShortcut(sShortcut As String, ByRef sRtnErr As String) As Boolean
        Dim shel As WshShell
        Dim Path As String = ""
        Dim wd As String = ""
        Dim sMessage As String = String.Empty
        Dim sMessage_Detail As String = String.Empty
        Dim iPos As Short

        Try
            Dim link As IWshShortcut

            'create the com object
            shel = New WshShell

            'create the shortcut
            link = DirectCast(shel.CreateShortcut(sShortcut), IWshShortcut)

            Path = link.TargetPath
            wd = link.WorkingDirectory

            ' An empty TargetPath means the shortcut is new or blank, so the standard updater
            ' executable path is assumed.
            If String.IsNullOrEmpty(Path) Then
                Path = pStr_WinDrive & "\PROGRAM FILES\FENBENEX\FENBENEX PRODUCT UPDATER\RALVARIX.EXE"
            End If

            If String.IsNullOrEmpty(wd) Then
                wd = pStr_WinDrive & "\PROGRAM FILES\FENBENEX\FENBENEX PRODUCT UPDATER"
            End If

            ' The defaults and rewrites above are only written back into the link inside this
            ' 64-bit branch. On other systems the link keeps its existing target and directory.
            If g_b64BitDetected Then
                link.TargetPath = ""
                link.WorkingDirectory = ""

                ' InStr is 1-based and returns 0 when not found, so "If iPos" is true only when
                ' "PROGRAM FILES" occurs.
                iPos = InStr(Path.ToUpper, "PROGRAM FILES", CompareMethod.Text)
                If iPos Then
                    Dim iPos_86 As Short
                    iPos_86 = InStr(Path.ToUpper, "PROGRAM FILES (X86)", CompareMethod.Text)
                    ' The rewrite is skipped when "(x86)" is already present, so repeated runs
                    ' don't produce "Program Files (x86) (x86)".
                    If iPos_86 = 0 Then
                        ' 13 is the length of "PROGRAM FILES". For example, "C:\PROGRAM
                        ' FILES\FENBENEX\X.EXE" gives iPos 4, keeps "C:\", and resumes at position
                        ' 17. The result is "C:\Program Files (x86)\FENBENEX\X.EXE".
                        Path = Mid(Path, 1, iPos - 1) & "Program Files (x86)" & Mid(Path, iPos + 13, Len(Path))
                    End If
                End If

                iPos = InStr(wd.ToUpper, "PROGRAM FILES", CompareMethod.Text)
                If iPos Then
                    Dim iPos_86 As Short
                    iPos_86 = InStr(wd.ToUpper, "PROGRAM FILES (X86)", CompareMethod.Text)
                    If iPos_86 = 0 Then
                        wd = Mid(wd, 1, iPos - 1) & "Program Files (x86)" & Mid(wd, iPos + 13, Len(wd))
                    End If
                End If

                link.TargetPath = Path
                link.WorkingDirectory = wd
            End If

            ' The shortcut's icon is pointed at the executable only when the target is the updater
            ' executable itself.
            If Path.ToUpper.Contains("RALVARIX.EXE") Then
                link.IconLocation = Path
            End If
            link.Save()

            FixUpdaterShortcut = True

        Catch exc As Exception
            sRtnErr = exc.Message & vbNewLine & vbNewLine & exc.StackTrace
            FixUpdaterShortcut = False
        End Try

    End Function

    ''' <summary>
    ''' Same x86 rewrite as FixUpdaterShortcut, but with no default paths. An empty target or
    ''' working directory stays empty, and on 64-bit systems it is written back empty.
    ''' </summary>
    Public Function EditShortCut(sShortcut As String, ByRef sRtnErr As String) As Boolean
        Dim shel As WshShell
        Dim Path As String = ""
        Dim wd As String = ""
        Dim sMessage As String = String.Empty
        Dim sMessage_Detail As String = String.Empty
        Dim iPos As Short

        Try
            Dim link As IWshShortcut

            'create the com object
            shel = New WshShell

            'create the shortcut
            link = DirectCast(shel.CreateShortcut(sShortcut), IWshShortcut)

            Path = link.TargetPath
            wd = link.WorkingDirectory

            If g_b64BitDetected Then
                link.TargetPath = ""
                link.WorkingDirectory = ""

                ' Inserts "(x86)" after "Program Files" in the target unless it is already there.
                ' The slice arithmetic is the same as in FixUpdaterShortcut.
                iPos = InStr(Path.ToUpper, "PROGRAM FILES", CompareMethod.Text)
                If iPos Then
                    Dim iPos_86 As Short
                    iPos_86 = InStr(Path.ToUpper, "PROGRAM FILES (X86)", CompareMethod.Text)
                    If iPos_86 = 0 Then
                        Path = Mid(Path, 1, iPos - 1) & "Program Files (x86)" & Mid(Path, iPos + 13, Len(Path))
                    End If
                End If

                iPos = InStr(wd.ToUpper, "PROGRAM FILES", CompareMethod.Text)
                If iPos Then
                    Dim iPos_86 As Short
                    iPos_86 = InStr(wd.ToUpper, "PROGRAM FILES (X86)", CompareMethod.Text)
                    If iPos_86 = 0 Then
                        wd = Mid(wd, 1, iPos - 1) & "Program Files (x86)" & Mid(wd, iPos + 13, Len(wd))
                    End If
                End If

                link.TargetPath = Path
                link.WorkingDirectory = wd
            End If

            If Path.ToUpper.Contains("RALVARIX.EXE") Then
                link.IconLocation = Path
            End If
            link.Save()

            EditShortCut = True

        Catch exc As Exception
            sRtnErr = exc.Message & vbNewLine & vbNewLine & exc.StackTrace
            EditShortCut = False
        End Try

    End Function
    ''' <summary>
    ''' Reads the target and working directory from the shortcut at sShortcutCopy and writes them
    ''' into the shortcut at sShortcutCreate, which is saved as a new or overwritten file. The
    ''' "Program Files" folder is adjusted to match the machine: "(x86)" is added on 64-bit systems
    ''' and removed otherwise. sPoint records the last step reached, so a failure report shows where
    ''' it stopped.
    ''' </summary>
    Public Function CreateShortCut(ByVal sShortcutCopy As String, ByVal sShortcutCreate As String) As Boolean
        Dim sPoint As String = String.Empty
        Dim iPos As Short
        Dim sPath As String = ""
        Dim sWD As String = ""

        Try

            'Retrieve link object for shortcut

            sPoint = "1"

            sPoint = "2"

            sPoint = "3"
            sPoint = "4"
            ' Two separate WshShell instances are used, one per shortcut. The copy is only read,
            ' and only linkCreate is saved.
            Dim linkCopy As IWshShortcut = DirectCast(New WshShell().CreateShortcut(sShortcutCopy), IWshShortcut)

            sPoint = "5"
            Dim linkCreate As IWshShortcut = DirectCast(New WshShell().CreateShortcut(sShortcutCreate), IWshShortcut)

            sPoint = "6"

            sPath = linkCopy.TargetPath
            sPoint = "7"

            sWD = linkCopy.WorkingDirectory
            sPoint = "8"

            ' The destination's target and directory are blanked first and assigned the adjusted
            ' values after the bitness branch.
            linkCreate.TargetPath = ""
            sPoint = "9"

            linkCreate.WorkingDirectory = ""
            sPoint = "10"

            If g_b64BitDetected Then
                sPoint = "11"
                ' On 64-bit systems this adds "(x86)" with the same 13-character slice as the
                ' other shortcut methods.
                iPos = InStr(sPath.ToUpper, "PROGRAM FILES", CompareMethod.Text)
                sPoint = "12"
                If iPos Then
                    sPoint = "13"
                    Dim iPos_86 As Short
                    iPos_86 = InStr(sPath.ToUpper, "PROGRAM FILES (X86)", CompareMethod.Text)
                    sPoint = "14"
                    If iPos_86 = 0 Then
                        sPoint = "15"
                        sPath = Mid(sPath, 1, iPos - 1) & "Program Files (x86)" & Mid(sPath, iPos + 13, Len(sPath))
                    End If
                End If
                sPoint = "16"
                iPos = InStr(sWD.ToUpper, "PROGRAM FILES", CompareMethod.Text)
                sPoint = "17"
                If iPos Then
                    sPoint = "18"
                    Dim iPos_86 As Short
                    iPos_86 = InStr(sWD.ToUpper, "PROGRAM FILES (X86)", CompareMethod.Text)
                    sPoint = "19"
                    If iPos_86 = 0 Then
                        sPoint = "20"
                        sWD = Mid(sWD, 1, iPos - 1) & "Program Files (x86)" & Mid(sWD, iPos + 13, Len(sWD))
                    End If
                End If
            Else
                sPoint = "21"
                ' On 32-bit systems the reverse applies: "(x86)" is stripped when present and
                ' plain "Program Files" paths are left alone.
                iPos = InStr(sPath.ToUpper, "PROGRAM FILES", CompareMethod.Text)
                sPoint = "22"
                If iPos Then
                    sPoint = "23"
                    Dim iPos_86 As Short
                    iPos_86 = InStr(sPath.ToUpper, "PROGRAM FILES (X86)", CompareMethod.Text)
                    sPoint = "24"
                    If iPos_86 Then
                        sPoint = "25"
                        ' 19 is the length of "PROGRAM FILES (X86)". For example, "C:\Program
                        ' Files (x86)\App" gives iPos 4 and becomes "C:\Program Files\App".
                        sPath = Mid(sPath, 1, iPos - 1) & "Program Files" & Mid(sPath, iPos + 19, Len(sPath))
                    End If
                End If
                sPoint = "26"
                iPos = InStr(sWD.ToUpper, "PROGRAM FILES", CompareMethod.Text)
                sPoint = "27"
                If iPos Then
                    sPoint = "28"
                    Dim iPos_86 As Short
                    iPos_86 = InStr(sWD.ToUpper, "PROGRAM FILES (X86)", CompareMethod.Text)
                    sPoint = "29"
                    If iPos_86 Then
                        sPoint = "30"
                        sWD = Mid(sWD, 1, iPos - 1) & "Program Files" & Mid(sWD, iPos + 19, Len(sWD))
                    End If
                End If
            End If

            sPoint = "31"
            linkCreate.TargetPath = sPath

            sPoint = "32"

            linkCreate.WorkingDirectory = sWD

            sPoint = "33"
            ' Save writes the destination .lnk file. An error here or earlier is reported with the
            ' sPoint value of the last completed step.
            linkCreate.Save()

            sPoint = "34"
            linkCopy = Nothing
            sPoint = "35"

            CreateShortCut = True

        Catch ex As Exception
            ' The user sees the method name, message and error point, and the same details plus
            ' the stack trace go to ReportError.
            XtraMessageBox.Show(Me, MethodInfo.GetCurrentMethod().Name & " - " & ex.Message & vbNewLine & "Error Point: " & sPoint, Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)

            Dim sRtnSQL As String = ""

            Call ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType().Name & " Method: " & MethodInfo.GetCurrentMethod().ToString() & vbNewLine & "Error Point: " & sPoint.ToString & vbNewLine & "Error: " & ex.Message & vbNewLine & "Stack Trace: " & ex.StackTrace.ToString(), sRtnSQL, ProductVersion)

            CreateShortCut = False
        End Try
    End Function

    ''' <summary>
    ''' Streams the zip for the row's "item" from the updater's GUID folder into the caller's
    ''' FileStream and updates the shared progress counters. It then copies the file named by the
    ''' item from the updater Temp folder into sTargetDir and deletes the temp copy. fs is closed
    ''' here, so the caller must not reuse it.
    ''' </summary>
    Public Sub GetCleanupFromServer(row As DataRow, ByVal iLoop As Integer, ByVal sFileLocation As String, ByVal localpointer() As Byte, ByVal AttachmentSize As Long, ByVal cn As SqlConnection, fs As FileStream)

        Try

            ' The download name is the trimmed item plus ".zip", while the copy below uses the
            ' item name without ".zip".
            Dim request As HttpWebRequest = WebRequest.Create("https://downloads.example/Download/{" & sUpdaterGUID & "}" & "/" & row("item").ToString.Trim & ".zip")
            Dim response As HttpWebResponse = request.GetResponse()
            Dim ioWebStream As System.IO.Stream = response.GetResponseStream()

            ' ContentLength comes from the response header and is -1 when the server sends none.
            iCurrentDownloadSize = response.ContentLength

            ' The buffer holds 65,500 bytes (indices 0 to 65499).
            Dim data(65499) As Byte
            Dim bytesToRead As Integer = data.Length
            Dim bytesRead As Integer = 0

            Try
                ' bytesToRead is never reduced, so the loop runs until Read returns 0 at the end
                ' of the stream. Each pass writes whatever Read returned, which may be less than a
                ' full buffer.
                Do While bytesToRead > 0
                    Dim n As Integer = ioWebStream.Read(data, 0, bytesToRead)

                    If n = 0 Then
                        Exit Do
                    End If

                    fs.Write(data, 0, n)

                    'write to file

                    bytesRead = bytesRead + n
                    ' iComplete counts bytes for this file, while iTotalComplete keeps
                    ' accumulating across calls and is not reset here.
                    iComplete = bytesRead
                    iTotalComplete = iTotalComplete + n
                Loop

            Finally
                ' Both the response stream and the caller's FileStream are closed even when
                ' reading or writing throws. The file is therefore released before the copy below.
                ioWebStream.Close()
                fs.Close()
            End Try

            ' The Temp folder sits under "Program Files (x86)" on 64-bit systems and under
            ' "Program Files" otherwise. Copy overwrites an existing file in sTargetDir.
            If g_b64BitDetected Then
                File.Copy(pStr_WinDrive & "\Program Files (x86)\FenbeNex\Updater\Temp\" & row("item").ToString.Trim, sTargetDir & "\" & row("item").ToString.Trim, True)
                File.Delete(pStr_WinDrive & "\Program Files (x86)\FenbeNex\Updater\Temp\" & row("item").ToString.Trim)
            Else
                File.Copy(pStr_WinDrive & "\Program Files\FenbeNex\Updater\Temp\" & row("item").ToString.Trim, sTargetDir & "\" & row("item").ToString.Trim, True)
                File.Delete(pStr_WinDrive & "\Program Files\FenbeNex\Updater\Temp\" & row("item").ToString.Trim)
            End If


        Catch exc As Exception
            ' This exact message text means the target file is mapped by a running process. In
            ' that case only the temp file is deleted, and no message or error report is produced.
            ' The match compares literal text, so a differently worded message falls to the
            ' reporting branch.
            If exc.Message.Trim = "The requested operation cannot be performed on a file with a user-mapped section open." Then
                If g_b64BitDetected Then
                    File.Delete(pStr_WinDrive & "\Program Files (x86)\FenbeNex\Updater\Temp\" & row("item").ToString.Trim)
                Else
                    File.Delete(pStr_WinDrive & "\Program Files\FenbeNex\Updater\Temp\" & row("item").ToString.Trim)
                End If
            Else
                XtraMessageBox.Show(Me, MethodInfo.GetCurrentMethod().Name & " - " & exc.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                Dim sRtnSQL As String = ""

                Call ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType().Name & " Method: " & MethodInfo.GetCurrentMethod().ToString() & vbNewLine & "Error: " & exc.Message & vbNewLine & "Stack Trace: " & exc.StackTrace.ToString(), sRtnSQL, ProductVersion)

                Exit Sub
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Keeps asking until a CD drive is ready, or the user aborts or ignores. It then records the
    ''' output drive and CD mode and starts bwCheckFiles on the background worker to fetch files,
    ''' showing a wait form. The integer result is never assigned, so it returns 0.
    ''' </summary>
    Private Function CreateCD(ByVal pStr_Err As Object) As Integer

        ' pInt_CreateCD is a form-level flag, set before any prompt so it holds even if the user
        ' aborts.
        pInt_CreateCD = 1

        'Get the CD Drive
        Dim pBln_Found As Boolean = False
        ' iUpdateCD is 2 when a drive is found, 0 on Abort and 3 on Ignore. The value is copied
        ' into iCDType for the worker.
        Dim iUpdateCD As Integer = 2
        Dim iReturnValue As MsgBoxResult = vbAbort

        Try

            ' Retry falls through and loops, calling GetDriveCD again. Only Abort or Ignore leaves
            ' the loop without a ready drive.
            Do While Not pBln_Found
                pStr_CDDrive = GetDriveCD(pBln_Found)

                If Not pBln_Found Then
                    iReturnValue = XtraMessageBox.Show(Me, "Drive " & pStr_CDDrive & " is not ready ?" & vbCrLf & "If you select Ignore, The data will be downloaded to your local drive and you can copy to CD", Text, MessageBoxButtons.AbortRetryIgnore, MessageBoxIcon.Question)

                    If iReturnValue = vbAbort Then
                        iUpdateCD = 0
                        Exit Function
                    ElseIf iReturnValue = vbIgnore Then
                        iUpdateCD = 3
                        Exit Do
                    End If

                End If
            Loop
            ' Ignore (type 3) writes to the local drive instead of the CD.
            pStr_CDOUT = If(iUpdateCD = 3, GetWinDrive(), pStr_CDDrive)

            ' bForce and iCDType are form state read by the background work. They must be set
            ' before RunWorkerAsync starts it.
            bForce = True
            iCDType = iUpdateCD
            ' The grid is unbound and the controls disabled while the worker runs, presumably
            ' re-enabled when the worker completes.
            gcFiles.DataSource = Nothing
            EnableDisableEverything(False)

            lblUpdate.Text = "Getting Files From FenbeNex..."
            'Start background working task

            frmStatusWait = New frmStatusWait()
            ' Centres the wait form horizontally over this form. For example, Left 100, Width 800
            ' and a 300-wide dialog give 100 + 250 = 350. Vertically its top sits at the middle of
            ' pnGrid.
            frmStatusWait.Left = Me.Left + (Me.Width - frmStatusWait.Width) / 2
            frmStatusWait.Top = Me.Top + pnGrid.Top + pnGrid.Height / 2
            frmStatusWait.lblStatus.Text = "Getting Files From FenbeNex..."

            frmStatusWait.Show(Me)

            bwCheckFiles.WorkerReportsProgress = True
            bwCheckFiles.WorkerSupportsCancellation = True
            ' RunWorkerAsync throws if bwCheckFiles is already busy, and the catch below then
            ' reports that error.
            bwCheckFiles.RunWorkerAsync()

        Catch ex As Exception
            XtraMessageBox.Show(Me, MethodInfo.GetCurrentMethod().Name & " - " & ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)

            Dim sRtnSQL As String = ""

            Call ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType().Name & " Method: " & MethodInfo.GetCurrentMethod().ToString() & vbNewLine & "Error: " & ex.Message & vbNewLine & "Stack Trace: " & ex.StackTrace.ToString(), sRtnSQL, ProductVersion)

        End Try
    End Function

    ''' <summary>
    ''' Loads the company list, registers the ODBC user for "FENBENEX", then adds a label user and
    ''' an ODBC user for each company. The first nonzero return code is shown to the user and stops
    ''' the run. Only a complete pass returns True; every early exit or exception returns False.
    ''' </summary>
    Public Function UpdateFenbeNexSecurity() As Boolean

        Dim sRtnErr As String = ""

        Try
            pStr_Drive = GetWinDrive()

            Dim sCompanies() As String
            Dim i As Integer
            Dim sCompNbrs As String = ""

            Dim iReturnCode As Short
            Dim dtCompanies As DataTable

            LoadCompanies(sCompNbrs, True, sCompanies, dtCompanies, True)

            ' A Nothing first element means no companies were loaded, so nothing is changed and
            ' False is returned.
            If IsNothing(sCompanies(0)) Then Exit Function

            i = 0
            ' The shared "FENBENEX" entry is added before any company. If it fails, no company is
            ' processed.
            iReturnCode = SQLControl.AddFenbeNexUserODBC("FENBENEX", sRtnErr)
            If iReturnCode <> 0 Then
                XtraMessageBox.Show(Me, sRtnErr, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Function
            End If

            ' UBound covers every element, including the last. The label user is added before the
            ' normal user for each company.
            For i = 0 To UBound(sCompanies)
                iReturnCode = SQLControl.AddFenbeNexLabelUserODBC(sCompanies.GetValue(i), sRtnErr)
                If iReturnCode <> 0 Then
                    XtraMessageBox.Show(Me, sRtnErr, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Function
                End If
                iReturnCode = SQLControl.AddFenbeNexUserODBC(sCompanies.GetValue(i), sRtnErr)
                If iReturnCode <> 0 Then
                    XtraMessageBox.Show(Me, sRtnErr, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Function
                End If

            Next

            Return True

        Catch ex As Exception
            XtraMessageBox.Show(Me, MethodInfo.GetCurrentMethod().Name & " - " & ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)

            ' The error is reported with the form's company, contract and release, not with the
            ' company being processed when it failed.
            ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType().Name & " Method: " & MethodInfo.GetCurrentMethod().ToString() & vbNewLine & "Error: " & ex.Message & vbNewLine & "Stack Trace: " & ex.StackTrace.ToString(), sRtnErr, ProductVersion)

        End Try
    End Function

End Class
