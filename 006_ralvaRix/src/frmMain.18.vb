' Runs the form's file-update workflow. Two entry points reset the grid, disable the controls,
' show the GettingFiles dialog and start bwCheckFiles, which calls CheckForFiles with the shared
' bForce flag and reports 100 when that call succeeds. bwUpdate runs UpdateFiles with bForce and
' iCDType. Its progress handler decodes each reported integer into grid row states and phase
' messages, and uses it to finish the run. Closing the form configures Start.Proxy from the
' DLLRegister proxy fields and removes the updater GUID folder. Errors are shown and sent through
' DLLRegister.ReportError; from worker threads this is marshalled to the UI thread with Invoke.
Imports System.ComponentModel
Imports System.IO
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports System.Net
Imports AllSystem.Shared
Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm


    ''' <summary>
    ''' Normal update entry point; it differs from btUpdateAll_ItemClick only in checking for a
    ''' release value first and leaving bForce False.
    ''' </summary>
    Private Sub btGetFiles_Click(sender As Object, e As EventArgs) Handles btGetFiles.Click
        Try
            ' make sure Release value exists
            If Not CheckForReleaseValue() Then
                Exit Sub
            End If

            ' bForce is read by bwCheckFiles_DoWork and iCDType by bwUpdate_DoWork and by the
            ' completion branch of bwUpdate_ProgressChanged, where 0 selects the runtime-install
            ' and last-run path.
            bForce = False
            iCDType = 0
            gcFiles.DataSource = Nothing
            EnableDisableEverything(False)
            lblUpdate.Text = "Getting Files From Contoso..."
            ' Centers the dialog horizontally over the form and puts its top at the vertical
            ' middle of pnGrid, e.g. Left 100, Width 800 and dialog width 300 give 100 + 250 =
            ' 350.
            GettingFiles.Left = (Me.Left + (Me.Width - GettingFiles.Width) / 2)
            GettingFiles.Top = (Me.Top + pnGrid.Top + (pnGrid.Height / 2))
            GettingFiles.SetDescription("Getting Files From Contoso...")
            GettingFiles.Show(Me)

            ' These flags must be set before RunWorkerAsync, because ReportProgress throws when
            ' WorkerReportsProgress is False. RunWorkerAsync also throws if the worker is already
            ' busy, which lands in the Catch below.
            bwCheckFiles.WorkerReportsProgress = True
            bwCheckFiles.WorkerSupportsCancellation = True

            bwCheckFiles.RunWorkerAsync()

        Catch ex As Exception
            ' The error is shown and then reported with the company, contract and release text
            ' boxes as context, plus the product version.
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Dim sXMLResponse As String = ""
            Call DLLRegister.ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod().ToString & vbNewLine & "Error: " & ex.Message & vbNewLine & "Stack Trace: " & ex.StackTrace.ToString, sXMLResponse, Me.ProductVersion)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on a worker thread, so exceptions from UpdateFiles are caught here and any UI work is
    ''' sent back to the form's thread with Invoke.
    ''' </summary>
    Private Sub bwUpdate_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bwUpdate.DoWork
        Try
            UpdateFiles(bForce, iCDType)

        Catch ex As Exception
            ' Names are captured outside the lambda, because inside it GetCurrentMethod would
            ' return the lambda's own method rather than bwUpdate_DoWork.
            Dim sMethodName As String = System.Reflection.MethodBase.GetCurrentMethod().Name
            Dim sMethodFull As String = System.Reflection.MethodBase.GetCurrentMethod().ToString
            ' Invoke blocks the worker until the message box is dismissed and the error report
            ' call returns.
            Me.Invoke(New MethodInvoker(Sub()
                                            XtraMessageBox.Show(Me, sMethodName & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                            Dim sXMLResponse As String = String.Empty
                                            Call DLLRegister.ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType.Name & " Method: " & sMethodFull & vbNewLine & "Error: " & ex.Message & vbNewLine & "Stack Trace: " & ex.StackTrace.ToString, sXMLResponse, Me.ProductVersion)
                                        End Sub))
        End Try
    End Sub

    ''' <summary>
    ''' Decodes the progress integer. A negative value means a failed row. 0 to 999 is a row index.
    ''' 1000 means the file copy is done. Open bands above 2000 carry a counted phase. 6000 is
    ''' cleanup. Any other value ends the run.
    ''' </summary>
    Private Sub bwUpdate_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bwUpdate.ProgressChanged
        Dim ErrorString As String = ""
        Try
            ' The failed row is the negated value, so -3 marks row 3 with the error icon and
            ' status -1.
            If e.ProgressPercentage < 0 And Not IsNothing(e.UserState) Then
                EnableDisableEverything(True)
                ' A blank state only re-enables the controls; nothing is reported or marked.
                If e.UserState.ToString.Trim <> "" Then
                    ErrorString = ""
                    Call DLLRegister.ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, vbNewLine & "Class: " & Me.GetType.Name & " Method: bwUpdate_ProgressChanged()" & vbNewLine & e.UserState.ToString.Trim, ErrorString, Me.ProductVersion)

                    ' Resets the backup date to the same value as Date.MinValue.
                    DLLRegister.dBackupDate = CDate("1/1/0001 12:00:00 AM")
                    gvFiles.SetRowCellValue(e.ProgressPercentage * -1, "icon", ImageList1.Images(1))
                    ' Status -1 is what the 0 to 999 branch checks so that it does not later mark
                    ' this row Complete.
                    gvFiles.SetRowCellValue(e.ProgressPercentage * -1, "status", -1)
                    If Not IsNothing(GettingFiles) Then
                        GettingFiles.Close()
                    End If
                    lblUpdating.Text = String.Empty
                    EnableDisableEverything(True)
                End If
            ElseIf e.ProgressPercentage = 0 Then
                ' A negative iComplete means the row is starting. Otherwise iComplete is that
                ' row's progress and iTotalComplete the overall bar value, both fields set outside
                ' this handler.
                If iComplete < 0 Then
                    bRegisterDLLS = False
                    ' The updating icon comes from ImageList1 unless DLLRegister.bNonAccelerated
                    ' selects DLLRegister.UpdateImage.
                    If Not DLLRegister.bNonAccelerated Then
                        gvFiles.SetRowCellValue(e.ProgressPercentage, "icon", ImageList1.Images(5))
                    Else
                        gvFiles.SetRowCellValue(e.ProgressPercentage, "icon", DLLRegister.UpdateImage)
                    End If
                    ' Row 0 has no previous row to close, so it only gets the Updating marks.
                    gvFiles.SetRowCellValue(e.ProgressPercentage, "ver", "Updating")
                    gvFiles.FocusedRowHandle = e.ProgressPercentage
                    lblUpdating.Text = "Updating: " & gvFiles.GetRowCellValue(e.ProgressPercentage, "itemcode")
                Else
                    gvFiles.SetRowCellValue(e.ProgressPercentage, "status", iComplete)
                    pbUpdate.EditValue = iTotalComplete
                End If
            ElseIf e.ProgressPercentage < 1000 Then
                If iComplete < 0 Then
                    If gvFiles.GetRowCellValue(e.ProgressPercentage - 1, "status") <> -1 Then
                        gvFiles.SetRowCellValue(e.ProgressPercentage - 1, "ver", "Complete")
                        gvFiles.SetRowCellValue(e.ProgressPercentage - 1, "icon", ImageList1.Images(0))
                        gvFiles.SetRowCellValue(e.ProgressPercentage - 1, "status", Integer.MaxValue)
                    End If
                    If Not DLLRegister.bNonAccelerated Then
                        gvFiles.SetRowCellValue(e.ProgressPercentage, "icon", ImageList1.Images(5))
                    Else
                        gvFiles.SetRowCellValue(e.ProgressPercentage, "icon", DLLRegister.UpdateImage)
                    End If
                    gvFiles.SetRowCellValue(e.ProgressPercentage, "ver", "Updating")
                    gvFiles.FocusedRowHandle = e.ProgressPercentage
                    lblUpdating.Text = "Updating: " & gvFiles.GetRowCellValue(e.ProgressPercentage, "itemcode")
                Else
                    gvFiles.SetRowCellValue(e.ProgressPercentage, "status", iComplete)
                    pbUpdate.EditValue = iTotalComplete
                End If
            ElseIf e.ProgressPercentage = 1000 Then
                ' No later row will close the last row, so it is completed here. bRegisterDLLS
                ' True keeps the final branch from marking and stepping it again.
                bRegisterDLLS = True
                gvFiles.SetRowCellValue(gvFiles.RowCount - 1, "ver", "Complete")
                gvFiles.SetRowCellValue(gvFiles.RowCount - 1, "icon", ImageList1.Images(0))
                gvFiles.SetRowCellValue(gvFiles.RowCount - 1, "status", Integer.MaxValue)
                pbUpdate.EditValue = iTotalComplete
                lblUpdating.Text = ""
                ' The wait dialog is repositioned and shown again for the registration phases that
                ' follow.
                GettingFiles.Left = (Me.Left + (Me.Width - GettingFiles.Width) / 2)
                GettingFiles.Top = (Me.Top + pnGrid.Top + (pnGrid.Height / 2))
                GettingFiles.SetDescription("Registering Components (100 of 100)")
                GettingFiles.Show(Me)
            ElseIf e.ProgressPercentage > 2000 And e.ProgressPercentage < 3000 Then
                ' The offset from the band base is the current item and the dataset row count is
                ' the total, so 2005 with 12 rows shows "Registering Components (5 of 12)".
                GettingFiles.SetDescription("Registering Components (" & (e.ProgressPercentage - 2000) & " of " & dsRegisterDLL.Tables(0).Rows.Count & ")")
            ElseIf e.ProgressPercentage > 3000 And e.ProgressPercentage < 4000 Then
                GettingFiles.SetDescription("Installing Fonts (" & (e.ProgressPercentage - 3000) & " of " & dsFonts.Tables(0).Rows.Count & ")")
            ElseIf e.ProgressPercentage > 4000 And e.ProgressPercentage < 5000 Then
                GettingFiles.SetDescription("Executing Scripts (" & (e.ProgressPercentage - 4000) & " of " & dsSQL.Tables(0).Rows.Count & ")")
            ElseIf e.ProgressPercentage > 5000 And e.ProgressPercentage < 6000 Then
                GettingFiles.SetDescription("Adding Shortcut (" & (e.ProgressPercentage - 5000) & " of " & dsShortcuts.Tables(0).Rows.Count & ")")
            ElseIf e.ProgressPercentage > 7000 And e.ProgressPercentage < 8000 Then
                ' The 7000 and 8000 bands show fixed text; their offset is ignored.
                GettingFiles.SetDescription("Adding Terms")
            ElseIf e.ProgressPercentage > 8000 And e.ProgressPercentage < 9000 Then
                GettingFiles.SetDescription("Adding ViewFields")
            ElseIf e.ProgressPercentage = 6000 Then
                GettingFiles.SetDescription("Cleaning Up Files")
            Else
                ' Completion: reset state, close the wait dialog, re-enable controls and report
                ' the outcome.
                DLLRegister.dBackupDate = CDate("1/1/0001 12:00:00 AM")
                pbFileUpdate.Visible = False
                If Not IsNothing(GettingFiles) Then
                    GettingFiles.Close()
                End If
                ' If 1000 never arrived, the last row is completed here and the bar is advanced by
                ' iCurrentDownloadSize.
                If Not bRegisterDLLS Then
                    gvFiles.SetRowCellValue(gvFiles.RowCount - 1, "ver", "Complete")
                    gvFiles.SetRowCellValue(gvFiles.RowCount - 1, "icon", ImageList1.Images(0))
                    pbUpdate.Properties.Step = iCurrentDownloadSize
                    pbUpdate.PerformStep()
                End If
                EnableDisableEverything(True)
                ' 0 is the normal update with runtime installs and a last-run update. 2 and 3 only
                ' confirm. Any other value shows no message, but the feedback form still opens.
                Select Case iCDType
                    Case 0
                        ' The one-runtime and many-runtime cases differ only in wording; both call
                        ' InstallRuntimes.
                        If dsEXE.Tables(0).Rows.Count = 1 Then      ' if there is only 1..then install now
                            XtraMessageBox.Show(Me, "Successfully Updated Files" & vbCrLf & vbCrLf & "There is 1 Runtime to Install", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Call InstallRuntimes()
                        ElseIf dsEXE.Tables(0).Rows.Count > 0 Then
                            XtraMessageBox.Show(Me, "Successfully Updated Files" & vbCrLf & vbCrLf & "There are " & dsEXE.Tables(0).Rows.Count & " Runtimes to Install", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Call InstallRuntimes()
                        Else
                            XtraMessageBox.Show(Me, "Successfully Updated Files", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                        ' The font notice comes after any runtime install, so it is the last
                        ' message before the report.
                        If dsFonts.Tables(0).Rows.Count > 0 Then
                            XtraMessageBox.Show(Me, "Barcode Fonts have been ." & vbCrLf & vbCrLf & "PLEASE REBOOT COMPUTER before using the Label Print Manager", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                        ' The success report counts every grid row as updated, including rows that
                        ' were marked failed.
                        Call DLLRegister.ReportToWorkflowEnhanced(txtCompany.Text, txtContract.Text, txtRelease.Text, "Successfully updated [" & gvFiles.RowCount & "] file(s).", ErrorString, Me.ProductVersion, "", "", "")
                        UpdateLastRun()
                    Case 2
                        XtraMessageBox.Show(Me, "Successfully Created Update CD", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Case 3
                        XtraMessageBox.Show(Me, "Successfully Created Update CD Files", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Select

                ' The feedback form opens modally after every completion, whatever iCDType is.
                Dim frmFeedback As New frmFeedback(txtCompany.Text, txtContract.Text, txtRelease.Text)
                frmFeedback.ShowDialog()
            End If

        Catch ex As Exception
            Dim sInner As String = String.Empty
            If Not ex.InnerException Is Nothing Then
                ' ErrorString may already hold the response from the ReportError call earlier in
                ' this handler, so it is placed before the inner message.
                sInner = ErrorString & vbCrLf & "Inner: " & ex.InnerException.Message
            End If
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Call DLLRegister.ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, vbNewLine & "Class: " & Me.GetType.Name & "::bwUpdate_ProgressChanged() " & vbNewLine & sInner & vbNewLine & "Error: " & ex.Message & vbNewLine & "Stack Trace: " & ex.StackTrace.ToString, ErrorString, Me.ProductVersion)
        End Try
    End Sub

    ''' <summary>
    ''' The proxy is configured and the GUID folder removed on close. Failures are reported without
    ''' a message box and do not cancel the close.
    ''' </summary>
    Private Sub frmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            Dim sProxyString As String = ""
            If DLLRegister.g_sProxyAddress <> "" Then
                ' update the proxy information
                If DLLRegister.g_sProxyPort = "" Then
                    ' With no port, the address is used alone; address "proxy" with port "8080"
                    ' becomes "proxy:8080".
                    sProxyString = DLLRegister.g_sProxyAddress
                Else
                    sProxyString = DLLRegister.g_sProxyAddress & ":" & DLLRegister.g_sProxyPort
                End If
                Dim objProxy As New WebProxy(sProxyString, DLLRegister.g_bByPassLocal)

                ' Credentials are attached only when g_bUserPassRequired is set.
                If DLLRegister.g_bUserPassRequired Then
                    Dim myCredentials As New NetworkCredential(DLLRegister.g_sProxyUser, DLLRegister.g_sProxyPassword)
                    objProxy.Credentials = myCredentials
                End If

                Start.Proxy.Proxy = objProxy
                ' The timeout is in milliseconds.
                Start.Proxy.Timeout = 300000 '(5 minutes)
            End If
            ' This runs even when no proxy address is configured.
            Start.Proxy.RemoveGuidFolder(DLLRegister.sUpdaterGUID)

        Catch ex As Exception
            Dim sString As String = ""
            Call DLLRegister.ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, vbNewLine & "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod().ToString & vbNewLine & "Error: " & ex.Message & vbNewLine & "Stack Trace: " & ex.StackTrace.ToString & vbNewLine & "Network/Filtering Related to: [00.053.361]", sString, Me.ProductVersion)
        End Try
    End Sub

    Private Sub btClose_Click(sender As Object, e As EventArgs) Handles btClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Forced update entry point: it skips the release check and sets bForce True, otherwise
    ''' matching btGetFiles_Click.
    ''' </summary>
    Private Sub btUpdateAll_ItemClick(sender As Object, e As ItemClickEventArgs) Handles btUpdateAll.ItemClick
        Try
            bForce = True
            iCDType = 0
            gcFiles.DataSource = Nothing
            EnableDisableEverything(False)
            lblUpdate.Text = "Getting Files From Contoso..."
            GettingFiles.Left = (Me.Left + (Me.Width - GettingFiles.Width) / 2)
            GettingFiles.Top = (Me.Top + pnGrid.Top + (pnGrid.Height / 2))
            GettingFiles.SetDescription("Getting Files From Contoso...")
            GettingFiles.Show(Me)

            bwCheckFiles.WorkerReportsProgress = True
            bwCheckFiles.WorkerSupportsCancellation = True

            bwCheckFiles.RunWorkerAsync()

        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Dim sXMLResponse As String = ""
            Call DLLRegister.ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod().ToString & vbNewLine & "Error: " & ex.Message & vbNewLine & "Stack Trace: " & ex.StackTrace.ToString, sXMLResponse, Me.ProductVersion)
        End Try
    End Sub

    ''' <summary>
    ''' Whatever the new check state, pBol_ValidateGac is set to False and the "UpdValidateGac"
    ''' setting is stored as False.
    ''' </summary>
    Private Sub chkValidateGAC_CheckedChanged(sender As Object, e As ItemClickEventArgs) Handles chkValidateGAC.CheckedChanged
        pBol_ValidateGac = False
        Call DLLRegister.SetMainSetting("UpdValidateGac", False)
    End Sub

    ''' <summary>
    ''' Runs on a worker thread. When CheckForFiles returns False, the worker ends without
    ''' reporting, so the success report of 100 is never sent.
    ''' </summary>
    Private Sub bwCheckFiles_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bwCheckFiles.DoWork
        Try
            If Not CheckForFiles(bForce, 0) Then
                Exit Sub
            End If

            ' 100 goes to bwCheckFiles's own ProgressChanged event, not to
            ' bwUpdate_ProgressChanged.
            bwCheckFiles.ReportProgress(100)

        Catch ex As Exception
            ' Captured outside the lambda for the same reason as in bwUpdate_DoWork, so the report
            ' names this method.
            Dim sMethodName As String = System.Reflection.MethodBase.GetCurrentMethod().Name
            Dim sMethodFull As String = System.Reflection.MethodBase.GetCurrentMethod().ToString
            Me.Invoke(New MethodInvoker(Sub()
                                            XtraMessageBox.Show(sMethodName & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                            Dim sXMLResponse As String = ""
                                            Call DLLRegister.ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType.Name & " Method: " & sMethodFull & vbNewLine & "Error: " & ex.Message & vbNewLine & "Stack Trace: " & ex.StackTrace.ToString, sXMLResponse, Me.ProductVersion)
                                        End Sub))
        End Try
    End Sub

End Class
