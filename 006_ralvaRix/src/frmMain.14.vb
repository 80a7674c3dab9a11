' Holds maintenance routines of the main form that refresh company databases and files.
' UpdateTables gathers the per-table XML files in one directory into a single Merge.xml, passes
' that file to an import dialog for each selected company, then refreshes batch information per
' company. UpdateEDIDB walks the databases on the configured SQL Server and, for those holding an
' asn or Company table, adds roles and label users. UpdateXmlFiles prepares the forms or projects
' update for the loaded companies, and DeleteAFile removes a file if it is present. Each routine
' reports failures through a message box and DLLRegister.ReportError, using the company, contract
' and release text boxes.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Xml
Imports System.Web.Services.Protocols
Imports System.IO.Ports
Imports DevExpress.XtraEditors
Imports Microsoft.Win32
Imports System.Security.Permissions


Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

#Disable Warning IDE1006 ' Naming Styles
#Enable Warning IDE1006 ' Naming Styles


#Region "Button Events"
    ''' <summary>
    ''' Builds one merged XML file from the table files in the companies directory, runs the import
    ''' dialog with that file for every selected company, then pushes the server's current batch
    ''' rows into each company's history database.
    ''' </summary>
    Public Sub UpdateTables()
        Dim Companies() As String

        Dim sCurrentDir As String = ""
        Dim sCompaniesDB As String = ""
        Dim sMacVersion As String = ""
        Dim sError As String = String.Empty

        Dim tbTable As DataTable = Nothing
        Dim dTable As DataTable
        Dim rowNew As DataRow
        Dim file As System.IO.FileInfo
        Dim sTable As String
        Dim sMergeFile As String
        Dim Files() As String
        Dim dsBinder As DataSet
        Dim dsSQL As DataSet
        Dim sCurrentTable As String

        Try
            ' pStr_Drive is a form-wide field set here and reused as the prefix for both directory
            ' paths below.
            pStr_Drive = DLLRegister.GetWinDrive
            sCurrentDir = pStr_Drive & DLLRegister.CST_WSESDIR
            sCompaniesDB = pStr_Drive & DLLRegister.CST_WSUDT
            sMacVersion = "SAP"

            ' Companies drives the batch loop at the end, while dTable's Selected column decides
            ' which companies get the import dialog. A Nothing first entry ends the method without
            ' any message.
            LoadCompanies(sMacVersion, True, Companies, dTable, False)
            If IsNothing(Companies(0)) Then
                Exit Sub
            End If
            Dim updDB As New DataSet

            Dim frmUpdTable As New frmUpdateTables With {
                .sTargetDir = sCurrentDir,
                .sMacVersion = sMacVersion,
                .Companies = Companies,
                .UpdateType = frmUpdateTables.UpdateEnum.SQL
            }
            frmUpdTable.LoadCompanies()


            'Combine Files to merge back into DB
            sTable = ""
            dsBinder = New DataSet
            dsSQL = New DataSet
            sCurrentTable = ""

            ' GetFiles lists only top-level files, in no guaranteed order, so whichever XML file
            ' comes first becomes the base of the merge.
            Files = System.IO.Directory.GetFiles(sCompaniesDB)
            For i As Int16 = 0 To Files.Length - 1
                file = New System.IO.FileInfo(Files.GetValue(i).ToString)

                ' The extension is upper-cased, so both .xml and .XML match. The Merge.xml test is
                ' case-sensitive and keeps an earlier output file out of the merge.
                If file.Extension.ToUpper = ".XML" And
                    Not file.Name = "Merge.xml" Then
                    ' The first file is loaded whole. Its TableNames table must exist and have a
                    ' row 0, which gets the item, attachmentdatetime and error columns filled in
                    ' for that file.
                    If dsBinder.Tables.Count = 0 Then
                        'Load First table to consolidate with the rest
                        dsBinder.ReadXml(Files.GetValue(i).ToString)
                        sTable = Files.GetValue(i).ToString
                        ' The merged output is written next to the first file, in the same
                        ' directory.
                        sTable = IO.Path.GetDirectoryName(sTable) & "\Merge.xml"
                        dsBinder.Tables("TableNames").Columns.Add("item")
                        dsBinder.Tables("TableNames").Columns.Add("attachmentdatetime")
                        dsBinder.Tables("TableNames").Columns.Add("error")
                        dsBinder.Tables("TableNames").Rows(0)("item") = file.Name
                        dsBinder.Tables("TableNames").Rows(0)("attachmentdatetime") = file.CreationTime
                        dsBinder.Tables("TableNames").Rows(0)("error") = ""
                    Else
                        ' Each later file is read into an empty DataSet, so its TableNames row 0
                        ' names that file's own table rather than one left over from the previous
                        ' file.
                        If IsNothing(dsSQL) Then
                            dsSQL = New DataSet
                        End If
                        dsSQL.ReadXml(Files.GetValue(i).ToString)
                        sCurrentTable = dsSQL.Tables("TableNames").Rows(0)("tablename")
                        rowNew = dsBinder.Tables("TableNames").NewRow
                        rowNew("tablename") = sCurrentTable
                        rowNew("item") = file.Name
                        rowNew("attachmentdatetime") = file.CreationTime
                        rowNew("error") = ""
                        dsBinder.Tables("TableNames").Rows.Add(rowNew)
                        ' Copy is needed because a DataTable can belong to only one DataSet. If
                        ' two files carry the same table name, Tables.Add throws
                        ' DuplicateNameException and the Catch ends the whole run.
                        dsBinder.Tables.Add(dsSQL.Tables.Item(sCurrentTable).Copy)
                        If dsSQL.Tables.Contains(sCurrentTable & "_Keys") Then
                            dsBinder.Tables.Add(dsSQL.Tables.Item(sCurrentTable & "_Keys").Copy)
                            ' For example, with tablename X and X_Keys rows named A and B, the
                            ' tables X, X_Keys, X_A and X_B are copied, each only if dsSQL
                            ' contains it.
                            For Each rowTB As DataRow In dsSQL.Tables.Item(sCurrentTable & "_Keys").Rows
                                If dsSQL.Tables.Contains(sCurrentTable & "_" & rowTB.Item("name")) Then
                                    dsBinder.Tables.Add(dsSQL.Tables.Item(sCurrentTable & "_" & rowTB.Item("name")).Copy)
                                End If
                            Next
                        End If
                        If Not IsNothing(dsSQL) Then
                            ' Cleared so that the IsNothing test above creates a fresh DataSet for
                            ' the next file.
                            dsSQL = Nothing
                        End If
                    End If
                End If
            Next

            dsBinder.WriteXml(sTable)

            ' Every company whose Selected flag is True gets its own modal import run against the
            ' same merged file, with the shared server login and that company's own user id and
            ' password.
            For Each rowCompany As DataRow In dTable.Rows
                If rowCompany.Item("Selected") = True Then
                    Dim updModule As New frmImportSAPTables With {
                        .ExecutionType = frmImportSAPTables.c_eExecutionType.File,
                        .FileName = sTable,
                        .Server = SQLControl.sHANACompanyServer,
                        .CompanyDB = rowCompany.Item("name"),
                        .DBUserName = SQLControl.sHANAUser,
                        .DBPassword = SQLControl.sHANAPass,
                        .SAPUser = rowCompany.Item("userid"),
                        .SAPPassword = rowCompany.Item("password")
                    }
                    updModule.ShowDialog()
                    ' Disposed right after the modal dialog closes, because a form shown with
                    ' ShowDialog is not disposed when it closes.
                    updModule.Dispose()
                End If
            Next


            For intIndex As Integer = 0 To UBound(Companies)
                ' Batch rows are fetched only after CreateSAPHistDB returns True for the company,
                ' and they are fetched again for each company.
                If SQLControl.CreateSAPHistDB(Companies(intIndex)) Then
                    If GetCurrentBatchFromServer(tbTable) Then
                        For Each rowAssort As DataRow In tbTable.Rows
                            ' A True return from UpdateCurrBatchDb is treated as a failure: its
                            ' sError text is shown and the loop moves on to the next assort row.
                            If UpdateCurrBatchDb(rowAssort.Item("AssortCode").ToString,
                                                        rowAssort.Item("CurrentVersion").ToString,
                                                        rowAssort.Item("CurrentBatch").ToString,
                                                        rowAssort.Item("CurrentBatchDate").ToString,
                                                        rowAssort.Item("UpdateDate").ToString,
                                                        Companies(intIndex), sError) Then
                                XtraMessageBox.Show(Me, "Update Tables: " & vbNewLine & "Error on company [" & Companies(intIndex) & "] while updating the assort information [" & rowAssort.Item("AssortCode").ToString & "]." & vbNewLine & sError & vbNewLine & "Inner Method: UpdateCurrBatchDb")
                            End If
                        Next
                    End If
                End If
            Next

            XtraMessageBox.Show(Me, "Successfully Updated Tables", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' Cleared so ReportError starts from an empty error string.
            sError = String.Empty
            DLLRegister.ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbNewLine & "Error: " & ex.Message & vbNewLine & "Stack Trace: " & ex.StackTrace.ToString, sError, ProductVersion)
        End Try
    End Sub

    ''' <summary>
    ''' Lists the databases on SQL Server through the master catalog and, for each one holding an
    ''' asn or Company table, calls the SQLControl routines that add the application role and the
    ''' label user.
    ''' </summary>
    Public Sub UpdateEDIDB()
        Dim dsComp As DataSet
        Dim cnSAPSQL As SqlConnection = Nothing
        Dim daSAPSQL As SqlDataAdapter
        Dim sError As String = ""
        Dim sSQL As String = String.Empty
        Dim sMsg As String
        Try
            cnSAPSQL = New SqlConnection("data source=" & SQLControl.sDB & ";initial catalog=Master;user=" & SQLControl.sUser & ";password=" & SQLControl.sPass)
            cnSAPSQL.Open()
            ' Each row gets a selected flag fixed at false next to the database name. Databases
            ' named master or model, or with status bit 4096 or 512 set, are left out.
            sSQL = "SELECT cast(0 as bit) AS selected, db.name " &
          "FROM sysdatabases db " &
          "WHERE db.name NOT IN ('master', 'model') " &
            "AND ((db.status & 4096) = 0) " &
            "AND ((db.status & 512) = 0)"
            daSAPSQL = New SqlDataAdapter(sSQL, cnSAPSQL)
            dsComp = New DataSet("MyTable")
            daSAPSQL.Fill(dsComp)


            ' This connection is only needed for the list. Each later per-database call goes
            ' through SQLControl with the database name.
            If cnSAPSQL.State = ConnectionState.Open Then
                cnSAPSQL.Close()
            End If

            For Each dr As DataRow In dsComp.Tables.Item(0).Rows
                ' GetOneValuewDB returns an empty string when sysobjects has no asn object, so a
                ' non-empty result means the table exists.
                If Not SQLControl.GetOneValuewDB("select name from sysobjects where name = 'asn'", dr.Item("name").ToString) = "" Then
                    SQLControl.AppRoleAdd(dr.Item("name").ToString, True)
                    If SQLControl.AddFenbeNexLabelUserODBC(dr.Item("name").ToString, sMsg) Then
                        XtraMessageBox.Show(Me, sMsg, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        ' A True return stops the walk over the remaining databases. The Finally
                        ' block still disposes the connection.
                        Exit Sub
                    End If
                End If
                ' A database holding both asn and Company gets AddFenbeNexLabelUserODBC called twice.
                If Not SQLControl.GetOneValuewDB("select name from sysobjects where name = 'Company'", dr.Item("name").ToString) = "" Then
                    If SQLControl.AddFenbeNexLabelUserODBC(dr.Item("name").ToString, sMsg) Then
                        XtraMessageBox.Show(Me, sMsg, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
                End If

            Next
        Catch sqlex As SqlException
            ' SQL errors are caught first and reported without a stack trace. Any other exception
            ' falls to the general handler, which adds the stack trace.
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & sqlex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            DLLRegister.ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbNewLine & "Error: " & sqlex.Message, sError, ProductVersion)
        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            DLLRegister.ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbNewLine & "Error: " & ex.Message & vbNewLine & "Stack Trace: " & ex.StackTrace.ToString, sError, ProductVersion)
        Finally
            If cnSAPSQL IsNot Nothing Then
                cnSAPSQL.Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Picks a source directory from vMethod and sets up frmUpdateTables for the loaded ES
    ''' companies.
    ''' </summary>
    Private Function UpdateXmlFiles(ByVal vMethod As Integer) As Boolean
        Dim sTargetDir As String
        Dim Companies() As String

        Dim sCurrentDir As String = ""
        Dim sCompaniesDB As String = ""
        Dim sMacVersion As String = ""

        Dim sFenbeNexEsTDir As String = ""
        Dim sTdir As String = ""
        Dim sPrefix As String = ""
        Dim bShow As Boolean = True

        Dim tbTable As DataTable
        sFenbeNexEsTDir = DLLRegister.GetWinDrive

        Try
            ' vMethod 0 selects the forms directories. Any other value uses the project directory
            ' for both target and current.
            If vMethod = 0 Then
                sTargetDir = sFenbeNexEsTDir & DLLRegister.CST_WSESFORMSDIR
                sCurrentDir = sFenbeNexEsTDir & DLLRegister.CST_WSPRFORMSDIR
                sPrefix = "Forms"
            Else
                sTargetDir = sFenbeNexEsTDir & DLLRegister.CST_WSPROJECTDIR
                sCurrentDir = sFenbeNexEsTDir & DLLRegister.CST_WSPROJECTDIR
                sPrefix = "Projects"
            End If

            sMacVersion = "ES"
            ' The update form's sTargetDir receives sCurrentDir through sCompaniesDB. For vMethod
            ' 0 that is the CST_WSPRFORMSDIR path, not the value held in sTargetDir.
            sCompaniesDB = sCurrentDir


            LoadCompanies(sMacVersion, True, Companies, tbTable, False)
            If IsNothing(Companies(0)) Then
                Exit Function
            End If


            Dim frmUpdTable As frmUpdateTables
            frmUpdTable = New frmUpdateTables
            frmUpdTable.sTargetDir = sCompaniesDB
            frmUpdTable.sMacVersion = sMacVersion
            frmUpdTable.Companies = Companies
            ' UpdateType is Projects for both values of vMethod.
            frmUpdTable.UpdateType = frmUpdateTables.UpdateEnum.Projects
            ' The comparison ignores case, so "fenbenex" also sets bFenbeNex.
            If txtCompany.Text.ToUpper = "FENBENEX" Then
                frmUpdTable.bFenbeNex = True
            Else
                frmUpdTable.bFenbeNex = False
            End If
            frmUpdTable.LoadCompanies()

            If bShow _
            Then
                XtraMessageBox.Show(Me, "Successfully Updated " & sPrefix, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sError As String = ""
            DLLRegister.ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbNewLine & "Error: " & ex.Message & vbNewLine & "Stack Trace: " & ex.StackTrace.ToString, sError, ProductVersion)
        End Try

    End Function
    ''' <summary>
    ''' Deletes vFile when it exists. A missing file is skipped without a message, and a failing
    ''' delete, such as one refused by access rights, is reported rather than rethrown.
    ''' </summary>
    Private Sub DeleteAFile(ByVal vFile As String)
        Try
            If System.IO.File.Exists(vFile) Then
                System.IO.File.Delete(vFile)
            End If
        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sError As String = ""
            DLLRegister.ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbNewLine & "Error: " & ex.Message & vbNewLine & "Stack Trace: " & ex.StackTrace.ToString, sError, ProductVersion)
        End Try
    End Sub
#End Region

 
End Class
