' Runs the main form's update check and what follows it. A button click shows a waiting indicator
' and starts the bwCheckFiles worker. That worker's progress report then reads the row counts of
' dsFilesToUpdate and dsRuntimes to decide whether to prompt the user, launch runtime updates,
' bring out-of-date SQL companies up to the current batch, and finally start bwUpdate. A progress
' value of -1 means the check failed, and any error text travels in UserState. The other handlers
' open dialogs or call helper routines from menu items and field events.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars

Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Runs after bwCheckFiles reports, on the UI thread, and acts as the decision point of the
    ''' update. bOK means files will be copied and bCancel means the user declined. The two are set
    ''' separately because declining files with zero rows still allows runtime updates. Every path
    ''' that stops before bwUpdate calls EnableDisableEverything(True) to undo the lockout from
    ''' btUpdateCurrent_ItemClick, except the Cancel exit in the company check.
    ''' </summary>
    Private Sub bwCheckFiles_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bwCheckFiles.ProgressChanged
        Dim bOK As Boolean = False
        Dim bCancel As Boolean = False
        Dim iResponse As Integer = 0
        Dim dtCompany As DataTable
        Try
            ' The waiting panel, indicator and status form are closed first, so they vanish
            ' whether the check succeeded or failed.
            pnUpdate.Visible = False
            GettingFiles.Close()
            If Not IsNothing(frmStatusWait) Then frmStatusWait.Close()
            gvFiles.OptionsView.ShowAutoFilterRow = False

            ' A value of -1 is the worker's failure signal, and any other value is taken as a
            ' finished check.
            If e.ProgressPercentage = -1 Then
                Call EnableDisableEverything(True)
                ' A blank UserState ends the check silently with the UI re-enabled, and only a
                ' non-blank message is reported and clears the backup date.
                If e.UserState.ToString.Trim <> "" Then
                    ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & "Error: " & e.UserState.ToString.Trim, "", ProductVersion)
                    ' This literal converts to Date.MinValue, the value this form uses for "no
                    ' backup date" on each abandoned update.
                    dBackupDate = CDate("1/1/0001 12:00:00 AM")
                End If

            Else
                bValidateGAC = False
                Dim response As DialogResult
                ' There are three branches on the file count: exactly one, none, or more than one.
                ' Only the single and multiple cases bind the grid and can set bOK.
                If dsFilesToUpdate.Tables(0).Rows.Count = 1 Then
                    gcFiles.DataSource = dsFilesToUpdate.Tables(0)
                    ' When the offered batch matches the installed batch, a plain Yes/No box is
                    ' enough. Otherwise frmBatchUpdate tells the user about the batch change and
                    ' returns the answer through LoadMessage.
                    If sUpdateBatch = sCurrentBatch Then
                        response = XtraMessageBox.Show("There is 1 file that needs to be updated." & vbCrLf & vbCrLf & "Update Information has been placed on the clipboard and can be pasted into excel." & vbCrLf & vbCrLf & "Would you like to update this file?", "FenbeNex Product Updater", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    Else
                        Dim frmBatchUp As New frmBatchUpdate
                        frmBatchUp.sCurrentBatch = sCurrentBatch
                        frmBatchUp.sNewBatch = sUpdateBatch
                        frmBatchUp.sFileCount = 1
                        response = frmBatchUp.LoadMessage()
                    End If

                    ' DialogResult is compared with MsgBoxResult here, which works because both
                    ' enums give No the value 7. Any answer other than No counts as consent.
                    If response = MsgBoxResult.No Then
                        bOK = False
                        dBackupDate = CDate("1/1/0001 12:00:00 AM")
                        bCancel = True
                    Else
                        bOK = True
                        bCancel = False
                    End If
                ElseIf dsFilesToUpdate.Tables(0).Rows.Count = 0 Then
                    gcFiles.DataSource = Nothing
                    dBackupDate = CDate("1/1/0001 12:00:00 AM")
                    bOK = False
                    If dsRuntimes.Tables(0).Rows.Count > 0 Then
                        response = XtraMessageBox.Show(Me, "There are runtime files that need to be updated." & vbCrLf & "Would you like to update these files?", Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                        If response = MsgBoxResult.No Then
                            bCancel = True
                        End If
                    Else
                        XtraMessageBox.Show(Me, "There are 0 files to be updated.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)

                    End If
                Else
                    gcFiles.DataSource = dsFilesToUpdate.Tables(0)
                    If sUpdateBatch = sCurrentBatch Then
                        response = XtraMessageBox.Show("There are " & dsFilesToUpdate.Tables(0).Rows.Count & " files that need to be updated." & vbCrLf & vbCrLf & "Update Information has been placed on the clipboard and can be pasted into excel." & vbCrLf & vbCrLf & "Would you like to update these files?", "FenbeNex Product Updater", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    Else
                        Dim frmBatchUp As New frmBatchUpdate
                        frmBatchUp.sCurrentBatch = sCurrentBatch
                        frmBatchUp.sNewBatch = sUpdateBatch
                        frmBatchUp.sFileCount = dsFilesToUpdate.Tables(0).Rows.Count.ToString.Trim
                        response = frmBatchUp.LoadMessage()
                    End If

                    If response = MsgBoxResult.No Then
                        bOK = False
                        dBackupDate = CDate("1/1/0001 12:00:00 AM")
                        bCancel = True
                    Else
                        bOK = True
                        bCancel = False
                    End If
                End If
                If bOK Then

                    ' The product-update database and image tables are created only when files
                    ' will actually be copied.
                    Call CreateProdUpdDB()
                    ' The tables that image projects (file type 21) are imported into.
                    Call CreateWsImages("")
                    Call CreateWsImageThemesAndTags("")

                End If

                ' Runtime updates do not depend on bOK. For example, zero files plus two runtimes
                ' with a Yes answer runs frmLaunchRuntimes, then falls through to the not-bOK
                ' branch.
                If Not bCancel AndAlso dsRuntimes.Tables(0).Rows.Count > 0 Then

                    XtraMessageBox.Show(Me, "Proceeding to update runtime files.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)

                    Dim frmLaunch As New frmLaunchRuntimes
                    frmLaunch.dsEXE = dsRuntimes
                    frmLaunch.sRelease = txtRelease.Text.Trim
                    frmLaunch.sContract = txtContract.Text.Trim
                    ' ShowDialog is modal, so runtime updates finish before the company batch
                    ' check below begins.
                    frmLaunch.ShowDialog()

                End If

                ' The company batch check applies only to SQL installs, and only when
                ' GetMacVersion returns 0.
                If bOK AndAlso bSQL Then
                    If GetMacVersion(pStr_Drive & CST_WSESDIR, pStr_Drive & CST_WSPRDIR, sTargetDir, sMacVersion) = 0 Then
                        ' If m_aCompany(0) is already filled from earlier, the body is skipped.
                        ' Otherwise it runs at most once: no selection exits from inside, and a
                        ' selection makes the loop condition false.
                        Do While IsNothing(m_aCompany(0))
                            LoadCompanies(sMacVersion, True, m_aCompany, dtCompany, False)
                            If IsNothing(m_aCompany(0)) Then
                                XtraMessageBox.Show(Me, "You did not select a database." & vbCrLf & vbCrLf & "Nothing will be updated.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                bOK = False
                                Exit Do
                            End If

                            ' aCompanies collects each selected company for which GetCurrBatchDB
                            ' returns False, and x counts them. iResponse is reused here only as a
                            ' loop index.
                            Dim x As Integer = 0
                            Dim aCompanies(0) As String
                            For iResponse = 0 To UBound(m_aCompany)
                                If Not GetCurrBatchDB(m_aCompany(iResponse), DLLRegister.g_StrAssortCode, g_StrCurrBatch) Then
                                    ' The array grows by one slot per match, so with three of five
                                    ' companies behind, it ends with indexes 0 to 2.
                                    ReDim Preserve aCompanies(x)
                                    aCompanies(x) = m_aCompany(iResponse)
                                    x += 1
                                End If
                            Next
                            If x > 0 Then
                                Dim bFolder As Boolean = False
                                ' An "ES" version checks CST_WSESDIR and any other version checks
                                ' CST_WSPRDIR. When that folder is missing, no prompt appears and
                                ' the update continues.
                                If sMacVersion = "ES" Then
                                    If System.IO.Directory.Exists(pStr_Drive & CST_WSESDIR) Then
                                        bFolder = True
                                    End If
                                Else
                                    If System.IO.Directory.Exists(pStr_Drive & CST_WSPRDIR) Then
                                        bFolder = True
                                    End If
                                End If
                                If bFolder Then
                                    Dim iMsg As DialogResult = XtraMessageBox.Show("One or more of the companies are out of date." & vbCrLf & _
                                        "The Product Updater needs to update these companies to the latest batch before continuing with the update." & vbCrLf & vbCrLf & _
                                        "Click YES to update. Click NO to skip or CANCEL to abort.", Me.Text, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)
                                    ' Yes runs the SQL table update for the out-of-date companies.
                                    ' No skips them and the file update continues. Cancel, or
                                    ' closing the box, leaves the handler at once, and dBackupDate
                                    ' keeps its value.
                                    If iMsg = DialogResult.Yes Then
                                        ' The starting value is always replaced by one of the two
                                        ' branches below.
                                        Dim sDir As String = pStr_Drive & CST_WSESDIR
                                        If sMacVersion = "ES" Then
                                            sDir = pStr_Drive & CST_WSESDIR
                                        Else
                                            sDir = pStr_Drive & CST_WSPRDIR
                                        End If
                                        Dim frmUpdate As New frmUpdateTables
                                        frmUpdate.sTargetDir = sDir
                                        frmUpdate.sMacVersion = sMacVersion
                                        frmUpdate.Companies = aCompanies
                                        frmUpdate.UpdateType = frmUpdateTables.UpdateEnum.SQL
                                        frmUpdate.LoadCompanies()
                                    ElseIf iMsg <> DialogResult.No Then
                                        EnableDisableEverything(True)
                                        Exit Sub
                                    End If
                                End If
                            End If
                        Loop
                    End If
                End If
                If bOK Then
                    ' The grid scans for items ending in EXE, in any case. For "Setup.exe" (length
                    ' 9), Mid from position 7 takes "exe", and the name becomes Mid(1, 5) =
                    ' "Setup", since GetProcessesByName expects no extension.
                    For Each dr As DataRow In dsCreateFiles.Tables(0).Rows
                        If Mid(dr("item").ToString.Trim, Len(dr("item").ToString.Trim) - 2, 3).ToUpper = "EXE" Then
                            Dim sName As String = Mid(dr("item").ToString.Trim, 1, Len(dr("item").ToString.Trim) - 4)
                            Dim p() = Process.GetProcessesByName(sName)

                            ' The first running match opens frmRunningPrograms with the whole file
                            ' list, and scanning stops there, so a single dialog covers every
                            ' running program.
                            If p.Length > 0 Then
                                Dim frmProgs As New frmRunningPrograms
                                frmProgs.dsFiles = dsCreateFiles
                                frmProgs.ShowDialog()
                                Exit For
                            End If
                        End If
                    Next
                End If

                If bOK Then
                    ' This only sets CancellationPending on the check worker, and its DoWork code
                    ' decides whether to act on it.
                    Call bwCheckFiles.CancelAsync()

                    'begin updating files
                    pbUpdate.Visible = True
                    pbUpdate.Properties.Minimum = 0

                    ' Maximum is an Integer, so a byte total above 2,147,483,647 is capped at
                    ' Integer.MaxValue. The step of 262144 is 256 x 1024 bytes.
                    Dim lMaxBytes As Long = GetTotalBytes()
                    pbUpdate.Properties.Maximum = CInt(Math.Min(lMaxBytes, CLng(Integer.MaxValue)))
                    pbUpdate.Properties.Step = 262144
                    ' These flags are set on bwUpdate before RunWorkerAsync so that its
                    ' ReportProgress and CancelAsync calls are accepted.
                    bwUpdate.WorkerReportsProgress = True
                    bwUpdate.WorkerSupportsCancellation = True
                    bwUpdate.RunWorkerAsync()

                Else
                    ' This is reached when the user declined, no files were listed, or no database
                    ' was selected. The UI is unlocked and the backup date cleared.
                    Call EnableDisableEverything(True)
                    dBackupDate = CDate("1/1/0001 12:00:00 AM")

                End If
            End If
        Catch ex As Exception
            ' Any exception re-enables the UI first, so the form is never left locked, then shows
            ' the message and reports it with its stack trace.
            Call EnableDisableEverything(True)
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Dim sErr As String = ""
            ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sErr, ProductVersion)

        End Try
    End Sub

    ''' <summary>
    ''' Starts the update check. The UI stays disabled until bwCheckFiles_ProgressChanged re-enables
    ''' it or the check moves on to bwUpdate.
    ''' </summary>
    Private Sub btUpdateCurrent_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles btUpdateCurrent.ItemClick
        Try
            bForce = False
            iCDType = 0
            gcFiles.DataSource = Nothing
            Call EnableDisableEverything(False)

            lblUpdate.Text = "Getting Files From FenbeNex..."
            ' The indicator is centred horizontally over the form and placed at the vertical
            ' middle of pnGrid. For a form 800 wide and an indicator 300 wide, it sits 250 pixels
            ' in from the form's left edge.
            GettingFiles.Left = Me.Left + ((Me.Width - GettingFiles.Width) / 2)
            GettingFiles.Top = Me.Top + pnGrid.Top + (pnGrid.Height / 2)

            GettingFiles.SetDescription("Getting Files From FenbeNex...")
            GettingFiles.Show(Me)

            bwCheckFiles.WorkerReportsProgress = True
            bwCheckFiles.WorkerSupportsCancellation = True
            bwCheckFiles.RunWorkerAsync()

        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Dim sErr As String = ""
            ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sErr, ProductVersion)

        End Try
    End Sub
    ''' <summary>
    ''' Keeps pnUpdate centred inside pnGrid. A 600 by 400 grid with a 200 by 100 panel gives Left
    ''' 200 and Top 150.
    ''' </summary>
    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        pnUpdate.Left = (pnGrid.Width - pnUpdate.Width) / 2
        pnUpdate.Top = (pnGrid.Height - pnUpdate.Height) / 2
    End Sub

    Private Sub mnuCreateCD_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles mnuCreateCD.ItemClick
        Dim sErrMsg As String = ""
        If CreateCD(sErrMsg) <> 0 Then

        End If

    End Sub

    Private Sub mnuUpdateTablesButton_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles mnuUpdateTablesButton.ItemClick
        UpdateTables()

    End Sub
    Private Sub mnuUpdateProjects_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles mnuUpdateProjects.ItemClick
        UpdateXmlFiles(1)
    End Sub

    Private Sub mnuExit_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles mnuExit.ItemClick
        Me.Close()
    End Sub

    ''' <summary>
    ''' A FileNotFoundException is read as the frmDebug assembly being absent from the GAC. It is
    ''' caught before the general handler so the user gets a friendlier prompt.
    ''' </summary>
    Private Sub mnuSetDebugFlags_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles mnuSetDebugFlags.ItemClick
        Try
            Dim frm As New frmDebug
            frm.ShowDialog()

        Catch ex As System.IO.FileNotFoundException
            Dim sErrMsg As String = ex.Message
            ' Technical details, meaning the missing file message, appear only if the user asks
            ' for them.
            If XtraMessageBox.Show(Me, "This option is not yet available. Please update first and then retry." & vbCrLf & vbCrLf & "Show technical details?", "Warning", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Yes Then
                XtraMessageBox.Show(Me, "Missing from Global Assembly Cache (GAC): " & vbCrLf & sErrMsg, "Technical Details", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            End If

        Catch ex As Exception
            XtraMessageBox.Show(Me, "Error: " & ex.Message, "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)

        End Try
    End Sub
    Private Sub mnuSetAutoUpdateFlag_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles mnuSetAutoUpdateFlag.ItemClick
        Try
            Dim frm As New frmAutoUpdateWorkstations
            frm.ShowDialog()

        Catch ex As Exception
            XtraMessageBox.Show(Me, "Error: " & ex.Message, "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Validation runs when focus leaves the release field, and any error is shown rather than
    ''' thrown.
    ''' </summary>
    Private Sub txtRelease_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRelease.Leave
        Try
            CheckForReleaseValue()

        Catch ex As Exception
            XtraMessageBox.Show(Me, "Error: " & ex.Message, "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Forces sMacVersion to "SAP", a field the update flow above also reads. It then opens one
    ''' FixIdentityColumn import dialog per row of dtSAPCompanyLogininfo.
    ''' </summary>
    Private Sub btPostUpgrade_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles btPostUpgrade.ItemClick
        sMacVersion = "SAP"
        Dim aCompany() As String
        Dim dtCompany As DataTable
        LoadCompanies(sMacVersion, True, aCompany, dtCompany, True)
        ' Work goes ahead only when the company picker returned at least a first entry.
        If Not IsNothing(aCompany(0)) Then
            For Each dr As DataRow In dtSAPCompanyLogininfo.Rows
                Dim frm As New frmImportSAPTables
                With frm
                    .ExecutionType = frmImportSAPTables.c_eExecutionType.FixIdentityColumn
                    ' Server and database credentials come from SQLControl, while the company name
                    ' and its user login come from each row.
                    .Server = SQLControl.sHANACompanyServer
                    .CompanyDB = dr("name")
                    .DBUserName = SQLControl.sHANAUser
                    .DBPassword = SQLControl.sHANAPass
                    .SAPUser = dr("userid")
                    .SAPPassword = dr("password")
                    .ShowDialog()
                    ' A form shown with ShowDialog is not disposed when closed, so each dialog is
                    ' disposed before the next row.
                    .Dispose()
                End With
            Next
        End If
    End Sub
End Class
