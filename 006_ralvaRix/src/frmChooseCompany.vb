' Lets the user choose which company schemas are used for one contract and version, and saves that
' choice together with a login for each company. LoadCompanies fills the grid with every schema
' holding an OADM table, merges in the selections and decrypted credentials saved earlier, and
' then shows the form modally. The Load handler tests each row's login on a BackgroundWorker and
' writes a status image and error text back into the grid. OK unselects rows that failed to
' connect, builds the array LoadCompanies returns and a shared login table, rewrites the saved
' selection rows and seeds first-time company and user records.
Imports DevExpress.XtraEditors

Public Class frmChooseCompany
    ''' <summary>
    ''' Names of the selected companies, filled by btOK_Click. It starts as one empty slot, so the
    ''' array is returned unchanged if OK is never pressed.
    ''' </summary>
    Dim aCompanies(0) As String
    ''' <summary>
    ''' Contract and version captured by LoadCompanies. btOK_Click uses them as the key for deleting
    ''' and inserting wsCompaniesUpdater rows.
    ''' </summary>
    Dim pStr_Contract As String = ""
    Dim pStr_Version As String = "ES"
    ''' <summary>
    ''' Grid data source. "error" holds the text of the last connection attempt, and
    ''' CheckSAPConnectedCompanies and the tooltip read it. "connected" holds an ImageList1 image: 2
    ''' means not yet tested, 1 means connected and 0 means failed.
    ''' </summary>
    Public dtCompanies As New DataTable
    Dim imgStream As System.IO.Stream = Nothing
    Dim DBThread As Threading.Thread

    ''' <summary>
    ''' The form is shown only when vVisible is True, so the return value holds the user's choice
    ''' only in that case. An exception caught by the outer handler makes the function end without a
    ''' Return and give Nothing.
    ''' </summary>
    Public Function LoadCompanies(ByVal sMacVersion As String, ByVal vVisible As Boolean,
                                  ByVal sContract As String, ByRef vCreated As Boolean) As Array
        Dim sCompany As String = ""
        Dim sBatch As String = ""
        Try
            dtCompanies.Columns.Add("selected", GetType(Boolean))
            dtCompanies.Columns.Add("name")
            dtCompanies.Columns.Add("description")
            dtCompanies.Columns.Add("batch")
            dtCompanies.Columns.Add("userid")
            dtCompanies.Columns.Add("password")
            dtCompanies.Columns.Add("connected", GetType(Image))
            dtCompanies.Columns.Add("error")

            pStr_Contract = sContract
            pStr_Version = sMacVersion
            ' vCreated is ByRef, so the result of CreateCompaniesDB goes back to the caller, and
            ' later calls that pass it in skip the creation step.
            If vCreated = False And vVisible = True Then
                vCreated = SQLControl.CreateCompaniesDB()
            End If
            Dim MyConnection As Odbc.OdbcConnection = Nothing
            Try
                MyConnection = New Odbc.OdbcConnection(SQLControl.sHANAODBCConnectionString)
                MyConnection.Open()

                ' Each schema that owns an OADM table counts as one company, and every row starts
                ' unselected.
                Dim sSQLstring As String = "select cast(0 as boolean) AS selected,SCHEMA_NAME as name from SYS.OBJECTS where OBJECT_TYPE = 'TABLE' and OBJECT_NAME = 'OADM'"
                Dim oDA As New Data.Odbc.OdbcDataAdapter(sSQLstring, MyConnection)
                Dim ds As New DataSet("MyTable")
                oDA.Fill(ds)

                ' The per-schema lookups below go through SQLControl helpers that receive only the
                ' schema name, so this connection is not needed after the fill.
                If MyConnection.State = ConnectionState.Open Then MyConnection.Close()
                Dim row As DataRow
                If ds.Tables.Count > 0 Then
                    ' Cycle through and add the company to the grid
                    For Each row In ds.Tables(0).Rows
                        sCompany = ""
                        sBatch = ""
                        sCompany = SQLControl.GetOneValuewDBODBC("SELECT ""CompnyName"" as name FROM OADM", row.Item("name").ToString)
                        Dim drNewRow As DataRow
                        drNewRow = dtCompanies.NewRow()
                        drNewRow("selected") = row.Item("selected")
                        drNewRow("name") = row.Item("name").ToString
                        If IsNothing(sCompany) Then sCompany = ""
                        drNewRow("description") = sCompany
                        ' Reads one fSize value from the wsHistUpdater table inside that company's
                        ' schema and shows it as the batch column.
                        sBatch = SQLControl.GetOneValuewDBODBC("SELECT top 1 fSize FROM wsHistUpdater WHERE FDate = 'Update' order by contract", row.Item("name").ToString)
                        drNewRow("batch") = sBatch
                        ' Image 2 marks the row as not yet tested until bwConnect reports on it.
                        drNewRow("connected") = ImageList1.Images(2)
                        drNewRow("error") = ""
                        dtCompanies.Rows.Add(drNewRow)
                    Next

                    gcCompanies.DataSource = dtCompanies
                End If

            Catch ex As SqlClient.SqlException
                DevExpress.XtraEditors.XtraMessageBox.Show(Me, ex.Message)
            Catch ex As Exception
                DevExpress.XtraEditors.XtraMessageBox.Show(Me, "Error in LoadCompanies:" & ex.Message)
            Finally
                If MyConnection IsNot Nothing Then MyConnection.Dispose()
            End Try

            If vVisible = True Then
                Dim dsUserIDandPassword As DataSet

                If gvCompanies.RowCount > 0 Then
                    ' For each grid row, one saved row keyed by contract, version and schema
                    ' decides the checkbox. If a saved row exists, the row is selected and its
                    ' stored user and password are decrypted into the grid. If no saved row
                    ' exists, the row is unselected.
                    For j = 0 To gvCompanies.RowCount - 1
                        Dim sSQLstr As String = "select selected,username as userid, password from wsCompaniesUpdater where " &
                                                "contract = '" & SqlText(sContract) & "' and " &
                                                "version = '" & SqlText(sMacVersion) & "' and " &
                                                "companyDB = '" & SqlText(gvCompanies.GetRowCellValue(j, "name").ToString) & "'"
                        dsUserIDandPassword = SQLControl.GetDataSetwDBODBC(sSQLstr, "FENBENEX")
                        If Not dsUserIDandPassword.Tables.Count > 0 Then
                            gvCompanies.SetRowCellValue(j, "selected", 0)
                        Else
                            If dsUserIDandPassword.Tables(0).Rows.Count > 0 Then
                                gvCompanies.SetRowCellValue(j, "selected", 1)
                                If dsUserIDandPassword.Tables(0).Rows(0)("userid").ToString <> "" Then gvCompanies.SetRowCellValue(j, "userid", Encryption.Decrypt(dsUserIDandPassword.Tables(0).Rows(0)("userid").ToString))
                                If dsUserIDandPassword.Tables(0).Rows(0)("password").ToString <> "" Then gvCompanies.SetRowCellValue(j, "password", Encryption.Decrypt(dsUserIDandPassword.Tables(0).Rows(0)("password").ToString))
                            Else
                                gvCompanies.SetRowCellValue(j, "selected", 0)
                            End If
                        End If
                    Next
                End If
                ' Modal: this blocks until the form closes. btOK_Click fills aCompanies before
                ' closing, so the Return below sees the user's choice. Showing the form also
                ' triggers the Load handler that starts the connection tests.
                Me.ShowDialog()
            End If
            Return aCompanies

        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sError As String = ""
            ' Reports the failure with the class, the method and the stack trace through
            ' DLLRegister, after the user has seen the message.
            DLLRegister.ReportError(DLLRegister.g_sCompany, DLLRegister.g_sContract, DLLRegister.g_sRelease, "Class: " & Me.GetType().Name() & " Method: " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & vbNewLine & "Error: " & ex.Message & vbNewLine & "Stack Trace: " & ex.StackTrace.ToString, sError, Me.ProductVersion)
        End Try
    End Function

    ''' <summary>
    ''' Returns False if any selected row still carries error text, and unselects those rows. The
    ''' caller can then stop, and the user has to press OK again with the reduced selection. Rows
    ''' with no error text are left as they are.
    ''' </summary>
    Public Function CheckSAPConnectedCompanies() As Boolean
        CheckSAPConnectedCompanies = True
        For i = 0 To gvCompanies.RowCount - 1
            If gvCompanies.GetRowCellValue(i, "selected") = True And gvCompanies.GetRowCellValue(i, "error") <> "" Then
                DevExpress.XtraEditors.XtraMessageBox.Show("Company " & gvCompanies.GetRowCellValue(i, "name").ToString & " is not connected and will be unselected.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                gvCompanies.SetRowCellValue(i, "selected", False)
                CheckSAPConnectedCompanies = False
            End If
        Next
    End Function

    ''' <summary>
    ''' Replaces the shared login table with an empty one, so rows from an earlier OK press do not
    ''' pile up. The "index" column matches each company's position in aCompanies.
    ''' </summary>
    Public Sub InitializeSAPCompanyLoginInfoDatatable()

        If Not IsNothing(DLLRegister.dtSAPCompanyLogininfo) Then DLLRegister.dtSAPCompanyLogininfo.Dispose()
        DLLRegister.dtSAPCompanyLogininfo = New Data.DataTable
        DLLRegister.dtSAPCompanyLogininfo.Columns.Add("index")
        DLLRegister.dtSAPCompanyLogininfo.Columns.Add("name")
        DLLRegister.dtSAPCompanyLogininfo.Columns.Add("userid")
        DLLRegister.dtSAPCompanyLogininfo.Columns.Add("password")

    End Sub

    Private Sub btOK_Click(sender As Object, e As EventArgs) Handles btOK.Click
        Dim NoCompaniesSelected As Integer = 0
        Dim sSQLString As String
        Dim canClose As Boolean = True

        Dim dSet As New Data.DataSet
        Try
            ' Stops here when an unconnected company was dropped, so the user sees the new
            ' selection before anything is saved.
            If Not CheckSAPConnectedCompanies() Then Exit Sub
            ReDim aCompanies(0)


            InitializeSAPCompanyLoginInfoDatatable()
            Dim drNewrow As Data.DataRow
            For i = 0 To gvCompanies.RowCount - 1
                If gvCompanies.GetRowCellValue(i, "selected") = True Then
                    ' Grows the array by one for each selected row. For example, if rows 0 and 2
                    ' are selected, row 0 gives ReDim(0) and is stored at index 0, and row 2 gives
                    ' ReDim(1) and is stored at index 1. The login table gets index 0 and index 1
                    ' in the same order.
                    ReDim Preserve aCompanies(NoCompaniesSelected)
                    aCompanies(UBound(aCompanies)) = gvCompanies.GetRowCellValue(i, "name").ToString()
                    drNewrow = DLLRegister.dtSAPCompanyLogininfo.NewRow
                    drNewrow("index") = NoCompaniesSelected
                    drNewrow("name") = gvCompanies.GetRowCellValue(i, "name").ToString()
                    drNewrow("userid") = gvCompanies.GetRowCellValue(i, "userid")
                    drNewrow("password") = gvCompanies.GetRowCellValue(i, "password")
                    DLLRegister.dtSAPCompanyLogininfo.Rows.Add(drNewrow)
                    NoCompaniesSelected += 1
                End If
            Next

            If canClose Then
                ' With nothing selected, the saved rows are left untouched and the form simply
                ' closes.
                If NoCompaniesSelected > 0 Then
                    ' The delete-then-insert replaces the whole saved selection for this contract
                    ' and version. An empty result string from ExecuteSQLwDBODBC counts as
                    ' success, so inserts run only after the delete succeeds.
                    sSQLString = "Delete from wsCompaniesUpdater "
                    sSQLString = sSQLString & "  where contract = '" & SqlText(pStr_Contract) & "' and version = '" & SqlText(pStr_Version) & "'"
                    If SQLControl.ExecuteSQLwDBODBC(sSQLString, "FENBENEX", "Fenbenex Product Updater") = "" Then

                        ' load to wsCompaniesUpdater table with selected company(s).
                        For i = 0 To gvCompanies.RowCount - 1
                            If gvCompanies.GetRowCellValue(i, "selected") = True Then
                                sSQLString = "Insert into wsCompaniesUpdater "
                                ' The user ID and password are stored through Encryption.Encrypt,
                                ' which is the form that LoadCompanies decrypts. The loop stops at
                                ' the first insert that returns a non-empty result.
                                sSQLString = sSQLString & "  (contract,version,companyDB,companyname,selected,username,password,SystemType,SystemSubType ) values('" & SqlText(pStr_Contract) & "','" & SqlText(pStr_Version) & "','" & SqlText(gvCompanies.GetRowCellValue(i, "name").ToString) & "','" & SqlText(gvCompanies.GetRowCellValue(i, "description").ToString) & "',1,'" & Encryption.Encrypt(gvCompanies.GetRowCellValue(i, "userid").ToString) & "','" & Encryption.Encrypt(gvCompanies.GetRowCellValue(i, "password").ToString) & "','HANA',0)"
                                If SQLControl.ExecuteSQLwDBODBC(sSQLString, "FENBENEX", "Fenbenex Product Updater") <> "" Then
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                    ' Runs whenever at least one company is selected, even if the delete or an
                    ' insert above failed.
                    WriteInitialCompanyRecords()
                End If

                Me.Close()

            End If

        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sError As String = ""
            DLLRegister.ReportError(DLLRegister.g_sCompany, DLLRegister.g_sContract, DLLRegister.g_sRelease, "Class: " & Me.GetType().Name() & " Method: " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & vbNewLine & "Error: " & ex.Message & vbNewLine & "Stack Trace: " & ex.StackTrace.ToString, sError, Me.ProductVersion)
        End Try
    End Sub

    ''' <summary>
    ''' Seeds first-time records. wsCompany gets one row per selected company, but only while no
    ''' HANA company exists yet. While no user has security level 50 or higher, the first selected
    ''' company's login becomes that user, and each selected company's login is linked to its
    ''' company.
    ''' </summary>
    Public Sub WriteInitialCompanyRecords()
        Dim sSQLstring As String
        'if this is the first company/wsUsers then pre-populate wsUsers and wsCompany tables
        sSQLstring = "select count(1) from wscompany where SystemType = 'HANA'"
        If SQLControl.GetOneValuewDBODBC(sSQLstring, "FENBENEX") = "0" Then
            For i = 0 To gvCompanies.RowCount - 1
                If gvCompanies.GetRowCellValue(i, "selected") = True Then
                    sSQLstring = "Insert into wsCompany "
                    ' The tenant name, tenant port and the two login flags come from the shared
                    ' SQLControl settings, and the flags are written as 1 or 0.
                    sSQLstring = sSQLstring & "  (companyDB,companyname,SystemType,TENANTNAME,TENANTPORT,LOGINSSO,DISABLEDBLOGIN) values('" & SqlText(gvCompanies.GetRowCellValue(i, "name").ToString) & "','" + SqlText(gvCompanies.GetRowCellValue(i, "description").ToString.Trim) + "','HANA','" + SqlText(SQLControl.sHANATenantName) + "','" + SQLControl.sHANATenantPort + "'," & IIf(SQLControl.bLoginSso, 1, 0) & "," & IIf(SQLControl.bDisableDbLogin, 1, 0) & ")"
                    If SQLControl.ExecuteSQLwDBODBC(sSQLstring, "FENBENEX", "Fenbenex Product Updater") <> "" Then Exit For
                End If
            Next

        End If

        sSQLstring = "Select count(1) From wsusers where securitylvl >= 50"
        ' Checked once here to enter the block, and again inside the loop. After the first user
        ' insert the count becomes 1, so only the first selected company's userid creates a user.
        ' For example, with A/u1 and B/u2 selected, u1 is created and linked to A, and u2 is only
        ' linked to B.
        If CInt(SQLControl.GetOneValuewDBODBC(sSQLstring, "FENBENEX")) <= 0 Then

            For i = 0 To gvCompanies.RowCount - 1
                If gvCompanies.GetRowCellValue(i, "selected") = True Then
                    sSQLstring = "Select count(1) From wsusers where securitylvl >= 50"
                    If CInt(SQLControl.GetOneValuewDBODBC(sSQLstring, "FENBENEX")) = 0 Then
                        Dim sGuid As String = Guid.NewGuid().ToString().ToUpper()
                        ' A new uppercase GUID becomes the userid key. The grid's userid goes into
                        ' username, and the Windows account name fills DomainUserName and
                        ' FullName.
                        sSQLstring = "insert into wsusers (userid,username,DomainUserName,Password,FullName,admin,SecurityLvl,UseADforPassword,IsAMUser,IsAEUser,IsAWUser,blockaccess, " +
"CreatedBy,CreatedDate,LastModifiedBy,LastModifiedDate,IsDeleted) values ('" + sGuid + "','" + SqlText(gvCompanies.GetRowCellValue(i, "userid").ToString) + "','" + SqlText(Environment.UserName) + "','" + Encryption.Encrypt(CType(gvCompanies.GetRowCellValue(i, "password"), String)) + "','" + SqlText(Environment.UserName) + "',0,50" +
",0,0,1,0,0,'" + SqlText(gvCompanies.GetRowCellValue(i, "userid").ToString) + "',current_date,'" + SqlText(gvCompanies.GetRowCellValue(i, "userid").ToString) + "',current_date,0)"
                        ' A failed user insert ends the loop, so no further companies are linked.
                        If SQLControl.ExecuteSQLwDBODBC(sSQLstring, "FENBENEX", "Fenbenex Product Updater") <> "" Then Exit For
                    End If
                    ' Avoids a duplicate link when this login is already attached to this company.
                    sSQLstring = "select count(1) from wsusercompany where username = '" & SqlText(gvCompanies.GetRowCellValue(i, "userid").ToString) & "' and companydb = '" & SqlText(gvCompanies.GetRowCellValue(i, "name").ToString) & "'"
                    If CInt(SQLControl.GetOneValuewDBODBC(sSQLstring, "FENBENEX")) = 0 Then
                        sSQLstring = "insert into wsusercompany (companydb, username, isdefault, lastused, Color, LastModifiedBy, LastModifiedDate) values('" & SqlText(gvCompanies.GetRowCellValue(i, "name").ToString) & "','" & SqlText(gvCompanies.GetRowCellValue(i, "userid").ToString) & "',0,current_date,16777215,'" & SqlText(gvCompanies.GetRowCellValue(i, "userid").ToString) & "',current_date) "
                        SQLControl.ExecuteSQLwDBODBC(sSQLstring, "FENBENEX", "Fenbenex Product Updater")
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Doubles single quotes so a value cannot end the SQL string literal it is placed in, for
    ''' example it's becomes it''s. Nothing becomes an empty string.
    ''' </summary>
    Private Shared Function SqlText(ByVal sValue As String) As String
        If sValue Is Nothing Then Return ""
        Return sValue.Replace("'", "''")
    End Function


    Private Sub btClose_Click(sender As Object, e As EventArgs) Handles btClose.Click
        Me.Close()
    End Sub

    Private Sub lblMacVersion_Click(sender As Object, e As EventArgs) Handles lblHeader1.Click
    End Sub

    Private Sub frmChooseCompany_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ConnectSAPCompanies()
    End Sub

    ''' <summary>
    ''' Centres the progress control horizontally on the form and places it at the middle of the
    ''' grid panel's height. For example, with Left 100, Width 600 and a control 200 wide, Left
    ''' becomes 300. OK and Refresh stay disabled until the worker completes.
    ''' </summary>
    Public Sub ConnectSAPCompanies()
        With GettingFiles
            .Left = Me.Left + (Me.Width - GettingFiles.Width) / 2
            .Top = Me.Top + pnGrid.Top + pnGrid.Height / 2
        End With

        GettingFiles.SetDescription("Connecting...")
        GettingFiles.Show()
        btRefresh.Enabled = False
        btOK.Enabled = False

        bwConnect.WorkerReportsProgress = True
        bwConnect.WorkerSupportsCancellation = True
        ' Copies name, user and password into plain string arrays on the UI thread, because DoWork
        ' runs on a background thread and reads only this argument. With zero rows the array is
        ' empty and the worker loop does nothing.
        Dim aRows(gvCompanies.RowCount - 1)() As String
        For i As Integer = 0 To gvCompanies.RowCount - 1
            aRows(i) = New String() {gvCompanies.GetRowCellValue(i, "name").ToString, gvCompanies.GetRowCellValue(i, "userid").ToString, gvCompanies.GetRowCellValue(i, "password").ToString}
        Next
        bwConnect.RunWorkerAsync(aRows)
    End Sub

    Private Sub bwConnect_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwConnect.RunWorkerCompleted
        btRefresh.Enabled = True
        btOK.Enabled = True
        GettingFiles.Close()
    End Sub

    ''' <summary>
    ''' Reports each row's outcome through ReportProgress, using the row index as the progress value
    ''' and the SAPConnect result text as the state. ProgressChanged then updates the grid on the UI
    ''' thread.
    ''' </summary>
    Private Sub bwConnect_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bwConnect.DoWork
        Dim i As Integer
        Dim sResult As String
        Dim aRows()() As String = CType(e.Argument, String()())
        For i = 0 To aRows.Length - 1
            ' A login is tried only when both user and password are present. Otherwise a fixed
            ' message is reported, which marks the row as failed.
            If aRows(i)(1) <> "" And aRows(i)(2) <> "" Then
                SQLControl.SAPConnect(aRows(i)(0), aRows(i)(1), aRows(i)(2), True, sResult)
                bwConnect.ReportProgress(i, sResult)
            Else
                bwConnect.ReportProgress(i, "User ID and Password are Required")

            End If
        Next

    End Sub

    Private Sub ThreadforDBConnection()
        Dim i As Integer
        Dim sResult As String
        For i = 0 To gvCompanies.RowCount - 1
            If gvCompanies.GetRowCellValue(i, "userid").ToString <> "" And gvCompanies.GetRowCellValue(i, "password").ToString <> "" Then
                SQLControl.SAPConnect(gvCompanies.GetRowCellValue(i, "name").ToString, gvCompanies.GetRowCellValue(i, "userid").ToString, gvCompanies.GetRowCellValue(i, "password").ToString, True, sResult)
                bwConnect.ReportProgress(i, sResult)
            Else
                bwConnect.ReportProgress(i, "User ID and Password are Required")
            End If
        Next
        bwConnect.ReportProgress(1000)

    End Sub

    Private Sub bwConnect_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bwConnect.ProgressChanged

        ' A progress value of 1000 is an end marker rather than a row index, so it only requests
        ' cancellation.
        If e.ProgressPercentage = 1000 Then
            bwConnect.CancelAsync()
            Exit Sub
        End If

        ' Any non-empty result text counts as a failure. That text is shown as the row's error,
        ' and CheckSAPConnectedCompanies later uses it to unselect the row.
        If e.UserState <> "" Then
            gvCompanies.SetRowCellValue(e.ProgressPercentage, "connected", ImageList1.Images(0))
            gvCompanies.SetRowCellValue(e.ProgressPercentage, "error", e.UserState)

        Else
            gvCompanies.SetRowCellValue(e.ProgressPercentage, "connected", ImageList1.Images(1))
            gvCompanies.SetRowCellValue(e.ProgressPercentage, "error", "")
        End If

    End Sub


    Private Sub frmChooseCompany_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

    End Sub

    ''' <summary>
    ''' Resets every status image to untested before running the connection tests again with the
    ''' grid's current credentials.
    ''' </summary>
    Private Sub btRefresh_Click(sender As Object, e As EventArgs) Handles btRefresh.Click
        For i = 0 To gvCompanies.RowCount - 1
            gvCompanies.SetRowCellValue(i, "connected", ImageList1.Images(2))
        Next
        ConnectSAPCompanies()
    End Sub
    ''' <summary>
    ''' Gives the hovered row's error text as the tooltip for any cell. The id combines row handle
    ''' and column, so the tooltip refreshes when the mouse moves to another cell.
    ''' </summary>
    Private Sub ToolTipController1_GetActiveObjectInfo(ByVal sender As Object, ByVal e As DevExpress.Utils.ToolTipControllerGetActiveObjectInfoEventArgs) Handles ToolTipController1.GetActiveObjectInfo
        If e.Info Is Nothing AndAlso e.SelectedControl Is gcCompanies Then
            Dim view As DevExpress.XtraGrid.Views.Grid.GridView = TryCast(gcCompanies.FocusedView, DevExpress.XtraGrid.Views.Grid.GridView)
            Dim info As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo = view.CalcHitInfo(e.ControlMousePosition)
            If info.InRowCell Then
                Dim sTipText As String = view.GetRowCellDisplayText(info.RowHandle, "error")
                Dim id As String = info.RowHandle.ToString & " - " & info.Column.ToString
                e.Info = New DevExpress.Utils.ToolTipControlInfo(id, sTipText)
            End If
        End If
    End Sub

    Private Sub gcCompanies_Click(sender As Object, e As EventArgs) Handles gcCompanies.Click

    End Sub

    Private Sub StatusImage_DoubleClick(sender As Object, e As EventArgs) Handles StatusImage.DoubleClick
        ' Opens a message box only when the focused row has non-blank error text.
        If gvCompanies.GetRowCellDisplayText(gvCompanies.FocusedRowHandle, "error").ToString.Trim <> "" Then
            DevExpress.XtraEditors.XtraMessageBox.Show(gvCompanies.GetRowCellDisplayText(gvCompanies.FocusedRowHandle, "error"), "Fenbenex Product Updater", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    Private Sub gvCompanies_CustomDrawCell(sender As Object, e As DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventArgs) Handles gvCompanies.CustomDrawCell
        ' Keeps the status image column on a white background whatever the row's appearance is.
        If e.Column.FieldName = "connected" Then
            e.Appearance.BackColor = Color.White
        End If

    End Sub
End Class
