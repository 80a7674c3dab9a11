' Partial code for the main updater form: it turns downloaded update rows into grid rows and
' file-creation rows, asks about desktop shortcuts, and persists user settings. It also writes
' datasets to XML, copies updater executables, patches drive letters inside binary attachments and
' checks or creates a server table. AddRowToList and AddShortcutToList both build a display row
' and copy a source row's metadata; AddRowToList hands the copy to AddRowToTable, which appends it
' to a caller-supplied dataset. Shared form state includes pBol_DeskTopNoPrompt, which
' AddRowToList reads and SetDeskTopNoPrompt writes, and bSQL, which AddRowToList sets. Most
' methods catch their own exceptions, show a message box, report the error through
' DLLRegister.ReportError and return quietly.
Imports DevExpress.XtraEditors
Imports Fenbenex


Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm


    ''' <summary>
    ''' Builds one row in the first table of dsShortcuts. The row holds both the display columns
    ''' (icon, size text, date, status) and the metadata copied from vrow, so shortcut entries need
    ''' no second dataset. vIsShortCut, vCount and vdsCreateFiles are not read here.
    ''' </summary>
    Public Sub AddShortcutToList(ByRef vrow As DataRow, ByVal vItemVer As String, ByVal vIsShortCut As Boolean,
                   ByRef pInt_LineCnt As Integer, ByRef vCount As Integer, ByRef vdsCreateFiles As DataSet)

        Dim dLongSize As Double
        Dim sSize As String
        Dim dr As DataRow
        Dim iPosSpace As Integer = 0
        Try
            dr = dsShortcuts.Tables(0).NewRow

            ' The "attachment" column holds the byte count as a value CDbl can convert. A null or
            ' non-numeric value throws and ends up in the Catch, so no row is added.
            dLongSize = CDbl(vrow.Item("attachment"))

            ' Uses decimal units of 1000, rounded to two places. For example, 999 gives "999 B",
            ' 1536 gives 1536/1000 = 1.536, shown as "1.54 KB", and 2500000 gives "2.5 MB".
            If dLongSize < 1000 Then
                sSize = dLongSize & " B"
            ElseIf dLongSize >= 1000 And dLongSize < 1000000 Then
                sSize = Math.Round(dLongSize / 1000, 2).ToString & " KB"
            Else
                sSize = Math.Round(dLongSize / 1000000, 2).ToString & " MB"
            End If

            dr.Item("icon") = ImageList1.Images(2)
            dr.Item("itemcode") = vrow.Item("item").ToString
            dr.Item("size") = sSize
            dr.Item("ver") = vItemVer

            ' pInt_LineCnt is ByRef and records the last checkpoint reached. If the caller sees 7
            ' after a failure, the date extraction below threw.
            pInt_LineCnt = 7
            iPosSpace = 0
            ' Keeps the text before the first space, which is the date part when the value is
            ' stored as date then time. If there is no space, InStr returns 0 and Mid gets a
            ' length of -1, which throws.
            iPosSpace = InStr(vrow.Item("attachmentdatetime"), " ", CompareMethod.Text)
            dr.Item("date") = Mid(vrow.Item("attachmentdatetime"), 1, iPosSpace - 1)
            pInt_LineCnt = 8

            pInt_LineCnt = 9


            dr.Item("description") = vrow("description")
            dr.Item("status") = 0
            dr.Item("vers") = vrow("version")
            dr.Item("bytesize") = dLongSize.ToString
            dr.Item("isSet") = "FALSE"

            ' Each source field is copied with an empty-string check. Item is trimmed before it is
            ' compared and stored.
            dr.Item("item") = IIf(Trim(vrow("item").ToString) = "", "", Trim(vrow("item")))
            dr.Item("register") = IIf(vrow("register") = "", "", vrow("register"))
            dr.Item("targetdir") = IIf(vrow("targetdir") = "", "", vrow("targetdir"))
            dr.Item("filetype") = IIf(vrow("filetype") = "", "", vrow("filetype"))
            dr.Item("filelocation") = IIf(vrow("filelocation") = "", "", vrow("filelocation"))
            dr.Item("productrelease") = IIf(vrow("productrelease") = "", "", vrow("productrelease"))
            dr.Item("contract") = IIf(vrow("contract") = "", "", vrow("contract"))
            dr.Item("attachmentdatetime") = IIf(vrow("attachmentdatetime") = "", "", vrow("attachmentdatetime"))
            dr.Item("version") = IIf(vrow("version") = "", "", vrow("version"))
            dr.Item("itemver") = vrow("itemver")
            dr.Item("targetdirprogression") = IIf(vrow("targetdirprogression") = "", "", vrow("targetdirprogression"))
            dsShortcuts.Tables(0).Rows.Add(dr)
        Catch ex As Exception
            ' Standard handler used throughout the file: it shows the method name and message,
            ' then sends class, method, message and stack trace to DLLRegister.ReportError along
            ' with the company, contract and release text boxes.
            XtraMessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sReturn As String = "" 'Save this in the logs table with following values if possible
            DLLRegister.ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text,
                                    "Class: " & Me.GetType().Name & " Method: " & System.Reflection.MethodInfo.GetCurrentMethod.ToString() & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString(), sReturn, Me.ProductVersion)
            Exit Sub
        End Try

    End Sub


    ''' <summary>
    ''' Adds a display row to dsFilesToUpdate, flags bSQL for file types that go to the database,
    ''' and then copies the source row into vdsCreateFiles through AddRowToTable. The display row is
    ''' committed before the copy, so a failure inside AddRowToTable, which it handles itself, still
    ''' leaves the grid row in place.
    ''' </summary>
    Public Sub AddRowToList(ByRef vrow As DataRow, ByVal vItemVer As String, ByVal vIsShortCut As Boolean,
                    ByRef pInt_LineCnt As Integer, ByRef vCount As Integer, ByRef vdsCreateFiles As DataSet)

        Dim dLongSize As Double
        Dim sSize As String
        Dim dr As DataRow
        Dim iPosSpace As Integer = 0
        Try
            ' When a desktop shortcut is offered but prompting is turned off, no row is added.
            ' vCount is decremented so the caller's running count matches the rows actually
            ' listed.
            If vIsShortCut = True Then
                If pBol_DeskTopNoPrompt = True Then
                    vCount -= 1
                    Exit Sub
                End If
            End If

            dr = dsFilesToUpdate.Tables(0).NewRow

            dLongSize = CDbl(vrow.Item("attachment"))

            If dLongSize < 1000 Then
                sSize = dLongSize & " B"
            ElseIf dLongSize >= 1000 And dLongSize < 1000000 Then
                sSize = Math.Round(dLongSize / 1000, 2).ToString & " KB"
            Else
                sSize = Math.Round(dLongSize / 1000000, 2).ToString & " MB"
            End If

            dr.Item("icon") = ImageList1.Images(2)
            dr.Item("itemcode") = vrow.Item("item").ToString
            dr.Item("size") = sSize
            dr.Item("ver") = vItemVer

            pInt_LineCnt = 7
            iPosSpace = 0
            iPosSpace = InStr(vrow.Item("attachmentdatetime"), " ", CompareMethod.Text)
            ' The same date extraction as in AddShortcutToList: no space in the value means a
            ' negative Mid length and a jump to the Catch.
            dr.Item("date") = Mid(vrow.Item("attachmentdatetime"), 1, iPosSpace - 1)
            pInt_LineCnt = 8

            pInt_LineCnt = 9


            dr.Item("description") = vrow("description")
            dr.Item("status") = 0
            dr.Item("vers") = vrow("version")
            dr.Item("bytesize") = dLongSize.ToString
            dr.Item("isSet") = "FALSE"

            dsFilesToUpdate.Tables(0).Rows.Add(dr)


            ' Compares the file type as text against the codes "2", "10", "17", "20" and "21".
            ' bSQL is only ever set to True here and never cleared, so one matching row keeps it
            ' True for later rows.
            Dim vFile = vrow("filetype")
            If vFile = "2" OrElse vFile = "10" OrElse vFile = "17" OrElse vFile = "20" OrElse vFile = "21" Then ''is a file to go into the database
                bSQL = True
            End If

            AddRowToTable(vrow, vdsCreateFiles)
        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sReturn As String = "" 'Save this in the logs table with following values if possible
            DLLRegister.ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text,
                                    "Class: " & Me.GetType().Name & " Method: " & System.Reflection.MethodInfo.GetCurrentMethod.ToString() & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString(), sReturn, Me.ProductVersion)
            Exit Sub
        End Try

    End Sub


    ''' <summary>
    ''' Appends a copy of vrow's metadata to the first table of vDS. Item and itemcode are trimmed.
    ''' The source row must have every column named here, including "itemcode"; a missing column
    ''' throws, and no row is added.
    ''' </summary>
    Public Sub AddRowToTable(vrow As DataRow, ByRef vDS As DataSet)
        Try
            Dim dr As DataRow
            dr = vDS.Tables(0).NewRow

            'New Columns
            dr.Item("item") = IIf(Trim(vrow("item").ToString) = "", "", Trim(vrow("item")))
            dr.Item("register") = IIf(vrow("register") = "", "", vrow("register"))
            dr.Item("targetdir") = IIf(vrow("targetdir") = "", "", vrow("targetdir"))
            dr.Item("filetype") = IIf(vrow("filetype") = "", "", vrow("filetype"))
            dr.Item("filelocation") = IIf(vrow("filelocation") = "", "", vrow("filelocation"))
            dr.Item("productrelease") = IIf(vrow("productrelease") = "", "", vrow("productrelease"))
            dr.Item("contract") = IIf(vrow("contract") = "", "", vrow("contract"))
            dr.Item("targetdir") = IIf(vrow("targetdir") = "", "", vrow("targetdir"))
            dr.Item("attachmentdatetime") = IIf(vrow("attachmentdatetime") = "", "", vrow("attachmentdatetime"))
            dr.Item("version") = IIf(vrow("version") = "", "", vrow("version"))
            dr.Item("description") = IIf(vrow("description") = "", "", vrow("description"))
            dr.Item("targetdirprogression") = IIf(vrow("targetdirprogression") = "", "", vrow("targetdirprogression"))
            dr.Item("itemcode") = IIf(Trim(vrow("itemcode").ToString) = "", "", Trim(vrow("itemcode")))
            vDS.Tables(0).Rows.Add(dr)

        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sReturn As String = "" 'Save this in the logs table with following values if possible
            DLLRegister.ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text,
                                    "Class: " & Me.GetType().Name & " Method: " & System.Reflection.MethodInfo.GetCurrentMethod.ToString() & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString(), sReturn, Me.ProductVersion)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Shows the shortcut prompt for one item and returns whether to create it. "No to All" and
    ''' "Yes to All" also call SetDeskTopNoPrompt, so later items in AddRowToList are skipped
    ''' without a prompt. Any other dialog result, such as closing the window, returns False.
    ''' </summary>
    Private Function GetDeskTopOk(vItem As String, vItemDesc As String) As Boolean
        Try
            Dim bReturn As Boolean = False

            Using oShortCut As New frmDesktopShortcut()
                ' Drops the last four characters for display; for example, "App.exe" shows as
                ' "App". A name shorter than four characters gives Mid a negative length, which
                ' throws and returns False through the Catch.
                oShortCut.lblItem.Text = Mid(vItem, 1, Len(vItem) - 4)
                oShortCut.lblItemDesc.Text = vItemDesc

                Select Case oShortCut.ShowDialog()
                    Case DialogResult.Abort ' No to All
                        SetDeskTopNoPrompt(True)
                        bReturn = False
                    Case DialogResult.OK ' Yes
                        bReturn = True
                    Case DialogResult.Yes ' Yes to All
                        SetDeskTopNoPrompt(True)
                        bReturn = True
                End Select
            End Using

            Return bReturn

        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sReturn As String = "" 'Save this in the logs table with following values if possible
            DLLRegister.ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text,
                                    "Class: " & Me.GetType().Name & " Method: " & System.Reflection.MethodInfo.GetCurrentMethod.ToString() & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString(), sReturn, Me.ProductVersion)
            Exit Function
        End Try
    End Function


    ''' <summary>
    ''' Stores the current check state of MnuNoPrompt, not the argument, in pBol_DeskTopNoPrompt and
    ''' saves it as the "DeskTopNoPrompt" main setting.
    ''' </summary>
    Private Sub SetDeskTopNoPrompt(vChecked As Boolean)

        pBol_DeskTopNoPrompt = MnuNoPrompt.Checked
        DLLRegister.SetMainSetting("DeskTopNoPrompt", pBol_DeskTopNoPrompt)
    End Sub

    ''' <summary>
    ''' Copies the checkbox into the shared DLLRegister.bNonAccelerated flag, saves it, and hides
    ''' the grid's second column (index 1) while non-accelerated mode is on.
    ''' </summary>
    Private Sub SetNoAcceleration()
        DLLRegister.bNonAccelerated = chkNoAcceleration.Checked
        DLLRegister.SetMainSetting("NoAcceleration", DLLRegister.bNonAccelerated)
        Dim vcol = gvFiles.Columns(1)
        vcol.Visible = Not DLLRegister.bNonAccelerated
    End Sub

    ''' <summary>
    ''' Saves the current pBol_ValidateGac value under "UpdValidateGac". The field must already hold
    ''' the wanted value before this is called.
    ''' </summary>
    Private Sub SetNoValidateGAC(vChecked As Boolean)
        DLLRegister.SetMainSetting("UpdValidateGac", pBol_ValidateGac)
    End Sub

    ''' <summary>
    ''' Writes the dataset to vDirName\vFileName, creating the folder and replacing any existing
    ''' file. It returns "" on success or "path &gt;message" on failure. vDirName should not end
    ''' with a backslash, since one is added.
    ''' </summary>
    Private Function SavetoXml(ByVal vDirName As String, ByVal vFileName As String, ByRef vAttachments As DataSet) As String
        Dim sFileName As String
        sFileName = vDirName + "\" + vFileName
        Try
            If IO.Directory.Exists(vDirName) = False Then IO.Directory.CreateDirectory(vDirName)
            If IO.File.Exists(sFileName) = True Then IO.File.Delete(sFileName)
            ' DataSetName becomes the XML root element name in the written file.
            vAttachments.DataSetName = "WSUpdater"
            vAttachments.WriteXml(sFileName)
            vAttachments.Tables(0).Namespace = "UpdateTable"
            ' The caller's dataset is disposed after a successful write, so it must not be used
            ' afterwards. On failure it is not disposed.
            vAttachments.Dispose()
            Return ""
        Catch ex As Exception
            Return sFileName & " >" & ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Copies three files from the process's current working directory, not necessarily the
    ''' executable's folder, into vCopyTo. vCopyTo should have no trailing backslash, because each
    ''' name starts with one.
    ''' </summary>
    Function CopyProdUpdaterFiles(vCopyTo As String) As Boolean
        Try
            Dim sFile = "\ralvaRixRenew.exe"
            ' Pass 0 copies ralvaRixRenew.exe, pass 1 ADODB.dll and pass 2 RalvaRix.exe.
            For X = 0 To 2
                Select Case X
                    Case 1
                        sFile = "\ADODB.dll"
                    Case 2
                        sFile = "\RalvaRix.exe"
                End Select
                If IO.File.Exists(vCopyTo + sFile) = True Then IO.File.Delete(vCopyTo + sFile)
                ' Any existing target is deleted first, because File.Copy without overwrite throws
                ' if the file exists. A failure stops the loop, leaves files already copied in
                ' place, and returns False.
                IO.File.Copy(System.Environment.CurrentDirectory & sFile, vCopyTo + sFile)
            Next
            Return True
        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sReturn As String = "" 'Save this in the logs table with following values if possible
            DLLRegister.ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text,
                                    "Class: " & Me.GetType().Name & " Method: " & System.Reflection.MethodInfo.GetCurrentMethod.ToString() & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString(), sReturn, Me.ProductVersion)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Scans the byte array in place and rewrites drive letter C in front of each colon to the
    ''' first character of vTestDrive. It returns 0 on success, or -1 with the message and stack
    ''' trace in sRtnErr. An empty array skips the loop, because GetUpperBound gives -1.
    ''' </summary>
    Private Function SetDriveToAttachment(ByVal vTestDrive As String, ByRef vAttachment As Byte(), ByRef sRtnErr As String) As Short
        Dim x As Long = 0
        Try

            SetDriveToAttachment = 0
            For x = 0 To vAttachment.GetUpperBound(0)
                ' Checks x first so the lookback never indexes below 0. The match is on an
                ' uppercase "C" only.
                If vAttachment(x) = Asc(":") Then
                    If x >= 1 AndAlso vAttachment(x - 1) = Asc("C") Then
                        vAttachment(x - 1) = Asc(GetChar(vTestDrive, 1))
                    ElseIf x >= 2 AndAlso vAttachment(x - 2) = Asc("C") Then
                        vAttachment(x - 2) = Asc(GetChar(vTestDrive, 1))
                    End If
                End If
            Next
        Catch ex As Exception
            ' An empty vTestDrive makes GetChar throw, which also lands here.
            SetDriveToAttachment = -1
            sRtnErr = ex.Message + vbNewLine + vbNewLine + ex.StackTrace
            Exit Function
        End Try
    End Function
    ''' <summary>
    ''' Creates the FENBENEX.WSPRODUCTUPDATER column table only when a catalog lookup finds no
    ''' object with that schema and name.
    ''' </summary>
    Public Sub CreateProdUpdDB()
        Try
            Dim sCount As String
            sCount = SQLControl.GetOneValuewDBODBC("select count(1) from sys.objects where schema_name = 'FENBENEX' and object_name = 'WSPRODUCTUPDATER'", "")

            ' The count comes back as text, so any value other than "0", including a count greater
            ' than 1, means the table exists and nothing is created.
            If sCount <> "0" Then Exit Sub

            SQLControl.ExecuteSQLwDBODBC("CREATE COLUMN TABLE FENBENEX.WSPRODUCTUPDATER(ITEMCODE VARCHAR(100),FILEVERSION Char(35),ATTACHMENT BLOB,REGISTER Char(1),TARGETDIR Char(100),CONTRACT Char(20),RELEASE Char(10),FILETYPE Char(1),WEBSERVICE Char(5)) UNLOAD PRIORITY 5 AUTO MERGE", "", "Fenbenex Product Updater")
        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sReturn As String = "" 'Save this in the logs table with following values if possible
            DLLRegister.ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text,
                                    "Class: " & Me.GetType().Name & " Method: " & System.Reflection.MethodInfo.GetCurrentMethod.ToString() & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString(), sReturn, Me.ProductVersion)
            Exit Sub
        End Try
    End Sub


    ''' <summary>
    ''' Writes one chunk of a BLOB column through a text pointer that the caller already obtained.
    ''' The caller calls it once per chunk, with offset advancing by the length of each chunk. The
    ''' innerBuffer, sItem and sContract values do not affect the command.
    ''' </summary>
    Public Sub FileToBlob(ByVal cn As SqlClient.SqlConnection, ByVal pointer As Byte(),
                         ByVal attachment As Byte(), ByVal offset As Integer, ByVal buffersize As Integer, sItem As String, sContract As String)
        Dim innerBuffer(buffersize) As Byte
        Try
            'Create an UPDATETEXT command to stream the BLOB into
            Dim updateText As String = String.Format("UPDATETEXT {0}.{1} @pointer @offset 0 @bytes", "wsproductupdater", "attachment")
            Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand(updateText, cn)
            cmd.Parameters.AddWithValue("@pointer", pointer)
            Dim offsetParam As SqlClient.SqlParameter = cmd.Parameters.Add("@offset", SqlDbType.Int)
            Dim bytesParam As SqlClient.SqlParameter = cmd.Parameters.Add("@bytes", SqlDbType.Image)
            ' Offset is counted in bytes from the start of the column value. The whole attachment
            ' array is sent as the chunk, whatever buffersize is.
            offsetParam.Value = offset
            bytesParam.Value = attachment
            'Execute the UPDATETEXT command
            cmd.ExecuteNonQuery()

        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sReturn As String = "" 'Save this in the logs table with following values if possible
            DLLRegister.ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text,
                                    "Class: " & Me.GetType().Name & " Method: " & System.Reflection.MethodInfo.GetCurrentMethod.ToString() & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString(), sReturn, Me.ProductVersion)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Builds a web virtual directory that points at the wswisyspost folder on the given drive. It
    ''' returns clsIIS.Create's result, or False on any exception.
    ''' </summary>
    Public Function CreateVirtualDir(ByVal vDrive As String) As Boolean
        Dim oIIS As New clsIIS
        Try
            ' vDrive must end with a backslash; for example, "C:\" gives
            ' "C:\inetpub\wwwroot\wswisyspost".
            oIIS.PhysicalDirectoryName = vDrive + "inetpub\wwwroot\wswisyspost"
            oIIS.VirtualDirectoryName = "wsFenbeNexPost"
            Return oIIS.Create
        Catch ex As Exception
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Runs frmChooseCompany's company loading and returns its selection through vInput and its
    ''' table through dtCompanies.
    ''' </summary>
    Public Function LoadCompanies(sMacVersion As String, ByVal vVisible As Boolean, ByRef vInput As Array, ByRef dtCompanies As DataTable, bFenbeNexSecurity As Boolean) As Integer
        Dim oFrmX As New frmChooseCompany
        Try

            ' In security mode the header panel is hidden and the title is changed. Otherwise the
            ' dialog keeps its default layout.
            If bFenbeNexSecurity Then
                oFrmX.pnHeader.Visible = False
                oFrmX.Text = "Select Companies to Update Security"
            End If

            vInput = oFrmX.LoadCompanies(sMacVersion, vVisible, txtContract.Text.Trim, pBol_CompanyDB)

            dtCompanies = oFrmX.dtCompanies
            Return 0
        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sReturn As String = "" 'Save this in the logs table with following values if possible
            DLLRegister.ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text,
                                    "Class: " & Me.GetType().Name & " Method: " & System.Reflection.MethodInfo.GetCurrentMethod.ToString() & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString(), sReturn, Me.ProductVersion)
            ' Exit Function returns Integer's default of 0, the same value as success. vInput and
            ' dtCompanies keep whatever they held before.
            Exit Function
        End Try

    End Function
    ''' <summary>
    ''' Reads the current update-batch record from wsHistUpdater. It returns True only when a
    ''' dataset with at least one table comes back, and leaves vDataTableResult untouched otherwise.
    ''' </summary>
    Private Function GetCurrentBatchFromServer(ByRef vDataTableResult As DataTable) As Boolean
        Dim bComplete As Boolean = False

        Dim dsGetHist As DataSet = Nothing
        Try
            ' The aliases map the history table's generic columns to batch fields: FVersion
            ' becomes CurrentVersion, FSize becomes CurrentBatch, and so on. The filter keeps only
            ' rows where FDate is "Update".
            dsGetHist = SQLControl.GetDataSetwDBODBC("SELECT Contract as AssortCode, FVersion as CurrentVersion, FSize as CurrentBatch, FName as CurrentBatchDate, FDesc as UpdateDate FROM wsHistUpdater WHERE FDate = 'Update'", "FENBENEX")

            If IsNothing(dsGetHist) = False AndAlso dsGetHist.Tables.Count > 0 Then
                vDataTableResult = dsGetHist.Tables(0)
                bComplete = True
            End If
        Catch ex As Exception
            ' Unlike the other handlers, this one only shows the message and does not call
            ' ReportError. It still returns False.
            XtraMessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        Return bComplete


    End Function

End Class
