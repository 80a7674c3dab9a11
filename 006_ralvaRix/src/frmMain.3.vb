' Keeps the local license, device and update-history tables in step with the updater web service
' and with the file grid, through the SQLControl ODBC helpers. GetLicense and GetDevices call the
' service (through a proxy if one is set), then rewrite local rows from its DataSets. GetLicense
' calls CreateLicenseDB itself. GetDevices needs the devices table to exist already, for example
' via CreateDevicesDB. The company, contract and release text boxes supply the keys that every
' method reads. The Sub methods show a message box and send the details to ReportError, while the
' Short and Boolean functions pass error text back through sRtnErr.
Imports System.Net
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository

Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

    Public Sub CreateLicenseDB()
        Try
            ' Any existing attachments table is dropped and rebuilt on every call, so each run
            ' starts with no rows and GetLicense can insert exactly one summary row.
            If SQLControl.GetOneValuewDBODBC("select count(1) from sys.objects where schema_name = 'FENBENEX' and object_name = 'LICENSEATTACHMENTS'", "") <> "0" Then
                SQLControl.ExecuteSQLwDBODBC("drop table ""FENBENEX"".""LICENSEATTACHMENTS""", "")
            End If
            ' The column-store options are part of the create statement, so the table's layout
            ' must be changed here and nowhere else.
            SQLControl.ExecuteSQLwDBODBC("CREATE COLUMN TABLE ""FENBENEX"".""LICENSEATTACHMENTS""(""COMPANY"" CHAR(50),""CONTRACT"" VARCHAR(30),""DEVICES"" INT,""ISOE"" TINYINT,""ISDISTRIBUTION"" TINYINT,""ISPICKPACK"" TINYINT,""ISSERLOT"" TINYINT,""ISBIN"" TINYINT,""ISSHIPPING"" TINYINT,""ISSFC"" TINYINT,""ISPOP"" TINYINT) UNLOAD PRIORITY 5 AUTO MERGE", "")
        Catch ex As Exception
            ' Errors are shown and reported but not rethrown, so a failure here does not stop a
            ' caller such as GetLicense from going on to its insert.
            XtraMessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name + " - " + ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim strRtnVal As String = ""
            ' ReportError receives the class, the method signature, the message and the stack
            ' trace, together with the company, contract and release typed on the form.
            ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " + Me.GetType().Name + " " + "Method: " + System.Reflection.MethodInfo.GetCurrentMethod.ToString + vbCrLf + "Error: " + ex.Message + vbCrLf + "Stack Trace: " + ex.StackTrace.ToString, strRtnVal, Me.ProductVersion)
        End Try
    End Sub

    ''' <summary>
    ''' Returns 0 on success and also when the service finds no license rows (after warning the
    ''' user). Returns -1 on any exception, with the message in sRtnErr.
    ''' </summary>
    Public Function GetLicense(ByRef sRtnErr As String) As Short
        Dim objFenbenexWebService As New com.fenbenex.updater.ProductUpdater
        Dim dbRow As DataRow
        Dim bOE, bPickPack, bDistribution, bShipping, bSerLot, bSFC, bPOP As Boolean
        GetLicense = 0

        Try
            'Set Fenbenex Proxy Server
            If g_sProxyAddress <> "" Then
                Dim sProxy As String
                If g_sProxyPort = "" Then
                    sProxy = g_sProxyAddress
                Else
                    sProxy = g_sProxyAddress & ":" & g_sProxyPort
                End If
                ' The second argument of WebProxy is BypassOnLocal, so local addresses skip the
                ' proxy when g_bByPassLocal is True.
                Dim wbProxy = New Net.WebProxy(sProxy, g_bByPassLocal)
                ' Credentials are attached only when the user/password flag is set; otherwise the
                ' proxy is used without credentials.
                If g_bUserPassRequired Then
                    Dim cred As New System.Net.NetworkCredential(g_sProxyUser, g_sProxyPassword)
                    wbProxy.Credentials = cred
                End If
                objFenbenexWebService.Proxy = wbProxy
            End If

            Dim dsLicense As DataSet = objFenbenexWebService.GetLicenseNew(txtContract.Text)
            ' Reading Tables(0) assumes the service always returns at least one table; an empty
            ' table ends the function with the result still 0.
            If dsLicense.Tables(0).Rows.Count = 0 Then
                XtraMessageBox.Show(Me, "Cannot locate license from Fenbenex.GetLicenseNew for contract:" & txtContract.Text, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Function
            End If

            Dim iQty As Integer = 0
            For Each dbRow In dsLicense.Tables(0).Rows
                ' Only rows whose assortment is "2" are considered. Module names are trimmed and
                ' upper-cased before the match, so " pickpack " still sets bPickPack.
                If dbRow("assortment") = "2" Then
                    Select Case dbRow("module").ToString.Trim.ToUpper
                        Case "DISTRIBUTION" : bDistribution = True
                        Case "SHIPPING" : bShipping = True
                        Case "PICKPACK" : bPickPack = True
                        ' If several DEVICE rows appear, the last one's quantity wins. Without
                        ' one, devices is stored as 0.
                        Case "DEVICE" : iQty = dbRow("quantity")
                        Case "POP" : bPOP = True
                        Case "SFC" : bSFC = True
                        Case "SERLOT" : bSerLot = True
                    End Select
                End If
            Next

            ' The table is recreated before the insert so the contract's license ends up as a
            ' single fresh row.
            CreateLicenseDB()
            ' SQL_Str prepares the company text for the quoted literal, while the contract is
            ' escaped by doubling its single quotes.
            Dim sCompanyName As String = SQL_Str(txtCompany.Text)
            ' Each Boolean becomes 1 or 0 through IIf. For example, DISTRIBUTION and SFC rows
            ' alone give 1 in the distribution and SFC columns and 0 in the others.
            SQLControl.ExecuteSQLwDBODBC("insert into licenseattachments(" _
                                         & "company,contract,devices,isoe,isdistribution,isPickPack,isSerLot,isBin,isShipping,isSFC,isPOP) values(" _
                                         & "'" & sCompanyName & "', " _
                                         & "'" & txtContract.Text.Replace("'", "''") & "', " _
                                         & "'" & iQty & "', " _
                                         & IIf(bOE, 1, 0) _
                                         & ", " & IIf(bDistribution, 1, 0) _
                                         & ", " & IIf(bPickPack, 1, 0) _
                                         & ", " & IIf(bSerLot, 1, 0) _
                                         & ", " & IIf(bDistribution, 1, 0) _
                                         & ", " & IIf(bShipping, 1, 0) _
                                         & ", " & IIf(bSFC, 1, 0) _
                                         & ", " & IIf(bPOP, 1, 0) _
                                         & ")", "FENBENEX")

        Catch ex As Exception
            ' Only exceptions reach here; error text returned by ExecuteSQLwDBODBC is not checked.
            GetLicense = -1
            sRtnErr = ex.Message
        End Try


    End Function
    ''' <summary>
    ''' Returns 0 when the table already exists or is created, and -1 with the exception message
    ''' when the check or the create throws.
    ''' </summary>
    Public Function CreateDevicesDB(ByRef sRtnErr As String) As Short
        Try
            CreateDevicesDB = 0
            ' The table is created only when the count is "0", so existing device rows are kept.
            If SQLControl.GetOneValuewDBODBC("select count(1) from sys.objects where schema_name = 'FENBENEX' and object_name = 'DEVICES'", "") = "0" Then
                SQLControl.ExecuteSQLwDBODBC("CREATE COLUMN TABLE ""FENBENEX"".""DEVICES""(""DEVICENAME"" CHAR(10),""DEVICEID"" VARCHAR(100), ""LANGUAGECODE"" VARCHAR(10)) UNLOAD PRIORITY 5 AUTO MERGE", "")
            End If
        Catch ex As Exception
            CreateDevicesDB = -1
            sRtnErr = ex.Message
        End Try


    End Function
    ''' <summary>
    ''' Replaces all local device rows with the list the service returns for the escaped company
    ''' name and the contract.
    ''' </summary>
    Public Sub GetDevices()
        Dim objFenbenexWebService As New com.fenbenex.updater.ProductUpdater
        Dim dbRow As DataRow
        Try
            'Set Fenbenex Proxy Server
            If g_sProxyAddress <> "" Then
                Dim sProxy As String
                If g_sProxyPort = "" Then
                    sProxy = g_sProxyAddress
                Else
                    sProxy = g_sProxyAddress & ":" & g_sProxyPort
                End If
                Dim wbProxy = New Net.WebProxy(sProxy, g_bByPassLocal)
                If g_bUserPassRequired Then
                    Dim cred As New System.Net.NetworkCredential(g_sProxyUser, g_sProxyPassword)
                    wbProxy.Credentials = cred
                End If
                objFenbenexWebService.Proxy = wbProxy
            End If
            Dim sCompanyName As String = SQL_Str(txtCompany.Text)
            Dim dsDevice As DataSet = objFenbenexWebService.GetDevices(sCompanyName, txtContract.Text)
            ' An empty result leaves the existing local rows untouched instead of clearing them.
            If dsDevice.Tables(0).Rows.Count = 0 Then
                Exit Sub
            End If
            ' All rows are deleted before the inserts, so after a successful run the table holds
            ' only the service's current list.
            SQLControl.ExecuteSQLwDBODBC("delete devices ", "FENBENEX")
            For Each dbRow In dsDevice.Tables(0).Rows
                ' Names and IDs have their single quotes doubled before being inlined.
                ' LanguageCode is left unset by this insert.
                SQLControl.ExecuteSQLwDBODBC("insert into devices(DeviceName,DeviceID) values('" & dbRow("DeviceName").ToString.Replace("'", "''") & "', " & "'" & dbRow("DeviceID").ToString.Replace("'", "''") & "')", "FENBENEX")
            Next
        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name + " - " + ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim strRtnVal As String = ""
            ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " + Me.GetType().Name + " " + "Method: " + System.Reflection.MethodInfo.GetCurrentMethod.ToString + vbCrLf + "Error: " + ex.Message + vbCrLf + "Stack Trace: " + ex.StackTrace.ToString, strRtnVal, Me.ProductVersion)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the history rows for one contract from the current contents of the gvFiles grid. On
    ''' success the result stays at its default of 0; -1 is returned only after a caught exception.
    ''' </summary>
    Private Function UpdateHistory(ByVal vContract As String, ByRef sRtnErr As String) As Short
        Dim sSQL As String = ""
        Dim sFSize As String = ""
        Dim sFName As String = ""
        Dim sVersion As String = ""
        Dim sFDate As String = ""
        Dim sFDesc As String = ""
        Dim sFVer As String = ""
        Dim dRunDate As DateTime = Now

        Try
            ' The history table is ensured first, so the delete below cannot fail just because the
            ' table is missing.
            SQLControl.CreateHistDB("FENBENEX")
            sSQL = "Delete from wsHistUpdater "
            sSQL = sSQL & "where contract = '" & vContract.Replace("'", "''") & "'"
            ' An empty string from ExecuteSQLwDBODBC counts as success. If the delete returns
            ' text, no rows are inserted.
            If SQLControl.ExecuteSQLwDBODBC(sSQL, "FENBENEX") = "" Then
                For x As Integer = 0 To gvFiles.RowCount - 1
                    ' Each cell is trimmed and then cut to the column's width: a 75-character
                    ' description keeps its first 60 characters, and a date keeps 10.
                    sFName = Strings.Left(Strings.Trim(gvFiles.GetRowCellValue(x, "itemcode").ToString), 100)
                    sFSize = Strings.Left(Strings.Trim(gvFiles.GetRowCellValue(x, "size").ToString), 12)
                    sVersion = Strings.Left(Strings.Trim(gvFiles.GetRowCellValue(x, "ver").ToString), 12)
                    sFDate = Strings.Left(Strings.Trim(gvFiles.GetRowCellValue(x, "date").ToString), 10)
                    sFDesc = Strings.Left(Strings.Trim(gvFiles.GetRowCellValue(x, "description").ToString), 60)
                    sFVer = Strings.Left(Strings.Trim(gvFiles.GetRowCellValue(x, "vers").ToString), 12)

                    sSQL = "Insert into wsHistUpdater "
                    ' The grid's "ver" value goes to FStatus and its "vers" value to FVersion.
                    ' FDone gets the run date converted to text by string concatenation, which
                    ' follows the current culture.
                    sSQL = sSQL & " (contract,FName,FSize,FStatus,FDate,FDesc,FVersion,FDone ) values('" & vContract.Replace("'", "''") & "','" & sFName.Replace("'", "''") & "','" & sFSize.Replace("'", "''") & "','" & sVersion.Replace("'", "''") & "','" & sFDate.Replace("'", "''") & "','" & sFDesc.Replace("'", "''") & "','" & sFVer.Replace("'", "''") & "','" & dRunDate.Date & "')"
                    ' The first insert that returns text stops the loop, and rows already inserted
                    ' stay in the table.
                    If SQLControl.ExecuteSQLwDBODBC(sSQL, "FENBENEX") <> "" Then
                        Exit For
                    End If
                Next
            End If

        Catch ex As Exception
            UpdateHistory = -1
            sRtnErr = ex.Message & vbCrLf & vbCrLf & ex.StackTrace

        End Try

    End Function
    Private Sub GetProgressionRoot()

    End Sub

    Public Sub CreateLicenseDBInitialize()
        Try
            ' Creates the module license table only when the count check returns "0"; an existing
            ' table and its rows are left alone.
            If SQLControl.GetOneValuewDBODBC("select count(1) from sys.objects where schema_name = 'FENBENEX' and object_name = 'WISYSLICENSE'", "") = "0" Then
                SQLControl.ExecuteSQLwDBODBC("CREATE COLUMN TABLE ""FENBENEX"".""WISYSLICENSE""(""MODULE"" CHAR(255) NOT NULL,""CONTRACT"" VARCHAR(60),""ITEMCODE"" VARCHAR(120),""ITEMDESCRIPTION"" VARCHAR(120),""QUANTITY"" INT,""LICENSETYPE"" TINYINT) UNLOAD PRIORITY 5 AUTO MERGE ", "")
            End If
        Catch ex As Exception
            ' Unlike the other handlers, this message box has no owner form and uses a fixed
            ' caption.
            XtraMessageBox.Show(System.Reflection.MethodInfo.GetCurrentMethod.Name + " - " + ex.Message, "FenbeNex Product Updater", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim strRtnVal As String = ""
            ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " + Me.GetType().Name + " " + "Method: " + System.Reflection.MethodInfo.GetCurrentMethod.ToString + vbCrLf + "Error: " + ex.Message + vbCrLf + "Stack Trace: " + ex.StackTrace.ToString, strRtnVal, Me.ProductVersion)
        End Try
    End Sub
    Public Sub CreateLicenseDBNew()
        Dim bDelete As Boolean = False
        Try
            ' Table existence is tested by whether the name lookup returns any text, rather than
            ' by a count.
            If SQLControl.GetOneValuewDBODBC("select object_name from sys.objects where schema_name = 'FENBENEX' and object_name = 'WISYSLICENSE'", "") <> "" Then
                ' All six expected columns must be found. If only five match, for example, the
                ' count is "5", so the table is dropped and bDelete is set.
                If SQLControl.GetOneValuewDBODBC("select count(*) from sys.columns where (column_name = 'contract' or column_name = 'Module' or column_name = 'ItemCode' " & _
                                                "or column_name = 'ItemDescription' or column_name = 'Quantity' or column_name = 'LicenseType') and table_name = 'WISYSLICENSE'", "FENBENEX") = "6" Then
                    ' With a matching layout, only the rows are cleared and the table is kept.
                    SQLControl.ExecuteSQLwDBODBC("Delete from wisyslicense ", "FENBENEX")
                Else
                    bDelete = True
                    SQLControl.ExecuteSQLwDBODBC("drop table wisyslicense", "FENBENEX")
                End If
            Else
                bDelete = True
            End If
            ' bDelete is set both when the table was dropped and when it never existed, and in
            ' either case the create statement below runs.
            If bDelete Then
                ' The create gives Quantity and LicenseType a default of 0, and Module and
                ' LicenseType are NOT NULL.
                SQLControl.ExecuteSQLwDBODBC("CREATE TABLE dbo.FenbeNexLicense ([Module] char(255) not null," & _
                                         "[Contract] [varchar](60) NULL," & _
                                         "[ItemCode] [varchar](120) NULL," & _
                                         "[ItemDescription] [varchar](120) NULL," & _
                                         "[Quantity] [int] NULL CONSTRAINT LIC_QTY DEFAULT 0," & _
                                         "[LicenseType] [tinyint] Not NULL CONSTRAINT LIC_TYPE DEFAULT 0," & _
                                         ")", "FENBENEX")

            End If
        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name + " - " + ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim strRtnVal As String = ""
            ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " + Me.GetType().Name + " " + "Method: " + System.Reflection.MethodInfo.GetCurrentMethod.ToString + vbCrLf + "Error: " + ex.Message + vbCrLf + "Stack Trace: " + ex.StackTrace.ToString, strRtnVal, Me.ProductVersion)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when an exception is caught or the batch table returns error text. On success the unassigned result stays False.
    ''' </summary>
    Private Function UpdateCurrBatch(ByVal vAssortment As String, ByVal vVer As String, ByVal vBatch As String, ByVal vDate As String, ByVal vInstall As String, _
                                     ByRef sRtnErr As String) As Boolean
        Dim sVer, sAssortment, sBatch, sDate, sInstall As String

        ' The inputs are trimmed before being handed on; UpdateBatchTable trims them again, so the
        ' extra pass is harmless.
        sAssortment = vAssortment.Trim
        sVer = vVer.Trim
        sBatch = vBatch.Trim
        sDate = vDate.Trim
        sInstall = vInstall.Trim
        Try
            Dim sBatchErr As String = UpdateBatchTable(sAssortment, sVer, sBatch, sDate, sInstall, "FENBENEX")
            ' Any non-empty text returned from the batch write is treated as a failure and copied
            ' to sRtnErr.
            If sBatchErr <> "" Then
                UpdateCurrBatch = True
                sRtnErr = sBatchErr
            End If
        Catch ex As Exception
            UpdateCurrBatch = True
            sRtnErr = ex.Message & vbCrLf & vbCrLf & ex.StackTrace

        End Try
    End Function
    ''' <summary>
    ''' Same as UpdateCurrBatch, but writes to the database named by vDB instead of FENBENEX.
    ''' </summary>
    Private Function UpdateCurrBatchDb(ByVal vAssortment As String, ByVal vVer As String, ByVal vBatch As String, ByVal vDate As String, ByVal vInstall As String, ByVal vDB As String, _
                                       ByRef sRtnErr As String) As Boolean
        Dim sVer, sAssortment, sBatch, sDate, sInstall As String

        sAssortment = vAssortment.Trim
        sVer = vVer.Trim
        sBatch = vBatch.Trim
        sDate = vDate.Trim
        sInstall = vInstall.Trim
        Try
            ' The text returned by UpdateBatchTable is not read here, so sRtnErr is filled only by
            ' an exception caught below.
            UpdateBatchTable(sAssortment, sVer, sBatch, sDate, sInstall, vDB)

        Catch ex As Exception
            ' False is returned both here and on the normal path, so callers can tell the outcomes
            ' apart only by checking sRtnErr.
            UpdateCurrBatchDb = False
            sRtnErr = ex.Message & vbCrLf & vbCrLf & ex.StackTrace
        End Try
    End Function

    ''' <summary>
    ''' Writes one "Update" history row keyed by the assortment and returns the insert's error text,
    ''' or "" when nothing was run or the write succeeded.
    ''' </summary>
    Private Function UpdateBatchTable(ByVal vAssortment As String, ByVal vVer As String, ByVal vBatch As String, ByVal vDate As String, ByVal vInstall As String, _
                                      ByVal vDB As String) As String
        Dim sRtnErr, sVer, sAssortment, sBatch, sDate, sInstall As String

        sAssortment = vAssortment.Trim
        sVer = vVer.Trim
        sBatch = vBatch.Trim
        sDate = vDate.Trim
        sInstall = vInstall.Trim
        sRtnErr = ""
        Try
            ' Only releases "3.0", "3.0c" and "3.0d" write anything. Any other release text
            ' returns "" without touching the database.
            Select Case txtRelease.Text.Trim
                Case "3.0", "3.0c", "3.0d"
                    Dim sSQL As String = ""
                    sSQL = "Delete from wsHistUpdater "
                    sSQL = sSQL & "where contract = '" & sAssortment.Replace("'", "''") & "'"
                    ' If the delete returns error text, the insert is skipped and "" is returned.
                    If SQLControl.ExecuteSQLwDBODBC(sSQL, vDB) = "" Then
                        sSQL = "Insert into wsHistUpdater "
                        ' Column mapping: contract=assortment, FStatus and FDate='Update',
                        ' FSize=batch, FName=date, FDesc=install, FVersion=ver, FDone=''. For
                        ' example, batch "12" and ver "3.0d" land in FSize and FVersion.
                        sSQL = sSQL & " (contract,FStatus,FSize,FName,FDate,FDesc,FVersion,FDone ) values('" & sAssortment.Replace("'", "''") & "','Update','" & sBatch.Replace("'", "''") & "','" & sDate.Replace("'", "''") & "','Update','" & sInstall.Replace("'", "''") & "','" & sVer.Replace("'", "''") & "','')"
                        sRtnErr = SQLControl.ExecuteSQLwDBODBC(sSQL, vDB)
                    End If
            End Select

            Return sRtnErr

        Catch ex As Exception
            ' After an exception the message is shown and reported, and the function ends without
            ' assigning a return value.
            Dim strRtnVal As String = ""
            XtraMessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name + " - " + ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " + Me.GetType().Name + " " + "Method: " + System.Reflection.MethodInfo.GetCurrentMethod.ToString + vbCrLf + "Error: " + ex.Message + vbCrLf + "Stack Trace: " + ex.StackTrace.ToString, strRtnVal, Me.ProductVersion)
        End Try
    End Function
    ''' <summary>
    ''' Adds one row to the module license table. A null or blank module name does nothing.
    ''' </summary>
    Public Sub InsertModule(ByVal sModule As String, ByVal vContract As String, ByVal vItemCode As String, ByVal vDescripton As String, ByVal vQty As Integer, ByVal vLicenseType As Integer, _
                           ByVal vPurgeExisting As Boolean)
        Dim sNewModule As String = sModule
        Try
            If IsNothing(sModule) Then Exit Sub
            If sModule.Trim = "" Then Exit Sub
            ' When purging, existing rows whose module equals Encrypt(sModule) are deleted first,
            ' and the encrypted name is then stored. Without purging, the name is stored as given.
            If vPurgeExisting Then
                SQLControl.ExecuteSQLwDBODBC("delete from wisyslicense where module = '" & Encryption.Encrypt(sModule).Replace("'", "''") & "'", "FENBENEX")
                sNewModule = Encryption.Encrypt(sModule)
            End If
            ' A null contract, item code or description becomes an empty string before its quotes
            ' are doubled. Quantity and license type are inlined as numbers without quotes.
            SQLControl.ExecuteSQLwDBODBC("insert into wisyslicense(module,Contract,ItemCode,ItemDescription,Quantity,LicenseType) values('" & sNewModule.Replace("'", "''") & "','" & If(vContract, "").Replace("'", "''") & "','" & If(vItemCode, "").Replace("'", "''") & "','" & If(vDescripton, "").Replace("'", "''") & "'," & vQty & "," & vLicenseType & ")", "FENBENEX")

        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name + " - " + ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim strRtnVal As String = ""
            ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " + Me.GetType().Name + " " + "Method: " + System.Reflection.MethodInfo.GetCurrentMethod.ToString + vbCrLf + "Error: " + ex.Message + vbCrLf + "Stack Trace: " + ex.StackTrace.ToString, strRtnVal, Me.ProductVersion)
        End Try
    End Sub

End Class
