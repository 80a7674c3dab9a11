' Lists distinct user names from the password table in a grid, ticks those already stored for this
' contract in wsUsersUpdater, and acts on the user's choice when OK is pressed.
' LoadFlexProgression must run first: it keeps the target folder, contract and mode in fields,
' fills the grid and opens the form modally. btOK_Click then reads the ticks and either runs a
' Flex load per ticked user or gathers the names into aUsers for the caller. It also replaces the
' stored selection rows with the current ticks.
Imports DevExpress.XtraEditors
Public Class frmChooseUsersForFlex
    Private Company As String = "Progression"
    Private TargetDir As String

    Private pStr_Contract As String = ""
    Private pStr_Version As String = "Progression"
    Private pBol_Flex As Boolean = True
    ''' <summary>
    ''' Starts with one empty slot; btOK_Click grows it with ReDim Preserve, so if no user is ticked
    ''' the caller gets this one-element array back.
    ''' </summary>
    Private aUsers(0) As String
    Public Function LoadFlexProgression(ByVal sTargetDir As String, ByVal sContract As String, ByVal vFlex As Boolean, ByRef vCreated As Boolean) As String()
        Try
            pStr_Contract = sContract
            TargetDir = sTargetDir
            ' vCreated is ByRef: CreateUsersDB runs only when the caller passes False, and its
            ' result is written back so later calls can skip it.
            If vCreated = False Then vCreated = CreateUsersDB()
            pBol_Flex = vFlex
            If vFlex = False Then Text = "Menu Update"

            Dim sSQL As String
            Dim uds As DataSet
            ' cast(0 as bit) gives every row an unticked boolean 'selected' column for the grid's
            ' checkbox; distinct and the filter drop duplicate, blank and null names.
            sSQL = "select distinct cast(0 as bit) as 'selected', pass_user as 'user' from syspass_Sql where pass_user <> '' and pass_user is not null"
            ' A non-empty ScreensDB overrides the default database name.
            If ScreensDB <> "" Then
                uds = GetDataSetwDB(sSQL, ScreensDB)
            Else
                uds = GetDataSetwDB(sSQL, "SCREENS")
            End If
            If uds.Tables.Count = 0 Then gcUsers.DataSource = Nothing
            If uds.Tables(0).Rows.Count = 0 Then gcUsers.DataSource = Nothing
            gcUsers.DataSource = uds.Tables(0)
            If gvUsers.RowCount > 0 Then
                For i As Integer = 0 To gvUsers.RowCount - 1
                    ' One lookup per grid row, with quotes in contract and user name doubled; any
                    ' non-empty result counts as previously selected, whatever value is stored.
                    Dim sSelected As String = GetOneValuewDB("select selected from dbo.wsUsersUpdater where contract = '" + Replace(pStr_Contract, "'", "''") + "' and version = '" + pStr_Version + "' and companyDB = '" + Company + "' and UserID = '" + Replace(gvUsers.GetRowCellValue(i, "user").ToString, "'", "''") + "'", "FenbeNex")

                    If sSelected <> "" Then
                        gvUsers.SetRowCellValue(i, "selected", True)
                    End If

                Next
            End If

            ' ShowDialog blocks until btOK or btClose closes the form, so aUsers is already filled
            ' when the next line reads it.
            Me.ShowDialog()
            ' In Flex mode, or after an exception, no Return is reached and the function yields
            ' Nothing.
            If vFlex = False Then Return aUsers
        Catch ex As Exception
            XtraMessageBox.Show(Reflection.MethodInfo.GetCurrentMethod.Name + " - " + ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, "", ProductVersion)
        End Try
    End Function

    ''' <summary>
    ''' Ticking Everyone sets every row and disables the grid so single rows can't be unticked;
    ''' unticking clears all rows and enables the grid again.
    ''' </summary>
    Private Sub chkEveryone_CheckedChanged(sender As Object, e As EventArgs) Handles chkEveryone.CheckedChanged
        Try
            If chkEveryone.Checked Then
                For i As Integer = 0 To gvUsers.RowCount - 1
                    gvUsers.SetRowCellValue(i, "selected", True)
                Next
                gcUsers.Enabled = False
            ElseIf chkEveryone.Checked = False Then
                For i As Integer = 0 To gvUsers.RowCount - 1
                    gvUsers.SetRowCellValue(i, "selected", False)
                Next
                gcUsers.Enabled = True
            End If


        Catch ex As Exception
            XtraMessageBox.Show(Reflection.MethodInfo.GetCurrentMethod.Name + " - " + ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, "", ProductVersion)
        End Try
    End Sub

    Private Sub btClose_Click(sender As Object, e As EventArgs) Handles btClose.Click
        ' Closes without saving, so the stored selection and aUsers stay unchanged.
        Close()
    End Sub

    Private Sub btOK_Click(sender As Object, e As EventArgs) Handles btOK.Click
        Dim jIdx As Integer = 0
        Dim serr As String = ""
        Dim sSQL As String = ""
        Dim oFlexProgress As New frmFlexProgress
        Try
            jIdx = 0
            If pBol_Flex = True Then
                For i As Integer = 0 To gvUsers.RowCount - 1
                    If gvUsers.GetRowCellValue(i, "selected") = True Then
                        ' LoadFlex runs once per ticked user, one after another, with the trimmed
                        ' name; the success message follows the loop even when no row was ticked.
                        oFlexProgress.LoadFlex("Flex", TargetDir, Trim(gvUsers.GetRowCellValue(i, "user").ToString))
                        jIdx = jIdx + 1
                    End If
                Next
                XtraMessageBox.Show(Me, "Successfully updated Flex.", "FenbeNex Product Updater", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                For i As Integer = 0 To gvUsers.RowCount - 1
                    If gvUsers.GetRowCellValue(i, "selected") = True Then
                        ' Grows the array by one per tick, e.g. ticks on rows 1 and 4 fill
                        ' aUsers(0) and aUsers(1).
                        ReDim Preserve aUsers(jIdx)

                        aUsers(jIdx) = gvUsers.GetRowCellValue(i, "user").ToString.Trim
                        jIdx = jIdx + 1
                    End If
                Next
            End If


            ' jIdx counts the ticked rows; with none ticked, the stored selection is left as it
            ' was.
            If jIdx > 0 Then
                ' Delete-then-insert replaces the whole stored set for this contract, version and
                ' company with the current ticks.
                sSQL = "Delete dbo.wsUsersUpdater "
                sSQL = sSQL + "where contract = '" + Replace(pStr_Contract, "'", "''") + "' and version = '" + pStr_Version + "' and CompanyDB = '" + Company + "'"
                serr = ExecuteSQLwDB(sSQL, "FenbeNex", "Fenbenex Product Updater")

                ' Inserts run only when the delete returned an empty error string.
                If serr = "" Then
                    ' jIdx is reused here as the row index, since its count is no longer needed.
                    For jIdx = 0 To gvUsers.RowCount - 1
                        If gvUsers.GetRowCellValue(jIdx, "selected") = True Then
                            sSQL = "Insert into dbo.wsUsersUpdater "
                            sSQL = sSQL + " (contract,version,companyDB,UserID,selected ) "
                            sSQL = sSQL + "values('" + Replace(pStr_Contract, "'", "''") + "','" + pStr_Version + "','" + Company + "','" + Replace(gvUsers.GetRowCellValue(jIdx, "user").ToString.Trim, "'", "''") + "',1)"
                            serr = ExecuteSQLwDB(sSQL, "FenbeNex", "Fenbenex Product Updater")

                            ' The first failing insert stops the loop; rows inserted before it
                            ' stay, and the earlier delete is not undone.
                            If serr <> "" Then
                                MsgBox("error in set users " + serr + vbCr + sSQL)
                                Exit For
                            End If
                        End If
                    Next

                End If
            End If


            ' Closes after saving even if an insert failed, returning control to ShowDialog in
            ' LoadFlexProgression.
            Close()
        Catch ex As Exception
            XtraMessageBox.Show(Reflection.MethodInfo.GetCurrentMethod.Name + " - " + ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, "", ProductVersion)
        End Try
    End Sub

End Class
