' Part of the main form that creates image tables over ODBC, stamps the last run time into the
' settings XML, and restores a missing interop library. The table creators look each table up in
' the sys.objects catalog before issuing CREATE statements, so a rerun leaves existing tables
' alone. They return 0 on success, or -1 with the failing statement's text in sRtnErr. The
' self-heal routine shows a wait dialog on its own thread while downloading, and returns 1 when
' the application must be restarted.
Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

    Public Function CreateWsImages(ByRef sRtnErr As String) As Integer

        ' The catalog count comes back as text, and only an exact "0" triggers creation; any other
        ' returned text skips straight to returning 0.
        Dim sSQL As String = SQLControl.GetOneValuewDBODBC("select count(1) from sys.objects where schema_name = 'FENBENEX' and object_name = 'WSIMAGES'", "")
        If sSQL = "0" Then

            'create a new FENBENEX.WSIMAGES table
            sSQL = "CREATE COLUMN TABLE ""FENBENEX"".""WSIMAGES""(""IMAGEID"" INTEGER, ""THEME"" VARCHAR(50), ""NAME"" VARCHAR(50), ""EXT"" VARCHAR(20), ""MDPI"" CLOB, ""HDPI"" CLOB, ""XHDPI"" CLOB, ""XXHDPI"" CLOB, ""XXXHDPI"" CLOB, ""WIDTH"" TINYINT, ""HEIGHT"" TINYINT) "
            ' An empty string from ExecuteSQLwDBODBC means success; any other text is taken as the
            ' error message and ends the method.
            sRtnErr = SQLControl.ExecuteSQLwDBODBC(sSQL, "", "Fenbenex Product Updater")
            If sRtnErr <> "" Then
                Return -1
            End If

            ' The index is built only in the same run that creates the table, since both
            ' statements sit inside the missing-table branch.
            sSQL = "CREATE INDEX ""WSIMAGES0""ON ""FENBENEX"".""WSIMAGES""(""IMAGEID"",""THEME"")"
            sRtnErr = SQLControl.ExecuteSQLwDBODBC(sSQL, "", "Fenbenex Product Updater")
            If sRtnErr <> "" Then
                Return -1
            End If
        End If

        Return 0

    End Function

    ''' <summary>
    ''' The theme, tag and tag-link tables of the images (005 WsImageTheme, WsImageTag, WsImageTagLink),
    ''' each created when missing. Returns 0, or -1 on the first failed statement with its text in sRtnErr.
    ''' </summary>
    Public Function CreateWsImageThemesAndTags(ByRef sRtnErr As String) As Integer

        ' Each pair holds a table name and a column list, appended directly after the quoted name;
        ' for example, the second pair yields CREATE COLUMN TABLE "FENBENEX"."WSIMAGETAG"("NAME"
        ' VARCHAR(50)). Tables are handled in order, and tables created before a failure remain.
        For Each aTable As String() In {({"WSIMAGETHEME", "(""NAME"" VARCHAR(50), ""ISENABLED"" BOOLEAN)"}),
                                        ({"WSIMAGETAG", "(""NAME"" VARCHAR(50))"}),
                                        ({"WSIMAGETAGLINK", "(""IMAGEID"" INTEGER, ""TAGNAME"" VARCHAR(50))"})}
            If SQLControl.GetOneValuewDBODBC("select count(1) from sys.objects where schema_name = 'FENBENEX' and object_name = '" & aTable(0) & "'", "") = "0" Then
                sRtnErr = SQLControl.ExecuteSQLwDBODBC("CREATE COLUMN TABLE ""FENBENEX"".""" & aTable(0) & """" & aTable(1) & " ", "", "Fenbenex Product Updater")
                If sRtnErr <> "" Then
                    Return -1
                End If
            End If
        Next

        Return 0

    End Function

    Private Sub UpdateLastRun()
        Try
            ' With no settings loaded or no settings row there is nothing to stamp, so the method
            ' returns quietly.
            If dsSettings Is Nothing OrElse dsSettings.Tables("MainSettings").Rows.Count = 0 Then
                Exit Sub
            End If

            ' Only the first row's LastRun changes, but the whole dataset is rewritten to the XML
            ' file.
            dsSettings.Tables("MainSettings").Rows(0)("LastRun") = Now
            dsSettings.WriteXml(g_sAppDataXML)


        Catch ex As Exception
            Dim sRtnErr As String = String.Empty
            ' Failures are reported rather than rethrown, and the reporting call's own error text
            ' is not used.
            ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType().Name & "::" & System.Reflection.MethodBase.GetCurrentMethod().ToString & vbNewLine & " Error: " & ex.Message & vbNewLine & "Stack Trace: " & ex.StackTrace.ToString, sRtnErr, ProductVersion)
        End Try
    End Sub

    Sub ShowDownloadingForm()
        Using f As New frmStatusWait
            f.Text = "FenbeNex Product Updater"
            f.lblStatus.Text = "Downloading. Please wait..."
            f.StartPosition = FormStartPosition.CenterScreen
            ' ShowDialog blocks the thread running it until the dialog closes; the Using block
            ' then disposes the form.
            f.ShowDialog()
        End Using
    End Sub

    Private Function SelfHealForMissingPURequiredFiles(p_sRtnErr As String) As Integer
        SelfHealForMissingPURequiredFiles = 0
        ' The file is looked for under the current working directory.
        If Not IO.File.Exists(Environment.CurrentDirectory & "\Interop.IWshRuntimeLibrary.dll") Then
            DevExpress.XtraEditors.XtraMessageBox.Show(Me, _
                                                   "Missing required files were detected. Press OK to attempt self-heal. Operation should take less than a minute.", Text,
                                                   MessageBoxButtons.OK,
                                                   MessageBoxIcon.Exclamation)

            ' The wait form runs on a separate thread so it stays on screen while the download
            ' runs here, and the thread is ended once the download returns.
            Dim oWaitThread As New Threading.Thread(AddressOf ShowDownloadingForm)
            oWaitThread.Start()
            SelfHealForMissingPURequiredFiles = GetiWshRuntimeLibraryFromServer(p_sRtnErr)
            oWaitThread.Abort()
            If SelfHealForMissingPURequiredFiles <> 0 Then
                DevExpress.XtraEditors.XtraMessageBox.Show(Me, _
                                                   "An attempt to self-restore missing required files has failed. Please re-install Product Updater." & vbCrLf & vbCrLf & p_sRtnErr, Text,
                                                   MessageBoxButtons.OK,
                                                   MessageBoxIcon.Error)
            Else
                ' Return values: 0 when nothing was missing, the download's non-zero code on
                ' failure, and 1 after a successful restore, which tells the caller to shut down.
                SelfHealForMissingPURequiredFiles = 1
                DevExpress.XtraEditors.XtraMessageBox.Show(Me, _
                                                   "Missing required files were successfully self-restored. Product Updater needs to be shutdown now. Please launch again.", Text,
                                                   MessageBoxButtons.OK,
                                                   MessageBoxIcon.Information)
            End If
        End If
    End Function

End Class
