' Part of the main form that loads proxy settings into globals, gates the UI on a database login
' dialog, totals file sizes shown in the grid, locks or unlocks the form's controls, launches
' runtime installers, and rebuilds the empty per-category DataSets that later steps fill. Most
' methods catch their own exceptions, show a message box and pass the company, contract and
' release text to ReportError. InitializeStorageDatasets instead returns -1 with the message.
' InstallRuntimes reads the FileName and FileType columns of dsEXE's first table, and
' InitializeStorageDatasets is the code here that builds that table.
Imports DevExpress.XtraEditors
Imports SAPbobsCOM
Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm


    'Retrieve the proxy Settings
    Public Function GetProxy() As Boolean
        Try
            g_sProxyAddress = dsSettings.Tables("MainSettings").Rows(0)("ProxyAddress").ToString
            g_sProxyPort = dsSettings.Tables("MainSettings").Rows(0)("ProxyPort").ToString
            g_sProxyPassword = dsSettings.Tables("MainSettings").Rows(0)("ProxyPassword").ToString
            g_sProxyUser = dsSettings.Tables("MainSettings").Rows(0)("ProxyUser").ToString
            ' An empty cell, which includes a DBNull since its ToString is empty, becomes False.
            ' Any other value is converted straight to Boolean, so text that isn't a valid Boolean
            ' throws and drops into the Catch.
            If dsSettings.Tables("MainSettings").Rows(0)("ProxyByPassLocal").ToString = "" Then
                g_bByPassLocal = False
            Else
                g_bByPassLocal = dsSettings.Tables("MainSettings").Rows(0)("ProxyByPassLocal")
            End If
            If dsSettings.Tables("MainSettings").Rows(0)("ProxyUserPassRequired").ToString = "" Then
                g_bUserPassRequired = False
            Else
                g_bUserPassRequired = dsSettings.Tables("MainSettings").Rows(0)("ProxyUserPassRequired")
            End If

            Return True
        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().Name & " - " & ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sProcName As String = ""
            ReportError(Me.txtCompany.Text, Me.txtContract.Text, Me.txtRelease.Text, "Class: " & Me.GetType().Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sProcName, Me.ProductVersion)
        End Try
    End Function

    ''' <summary>
    ''' The return value is inverted: True means the login failed and False means it succeeded.
    ''' </summary>
    Public Function connectDB() As Boolean
        Dim lRetErr As Boolean = False
        Dim OConnect As New frmSQLConnect
        Try
            ' The modal dialog has closed by the time the globals below are read.
            OConnect.ShowDialog()


            ' Success depends only on server, user and password all being non-empty. No connection
            ' is attempted in this method. The connect menu is disabled and the file and update
            ' commands are enabled only on this path.
            If Not sHANAServer = "" And Not sHANaUser = "" And Not sHANAPass = "" Then
                mnuConnect.Enabled = False
                btGetFiles.Enabled = True
                mnuUpdateTables.Enabled = True
                menuView.Enabled = True
                menuUpdate.Enabled = True
            Else
                lRetErr = True
                MsgBox("Unable to connect to HANA")
                ' Returning from inside the Try still runs the Finally, so the dialog is disposed
                ' on this path too.
                Return lRetErr
            End If
            txtSQLServer.Caption = "Server: " & sHANAServer
            txtLoginName.Caption = "User: " & sHANaUser
        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().Name & " - " & ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sProcName As String = ""
            ReportError(Me.txtCompany.Text, Me.txtContract.Text, Me.txtRelease.Text, "Class: " & Me.GetType().Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sProcName, Me.ProductVersion)
        Finally
            OConnect.Dispose()
        End Try
        Return lRetErr
    End Function

    ''' <summary>
    ''' Adds the "bytesize" cell of every row from 0 to RowCount - 1. For example, rows of 100 and
    ''' 250 give 350, and an empty grid gives 0.
    ''' </summary>
    Public Function GetTotalBytes() As Long
        Try
            Dim _Row As Integer
            ' The function name acts as the running total. If a cell fails to convert partway
            ' through, the Catch runs and the caller receives the partial sum reached so far.
            GetTotalBytes = 0
            For _Row = 0 To gvFiles.RowCount - 1
                GetTotalBytes = GetTotalBytes + gvFiles.GetRowCellValue(_Row, "bytesize")
            Next
        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().Name & " - " & ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sProcName As String = ""
            ReportError(Me.txtCompany.Text, Me.txtContract.Text, Me.txtRelease.Text, "Class: " & Me.GetType().Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sProcName, Me.ProductVersion)
        End Try
    End Function

    ''' <summary>
    ''' Turns the main buttons, every top menu and the three header text boxes on or off together,
    ''' so the user can't start a second operation mid-run.
    ''' </summary>
    Public Sub EnableDisableEverything(bEnable As Boolean)
        Try
            btGetFiles.Enabled = bEnable
            btClose.Enabled = bEnable
            menuFile.Enabled = bEnable
            menuUpdate.Enabled = bEnable
            menuView.Enabled = bEnable
            menuTools.Enabled = bEnable
            menuHelp.Enabled = bEnable
            txtCompany.Enabled = bEnable
            txtContract.Enabled = bEnable
            txtRelease.Enabled = bEnable

            ' The update panel is re-centred inside the grid panel on every call, whatever bEnable
            ' is. "/" gives a Double, which VB rounds to even when stored in Left or Top. For
            ' example, a grid width of 801 and a panel width of 300 give 250.5, stored as 250.
            pnUpdate.Left = (Me.pnGrid.Width - Me.pnUpdate.Width) / 2
            pnUpdate.Top = (Me.pnGrid.Height - Me.pnUpdate.Height) / 2
        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().Name & " - " & ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sProcName As String = ""
            ReportError(Me.txtCompany.Text, Me.txtContract.Text, Me.txtRelease.Text, "Class: " & Me.GetType().Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sProcName, Me.ProductVersion)
        End Try
    End Sub

    ''' <summary>
    ''' Runs each dsEXE row whose trimmed FileType is "6" or "8" and ignores all other rows.
    ''' </summary>
    Public Sub InstallRuntimes()
        Dim dr As DataRow
        Try
            ' Both launch methods catch their own exceptions. A row that fails to launch therefore
            ' shows its error and the loop moves on to the next row.
            For Each dr In dsEXE.Tables(0).Rows
                If dr.Item("FileType").ToString.Trim = "6" Then
                    LaunchFileType6(dr.Item("FileName").ToString.Trim)

                ElseIf dr.Item("FileType").ToString.Trim = "8" Then
                    LaunchFileType8(dr.Item("FileName").ToString.Trim)
                End If
            Next
        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().Name & " - " & ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sProcName As String = ""
            ReportError(Me.txtCompany.Text, Me.txtContract.Text, Me.txtRelease.Text, "Class: " & Me.GetType().Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sProcName, Me.ProductVersion)
        End Try
    End Sub

    ''' <summary>
    ''' Starts the file through the shell and returns without waiting for it to exit. Several
    ''' installers listed by InstallRuntimes can therefore run at the same time.
    ''' </summary>
    Public Sub LaunchFileType6(sFileName As String)
        Try
            Dim clsProcess As New System.Diagnostics.Process()
            With clsProcess
                .StartInfo.FileName = sFileName
                ' With shell execution on, the name can be any file that has an associated
                ' program, not only an executable.
                .StartInfo.UseShellExecute = True
                .StartInfo.WindowStyle = ProcessWindowStyle.Normal
                .Start()
            End With

        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().Name & " - " & ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sProcName As String = ""
            ReportError(Me.txtCompany.Text, Me.txtContract.Text, Me.txtRelease.Text, "Class: " & Me.GetType().Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sProcName, Me.ProductVersion)
        End Try
    End Sub


    ''' <summary>
    ''' Hands the file to Cls_Shell.ProcessFile with type code 8. A False result is shown to the
    ''' user together with whatever text sReturnValue holds after the call.
    ''' </summary>
    Public Sub LaunchFileType8(sFileName As String)
        Dim sReturnValue As String = ""
        Try

            Dim oShellClass As New Cls_Shell
            Dim bOkey As Boolean = oShellClass.ProcessFile(8, sFileName, sReturnValue)
            If bOkey = False Then
                XtraMessageBox.Show(Me, "<.Shell Run problem>: " & vbCrLf & vbCrLf & sReturnValue, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sProcName As String = ""
            ReportError(Me.txtCompany.Text, Me.txtContract.Text, Me.txtRelease.Text, "Class: " & Me.GetType().Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sProcName, Me.ProductVersion)
        End Try
    End Sub

    ''' <summary>
    ''' Returns 0 when every DataSet has been rebuilt. Otherwise it returns -1 and puts the
    ''' exception message in sRtnErr. An exception partway leaves the earlier DataSets rebuilt and
    ''' the later ones as they were.
    ''' </summary>
    Public Function InitializeStorageDatasets(ByRef sRtnErr As String) As Short
        Try
            InitializeStorageDatasets = 0
            Dim _Col As DataColumnCollection
            ' A DataSet that already holds tables is replaced with a fresh one. Without this, a
            ' second call would add a table with a name the DataSet already holds, which throws. A
            ' DataSet with no tables is reused as it is.
            If dsRegisterDLL.Tables.Count > 0 Then
                dsRegisterDLL.Dispose()
                dsRegisterDLL = New DataSet
            End If

            dsRegisterDLL.Tables.Add("DLLsToRegister")
            _Col = dsRegisterDLL.Tables(0).Columns
            ' Columns added by name alone are typed String, so later readers get text and must
            ' convert it, as InstallRuntimes does when comparing FileType with "6" and "8".
            _Col.Add("FileName")
            _Col.Add("Register")
            _Col.Add("item")
            _Col.Add("itemcode")
            _Col.Add("FileLocation")
            _Col.Add("attachmentdatetime")
            ' TRUETYPE FONTS
            If dsFonts.Tables.Count > 0 Then
                dsFonts.Dispose()
                dsFonts = New DataSet
            End If
            dsFonts.Tables.Add("Fonts")
            _Col = dsFonts.Tables(0).Columns
            _Col.Add("FileName")
            _Col.Add("Name")
            _Col.Add("item")
            _Col.Add("itemcode")
            _Col.Add("FileLocation")
            _Col.Add("attachmentdatetime")
            ' SQL SCRIPTS
            If dsSQL.Tables.Count > 0 Then
                dsSQL.Dispose()
                dsSQL = New DataSet
            End If
            dsSQL.Tables.Add("SQL")
            _Col = dsSQL.Tables(0).Columns
            _Col.Add("FileName")
            _Col.Add("FileType")
            _Col.Add("item")
            _Col.Add("itemcode")
            _Col.Add("FileLocation")
            _Col.Add("attachmentdatetime")
            ' EXE
            If dsEXE.Tables.Count > 0 Then
                dsEXE.Dispose()
                dsEXE = New DataSet
            End If
            ' The EXE table differs from the others: it has a description column and no
            ' FileLocation or attachmentdatetime. Its FileName and FileType are the columns
            ' InstallRuntimes reads.
            dsEXE.Tables.Add("EXE")
            _Col = dsEXE.Tables(0).Columns
            _Col.Add("FileName")
            _Col.Add("item")
            _Col.Add("itemcode")
            _Col.Add("description")
            _Col.Add("FileType")
            ' PROJECTS
            If dsProjects.Tables.Count > 0 Then
                dsProjects.Dispose()
                dsProjects = New DataSet
            End If
            dsProjects.Tables.Add("Projects")
            _Col = dsProjects.Tables(0).Columns
            _Col.Add("FileName")
            _Col.Add("FileType")
            _Col.Add("item")
            _Col.Add("itemcode")
            _Col.Add("FileLocation")
            _Col.Add("attachmentdatetime")
            ' SAP XML Table Import
            If dsSAPTableImport.Tables.Count > 0 Then
                dsSAPTableImport.Dispose()
                dsSAPTableImport = New DataSet
            End If
            ' Several DataSets name their table "XML", which is allowed because each name is
            ' unique only within its own DataSet. Code elsewhere reaches these tables by index 0,
            ' as this method does.
            dsSAPTableImport.Tables.Add("XML")
            _Col = dsSAPTableImport.Tables(0).Columns
            _Col.Add("FileName")
            _Col.Add("FileType")
            _Col.Add("item")
            _Col.Add("itemcode")
            _Col.Add("FileLocation")
            _Col.Add("attachmentdatetime")

            ' Terms File
            If dsTerms.Tables.Count > 0 Then
                dsTerms.Dispose()
                dsTerms = New DataSet
            End If
            dsTerms.Tables.Add("TermsFile")
            _Col = dsTerms.Tables(0).Columns
            _Col.Add("FileName")
            _Col.Add("FileType")
            _Col.Add("item")
            _Col.Add("itemcode")
            _Col.Add("FileLocation")
            _Col.Add("attachmentdatetime")

            ' View Fields File
            If dsViewFields.Tables.Count > 0 Then
                dsViewFields.Dispose()
                dsViewFields = New DataSet
            End If
            dsViewFields.Tables.Add("ViewFieldsFile")
            _Col = dsViewFields.Tables(0).Columns
            _Col.Add("FileName")
            _Col.Add("FileType")
            _Col.Add("item")
            _Col.Add("itemcode")
            _Col.Add("FileLocation")
            _Col.Add("attachmentdatetime")

            'SAP UDF Import
            If dsSAPUDFImport.Tables.Count > 0 Then
                dsSAPUDFImport.Dispose()
                dsSAPUDFImport = New DataSet
            End If
            dsSAPUDFImport.Tables.Add("XML")
            _Col = dsSAPUDFImport.Tables(0).Columns
            _Col.Add("FileName")
            _Col.Add("FileType")
            _Col.Add("item")
            _Col.Add("itemcode")
            _Col.Add("FileLocation")
            _Col.Add("attachmentdatetime")

            'Images Table
            If dsImageImport.Tables.Count > 0 Then
                dsImageImport.Dispose()
                dsImageImport = New DataSet
            End If
            dsImageImport.Tables.Add("XML")
            _Col = dsImageImport.Tables(0).Columns
            _Col.Add("FileName")
            _Col.Add("FileType")
            _Col.Add("item")
            _Col.Add("itemcode")
            _Col.Add("FileLocation")
            _Col.Add("attachmentdatetime")

        Catch ex As Exception
            ' Assigning to the function name sets the value returned once the Catch ends.
            InitializeStorageDatasets = -1
            sRtnErr = ex.Message
        End Try
    End Function
End Class
