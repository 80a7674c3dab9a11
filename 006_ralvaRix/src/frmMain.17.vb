' Holds the main form's update and maintenance actions: installing the two client updater
' executables, reading the installed system build to decide which menus appear, and starting file
' checks in the background. Each update menu entry sets bForce and iCDType, clears the grid,
' disables the form, shows a status window and starts bwCheckFiles. Update from Backup also stores
' the chosen backup date in DLLRegister.dBackupDate first. Company, contract and release text
' boxes are copied into globals on every edit. Most handlers catch their own exceptions and show
' them, and many also send them through ReportError.
Imports System.IO
Imports System.ComponentModel
Imports System.Reflection
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid.Views.Grid

Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Runs the same four steps twice, first for "Client Updater" and then for "Client Updater
    ''' Renew": fetch the file from Start.Proxy, write it into sTargetDir, add a wsProductUpdater
    ''' row, then store the bytes as an attachment. The first failing step shows sErr and ends the
    ''' method. If the Renew pass fails, the first executable is already written and registered.
    ''' </summary>
    Public Function UpdateClientUpdater() As Int16
        Dim bData As Byte()
        Dim dFileDate As DateTime
        Dim sSources As String = ""
        Dim sErr As String = ""

        Try
            ' No later line changes this result, so every path returns 0; callers learn the
            ' outcome only from the message boxes.
            UpdateClientUpdater = 0

            ' pStr_WinDrive is joined with no separator, so it has to end in a backslash: "C:\"
            ' gives "C:\Program Files (x86)\FenbeNex\Client Updater" on a 64-bit system.
            If DLLRegister.g_b64BitDetected Then
                sTargetDir = DLLRegister.pStr_WinDrive & "Program Files (x86)\FenbeNex\Client Updater"
            Else
                sTargetDir = DLLRegister.pStr_WinDrive & "Program Files\FenbeNex\Client Updater"
            End If
            ' On a first run neither the folder nor the wsProductUpdater table exists yet.
            Directory.CreateDirectory(sTargetDir)
            CreateProdUpdDB()

            ' bData, dFileDate and sSources are filled here. The Renew fetch further down reuses
            ' and overwrites all three, so they hold the second file's values after that point.
            If Start.Proxy.GetUpdaterFile(txtContract.Text, txtRelease.Text, "Client Updater", sSources, bData, dFileDate, sErr) <> 0 Then
                XtraMessageBox.Show(Me, sErr, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Function
            End If

            ' The file name is appended after a backslash, because sTargetDir was built without a
            ' trailing separator.
            If Not CreateFile(sErr, sTargetDir & "\FenbeNexClientUpdater.exe", bData, False, sErr) Then
                XtraMessageBox.Show(Me, sErr, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Function
            End If

            ' The install folder recorded here is a fixed literal and does not change with the
            ' 64-bit branch that chose sTargetDir.
            If SQLControl.CreateIteminwsProductUpdater("FenbeNexClientUpdater.exe", dFileDate, sSources, "2", "\\Program Files\FenbeNex\Client Updater", "\\Program Files\FenbeNex\Client Updater", txtContract.Text, "w", "", sErr) <> 0 Then
                XtraMessageBox.Show(Me, "UpdateClientUpdater - " & sErr & vbCrLf & vbCrLf & "Method: UpdateClientUpdater", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Function
            End If

            ' Only a source of exactly "ES" keeps that category. Any other value, "" included, is
            ' stored as "Prog", so a source of "Web" gives "Prog".
            If SQLControl.UpdateAttachment("FenbeNexClientUpdater.exe", "w", txtContract.Text, IIf(sSources = "ES", "ES", "Prog"), bData, False, sErr) <> 0 Then
                XtraMessageBox.Show(Me, "UpdateClientUpdater - " & sErr & vbCrLf & vbCrLf & "Method: UpdateClientUpdater", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Function
            End If

            'Do the same for the renew version
            If Start.Proxy.GetUpdaterFile(txtContract.Text, txtRelease.Text, "Client Updater Renew", sSources, bData, dFileDate, sErr) <> 0 Then
                XtraMessageBox.Show(Me, sErr, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Function
            End If

            ' bData now holds the Renew executable returned by the second GetUpdaterFile call, not
            ' the Client Updater bytes written above.
            If Not CreateFile(sErr, sTargetDir & "\FenbeNexClientRenew.exe", bData, False, sErr) Then
                XtraMessageBox.Show(Me, sErr, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Function
            End If

            If SQLControl.CreateIteminwsProductUpdater("FenbeNexClientRenew.exe", dFileDate, sSources, "2", "\\Program Files\FenbeNex\Client Updater", "\\Program Files\FenbeNex\Client Updater", txtContract.Text, "w", "", sErr) <> 0 Then
                XtraMessageBox.Show(Me, "UpdateClientUpdater - " & sErr & vbCrLf & vbCrLf & "Method: UpdateClientUpdater", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Function
            End If

            If SQLControl.UpdateAttachment("FenbeNexClientRenew.exe", "w", txtContract.Text, IIf(sSources = "ES", "ES", "Prog"), bData, False, sErr) <> 0 Then
                XtraMessageBox.Show(Me, "UpdateClientUpdater - " & sErr & vbCrLf & vbCrLf & "Method: UpdateClientUpdater", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Function
            End If

            ' Reached only when all eight steps of both passes returned success.
            XtraMessageBox.Show(Me, "Successfully Updated Client Updater", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            ' An exception from any step lands here. It gets a message box, but no ReportError
            ' call, unlike the other methods of this form.
            XtraMessageBox.Show(Me, ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Function

    ''' <summary>
    ''' Returns the last dot-separated part of the AllSystem DLL's FileVersion as an integer. It
    ''' checks the v4.1 file first and falls back to the v3.0 file. It returns -1 when neither file
    ''' exists, and 0 when reading or parsing throws.
    ''' </summary>
    Private Function GetAllSystemVersion() As Integer
        Dim sResult As String = String.Empty
        Dim sFileVersion As String = String.Empty
        Dim iBuild As Integer = 0

        Try
            ' The path is relative to the process's current directory, not the executable's
            ' folder, so it depends on the folder the program was started from.
            If File.Exists(System.Environment.CurrentDirectory & "\..\bin\Fenbenex.AllSystem.v4.1.dll") Then
                Dim versionInfo1 = FileVersionInfo.GetVersionInfo(System.Environment.CurrentDirectory & "\..\bin\Fenbenex.AllSystem.v4.1.dll")
                Dim parts1() As String = (versionInfo1.FileVersion).Split(".")
                iBuild = CType(CStr(parts1.GetValue(parts1.Length - 1)), Integer)
            ElseIf File.Exists(System.Environment.CurrentDirectory & "\..\bin\Fenbenex.AllSystem.v3.0.dll") Then
                Dim versionInfo2 = FileVersionInfo.GetVersionInfo(System.Environment.CurrentDirectory & "\..\bin\Fenbenex.AllSystem.v3.0.dll")
                Dim parts2() As String = (versionInfo2.FileVersion).Split(".")
                iBuild = CType(CStr(parts2.GetValue(parts2.Length - 1)), Integer)
            Else
                ' -1 means neither DLL was found. It is a separate value from 0, which means the
                ' read failed.
                iBuild = -1
            End If
        Catch ex As Exception
            ' The error is reported, but nothing is shown to the user, and iBuild keeps whatever
            ' it held when the exception hit.
            ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType.Name & " Method: " & MethodBase.GetCurrentMethod.ToString() & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sResult, ProductVersion)
        End Try

        ' Return sits outside the Try, so a value is returned even after an exception.
        Return iBuild
    End Function

    ''' <summary>
    ''' Only ever shows the debug and auto-update menu items. It never hides them, so below the
    ''' threshold they keep their designer visibility.
    ''' </summary>
    Private Sub MinimumRequiredVersion()
        Dim sResult As String = String.Empty
        Dim iBuild As Integer = 0

        Try
            iBuild = GetAllSystemVersion()
            ' The -1 (no DLL) and 0 (read failure) results both fall below 561, so neither reveals
            ' the menus. A build of 561 itself qualifies.
            If iBuild >= 561 Then
                mnuSetDebugFlags.Visibility = BarItemVisibility.Always
                mnuSetAutoUpdateFlag.Visibility = BarItemVisibility.Always
            End If
        Catch ex As Exception
            ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType.Name & " Method: " & MethodBase.GetCurrentMethod.ToString() & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sResult, ProductVersion)
        End Try

    End Sub


    'Don't allow updates for releases that have not been entered.
    Private Function CheckForReleaseValue() As Boolean
        Try
            ' Trim makes a release made only of spaces count as empty, and focus is moved to the
            ' field so the user can type at once.
            If String.IsNullOrEmpty(txtRelease.Text.Trim()) Then
                XtraMessageBox.Show(Me, "The field <Release> can not be empty.", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtRelease.Focus()
                Return False
            End If
        Catch ex As Exception
            XtraMessageBox.Show(Me, "Error: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Also reached after an exception is shown, so a failure in the check is treated as a
        ' release being present.
        Return True
    End Function


    Private Sub frmMain_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
    End Sub

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Runs before MinimumRequiredVersion, so the drive prefix is set at load time before
            ' any later code builds install paths from it.
            pStr_WinDrive = GetWinDrive()
            MinimumRequiredVersion()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkCancel + MsgBoxStyle.Critical + MsgBoxStyle.Question)
        End Try
    End Sub

    Private Sub MnuDeskTopNoPrompt_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles MnuDeskTopNoPrompt.ItemClick
        ' Passes the inverse of MnuNoPrompt's check state, not this item's own state, so it
        ' matches what MnuNoPrompt_CheckedChanged sends.
        SetDeskTopNoPrompt(Not MnuNoPrompt.Checked)
    End Sub

    Private Sub chkNoAcceleration_CheckedChanged(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles chkNoAcceleration.CheckedChanged
        SetNoAcceleration()
    End Sub

    Private Sub frmMain_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Refresh()
    End Sub

    Private Sub txtCompany_EditValueChanged(sender As System.Object, e As System.EventArgs) Handles txtCompany.EditValueChanged
        ' Copies the value on every edit, so code that reads g_sCompany sees the current text
        ' without touching the control; the contract and release handlers below do the same.
        g_sCompany = txtCompany.Text
    End Sub

    Private Sub txtContract_EditValueChanged(sender As System.Object, e As System.EventArgs) Handles txtContract.EditValueChanged
        g_sContract = txtContract.Text
    End Sub

    Private Sub txtRelease_EditValueChanged(sender As System.Object, e As System.EventArgs) Handles txtRelease.EditValueChanged
        g_sRelease = txtRelease.Text
    End Sub

    Private Sub mnuUpdateFromBackup_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles mnuUpdateFromBackup.ItemClick
        Dim frmBackupList As New frmBackupList()

        ' Set before ShowDialog so the backup list can load entries for this contract.
        frmBackupList.sContract = txtContract.Text.Trim()
        frmBackupList.ShowDialog()
        ' An unchanged dBackupDate is the DateTime default, meaning no backup was picked. The test
        ' compares it with DateTime.MinValue, independent of the current culture.
        If (Not frmBackupList.dBackupDate = DateTime.MinValue) Then
            ' Any answer other than No goes ahead; with a YesNo box that means Yes.
            If XtraMessageBox.Show(Me, "You are about to update all FenbeNex files to a previous version." + vbCrLf + vbCrLf + "Do you want to continue?", Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.No Then
                ' Stored on DLLRegister before the worker starts, so the backup date is in place
                ' when bwCheckFiles runs. Update All uses the same bForce True and iCDType 0 but
                ' does not set this date.
                DLLRegister.dBackupDate = frmBackupList.dBackupDate
                bForce = True
                iCDType = 0
                gcFiles.DataSource = Nothing
                ' The form stays disabled from here on; nothing in this handler turns it back on.
                EnableDisableEverything(False)
                lblUpdate.Text = "Getting Files From FenbeNex..."
                frmStatusWait = New frmStatusWait
                frmStatusWait.lblStatus.Text = "Getting Files From FenbeNex..."
                ' Centres the status window horizontally over the form. With Left 100, Width 801
                ' and a status width of 300, 501 / 2 = 250.5 is rounded to 250 when assigned,
                ' giving 350.
                frmStatusWait.Left = Me.Left + ((Me.Width - frmStatusWait.Width) / 2)
                ' Puts the status window's top edge, not its centre, at the middle of pnGrid's
                ' height.
                frmStatusWait.Top = Me.Top + pnGrid.Top + (pnGrid.Height / 2)
                frmStatusWait.Show(Me)
                bwCheckFiles.WorkerReportsProgress = True
                bwCheckFiles.WorkerSupportsCancellation = True
                ' The worker is started with no Try around it. If bwCheckFiles is already busy,
                ' RunWorkerAsync throws InvalidOperationException out of this handler.
                bwCheckFiles.RunWorkerAsync()
            End If
        End If
        ' Runs whether or not a backup was chosen, because it sits outside both If blocks.
        frmBackupList.Dispose()
    End Sub

    Private Sub mnuUpdateClient_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles mnuUpdateClient.ItemClick, mnuUpdateClientButton.ItemClick
        ' Repaints the form before the blocking call below, which holds the UI thread until both
        ' executables are processed.
        Me.Refresh()
        Me.Cursor = Cursors.WaitCursor
        ' UpdateClientUpdater catches its own exceptions, so control comes back here and the
        ' cursor is reset after it returns.
        UpdateClientUpdater()
        Me.Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' The grid raises this for each cell it shows, and each call for a status cell builds a new
    ''' progress-bar editor. Other columns keep their default editor.
    ''' </summary>
    Private Sub gvFiles_CustomRowCellEdit(sender As Object, e As CustomRowCellEditEventArgs) Handles gvFiles.CustomRowCellEdit
        Try
            ' Only use a progress bar in status columns.
            If e.Column.FieldName = "status" Then
            Else
                Exit Sub
            End If

            'Set progress bar repositories
            Dim sizeprb = New RepositoryItemProgressBar()

            ' The editor is handed to the grid before its properties are set below; the settings
            ' still apply because it is the same object.
            e.RepositoryItem = sizeprb
            'Set progress bar attributes
            With sizeprb
                .ShowTitle = True
                .BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
                ' CLng throws when bytesize is DBNull. That lands in the Catch, which shows a
                ' message box for the cell being drawn. A value above Int32.MaxValue is capped.
                .Maximum = CInt(Math.Min(CLng(gvFiles.GetRowCellValue(e.RowHandle, "bytesize")), CLng(Integer.MaxValue)))
                .Minimum = 0
                ' 262144 bytes is 256 KiB. With bytesize 1,048,576 the bar fills in four steps.
                .Step = 262144          '256k step
            End With
        Catch ex As Exception
            XtraMessageBox.Show(Me, MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sResult As String = ""
            ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType.Name & " Method: " & MethodBase.GetCurrentMethod.ToString() & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sResult, ProductVersion)
        End Try
    End Sub

    Private Sub mnuAddApproles_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles mnuAddFenbeNexUser.ItemClick
        ' Nothing is shown here when the call returns False.
        If UpdateFenbeNexSecurity() Then
            XtraMessageBox.Show(Me, "Successfully Updated FenbeNex Security.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub mnuProxyServer_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles mnuProxyServer.ItemClick
        Dim frmProxyServer As New frmProxyServer()
        ' The form instance is created here and LoadProxy is called on it directly.
        frmProxyServer.LoadProxy()
    End Sub

    Private Sub btUpdateProjects_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles btUpdateProjects.ItemClick
        UpdateXmlFiles(1)
    End Sub

    Private Sub mnuUpdateTables_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles mnuUpdateTables.ItemClick
        UpdateTables()
    End Sub

    Private Sub btUpdateLicense_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles btUpdateLicense.ItemClick
        ' Forwards to the menu handler, so the toolbar button and the menu entry run exactly the
        ' same license steps.
        mnuUpdateLicense_ItemClick(sender, e)
    End Sub


    Private Sub mnuUpdateLicense_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles mnuUpdateLicense.ItemClick
        Dim sErr As String = ""

        Try
            ' The three steps run in order, and each shares sErr. The first nonzero result shows
            ' that step's name and stops the rest.
            If GetLicense(sErr) <> 0 Then
                XtraMessageBox.Show(Me, "Update Files - " & sErr & vbCrLf & vbCrLf & "Method: GetLicense", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            'New License Logic
            If GetLicenseNew(sErr) <> 0 Then
                XtraMessageBox.Show(Me, "Update Files - " & sErr & vbCrLf & vbCrLf & "Method: GetLicenseNew", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            'Fix for the Error: no such table wsDevicesUsers
            If CreateDevicesDB(sErr) <> 0 Then
                XtraMessageBox.Show(Me, "Update Files - " & sErr & vbCrLf & vbCrLf & "Method: CreateDevicesDB")
                Exit Sub
            End If

            ' The success box is modal, so the workflow report below is sent only after the user
            ' dismisses it.
            XtraMessageBox.Show(Me, "License Updated.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)

            'Notify FenbeNex for Licenses Update
            ReportToWorkflowEnhanced(txtCompany.Text, txtContract.Text, txtRelease.Text, "Customer performed an update license operation. ", sErr, ProductVersion, "Client update license", "", "")

        Catch ex As Exception
            XtraMessageBox.Show(Me, MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End Try
    End Sub

    Private Sub MnuNoPrompt_CheckedChanged(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles MnuNoPrompt.CheckedChanged
        ' Makes the same call as MnuDeskTopNoPrompt_ItemClick, so both menu paths apply the same
        ' setting.
        SetDeskTopNoPrompt(Not MnuNoPrompt.Checked)
    End Sub

    Private Sub mnuUpdateCurrent_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles mnuUpdateCurrent.ItemClick
        Try
            ' Five entry points start bwCheckFiles, told apart here by bForce/iCDType. Update
            ' Current uses False/0, Update All and Update from Backup use True/0, the CD button
            ' uses False/1 and Update from CD uses True/1.
            bForce = False
            iCDType = 0
            gcFiles.DataSource = Nothing
            EnableDisableEverything(False)
            lblUpdate.Text = "Getting Files From FenbeNex..."
            ' Uses the My.Forms default instance of GettingFiles, so every click shows the same
            ' window object. The CD handlers create a new frmStatusWait instead.
            My.Forms.GettingFiles.Left = Me.Left + ((Me.Width - My.Forms.GettingFiles.Width) / 2)
            My.Forms.GettingFiles.Top = Me.Top + pnGrid.Top + (pnGrid.Height / 2)
            My.Forms.GettingFiles.SetDescription("Getting Files From Fenbenex...")
            My.Forms.GettingFiles.Show(Me)
            bwCheckFiles.WorkerReportsProgress = True
            bwCheckFiles.WorkerSupportsCancellation = True
            ' If the worker is still busy, RunWorkerAsync throws InvalidOperationException. The
            ' Catch then shows it and reports it, after the form has already been disabled.
            bwCheckFiles.RunWorkerAsync()
        Catch ex As Exception
            XtraMessageBox.Show(Me, MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sResult As String = ""
            ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType.Name & " Method: " & MethodBase.GetCurrentMethod.ToString() & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sResult, ProductVersion)
        End Try
    End Sub

    Private Sub mnuUpdateAll_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles mnuUpdateAll.ItemClick
        Try
            ' Same steps as mnuUpdateCurrent_ItemClick except that bForce is True.
            bForce = True
            iCDType = 0
            gcFiles.DataSource = Nothing
            EnableDisableEverything(False)
            lblUpdate.Text = "Getting Files From FenbeNex..."
            My.Forms.GettingFiles.Left = Me.Left + ((Me.Width - My.Forms.GettingFiles.Width) / 2)
            My.Forms.GettingFiles.Top = Me.Top + pnGrid.Top + (pnGrid.Height / 2)
            My.Forms.GettingFiles.SetDescription("Getting Files From Fenbenex...")
            My.Forms.GettingFiles.Show(Me)
            bwCheckFiles.WorkerReportsProgress = True
            bwCheckFiles.WorkerSupportsCancellation = True
            bwCheckFiles.RunWorkerAsync()
        Catch ex As Exception
            XtraMessageBox.Show(Me, MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sResult As String = ""
            ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType.Name & " Method: " & MethodBase.GetCurrentMethod.ToString() & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sResult, ProductVersion)
        End Try
    End Sub

    Private Sub MnuUpdateFromCDButton_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles MnuUpdateFromCDButton.ItemClick
        Try
            bForce = False
            ' iCDType 1 is the only value that separates the two CD handlers from the online ones;
            ' bForce here is False.
            iCDType = 1
            gcFiles.DataSource = Nothing
            EnableDisableEverything(False)
            lblUpdate.Text = "Getting Files From FenbeNex..."
            ' A new status window is created on each click and kept in the shared frmStatusWait
            ' field, which Update from Backup also assigns.
            frmStatusWait = New frmStatusWait
            frmStatusWait.Left = Me.Left + ((Me.Width - frmStatusWait.Width) / 2)
            frmStatusWait.Top = Me.Top + pnGrid.Top + (pnGrid.Height / 2)
            frmStatusWait.lblStatus.Text = "Getting Files From FenbeNex..."
            frmStatusWait.Show(Me)
            bwCheckFiles.WorkerReportsProgress = True
            bwCheckFiles.WorkerSupportsCancellation = True
            bwCheckFiles.RunWorkerAsync()
        Catch ex As Exception
            XtraMessageBox.Show(Me, MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sResult As String = ""
            ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType.Name & " Method: " & MethodBase.GetCurrentMethod.ToString() & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sResult, ProductVersion)
        End Try
    End Sub

    Private Sub MnuUpdateFromCD_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles MnuUpdateFromCD.ItemClick
        Try
            ' Same steps as MnuUpdateFromCDButton_ItemClick except that bForce is True.
            bForce = True
            iCDType = 1
            gcFiles.DataSource = Nothing
            EnableDisableEverything(False)
            lblUpdate.Text = "Getting Files From FenbeNex..."
            frmStatusWait = New frmStatusWait
            frmStatusWait.Left = Me.Left + ((Me.Width - frmStatusWait.Width) / 2)
            frmStatusWait.Top = Me.Top + pnGrid.Top + (pnGrid.Height / 2)
            frmStatusWait.lblStatus.Text = "Getting Files From FenbeNex..."
            frmStatusWait.Show(Me)
            bwCheckFiles.WorkerReportsProgress = True
            bwCheckFiles.WorkerSupportsCancellation = True
            bwCheckFiles.RunWorkerAsync()
        Catch ex As Exception
            XtraMessageBox.Show(Me, MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sResult As String = ""
            ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType.Name & " Method: " & MethodBase.GetCurrentMethod.ToString() & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sResult, ProductVersion)
        End Try
    End Sub

    Private Sub mnuHelpAbout_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles mnuHelpAbout.ItemClick
        Dim frmHelpAbout As New frmHelpAbout()
        Try
            ' The three values are copied into the dialog before ShowDialog so they are set while
            ' it is displayed.
            frmHelpAbout.m_sContract = txtContract.Text
            frmHelpAbout.m_sCompanyName = txtCompany.Text
            frmHelpAbout.m_sRelease = txtRelease.Text
            frmHelpAbout.ShowDialog()
            ' Mono's finalizer of an undisposed dialog relays out its owner with fonts already freed, and ends the program.
            frmHelpAbout.Dispose()
        Catch ex As Exception
            XtraMessageBox.Show(Me, MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sResult As String = ""
            ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType.Name & " Method: " & MethodBase.GetCurrentMethod.ToString() & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sResult, ProductVersion)
        End Try
    End Sub

    Private Sub mnuLastUpdate_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles mnuLastUpdate.ItemClick
        Try
            ' Only the contract number is passed; the history lookup is done in DisplayHistory.
            DisplayHistory(txtContract.Text)
        Catch ex As Exception
            XtraMessageBox.Show(Me, "LastUpdate - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sResult As String = ""
            ' The method name is written as a literal string here, whereas the other handlers take
            ' it from MethodBase, so it must be changed by hand if the handler is renamed.
            ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType.Name & " Method: " & "mnuLastUpdate_ItemClick()" & " " & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sResult, ProductVersion)
        End Try
    End Sub


End Class
