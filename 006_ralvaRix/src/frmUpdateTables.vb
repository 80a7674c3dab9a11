' Runs a batch of update files (semicolon-separated scripts, project XML files or image packages)
' against every company in Companies and shows each file's progress in a grid. A caller fills
' dtFiles with one Load method, or lets LoadCompanies read sTargetDir in SQL and Projects modes,
' sets UpdateType and the public fields, then calls LoadCompanies, which opens the form modally.
' The Shown event starts bwUpdateTables, whose DoWork picks a per-row loop by UpdateType. Each
' loop sends a row report before each file and a closing code after the last, and the
' ProgressChanged handler turns those codes into grid status. The fields bSuccess, sError,
' sExtendedError and sDBError carry one row's outcome from the worker to the handler, which resets
' them after each row report. After a run with errors, btClose is enabled and a double-click on a
' failed row offers Retry; a run with no errors closes the form.
Imports System.IO
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.Mask
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports System.Resources
Imports Fenbenex
Imports Fenbenex.AllSystem
Imports Fenbenex.AllSystem.AllEnums
Imports Fenbenex.ImageCore

Public Class frmUpdateTables
    ''' <summary>
    ''' Company names for the run. UpdateProjectAll and ImportImageProject loop over this array
    ''' directly, while UpdateSQL loops over the dtCompanies copy that LoadCompanies builds from it.
    ''' For an empty array UBound gives -1, so every loop is skipped.
    ''' </summary>
    Public Companies() As String
    Public sMacVersion As String

    ''' <summary>
    ''' One row per update file. Every loader adds the same eleven columns, and the worker loops,
    ''' the handler, Retry and the double-click all read them by name. The worker walks these rows
    ''' in order, and the handler addresses grid rows by the same index.
    ''' </summary>
    Dim dtFiles As New DataTable
    Dim dsAttachments As DataSet
    ''' <summary>
    ''' Single Company column, filled by LoadCompanies. UpdateSQL runs each script once for each row
    ''' here.
    ''' </summary>
    Dim dtCompanies As New DataTable
    ''' <summary>
    ''' Folder read by LoadSQLFiles and LoadProjectFiles. Directory.GetFiles with no pattern returns
    ''' only the files at its top level.
    ''' </summary>
    Public sTargetDir As String = ""
    Public bFenbeNex As Boolean = False
    Public sTitle As String

    ''' <summary>
    ''' One project object is reused for every company and every file, so its state is cleared per
    ''' company in UpdateProjectAll.
    ''' </summary>
    Private pObj_Project As New ClsProject

    ''' <summary>
    ''' Starts True and is cleared during the first company pass of UpdateSQL. Nothing shown sets it
    ''' back, so a Retry never repeats that step.
    ''' </summary>
    Dim pBol_SqlFirst As Object = True

    ''' <summary>
    ''' bSuccess through sDBError hold the outcome of the row being processed. The worker sets them,
    ''' and the ProgressChanged handler writes them into the grid and then resets them to True and
    ''' empty, so each row starts as a success.
    ''' </summary>
    Dim bSuccess As Boolean = True
    Dim sError As String = ""
    Dim sExtendedError As String = ""
    Dim sDBError As String = ""
    ''' <summary>
    ''' Index of the dtFiles row being processed. It is sent as the progress value before each file,
    ''' and the worker loops only ever increase it.
    ''' </summary>
    Dim iRow As Integer = 0
    Dim bRetry As Boolean = False
    ''' <summary>
    ''' SQL and Projects modes read files from sTargetDir inside LoadCompanies. SQLTable,
    ''' ProjectTable and Images expect dtFiles to be loaded from a table first, and they also call
    ''' SetFileDateTime after each successful file.
    ''' </summary>
    Public UpdateType As UpdateEnum
    Enum UpdateEnum
        SQL = 1
        Projects = 2
        SQLTable = 3
        ProjectTable = 4
        Images = 5
    End Enum

    ''' <summary>
    ''' Replaced for each company by ImportImageProject and read by the four Import helpers. Each
    ''' helper passes its SqlTransactionInUse, so all of one company's writes share that
    ''' transaction.
    ''' </summary>
    Private c_oConnectionInfo As ConnectionInfo

    ''' <summary>
    ''' Fills dtFiles from a table and binds it to the grid. Each input row needs FileName, item,
    ''' attachmentdatetime, FileType and FileLocation. A second loader call on the same form throws
    ''' DuplicateNameException when it adds the columns again, so only one Load method may run per
    ''' form. It must run before LoadCompanies, which blocks in ShowDialog.
    ''' </summary>
    Public Sub LoadSQLTable(ByVal dtSQL As DataTable)
        Try
            Dim dcColumns As DataColumnCollection = dtFiles.Columns
            With dcColumns
                .Add("icon", GetType(System.Drawing.Image))
                .Add("itemcode")
                .Add("size")
                .Add("date")
                .Add("fullpath")
                .Add("status")
                .Add("error")
                .Add("extendederror")
                .Add("databaseerror")
                .Add("FileType")
                .Add("FileLocation")
            End With

            Dim drNewRow As DataRow
            Dim fiFile As FileInfo
            Dim dblSize As Double
            Dim strSize As String

            For Each drSQL As DataRow In dtSQL.Rows

                ' FileInfo.Length throws FileNotFoundException for a missing file. The Catch then
                ' shows the message and gcFiles is never bound, although the rows added so far
                ' stay in dtFiles.
                fiFile = New FileInfo(drSQL.Item("FileName"))

                drNewRow = dtFiles.NewRow

                drNewRow.Item("icon") = ImageList1.Images(2)
                drNewRow.Item("itemcode") = drSQL.Item("item")


                dblSize = fiFile.Length
                ' Sizes use powers of 1000, not 1024, rounded to two places. For example, 999
                ' gives "999 B", 1500 gives "1.5 KB" and 2345678 gives "2.35 MB".
                If dblSize < 1000 Then
                    strSize = dblSize & " B"
                Else
                    If dblSize >= 1000 And dblSize < 1000000 Then
                        strSize = Math.Round(dblSize / 1000, 2).ToString & " KB"
                    Else
                        strSize = Math.Round(dblSize / 1000000, 2).ToString & " MB"
                    End If
                End If

                drNewRow.Item("size") = strSize
                drNewRow.Item("date") = drSQL.Item("attachmentdatetime")
                drNewRow.Item("fullpath") = drSQL.Item("FileName")
                ' Every row starts as Waiting with the image at index 2. The handler later swaps
                ' in index 0 for Complete or index 1 for Error.
                drNewRow.Item("status") = "Waiting"
                drNewRow.Item("error") = ""
                drNewRow.Item("extendederror") = ""
                drNewRow.Item("databaseerror") = ""
                drNewRow.Item("FileType") = drSQL.Item("FileType")
                drNewRow.Item("FileLocation") = drSQL.Item("FileLocation")

                dtFiles.Rows.Add(drNewRow)

            Next

            gcFiles.DataSource = dtFiles

        Catch ex As Exception
            XtraMessageBox.Show(System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & Reflection.MethodInfo.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, "", Me.ProductVersion)
        End Try
    End Sub
    ''' <summary>
    ''' Same steps as LoadSQLTable for project rows, with the same five input columns. The rule of
    ''' one loader per form applies here too.
    ''' </summary>
    Public Sub LoadProjectTable(ByVal dtProject As DataTable)
        Try
            Dim dcColumns As DataColumnCollection = dtFiles.Columns
            With dcColumns
                .Add("icon", GetType(System.Drawing.Image))
                .Add("itemcode")
                .Add("size")
                .Add("date")
                .Add("fullpath")
                .Add("status")
                .Add("error")
                .Add("extendederror")
                .Add("databaseerror")
                .Add("FileType")
                .Add("FileLocation")
            End With


            Dim drNewRow As DataRow
            Dim fiFile As FileInfo
            Dim dblSize As Double
            Dim strSize As String

            For Each drProject As DataRow In dtProject.Rows

                fiFile = New FileInfo(drProject.Item("FileName"))

                drNewRow = dtFiles.NewRow

                drNewRow.Item("icon") = ImageList1.Images(2)
                drNewRow.Item("itemcode") = drProject.Item("item")


                dblSize = fiFile.Length
                If dblSize < 1000 Then
                    strSize = dblSize & " B"
                Else
                    If dblSize >= 1000 And dblSize < 1000000 Then
                        strSize = Math.Round(dblSize / 1000, 2).ToString & " KB"
                    Else
                        strSize = Math.Round(dblSize / 1000000, 2).ToString & " MB"
                    End If
                End If

                drNewRow.Item("size") = strSize
                drNewRow.Item("date") = drProject.Item("attachmentdatetime")
                drNewRow.Item("fullpath") = drProject.Item("FileName")
                drNewRow.Item("status") = "Waiting"
                drNewRow.Item("error") = ""
                drNewRow.Item("extendederror") = ""
                drNewRow.Item("databaseerror") = ""
                drNewRow.Item("FileType") = drProject.Item("FileType")
                drNewRow.Item("FileLocation") = drProject.Item("FileLocation")

                dtFiles.Rows.Add(drNewRow)

            Next

            gcFiles.DataSource = dtFiles

        Catch ex As Exception
            XtraMessageBox.Show(System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & Reflection.MethodInfo.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, "", Me.ProductVersion)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the grid for Images mode the same way. UpdateImages later reads only fullpath,
    ''' itemcode, FileLocation and date from these rows.
    ''' </summary>
    Public Sub LoadImages(ByVal dtImages As DataTable)
        Try
            Dim dcColumns As DataColumnCollection = dtFiles.Columns
            With dcColumns
                .Add("icon", GetType(System.Drawing.Image))
                .Add("itemcode")
                .Add("size")
                .Add("date")
                .Add("fullpath")
                .Add("status")
                .Add("error")
                .Add("extendederror")
                .Add("databaseerror")
                .Add("FileType")
                .Add("FileLocation")
            End With


            Dim drNewRow As DataRow
            Dim fiFile As FileInfo
            Dim dblSize As Double
            Dim strSize As String

            For Each drImage As DataRow In dtImages.Rows

                fiFile = New FileInfo(drImage.Item("FileName"))

                drNewRow = dtFiles.NewRow

                drNewRow.Item("icon") = ImageList1.Images(2)
                drNewRow.Item("itemcode") = drImage.Item("item")

                dblSize = fiFile.Length
                If dblSize < 1000 Then
                    strSize = dblSize & " B"
                Else
                    If dblSize >= 1000 And dblSize < 1000000 Then
                        strSize = Math.Round(dblSize / 1000, 2).ToString & " KB"
                    Else
                        strSize = Math.Round(dblSize / 1000000, 2).ToString & " MB"
                    End If
                End If

                drNewRow.Item("size") = strSize
                drNewRow.Item("date") = drImage.Item("attachmentdatetime")
                drNewRow.Item("fullpath") = drImage.Item("FileName")
                drNewRow.Item("status") = "Waiting"
                drNewRow.Item("error") = ""
                drNewRow.Item("extendederror") = ""
                drNewRow.Item("databaseerror") = ""
                drNewRow.Item("FileType") = drImage.Item("FileType")
                drNewRow.Item("FileLocation") = drImage.Item("FileLocation")

                dtFiles.Rows.Add(drNewRow)

            Next

            gcFiles.DataSource = dtFiles

        Catch ex As Exception
            XtraMessageBox.Show(System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & Reflection.MethodInfo.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, "", Me.ProductVersion)
        End Try
    End Sub

    ''' <summary>
    ''' Builds dtFiles from the .sql files in sTargetDir; LoadCompanies calls it in SQL mode. Each
    ''' row gets FileType 2 and FileLocation S, and UpdateAllCurrentSQL sends FileType 2 rows to
    ''' UpdateSQL.
    ''' </summary>
    Public Sub LoadSQLFiles()

        Dim drNewRow As DataRow
        Try
            Dim dcColumns As DataColumnCollection = dtFiles.Columns
            With dcColumns
                .Add("icon", GetType(System.Drawing.Image))
                .Add("itemcode")
                .Add("size")
                .Add("date")
                .Add("fullpath")
                .Add("status")
                .Add("error")
                .Add("extendederror")
                .Add("databaseerror")
                .Add("FileType")
                .Add("FileLocation")
            End With

            ' The sort below compares character by character, so "10_a.sql" comes before
            ' "2_a.sql". Numeric prefixes need equal width, as in "02" and "10", to run in numeric
            ' order.
            Dim aFiles() As String = IO.Directory.GetFiles(sTargetDir)
            ' In name order, as Windows lists a folder, so that numbered scripts run in turn.
            Array.Sort(aFiles, StringComparer.OrdinalIgnoreCase)
            Dim fiFile As FileInfo
            Dim dblSize As Double
            Dim strSize As String
            Dim i As Int16
            For i = 0 To aFiles.Length - 1
                fiFile = New FileInfo(aFiles.GetValue(i).ToString)
                ' The extension test ignores case, so "a.SQL" counts. "a.sql.bak" has extension
                ' .bak and is skipped.
                If fiFile.Extension.ToUpper = ".SQL" Then

                    drNewRow = dtFiles.NewRow

                    drNewRow.Item("icon") = ImageList1.Images(2)
                    drNewRow.Item("itemcode") = fiFile.Name


                    dblSize = fiFile.Length
                    If dblSize < 1000 Then
                        strSize = dblSize & " B"
                    Else
                        If dblSize >= 1000 And dblSize < 1000000 Then
                            strSize = Math.Round(dblSize / 1000, 2).ToString & " KB"
                        Else
                            strSize = Math.Round(dblSize / 1000000, 2).ToString & " MB"
                        End If
                    End If

                    drNewRow.Item("size") = strSize

                    ' Here the date column is the file's creation time, while the table loaders
                    ' copy attachmentdatetime.
                    drNewRow.Item("date") = IO.File.GetCreationTime(aFiles.GetValue(i).ToString)
                    drNewRow.Item("fullpath") = aFiles.GetValue(i).ToString

                    drNewRow.Item("status") = "Waiting"
                    drNewRow.Item("error") = ""
                    drNewRow.Item("extendederror") = ""
                    drNewRow.Item("databaseerror") = ""

                    drNewRow.Item("FileType") = "2"
                    drNewRow.Item("FileLocation") = "S"

                    dtFiles.Rows.Add(drNewRow)

                End If
            Next

            gcFiles.DataSource = dtFiles

        Catch ex As Exception
            XtraMessageBox.Show(System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & Reflection.MethodInfo.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, "", Me.ProductVersion)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Builds dtFiles from the .xml files in sTargetDir for Projects mode, with FileType 10 and
    ''' FileLocation S. Unlike LoadSQLFiles it does not sort, so rows follow the order
    ''' Directory.GetFiles returns.
    ''' </summary>
    Public Function LoadProjectFiles(vMethod As Integer) As Boolean
        Dim drNewRow As DataRow
        Dim sFileName As String
        Try
            Dim dcColumns As DataColumnCollection = dtFiles.Columns
            With dcColumns
                .Add("icon", GetType(System.Drawing.Image))
                .Add("itemcode")
                .Add("size")
                .Add("date")
                .Add("fullpath")
                .Add("status")
                .Add("error")
                .Add("extendederror")
                .Add("databaseerror")
                .Add("FileType")
                .Add("FileLocation")
            End With

            Dim aFiles() As String = IO.Directory.GetFiles(sTargetDir)
            Dim fiFile As FileInfo
            Dim dblSize As Double
            Dim strSize As String
            Dim i As Integer
            For Each sFileName In aFiles
                i = i + 1
                ' Both this last-three-characters test and the Extension test must pass. For
                ' example, "a.txml" ends in XML, but its extension is .txml, so it is skipped.
                If UCase(Mid(sFileName, Len(sFileName) - 2, 3)) = "XML" Then
                    fiFile = New FileInfo(sFileName)
                    If fiFile.Extension.ToUpper = ".XML" Then

                        drNewRow = dtFiles.NewRow

                        drNewRow.Item("icon") = ImageList1.Images(2)
                        drNewRow.Item("itemcode") = fiFile.Name


                        dblSize = fiFile.Length
                        If dblSize < 1000 Then
                            strSize = dblSize & " B"
                        Else
                            If dblSize >= 1000 And dblSize < 1000000 Then
                                strSize = Math.Round(dblSize / 1000, 2).ToString & " KB"
                            Else
                                strSize = Math.Round(dblSize / 1000000, 2).ToString & " MB"
                            End If
                        End If

                        drNewRow.Item("size") = strSize

                        drNewRow.Item("date") = IO.File.GetCreationTime(sFileName)
                        drNewRow.Item("fullpath") = sFileName

                        drNewRow.Item("status") = "Waiting"
                        drNewRow.Item("error") = ""
                        drNewRow.Item("extendederror") = ""
                        drNewRow.Item("databaseerror") = ""

                        ' UpdateAllCurrentSQL routes FileType 10 rows to UpdateProjectAll.
                        drNewRow.Item("FileType") = "10"
                        drNewRow.Item("FileLocation") = "S"

                        dtFiles.Rows.Add(drNewRow)

                    End If
                End If
            Next

            gcFiles.DataSource = dtFiles

        Catch ex As Exception
            XtraMessageBox.Show(System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & Reflection.MethodInfo.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, "", Me.ProductVersion)
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Runs the whole update. It copies Companies into dtCompanies, loads folder files in SQL and
    ''' Projects modes, and blocks in ShowDialog until the form closes. In the other modes, dtFiles
    ''' must already be loaded. A second call would add the Company column again and throw, so it
    ''' runs once per form.
    ''' </summary>
    Public Sub LoadCompanies()

        Dim iCompany As Integer = 0
        Try
            ' pBol_ShowErr stays False for the whole dialog and is set back only after ShowDialog
            ' returns normally. btClose stays disabled until the handler or Retry enables it after
            ' a run with errors.
            pBol_ShowErr = False
            btClose.Enabled = False

            dtCompanies.Columns.Add("Company")

            Dim drRow As DataRow

            ' If Companies is empty, UBound is -1 and no rows are added. If Companies is Nothing,
            ' UBound throws and the Catch runs before the form is shown.
            For iCompany = 0 To UBound(Companies)

                drRow = dtCompanies.NewRow

                drRow.Item("Company") = Companies.GetValue(iCompany)

                dtCompanies.Rows.Add(drRow)

            Next

            If UpdateType = UpdateEnum.SQL Then
                LoadSQLFiles()
            ElseIf UpdateType = UpdateEnum.Projects Then
                LoadProjectFiles(1)
            End If

            Me.Text = sTitle
            lblError.Visible = False

            ' ShowDialog raises Shown, which starts the worker. It returns when the handler closes
            ' the form after an error-free run, or when the user clicks btClose.
            Me.ShowDialog()

            pBol_ShowErr = True
        Catch ex As Exception
            XtraMessageBox.Show(System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & Reflection.MethodInfo.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, "", Me.ProductVersion)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Worker loop for SQL and SQLTable modes. Before each file it reports iRow, so the handler
    ''' records the previous row's outcome and marks this row Updating; then it runs the script.
    ''' Code 2000 after the loop makes the handler record the last row. For example, with three rows
    ''' the reports are 0, 1, 2 and 2000.
    ''' </summary>
    Public Sub UpdateTables()

        Try

            For Each drFile As DataRow In dtFiles.Rows

                ' Invoke blocks until the handler has run on the UI thread, so the outcome fields
                ' are read and reset before UpdateSQL writes new ones. The value is the row index
                ' and must stay below 1000, because the handler reads 1000 and above as other
                ' codes.
                Me.Invoke(New MethodInvoker(Sub() bwUpdateTables_ProgressChanged(bwUpdateTables, New System.ComponentModel.ProgressChangedEventArgs(iRow, Nothing))))

                ' bSuccess takes UpdateSQL's return value. On failure, UpdateSQL also sets
                ' bSuccess, sError, sExtendedError and sDBError itself.
                bSuccess = UpdateSQL(drFile.Item("fullpath").ToString.Trim, drFile.Item("FileType").ToString.Trim)

                If bSuccess And UpdateType = UpdateEnum.SQLTable Then
                    ' SetFileDateTime runs twice: first for the key built from g_sContract,
                    ' itemcode and FileLocation, then for itemcode alone. The second call runs
                    ' only if the first returned 0, and a non-zero result from either marks the
                    ' row failed.
                    If SetFileDateTime(g_sContract.Trim & drFile.Item("itemcode") & drFile.Item("FileLocation").ToString.Trim, drFile.Item("date"), sError) <> 0 Then
                        ' Code -1 makes the handler show and report the text. That branch exits
                        ' the handler before the reset, so the failure stays in the fields until
                        ' the next row report records it.
                        bwUpdateTables.ReportProgress(-1, "Class: " & Me.GetType.Name & " Method: SetFileDateTime" & vbCrLf & "Error: " & sError)
                        bSuccess = False
                    Else
                        If SetFileDateTime(drFile.Item("itemcode"), drFile.Item("date"), sError) <> 0 Then
                            bwUpdateTables.ReportProgress(-1, "Class: " & Me.GetType.Name & " Method: SetFileDateTime" & vbCrLf & "Error: " & sError)
                            bSuccess = False
                        End If
                    End If
                End If

                iRow += 1

            Next

            ' The handler's last branch receives 2000. It records row RowCount - 1, then either
            ' shows the error message or closes the form.
            bwUpdateTables.ReportProgress(2000)

        Catch ex As Exception
            ' An exception stops the loop and no 2000 report follows, so the remaining rows keep
            ' their Waiting or Updating state.
            bwUpdateTables.ReportProgress(-1, "Class: " & Me.GetType.Name & " Method: " & Reflection.MethodInfo.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Runs every loaded row, choosing the step by FileType. Types 2 and 4 go to UpdateSQL and type
    ''' 10 goes to UpdateProjectAll; any other type is passed over but still counted in iRow. A
    ''' SetFileDateTime failure shows a message box, reports -1 and stops the whole loop. The
    ''' closing code 1000 falls into the same handler branch as 2000.
    ''' </summary>
    Public Sub UpdateAllCurrentSQL()

        Try

            Dim sRtnErrMsg As String = ""
            Dim iResult As Integer = 0

            For Each drFile As DataRow In dtFiles.Rows

                Me.Invoke(New MethodInvoker(Sub() bwUpdateTables_ProgressChanged(bwUpdateTables, New System.ComponentModel.ProgressChangedEventArgs(iRow, Nothing))))

                If drFile.Item("FileType").ToString = "2" Or drFile.Item("FileType").ToString = "4" Then

                    ' The return value is not kept here. The check below reads bSuccess instead:
                    ' the handler reset it to True at the last row report, and UpdateSQL clears it
                    ' on any failed statement.
                    UpdateSQL(drFile.Item("fullpath").ToString.Trim, drFile.Item("FileType").ToString.Trim)

                    If bSuccess Then
                        If SetFileDateTime(g_sContract.Trim & drFile.Item("itemcode") & drFile.Item("filelocation").ToString.Trim, "#12:00:00 AM#", sRtnErrMsg) <> 0 Then
                            MsgBox("UpdateAllCurrentSQL - " & sRtnErrMsg & vbCrLf & vbCrLf & "Method: SetFileDateTime")
                            bwUpdateTables.ReportProgress(-1, "Class: " & Me.GetType.Name & " Method: SetFileDateTime()" & vbCrLf & "Error: " & sRtnErrMsg)
                            Exit Sub
                        Else
                            If SetFileDateTime(drFile.Item("itemcode"), drFile.Item("date"), sRtnErrMsg) <> 0 Then
                                MsgBox("UpdateAllCurrentSQL - " & sRtnErrMsg & vbCrLf & vbCrLf & "Method: SetFileDateTime")
                                bwUpdateTables.ReportProgress(-1, "Class: " & Me.GetType.Name & " Method: SetFileDateTime()" & vbCrLf & "Error: " & sRtnErrMsg)
                                Exit Sub
                            End If
                        End If
                    End If

                ElseIf drFile.Item("FileType").ToString = "10" Then

                    ' Project rows are stamped only when UpdateProjectAll returns True. They use
                    ' the same two-call order: first the contract-based key, then itemcode alone.
                    If UpdateProjectAll(drFile.Item("fullpath").ToString) Then
                        If SetFileDateTime(g_sContract.Trim & drFile.Item("itemcode") & drFile.Item("FileLocation").ToString.Trim, drFile.Item("date"), sRtnErrMsg) <> 0 Then
                            MsgBox("UpdateAllCurrentSQL - " & sRtnErrMsg & vbCrLf & vbCrLf & "Method: SetFileDateTime")
                            bwUpdateTables.ReportProgress(-1, "Class: " & Me.GetType.Name & " Method: SetFileDateTime()" & vbCrLf & "Error: " & sRtnErrMsg)
                            Exit Sub
                        Else
                            If SetFileDateTime(drFile.Item("itemcode"), drFile.Item("date"), sRtnErrMsg) <> 0 Then
                                MsgBox("UpdateAllCurrentSQL - " & sRtnErrMsg & vbCrLf & vbCrLf & "Method: SetFileDateTime")
                                bwUpdateTables.ReportProgress(-1, "Class: " & Me.GetType.Name & " Method: SetFileDateTime()" & vbCrLf & "Error: " & sRtnErrMsg)
                                Exit Sub
                            End If
                        End If
                    End If
                End If

                iRow += 1

            Next

            bwUpdateTables.ReportProgress(1000)

        Catch ex As Exception
            bwUpdateTables.ReportProgress(-1, "Class: " & Me.GetType.Name & " Method: " & Reflection.MethodInfo.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Worker loop for Projects and ProjectTable modes, using the same row-report and 2000 protocol
    ''' as UpdateTables. UpdateProjectAll leaves its message in sError, which the handler shows in
    ''' the row. sExtendedError stays empty, so a double-click offers the plain Retry box.
    ''' </summary>
    Public Sub UpdateProjects()

        Try

            For Each drFile As DataRow In dtFiles.Rows

                Me.Invoke(New MethodInvoker(Sub() bwUpdateTables_ProgressChanged(bwUpdateTables, New System.ComponentModel.ProgressChangedEventArgs(iRow, Nothing))))

                bSuccess = UpdateProjectAll(drFile.Item("fullpath").ToString.Trim)

                ' Only ProjectTable stamps the file; Projects mode records only the import result.
                If bSuccess And UpdateType = UpdateEnum.ProjectTable Then
                    If SetFileDateTime(g_sContract.Trim & drFile.Item("itemcode") & drFile.Item("FileLocation").ToString.Trim, drFile.Item("date"), sError) <> 0 Then
                        bwUpdateTables.ReportProgress(-1, "Class: " & Me.GetType.Name & " Method: SetFileDateTime()" & vbCrLf & "Error: " & sError)
                        bSuccess = False
                    Else
                        If SetFileDateTime(drFile.Item("itemcode"), drFile.Item("date"), sError) <> 0 Then
                            bwUpdateTables.ReportProgress(-1, "Class: " & Me.GetType.Name & " Method: SetFileDateTime()" & vbCrLf & "Error: " & sError)
                            bSuccess = False
                        End If
                    End If
                End If

                iRow += 1

            Next

            bwUpdateTables.ReportProgress(2000)

        Catch ex As Exception
            bwUpdateTables.ReportProgress(-1, "Class: " & Me.GetType.Name & " Method: " & Reflection.MethodInfo.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Imports one project XML into every company and returns True only if it was found and
    ''' processed everywhere. A processing failure rolls back, closes the connection and returns
    ''' False at once, leaving later companies untouched. A missing file or a failed connection
    ''' string sets sError and moves on to the next company. An empty company list and an exception
    ''' both return False.
    ''' </summary>
    Public Function UpdateProjectAll(vFileName As String) As Boolean
        Dim bNoUpd As Boolean = True
        Dim Ndx As Integer
        Dim ThisCompany As String = ""

        Dim vMsg As String = ""
        Dim vRetVal As Boolean = True
        Dim vCon1 As String = ""

        ' One query processor serves all companies in turn. Each pass sets its connection string,
        ' opens it and closes it before the next company.
        Dim QP As New cQueryProcessor
        Dim Fav As New DataSet
        Dim vHasFav As Boolean = False
        Dim vGetFav As Boolean = False
        Try

            If bFenbeNex = True Then
                bNoUpd = True

            End If

            pObj_Project.Type = enumProjectType.Project

            If UBound(Companies) < 0 Then
                sError = "No Companies Found"
                Exit Function
            End If

            For Ndx = 0 To UBound(Companies)

                ' pObj_Project is shared across companies, so its collection is cleared before
                ' each company's import.
                ThisCompany = Companies(Ndx)
                pObj_Project.ProjectCollectionClear()
                ' The connection string comes from SQLControl's server, user and password.
                ' ConnectionString also receives the company, and a non-zero result skips this
                ' company.
                vCon1 = "Server=" & SQLControl.sHANAServer & ";UserID=" & SQLControl.sHANAUser & ";Password=" & SQLControl.sHANAPass

                If File.Exists(vFileName) Then
                    If QP.ConnectionString(vCon1, ThisCompany, vMsg) = 0 Then

                        ' A failed open, unlike a failed connection string, returns False at once
                        ' without trying later companies.
                        If QP.OpenFenbenexConnection(True, vMsg) = 0 Then

                            ' Favorites are read before the XML import and restored afterwards in
                            ' a separate transaction. A failed restore therefore rolls back only
                            ' itself, and the committed import stays.
                            vHasFav = pObj_Project.GetFavorites(QP, Fav, vMsg)

                            If pObj_Project.ProcessProjectXML(QP, vFileName, bNoUpd, vMsg) = False Then
                                vRetVal = False
                                sError = "UpdateProjectAll Error: " & vMsg & vbCrLf & vbLf & vFileName
                                QP.RollbackSqlTransactionHANA(vMsg)
                                QP.CloseConnection()
                                Exit Function
                            End If
                            QP.CommitSqlTransactionHANA(vMsg)

                            ' If BeginSqlTransaction returns -1, the restore is skipped, but the
                            ' connection is still closed below.
                            If QP.BeginSqlTransaction(vMsg) <> -1 Then


                                If vHasFav = True Then
                                    vGetFav = pObj_Project.RestoreFavorites(QP, Fav, vMsg)
                                End If
                                If vGetFav = True Then
                                    QP.CommitSqlTransactionHANA(sError)
                                Else
                                    QP.RollbackSqlTransactionHANA(sError)
                                End If
                            End If
                            QP.CloseConnection()
                        Else
                            vRetVal = False
                            sError = "Error in Connection String " & vbCrLf & vbCrLf & vMsg

                            Exit Function
                        End If
                    Else
                        vRetVal = False
                        sError = "Error in Connection String " & vbCrLf & vbCrLf & vMsg
                    End If
                Else
                    vRetVal = False
                    sError = "File '" & vFileName & "' Not Found"
                End If
            Next

            Return vRetVal

        Catch ex As Exception
            XtraMessageBox.Show(System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & Reflection.MethodInfo.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, "", Me.ProductVersion)
        End Try

        ' After the Catch the function returns False, the default value of its Boolean result.
        Exit Function
    End Function

    ''' <summary>
    ''' Worker loop for Images mode, using the same row-report protocol. ImportImageProject returns
    ''' 0 for success and fills sError otherwise. A successful file is then stamped with the same
    ''' two SetFileDateTime calls.
    ''' </summary>
    Private Sub UpdateImages()

        Try

            For Each drFile As DataRow In dtFiles.Rows

                Me.Invoke(New MethodInvoker(Sub() bwUpdateTables_ProgressChanged(bwUpdateTables, New System.ComponentModel.ProgressChangedEventArgs(iRow, Nothing))))

                If ImportImageProject(drFile.Item("fullpath"), sError) = 0 Then
                    bSuccess = True
                Else
                    bSuccess = False
                End If

                If bSuccess AndAlso UpdateType = UpdateEnum.Images Then
                    If SetFileDateTime(g_sContract.Trim & drFile.Item("itemcode") & drFile.Item("FileLocation").ToString.Trim, drFile.Item("date"), sError) <> 0 Then
                        bwUpdateTables.ReportProgress(-1, "Class: " & Me.GetType.Name & " Method: SetFileDateTime()" & vbCrLf & "Error: " & sError)
                        bSuccess = False
                    Else
                        If SetFileDateTime(drFile.Item("itemcode"), drFile.Item("date"), sError) <> 0 Then
                            bwUpdateTables.ReportProgress(-1, "Class: " & Me.GetType.Name & " Method: SetFileDateTime()" & vbCrLf & "Error: " & sError)
                            bSuccess = False
                        End If
                    End If
                End If

                iRow += 1

            Next

            bwUpdateTables.ReportProgress(2000)

        Catch ex As Exception
            bwUpdateTables.ReportProgress(-1, "Class: " & Me.GetType.Name & " Method: " & Reflection.MethodInfo.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Imports one image package into each company. For each company it opens a connection from the
    ''' MainSettings host, port and SLD port, reads the XML into dsImages, and runs the theme, tag,
    ''' image and tag-link imports in that order. A non-zero result from any step returns at once.
    ''' The result is 0 on success and non-zero otherwise, with the message in sRtnErrMsg.
    ''' </summary>
    Private Function ImportImageProject(ByVal sImportFileName As String, ByRef sRtnErrMsg As String) As Integer

        Dim Ndx As Integer
        Dim ThisCompany As String = ""

        Dim vMsg As String = ""
        Dim vCon1 As String = ""


        Dim QP As New cQueryProcessor
        Dim ds As New DataSet
        Dim iResult As Integer = 0
        Dim dsImages As New DataSet
        Dim sNonQueryErrMsg As String = ""
        Try

            If bFenbeNex = True Then

            End If

            pObj_Project.Type = enumProjectType.Project

            ' With no companies it returns 0, so callers count the file as imported even though
            ' sRtnErrMsg says No Companies Found.
            If UBound(Companies) < 0 Then
                sRtnErrMsg = "No Companies Found"
                ImportImageProject = 0
                Exit Function
            End If

            For Ndx = 0 To UBound(Companies)

                ThisCompany = Companies(Ndx)

                If File.Exists(sImportFileName) Then
                    c_oConnectionInfo = New ConnectionInfo
                    ' All three settings come from the first row of the MainSettings table in
                    ' dsSettings, trimmed. A missing table or row throws, and the Catch returns
                    ' -1.
                    If c_oConnectionInfo.OpenConnectionForFenbenexDbHANA(dsSettings.Tables("MainSettings").Rows(0).Item("HANAHostName").ToString.Trim,
                                                                      dsSettings.Tables("MainSettings").Rows(0).Item("HANAPort").ToString.Trim,
                                                                      dsSettings.Tables("MainSettings").Rows(0).Item("HANASLDPort").ToString.Trim, False, vMsg) = 0 Then


                        ' Each company reads the file afresh, not on top of the rows of the one before.
                        dsImages.Clear()
                        dsImages.ReadXml(sImportFileName)
                        iResult = ImportTheme(dsImages, sRtnErrMsg)
                        If iResult <> 0 Then
                            ImportImageProject = iResult
                            ' Exit Function still runs the Finally block, which sees the non-zero
                            ' iResult and rolls back this company's connection. Companies finished
                            ' earlier were already committed at the end of their own pass.
                            Exit Function
                        End If

                        iResult = ImportTags(dsImages, sRtnErrMsg)
                        If iResult <> 0 Then
                            ImportImageProject = iResult
                            Exit Function
                        End If

                        iResult = ImportImages(dsImages, sRtnErrMsg)
                        If iResult <> 0 Then
                            ImportImageProject = iResult
                            Exit Function
                        End If

                        ' Tag links come last because their rows name an ImageId and a TagName,
                        ' which the earlier steps write.
                        iResult = ImportImageTagLink(dsImages, sRtnErrMsg)
                        If iResult <> 0 Then
                            ImportImageProject = iResult
                            Exit Function
                        End If


                        QP.CloseConnection()
                        ' This company's connection is settled before the next company opens its own.
                        c_oConnectionInfo.CloseFenbenexConnection(AllSystem.TrxEnums.TransactionAction.Commit, sNonQueryErrMsg)
                    Else
                        sRtnErrMsg = "Error in Connection String " & vbCrLf & vbCrLf & vMsg
                        iResult = -1
                    End If
                Else
                    ' A missing file or a failed open records -1 but does not leave the loop.
                    sRtnErrMsg = "File '" & sImportFileName & "' Not Found"
                    iResult = -1
                End If
            Next

        Catch ex As Exception
            sRtnErrMsg = ex.Message
            iResult = -1
        Finally
            ' The Finally settles whatever connection c_oConnectionInfo holds: rollback when
            ' iResult is non-zero, commit otherwise.
            If c_oConnectionInfo IsNot Nothing Then
                If iResult <> 0 Then
                    c_oConnectionInfo.CloseFenbenexConnection(AllSystem.TrxEnums.TransactionAction.Rollback, sNonQueryErrMsg)
                Else
                    c_oConnectionInfo.CloseFenbenexConnection(AllSystem.TrxEnums.TransactionAction.Commit, sNonQueryErrMsg)
                End If
            End If
        End Try
        ImportImageProject = iResult
    End Function

    ''' <summary>
    ''' The theme table is required; if it is absent or has no rows, the import fails with -1. Each
    ''' theme is deleted by Name and inserted again, so the package replaces any stored theme of the
    ''' same name. IsEnabled goes through Convert.ToBoolean on its text, which accepts True or False
    ''' in any case. Text such as 1 throws FormatException, and the Catch returns -1.
    ''' </summary>
    Private Function ImportTheme(ByVal dsImages As DataSet, ByRef sRtnErrMsg As String) As Integer
        Dim iResult As Integer = 0
        Try
            If dsImages.Tables.Contains("WsImageTheme") = False OrElse dsImages.Tables("WsImageTheme").Rows.Count = 0 Then
                sRtnErrMsg = "Theme not included in import project"
                Return -1
            End If

            Dim objImageTheme As New WsImageTheme()
            objImageTheme.Connection(c_oConnectionInfo)

            For Each drImageTheme As DataRow In dsImages.Tables("WsImageTheme").Rows
                iResult = objImageTheme.Delete(drImageTheme.Item("Name"), c_oConnectionInfo.SqlTransactionInUse, sRtnErrMsg)
                If iResult <> 0 Then
                    Return iResult
                End If
                objImageTheme.Name = drImageTheme.Item("Name")
                objImageTheme.IsEnabled = Convert.ToBoolean(drImageTheme.Item("IsEnabled").ToString)

                iResult = objImageTheme.Insert(drImageTheme.Item("Name"), c_oConnectionInfo.SqlTransactionInUse, sRtnErrMsg)
                If iResult <> 0 Then
                    Return iResult
                End If
                ' ResetVariables clears the object so one row's values do not carry into the next.
                objImageTheme.ResetVariables()
            Next


        Catch ex As Exception
            sRtnErrMsg = ex.Message
            iResult = -1
        End Try
        Return iResult
    End Function

    ''' <summary>
    ''' Tags are optional and are kept rather than replaced. A tag is inserted only when Read does
    ''' not find its Name, so a tag already stored stays as it is.
    ''' </summary>
    Private Function ImportTags(ByVal dsImages As DataSet, ByRef sRtnErrMsg As String) As Integer
        Dim iResult As Integer = 0
        Try
            If dsImages.Tables.Contains("WsImageTag") = False Then
                Return 0
            End If

            Dim objTag As New WsImageTag()

            objTag.Connection(c_oConnectionInfo)

            For Each drImageTag As DataRow In dsImages.Tables("WsImageTag").Rows
                Dim blnFound As Boolean = False
                Dim drFound As DataRow = Nothing
                iResult = objTag.Read(drImageTag.Item("Name"), c_oConnectionInfo.SqlTransactionInUse, blnFound, drFound, sRtnErrMsg)
                If iResult <> 0 Then
                    Return iResult
                End If
                If blnFound = False Then
                    iResult = objTag.Insert(drImageTag.Item("Name"), c_oConnectionInfo.SqlTransactionInUse, sRtnErrMsg)
                    If iResult <> 0 Then
                        Return iResult
                    End If
                End If
                objTag.ResetVariables()
            Next
        Catch ex As Exception
            sRtnErrMsg = ex.Message
            iResult = -1
        End Try
        Return iResult
    End Function

    ''' <summary>
    ''' Images are optional. A stored image with the same ImageId and Theme is deleted before the
    ''' insert, so the package copy replaces it. Blank or missing density values are stored as
    ''' Nothing; others must be valid Base64, or FormatException gives -1.
    ''' </summary>
    Private Function ImportImages(ByVal dsImages As DataSet, ByRef sRtnErrMsg As String) As Integer
        Dim iResult As Integer = 0
        Try
            If dsImages.Tables.Contains("WsImages") = False Then
                Return 0
            End If

            Dim objTrxCommon As New TrxCommon()
            Dim objImages As New WsImages()

            objImages.Connection(c_oConnectionInfo)

            For Each drImage As DataRow In dsImages.Tables("WsImages").Rows
                Dim blnFound As Boolean = False
                Dim drFound As DataRow = Nothing
                ' CInt on ImageId throws for non-numeric text, and the Catch turns that into -1.
                iResult = objImages.Read(CInt(drImage.Item("ImageId")), drImage.Item("Theme"), c_oConnectionInfo.SqlTransactionInUse, blnFound, drFound, sRtnErrMsg)
                If iResult <> 0 Then
                    Return iResult
                End If
                If blnFound Then
                    iResult = objImages.Delete(CType(drImage.Item("ImageId"), Integer), CType(drImage.Item("Theme"), String), c_oConnectionInfo.SqlTransactionInUse, sRtnErrMsg)
                    If iResult <> 0 Then
                        Return iResult
                    End If
                End If
                ' Variables are cleared after the Read and Delete and before the new values are
                ' set, so those calls leave nothing behind in the object.
                objImages.ResetVariables()
                Dim iNewImageId As Integer = 0
                objImages.AllowNewImageIdIfExists = False
                objImages.Name = drImage.Item("Name").ToString
                objImages.Ext = drImage.Item("Ext").ToString
                ' A column that is absent from WsImages, unlike a blank value, makes Item throw
                ' ArgumentException. Every density column must therefore exist in the package.
                objImages.MDPI = If(String.IsNullOrWhiteSpace(drImage.Item("MDPI").ToString), Nothing, Convert.FromBase64String(drImage.Item("MDPI")))
                objImages.HDPI = If(String.IsNullOrWhiteSpace(drImage.Item("HDPI").ToString), Nothing, Convert.FromBase64String(drImage.Item("HDPI")))
                objImages.XHDPI = If(String.IsNullOrWhiteSpace(drImage.Item("XHDPI").ToString), Nothing, Convert.FromBase64String(drImage.Item("XHDPI")))
                objImages.XXHDPI = If(String.IsNullOrWhiteSpace(drImage.Item("XXHDPI").ToString), Nothing, Convert.FromBase64String(drImage.Item("XXHDPI")))
                objImages.XXXHDPI = If(String.IsNullOrWhiteSpace(drImage.Item("XXXHDPI").ToString), Nothing, Convert.FromBase64String(drImage.Item("XXXHDPI")))
                ' Blank or missing Width and Height become 0. Other values must fit in Int16, so
                ' 40000 throws and the import returns -1.
                objImages.Width = If(String.IsNullOrWhiteSpace(drImage.Item("Width").ToString), 0S, Convert.ToInt16(drImage.Item("Width")))
                objImages.Height = If(String.IsNullOrWhiteSpace(drImage.Item("Height").ToString), 0S, Convert.ToInt16(drImage.Item("Height")))

                iResult = objImages.Insert(CType(drImage.Item("ImageId"), Integer), CType(drImage.Item("Theme"), String), c_oConnectionInfo.SqlTransactionInUse, iNewImageId, sRtnErrMsg)
                If iResult <> 0 Then
                    Return iResult
                End If
                objImages.ResetVariables()
            Next
        Catch ex As Exception
            sRtnErrMsg = ex.Message
            iResult = -1
        End Try
        Return iResult
    End Function

    ''' <summary>
    ''' Links are optional and are inserted without a prior Read, unlike tags. The first failing
    ''' Insert stops the import and returns its result.
    ''' </summary>
    Private Function ImportImageTagLink(ByVal dsImages As DataSet, ByRef sRtnErrMsg As String) As Integer
        Dim iResult As Integer = 0
        Try
            If dsImages.Tables.Contains("WsImageTagLink") = False Then
                Return 0
            End If

            Dim objImagesTagLink As New WsImageTagLink()

            objImagesTagLink.Connection(c_oConnectionInfo)

            For Each drImageTagLink As DataRow In dsImages.Tables("WsImageTagLink").Rows
                iResult = objImagesTagLink.Insert(CType(drImageTagLink.Item("ImageId"), Integer), drImageTagLink.Item("TagName"), c_oConnectionInfo.SqlTransactionInUse, sRtnErrMsg)
                If iResult <> 0 Then
                    Return iResult
                End If
                objImagesTagLink.ResetVariables()
            Next
        Catch ex As Exception
            sRtnErrMsg = ex.Message
            iResult = -1
        End Try
        Return iResult
    End Function

    Public Function UpdateSQL(sFileName As String, sFileType As String) As Boolean

        Dim sr As StreamReader
        Dim sFileContent As String
        Dim bPass As Boolean = True
        Dim sRetError As String
        Dim dr As DataRow
        Dim sQuery As String = ""
        Dim bFirstLine As Boolean

        'NOTE: Logic in this function was revised to account for 
        'issues with handling of semicolons and cases where the TSQL code had the word "DO BEGIN"
        Try
            'Read entire file into a string

            sr = New StreamReader(sFileName)
            sFileContent = sr.ReadToEnd

            'Put a space in place of any ampersands because & can't be passed as part of string to 
            'SQLOLE object
            Call CleanContents(sFileContent)
            sr.Close()

            'Read each company database, creating an O/S user. Execute the release from this folder
            'specific to this database 
            Dim i As Integer = 1
            Dim iNextSemiColon As Integer = 1
            For Each dr In dtCompanies.Rows

                If sFileContent.ToUpper.Contains("DO BEGIN") Then
                    ' @SCHEMA is replaced only in this whole-script path. Split statements go out
                    ' unchanged, with the company passed as a separate argument.
                    sRetError = ExecuteSQLwDBODBC(sFileContent.Replace("@SCHEMA", dr("Company")),
                                                  dr("Company"), sFileName)
                    If sRetError.Length > 0 Then
                        bPass = False
                        bSuccess = False
                        sError = sRetError
                        sExtendedError = sFileContent
                        ' sDBError collects the name of every failing company, while sError keeps
                        ' only the latest error text.
                        sDBError = sDBError & dr("Company") & ", "
                    End If
                Else


                    'Split the script on ; and execute each statement separately, because you can't put ;
                    'at the end of a clause in an SQLOLE executed script unless it is meant to go to the
                    'back end server. For cases where there is DO BEGIN in the statement the script is
                    'executed as a whole
                    iNextSemiColon = InStr(sFileContent.ToUpper, ";")
                    ' For the text "A;B;C" the loop sends "A", then "B", and stops when InStr
                    ' finds no further semicolon, so "C" is never sent. Every statement therefore
                    ' needs its own closing semicolon. Each piece also keeps the line breaks that
                    ' follow the previous semicolon.
                    i = 1
                    Do While iNextSemiColon
                        sRetError = ExecuteSQLwDBODBC(Mid(sFileContent, i, iNextSemiColon - i), dr("Company"), sFileName)
                        If sRetError.Length > 0 Then
                            bPass = False
                            bSuccess = False
                            sError = sRetError
                            sExtendedError = sFileContent
                            sDBError = sDBError & dr("Company") & ", "
                            ' Exit Do skips only the rest of this company's statements; the next
                            ' company still runs the whole script.
                            Exit Do
                        Else
                            i = iNextSemiColon + 1
                            iNextSemiColon = InStr(iNextSemiColon + 1, sFileContent.ToUpper, ";")
                        End If
                        If i = 0 Then
                            Exit Do
                        End If
                    Loop
                End If

                ' pBol_SqlFirst lives on the form, so the AddFenbeNex calls run once per form. They
                ' run for the first company of the first script, after that company's statements.
                ' A non-zero result from any of them shows the message and returns False without
                ' processing the remaining companies.
                If pBol_SqlFirst Then
                    pBol_SqlFirst = False


                    If CShort(AddFenbeNexLabelUserODBC(dr("Company").ToString, sQuery)) <> 0 Then
                        XtraMessageBox.Show(sQuery, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Function
                    End If
                    If CShort(AddFenbeNexUserODBC(dr("Company"), sQuery)) <> 0 Then
                        XtraMessageBox.Show(sQuery, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Function
                    End If
                    If CShort(AddFenbeNexUserODBC("FENBENEX", sQuery)) <> 0 Then
                        XtraMessageBox.Show(sQuery, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Function
                    End If
                End If

            Next

            ' Company names build up as "A, B, ". The trailing comma and space are cut, giving "A,
            ' B".
            If sDBError.Length > 3 Then
                sDBError = Strings.Left(sDBError, Len(sDBError) - 2)
            End If

            Return bPass

        Catch ex As Exception
            XtraMessageBox.Show(System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & Reflection.MethodInfo.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sQuery, Me.ProductVersion)
            Exit Function
        End Try

    End Function
    ''' <summary>
    ''' Replaces tabs and ampersands with spaces in the ByRef argument, and callers read the result
    ''' from that argument. A single Replace removes every ampersand, so the While body runs at most
    ''' once.
    ''' </summary>
    Public Function CleanContents(ByRef strContents As String) As String

        Dim iPosition As Int16

        'Replace tab characters with a space
        strContents = Replace(strContents, vbTab, " ")

        While InStr(strContents, "&")
            strContents = Replace(strContents, "&", " ")
        End While

    End Function

    ''' <summary>
    ''' Returns True if any grid row shows status Error. It reads through the view, by visible row
    ''' index, and stops at the first match.
    ''' </summary>
    Public Function CheckForError() As Boolean

        Dim i As Integer

        Try
            CheckForError = False

            For i = 0 To gvFiles.RowCount - 1
                If gvFiles.GetRowCellValue(i, "status") = "Error" Then
                    CheckForError = True
                    Exit Function
                End If
            Next

        Catch ex As Exception
            XtraMessageBox.Show(System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & Reflection.MethodInfo.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, "", Me.ProductVersion)
        End Try

    End Function

    ''' <summary>
    ''' Reruns the focused row on the UI thread, not the worker, with the same per-mode steps as the
    ''' worker loops, then writes the outcome into that row itself. pBol_SqlFirst is already False
    ''' after the first run, so UpdateSQL does not repeat its AddFenbeNex step. Afterwards it
    ''' rescans the grid: errors anywhere bring back the message, and a clean grid shows a success
    ''' line instead of closing the form.
    ''' </summary>
    Public Sub Retry()

        Try

            bRetry = True
            ' bSuccess starts True because SQL mode reads it after UpdateSQL, which only ever sets
            ' it False.
            bSuccess = True

            Me.Refresh()
            Me.Cursor = Cursors.WaitCursor

            If UpdateType = UpdateEnum.Projects Or UpdateType = UpdateEnum.ProjectTable Then

                bSuccess = UpdateProjectAll(gvFiles.GetRowCellValue(gvFiles.FocusedRowHandle, "fullpath").ToString.Trim)

                If bSuccess AndAlso UpdateType = UpdateEnum.ProjectTable Then
                    If SetFileDateTime(g_sContract.Trim & gvFiles.GetRowCellValue(gvFiles.FocusedRowHandle, "itemcode") &
                                       gvFiles.GetRowCellValue(gvFiles.FocusedRowHandle, "FileLocation").ToString.Trim,
                                       gvFiles.GetRowCellValue(gvFiles.FocusedRowHandle, "date"), sError) <> 0 Then
                        bSuccess = False
                    Else
                        If SetFileDateTime(gvFiles.GetRowCellValue(gvFiles.FocusedRowHandle, "itemcode"),
                                           gvFiles.GetRowCellValue(gvFiles.FocusedRowHandle, "date"), sError) <> 0 Then
                            bSuccess = False
                        End If
                    End If
                End If


            ElseIf UpdateType = UpdateEnum.SQL Or UpdateType = UpdateEnum.SQLTable Then

                ' The return value is dropped here. bSuccess, set True above and cleared by
                ' UpdateSQL on failure, carries the result.
                UpdateSQL(gvFiles.GetRowCellValue(gvFiles.FocusedRowHandle, "fullpath"), gvFiles.GetRowCellValue(gvFiles.FocusedRowHandle, "FileType"))

                If bSuccess AndAlso UpdateType = UpdateEnum.SQLTable Then
                    If SetFileDateTime(g_sContract.Trim & gvFiles.GetRowCellValue(gvFiles.FocusedRowHandle, "itemcode") &
                                       gvFiles.GetRowCellValue(gvFiles.FocusedRowHandle, "FileLocation").ToString.Trim,
                                       gvFiles.GetRowCellValue(gvFiles.FocusedRowHandle, "date"), sError) <> 0 Then
                        bSuccess = False
                    Else
                        If SetFileDateTime(gvFiles.GetRowCellValue(gvFiles.FocusedRowHandle, "itemcode"),
                                           gvFiles.GetRowCellValue(gvFiles.FocusedRowHandle, "date"), sError) <> 0 Then
                            bSuccess = False
                        End If
                    End If
                End If

            ElseIf UpdateType = UpdateEnum.Images Then

                ' Images mode always stamps on success, since UpdateType is Images in this branch.
                bSuccess = ImportImageProject(gvFiles.GetRowCellValue(gvFiles.FocusedRowHandle, "fullpath").ToString.Trim, sError) = 0

                If bSuccess Then
                    If SetFileDateTime(g_sContract.Trim & gvFiles.GetRowCellValue(gvFiles.FocusedRowHandle, "itemcode") &
                                       gvFiles.GetRowCellValue(gvFiles.FocusedRowHandle, "FileLocation").ToString.Trim,
                                       gvFiles.GetRowCellValue(gvFiles.FocusedRowHandle, "date"), sError) <> 0 Then
                        bSuccess = False
                    ElseIf SetFileDateTime(gvFiles.GetRowCellValue(gvFiles.FocusedRowHandle, "itemcode"),
                                           gvFiles.GetRowCellValue(gvFiles.FocusedRowHandle, "date"), sError) <> 0 Then
                        bSuccess = False
                    End If
                End If

            End If

            ' Retry writes the row directly instead of going through ProgressChanged, so the
            ' outcome fields are not reset afterwards.
            If bSuccess Then
                gvFiles.SetRowCellValue(gvFiles.FocusedRowHandle, "icon", ImageList1.Images(0))
                gvFiles.SetRowCellValue(gvFiles.FocusedRowHandle, "status", "Complete")
                gvFiles.SetRowCellValue(gvFiles.FocusedRowHandle, "error", "")
                gvFiles.SetRowCellValue(gvFiles.FocusedRowHandle, "extendederror", "")
                gvFiles.SetRowCellValue(gvFiles.FocusedRowHandle, "databaseerror", "")
            Else
                gvFiles.SetRowCellValue(gvFiles.FocusedRowHandle, "icon", ImageList1.Images(1))
                gvFiles.SetRowCellValue(gvFiles.FocusedRowHandle, "status", "Error")
                gvFiles.SetRowCellValue(gvFiles.FocusedRowHandle, "error", sError)
                gvFiles.SetRowCellValue(gvFiles.FocusedRowHandle, "extendederror", sExtendedError)
                gvFiles.SetRowCellValue(gvFiles.FocusedRowHandle, "databaseerror", sDBError)
            End If

            Me.Cursor = Cursors.Default

            If CheckForError() Then
                btClose.Enabled = True
                lblError.Visible = True

                If UpdateType = UpdateEnum.SQL Or UpdateType = UpdateEnum.SQLTable Then
                    XtraMessageBox.Show("An error occurred updating tables." & vbCrLf & vbCrLf & "Double click the row " &
                                        "with an error to see the reason.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ElseIf UpdateType = UpdateEnum.Projects Or UpdateType = UpdateEnum.ProjectTable Then
                    XtraMessageBox.Show("An error occurred updating projects." & vbCrLf & vbCrLf & "Double click the row " &
                                        "with an error to see the reason.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Else
                btClose.Enabled = True
                lblError.Visible = True
                ' The error label is reused in black for the success text. Images mode sets no
                ' text here.
                lblError.ForeColor = Color.Black

                If UpdateType = UpdateEnum.SQL Or UpdateType = UpdateEnum.SQLTable Then
                    lblError.Text = "All Tables Updated Successfully"
                ElseIf UpdateType = UpdateEnum.Projects Or UpdateType = UpdateEnum.ProjectTable Then
                    lblError.Text = "All Projects Updated Successfully"
                End If
            End If

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            XtraMessageBox.Show(System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & Reflection.MethodInfo.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, "", Me.ProductVersion)
        End Try

    End Sub

    ''' <summary>
    ''' Runs on the worker thread and only dispatches on UpdateType. Grid changes go through
    ''' ReportProgress, or Invoke for a row report, so they run on the UI thread. A row report
    ''' waits for the handler, which reads and resets the outcome fields before the next row
    ''' runs.
    ''' </summary>
    Private Sub bwUpdateTables_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwUpdateTables.DoWork

        Try

            ' Only these five modes start work. Any other UpdateType leaves DoWork empty, and no
            ' final report arrives.
            Select Case UpdateType
                Case UpdateEnum.SQL, UpdateEnum.SQLTable
                    UpdateTables()
                Case UpdateEnum.Projects, UpdateEnum.ProjectTable
                    UpdateProjects()
                Case UpdateEnum.Images
                    UpdateImages()
            End Select

        Catch ex As Exception
            XtraMessageBox.Show(System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & Reflection.MethodInfo.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, "", Me.ProductVersion)
        End Try

    End Sub

    ''' <summary>
    ''' Decodes the progress value. -1 with text shows and reports an error. 0 marks the first row
    ''' Updating. 1 to 999 records the outcome of the row before and marks the current row Updating.
    ''' 1001 to 1999, with UserState "" or "Retry", targets the row at the value minus 1000. Every
    ''' other value, including 1000 and 2000, records the last grid row and ends the run.
    ''' </summary>
    Private Sub bwUpdateTables_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles _
        bwUpdateTables.ProgressChanged

        Try
            ' This branch leaves through Exit Sub before the reset at the end, so bSuccess and the
            ' error text survive until the next row report records them.
            If e.ProgressPercentage = -1 And Not IsNothing(e.UserState) Then
                XtraMessageBox.Show(e.UserState.ToString, Me.Text, MessageBoxButtons.OK, _
                   MessageBoxIcon.Exclamation)
                ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & Reflection.MethodInfo.GetCurrentMethod.ToString & vbCrLf & "Error: " & e.UserState.ToString, "", Me.ProductVersion)
                Exit Sub
            End If

            If e.ProgressPercentage = 0 Then

                ' UpdateImage marks the row in progress; the icons at index 0 and 1 mark Complete
                ' and Error.
                gvFiles.SetRowCellValue(e.ProgressPercentage, "icon", UpdateImage)
                gvFiles.SetRowCellValue(e.ProgressPercentage, "status", "Updating")
                gvFiles.FocusedRowHandle = e.ProgressPercentage

            ElseIf e.ProgressPercentage < 1000 Then

                ' For example, with value 3, row 2 gets its result, and row 3 becomes Updating and
                ' focused.
                If bSuccess Then
                    gvFiles.SetRowCellValue(e.ProgressPercentage - 1, "icon", ImageList1.Images(0))
                    gvFiles.SetRowCellValue(e.ProgressPercentage - 1, "status", "Complete")
                    gvFiles.SetRowCellValue(e.ProgressPercentage - 1, "error", "")
                    gvFiles.SetRowCellValue(e.ProgressPercentage - 1, "extendederror", "")
                    gvFiles.SetRowCellValue(e.ProgressPercentage - 1, "databaseerror", "")
                Else
                    gvFiles.SetRowCellValue(e.ProgressPercentage - 1, "icon", ImageList1.Images(1))
                    gvFiles.SetRowCellValue(e.ProgressPercentage - 1, "status", "Error")
                    gvFiles.SetRowCellValue(e.ProgressPercentage - 1, "error", sError)
                    gvFiles.SetRowCellValue(e.ProgressPercentage - 1, "extendederror", sExtendedError)
                    gvFiles.SetRowCellValue(e.ProgressPercentage - 1, "databaseerror", sDBError)
                End If

                gvFiles.SetRowCellValue(e.ProgressPercentage, "icon", UpdateImage)
                gvFiles.SetRowCellValue(e.ProgressPercentage, "status", "Updating")
                gvFiles.FocusedRowHandle = e.ProgressPercentage


            ElseIf e.ProgressPercentage > 1000 And e.ProgressPercentage < 2000 Then

                ' Here the row is the value minus 1000. For example, 1004 with an empty UserState
                ' marks row 4 Updating, and 1004 with Retry records row 4's outcome.
                If e.UserState.ToString = "" Then

                    gvFiles.SetRowCellValue(e.ProgressPercentage - 1000, "icon", UpdateImage)
                    gvFiles.SetRowCellValue(e.ProgressPercentage - 1000, "status", "Updating")
                    gvFiles.FocusedRowHandle = e.ProgressPercentage - 1000

                ElseIf e.UserState.ToString = "Retry" Then

                    If bSuccess Then
                        gvFiles.SetRowCellValue(e.ProgressPercentage - 1000, "icon", ImageList1.Images(0))
                        gvFiles.SetRowCellValue(e.ProgressPercentage - 1000, "status", "Complete")
                        gvFiles.SetRowCellValue(e.ProgressPercentage - 1000, "error", "")
                        gvFiles.SetRowCellValue(e.ProgressPercentage - 1000, "extendederror", "")
                        gvFiles.SetRowCellValue(e.ProgressPercentage - 1000, "databaseerror", "")
                    Else
                        gvFiles.SetRowCellValue(e.ProgressPercentage - 1000, "icon", ImageList1.Images(1))
                        gvFiles.SetRowCellValue(e.ProgressPercentage - 1000, "status", "Error")
                        gvFiles.SetRowCellValue(e.ProgressPercentage - 1000, "error", sError)
                        gvFiles.SetRowCellValue(e.ProgressPercentage - 1000, "extendederror", sExtendedError)
                        gvFiles.SetRowCellValue(e.ProgressPercentage - 1000, "databaseerror", sDBError)
                    End If
                End If
            Else

                ' The last grid row was processed after the final row report, so its outcome is
                ' taken from the fields now.
                If bSuccess Then
                    gvFiles.SetRowCellValue(gvFiles.RowCount - 1, "icon", ImageList1.Images(0))
                    gvFiles.SetRowCellValue(gvFiles.RowCount - 1, "status", "Complete")
                    gvFiles.SetRowCellValue(gvFiles.RowCount - 1, "error", "")
                    gvFiles.SetRowCellValue(gvFiles.RowCount - 1, "extendederror", "")
                    gvFiles.SetRowCellValue(gvFiles.RowCount - 1, "databaseerror", "")
                Else
                    gvFiles.SetRowCellValue(gvFiles.RowCount - 1, "icon", ImageList1.Images(1))
                    gvFiles.SetRowCellValue(gvFiles.RowCount - 1, "status", "Error")
                    gvFiles.SetRowCellValue(gvFiles.RowCount - 1, "error", sError)
                    gvFiles.SetRowCellValue(gvFiles.RowCount - 1, "extendederror", sExtendedError)
                    gvFiles.SetRowCellValue(gvFiles.RowCount - 1, "databaseerror", sDBError)
                End If

                ' An error leaves the form open with btClose enabled, so the user can double-click
                ' failed rows. With no errors the form closes, which ends ShowDialog in
                ' LoadCompanies.
                If CheckForError() Then
                    btClose.Enabled = True
                    lblError.Visible = True

                    If UpdateType = UpdateEnum.SQL Or UpdateType = UpdateEnum.SQLTable Then
                        XtraMessageBox.Show("An error occurred updating tables." & vbCrLf & vbCrLf & "Double click the row " &
                                            "with an error to see the reason.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ElseIf UpdateType = UpdateEnum.Projects Or UpdateType = UpdateEnum.ProjectTable Then
                        XtraMessageBox.Show("An error occurred updating projects." & vbCrLf & vbCrLf & "Double click the row " &
                                            "with an error to see the reason.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If

                Else
                    Me.Close()
                End If
            End If

            ' Reset so the next row starts as a success; UpdateSQL and the loops only ever record
            ' failure.
            bSuccess = True
            sError = ""
            sExtendedError = ""
            sDBError = ""

        Catch ex As Exception
            XtraMessageBox.Show(System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & Reflection.MethodInfo.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, "", Me.ProductVersion)
        End Try

    End Sub

    ''' <summary>
    ''' Starts the worker once the form is visible, so handler changes land on a grid that is
    ''' already shown. WorkerReportsProgress must be True, or ReportProgress throws
    ''' InvalidOperationException.
    ''' </summary>
    Private Sub frmUpdateTables_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        Try
            bwUpdateTables.WorkerReportsProgress = True
            bwUpdateTables.WorkerSupportsCancellation = True
            bwUpdateTables.RunWorkerAsync()
        Catch ex As Exception
            XtraMessageBox.Show(System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & Reflection.MethodInfo.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, "", Me.ProductVersion)
        End Try

    End Sub

    Private Sub btClose_Click(sender As Object, e As EventArgs) Handles btClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Acts only after a run, when btClose is enabled, and only on a row with error text. Only
    ''' UpdateSQL sets sExtendedError, so script failures open frmSQLError with the script and the
    ''' failed company list. Project and image failures get a Retry/Cancel box. Either path calls
    ''' Retry on the focused row.
    ''' </summary>
    Private Sub gcFiles_DoubleClick(sender As Object, e As EventArgs) Handles gcFiles.DoubleClick

        Try
            ' In Visual Basic a Nothing cell compares equal to "", so a row with a blank or
            ' missing error does nothing.
            If btClose.Enabled And gvFiles.GetRowCellValue(gvFiles.FocusedRowHandle, "error") <> "" Then

                If gvFiles.GetRowCellValue(gvFiles.FocusedRowHandle, "extendederror") = "" Then
                    If XtraMessageBox.Show(gvFiles.GetRowCellValue(gvFiles.FocusedRowHandle, "error"), Me.Text, MessageBoxButtons.RetryCancel, _
                        MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Retry Then
                        Retry()
                    End If
                Else
                    'Display the SQLError form modally

                    Dim frmError As New frmSQLError
                    frmError.bAllowRetry = True
                    frmError.SetValues(gvFiles.GetRowCellValue(gvFiles.FocusedRowHandle, "error"),
                                        gvFiles.GetRowCellValue(gvFiles.FocusedRowHandle, "extendederror"),
                                        "Error in Script : " & gvFiles.GetRowCellValue(gvFiles.FocusedRowHandle, "itemcode") & " - DB: " & gvFiles.GetRowCellValue(gvFiles.FocusedRowHandle, "databaseerror"))

                    frmError.ShowDialog()

                    If frmError.bRetry Then
                        Retry()
                    End If

                End If
            End If

        Catch ex As Exception
            XtraMessageBox.Show(System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & Reflection.MethodInfo.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, "", Me.ProductVersion)
        End Try

    End Sub

    ''' <summary>
    ''' InitializeComponent builds the designer controls, such as gcFiles, ImageList1 and the
    ''' worker, that the Load methods and handlers use.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub


    Private Sub frmUpdateTables_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

End Class
