' Lets the operator choose which people from a company database's humres table receive a product
' update. It remembers the choice in the wsUsersUpdater table of the FenbeNex database, keyed by
' contract, version and company. LoadFlexES must run first: it stores the company, target folder
' and contract in fields, fills the grid, ticks previously saved users and shows the dialog
' modally. On OK, the ticked res_ids go into aUser and CheckUserMods looks for user mods that
' clash with them. With no clash, the saved selection is replaced and frmFlexProgress starts;
' otherwise the clashing users are unticked and the dialog stays open.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars
Imports Fenbenex.AllSystem.v5
Imports Fenbenex.ImageCommon.v5
Imports ADODB
Imports System.Data.SqlClient

Public Class frmChooseCompanyForFlex

    Dim Company As String
    Dim TargetDir As String
    Dim pStr_Contract As String = ""
    ''' <summary>
    ''' Fixed version key used unquoted in every wsUsersUpdater query.
    ''' </summary>
    Dim pStr_Version As String = "ES"
    ''' <summary>
    ''' Filled by btOK_Click just before CheckUserMods reads it, so it is Nothing until OK has been
    ''' pressed at least once.
    ''' </summary>
    Dim aUser() As String

    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a SQL string literal, e.g. O'Neil becomes
    ''' O''Neil; concatenating with "" turns Nothing into an empty string.
    ''' </summary>
    Private Function SqlQuote(ByVal oValue As Object) As String
        Return Replace(CStr(oValue & ""), "'", "''")
    End Function

    ''' <summary>
    ''' vCreated is ByRef so the caller keeps the result of CreateUsersDB and skips that call once
    ''' it has returned True.
    ''' </summary>
    Public Sub LoadFlexES(ByVal sCompany As String, ByVal sTargetDir As String, ByVal sContract As String, ByRef vCreated As Boolean)
        Try
            lblCompany.Text = "Company: " & sCompany
            Company = sCompany
            TargetDir = sTargetDir
            pStr_Contract = sContract

            If vCreated = False Then
                vCreated = SQLControl.CreateUsersDB()
            End If


            ' The selected column is cast to bit with value 0 so the grid binds it as an unticked
            ' checkbox for every row; res_id is the key used for all later lookups.
            Dim vDs As System.Data.DataSet = SQLControl.GetDataSetwDB("select cast(0 as bit) as 'selected', rtrim(fullname) as 'user',res_id from humres " &
                  "where emp_type IN ('E','C','S','T') AND emp_stat IN ('A')", Company)

            If vDs.Tables.Count = 0 Then
                gcUsers.DataSource = Nothing
            End If
            If vDs.Tables(0).Rows.Count = 0 Then
                gcUsers.DataSource = Nothing
            End If
            gcUsers.DataSource = vDs.Tables(0)
            Dim iRow As Integer
            Dim vRow As String
            If gvUsers.RowCount > 0 Then
                For iRow = 0 To gvUsers.RowCount - 1
                    ' One lookup per grid row against the saved selection for this contract,
                    ' version and company; any non-empty result ticks the row.
                    vRow = SQLControl.GetOneValuewDB("select selected from dbo.wsUsersUpdater where contract = '" & SqlQuote(pStr_Contract) & "' and version = '" & pStr_Version & "' and companyDB = '" & SqlQuote(Company) & "' and UserID = '" & SqlQuote(gvUsers.GetRowCellValue(iRow, "res_id").ToString) & "'", "FenbeNex")

                    If vRow <> "" Then
                        gvUsers.SetRowCellValue(iRow, "selected", True)

                    End If
                Next iRow
            End If
            ' Blocks until btOK_Click or btClose_Click closes the form.
            Me.ShowDialog()
        Catch ex As Exception
            ' Errors are shown and reported but not rethrown, so the caller carries on after a
            ' failed load.
            XtraMessageBox.Show(System.Reflection.MethodInfo.GetCurrentMethod().Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Dim sCaption As String = ""
            Call DLLRegister.ReportError(DLLRegister.g_sCompany, DLLRegister.g_sContract, DLLRegister.g_sRelease, "Class: " + Me.GetType().Name + " Method: " & System.Reflection.MethodInfo.GetCurrentMethod().ToString() & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sCaption, Me.ProductVersion)

        End Try

    End Sub
    Public Function CheckUserMods() As String()

        'returns array of res_id's that are in the modusers database (and are selected to get updates)
        Dim sqlCM As String
        Dim uCM() As String ' this is where we will put the results of the adoRecordset which is can't do and array
        Dim modsearch As New ADODB.Recordset
        Dim ConSrc As New ADODB.Connection
        Dim j As Integer

        Try

            Refresh()
            ConSrc.ConnectionString = "Provider=SQLOLEDB;Persist Security Info=True;User ID=" & SQLControl.sUser & ";Password=" & SQLControl.sPass & ";Initial Catalog=" & Company & ";Data Source=" & SQLControl.sDB
            ConSrc.Open()
            ' Opens a persisted recordset from the target folder; fields are read by position: 1
            ' is the screen id, 2 the group name, 3 a flag where only 1 adds a condition.
            modsearch.Open(TargetDir & "\sdscrfil.xml")
            ' Starting with "1 = 0 or" lets every condition be appended with a trailing "or "; if
            ' no record is flagged the query ends as "where 1 = 0 " and returns no rows.
            sqlCM = "select distinct res_id from usermods_sql where 1 = 0 or "

            While Not modsearch.EOF
                If modsearch.Fields(3).Value = 1 Then
                    ' pkg is the first two characters of the screen id, so a clash is a user mod
                    ' on the same screen under a different group name.
                    sqlCM = sqlCM & "(pkg = '" & SqlQuote(Mid(CStr(modsearch.Fields(1).Value), 1, 2)) & "' and " _
                        & "screen_id = '" & SqlQuote(modsearch.Fields(1).Value) & "' and " _
                        & "group_name <> '" & SqlQuote(modsearch.Fields(2).Value) & "') or "
                End If
                modsearch.MoveNext()
            End While
            ' Drops the last three characters, the final "or ", e.g. "... ) or " becomes "... ) ".
            sqlCM = Mid(sqlCM, 1, Len(sqlCM) - 3)

            Dim ds As System.Data.DataSet = SQLControl.GetDataSetwDB(sqlCM, Company)
            Dim dr As System.Data.DataRow
            Dim counter As Integer = 0

            If ds.Tables(0).Rows.Count > 0 Then


                For Each dr In ds.Tables(0).Rows

                    ' Keeps only res_ids that are also in aUser; aUser must hold at least one
                    ' entry, which btOK_Click ensures before calling.
                    For j = 0 To UBound(aUser) Step 1
                        If dr("res_id").ToString = aUser(j) Then
                            ' Grows the result by one per match; distinct in the query means each
                            ' res_id is added at most once, and uCM stays Nothing when nothing
                            ' matches.
                            ReDim Preserve uCM(counter)
                            uCM(counter) = dr("res_id").ToString
                            counter = counter + 1
                            Exit For
                        End If

                    Next j


                Next

            End If

            CheckUserMods = uCM

        Catch ex As Exception
            XtraMessageBox.Show(System.Reflection.MethodInfo.GetCurrentMethod().Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Dim sCaption As String = ""
            Call DLLRegister.ReportError(DLLRegister.g_sCompany, DLLRegister.g_sContract, DLLRegister.g_sRelease, "Class: " + Me.GetType().Name + " Method: " & System.Reflection.MethodInfo.GetCurrentMethod().ToString() & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sCaption, Me.ProductVersion)
            ' Rethrows after reporting, so btOK_Click's handler reports the same error a second
            ' time and stops.
            Throw

        Finally
            ' Runs on success and failure alike, closing whichever of the two ADO objects is still
            ' open.
            If modsearch.State <> ADODB.ObjectStateEnum.adStateClosed Then modsearch.Close()
            If ConSrc.State <> ADODB.ObjectStateEnum.adStateClosed Then ConSrc.Close()
        End Try


    End Function

    Private Sub chkEveryone_CheckedChanged(sender As Object, e As EventArgs) Handles chkEveryone.CheckedChanged
        Try
            Dim iCount As Integer
            ' Ticking Everyone selects every row and disables the grid so single rows cannot be
            ' changed; unticking clears every row and re-enables it.
            If chkEveryone.Checked Then
                For iCount = 0 To gvUsers.RowCount - 1
                    gvUsers.SetRowCellValue(iCount, "selected", True)
                Next

                gcUsers.Enabled = False
            ElseIf chkEveryone.Checked = False Then
                For iCount = 0 To gvUsers.RowCount - 1
                    gvUsers.SetRowCellValue(iCount, "selected", False)
                Next
                gcUsers.Enabled = True

            End If
        Catch ex As Exception
            XtraMessageBox.Show(System.Reflection.MethodInfo.GetCurrentMethod().Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Dim sCaption As String = ""
            Call DLLRegister.ReportError(DLLRegister.g_sCompany, DLLRegister.g_sContract, DLLRegister.g_sRelease, "Class: " + Me.GetType().Name + " Method: " & System.Reflection.MethodInfo.GetCurrentMethod().ToString() & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sCaption, Me.ProductVersion)

        End Try

    End Sub

    Private Sub btOK_Click(sender As Object, e As EventArgs) Handles btOK.Click
        Dim iRow, iCount As Integer
        Dim sSQL As String = ""
        Dim sResult As String = ""
        Try

            ' Cleared so users from an earlier OK attempt do not carry over into this one.
            aUser = Nothing

            For iRow = 0 To gvUsers.RowCount - 1
                ' Late-bound comparison of the cell value with True; only ticked rows are
                ' collected, trimmed.
                If gvUsers.GetRowCellValue(iRow, "selected") = True Then

                    ReDim Preserve aUser(iCount)
                    aUser(iCount) = gvUsers.GetRowCellValue(iRow, "res_id").ToString.Trim
                    iCount += 1

                End If
            Next
            If iCount = 0 Then
                MsgBox("No Users selected to update", 64, "FenbeNex Product Updater")
                Exit Sub
            End If
            'check for user mods
            Dim uCM() As String ' checked usermods array
            uCM = CheckUserMods()

            ' Nothing from CheckUserMods means no clashing user mods were found.
            If IsNothing(uCM) = True Then ' no user mods exist

                'save users
                If iCount > 0 Then
                    ' The saved selection is replaced: the delete of every row for this contract,
                    ' version and company must return an empty string before any insert runs.
                    sSQL = "Delete dbo.wsUsersUpdater "
                    sSQL = sSQL &
                            "where contract = '" & SqlQuote(pStr_Contract) & "' and version = '" & pStr_Version & "' and CompanyDB = '" & SqlQuote(Company) & "'"


                    If SQLControl.ExecuteSQLwDB(sSQL, "FenbeNex", "Fenbenex Product Updater") = "" Then

                        ' iCount is reused as the row index here, since its count is no longer
                        ' needed.
                        For iCount = 0 To gvUsers.RowCount - 1
                            If gvUsers.GetRowCellValue(iCount, "selected") = True Then
                                sSQL = "Insert into dbo.wsUsersUpdater "
                                sSQL = sSQL &
                                " (contract,version,companyDB,UserID,selected ) " &
                                "values('" & SqlQuote(pStr_Contract) & "','" & pStr_Version & "','" & SqlQuote(Company) & "','" & SqlQuote(gvUsers.GetRowCellValue(iCount, "res_id").ToString.Trim) & "',1)"
                                sResult = SQLControl.ExecuteSQLwDB(sSQL, "FenbeNex", "Fenbenex Product Updater")
                                ' A non-empty result is treated as an error message; the loop
                                ' stops and later ticked users are not saved.
                                If sResult <> "" Then
                                    MsgBox("error in set users " & sResult & vbCr & sSQL)
                                    Exit For
                                End If
                            End If
                        Next iCount
                    End If
                End If
                Dim frmProgress As New frmFlexProgress

                ' The progress form gets the trimmed res_ids gathered at the start of this
                ' handler.
                frmProgress.LoadFlexES("FlexES", TargetDir, Company, aUser)

                Me.Close()
            Else ' user mods exists
                MsgBox("There were usermods found that will collide with FenbeNex usermods." &
                       vbCr & vbCr &
                       "The users that will cause collisons will be unchecked and highlighted.", 48, "FenbeNex Product Updater")

                ' Each clashing res_id unticks its first matching grid row; the form stays open so
                ' the operator can press OK again with the reduced selection.
                For iCount = 0 To UBound(uCM)
                    For iRow = 0 To gvUsers.RowCount - 1
                        If Trim(uCM(iCount)) = Trim(gvUsers.GetRowCellValue(iRow, "res_id").ToString) Then
                            gvUsers.SetRowCellValue(iRow, "selected", False)
                            Exit For
                        End If

                    Next
                Next

            End If

        Catch ex As Exception
            XtraMessageBox.Show(System.Reflection.MethodInfo.GetCurrentMethod().Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Dim sCaption As String = ""
            Call DLLRegister.ReportError(DLLRegister.g_sCompany, DLLRegister.g_sContract, DLLRegister.g_sRelease, "Class: " + Me.GetType().Name + " Method: " & System.Reflection.MethodInfo.GetCurrentMethod().ToString() & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sCaption, Me.ProductVersion)

        End Try

    End Sub

    ''' <summary>
    ''' Closes without saving or starting any update.
    ''' </summary>
    Private Sub btClose_Click(sender As Object, e As EventArgs) Handles btClose.Click
        Me.Close()
    End Sub

End Class
