Imports DevExpress.XtraEditors
Imports Fenbenex
Imports Fenbenex.AllSystem
Imports Fenbenex.Common
Imports Fenbenex.ImageCommon
Imports System.Windows.Forms
Imports System.IO
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports System.Data.SqlClient
Imports System.Web.Services.Protocols
Imports System.Net

Imports System.Reflection.MethodBase
Imports DevExpress.XtraDataLayout
Imports System.Reflection
Imports DevExpress.XtraBars

Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Loads the rows of an XML file into a DataTable, deletes every wsviewfields row, and
    ''' reinserts one row per XML row inside a single transaction. The connection and command are
    ''' late-bound objects built by the HANA helpers. The function returns -1 with sRtnErr set when
    ''' the delete or an insert fails. Otherwise it returns iErr, which is 0 unless the outer
    ''' handler caught an exception.
    ''' </summary>
    Public Function ImportViewFieldsXML(ByVal sImportFileName As String, ByRef sRtnErr As String) As Integer
        Dim sSQL As String = ""
        Dim dt As New DataTable
        Dim cmd, cn As Object
        Dim par As Object
        Dim row As System.Data.DataRow
        Dim iTermsId As Integer = 0
        Dim iIncludeInView As Short = 0
        Dim iErr As Integer
        Dim iFuncErr As Integer

        Try
            cmd = GetNewHANACommand(iFuncErr, sRtnErr)
            cn = GetNewHANAConnection(iFuncErr, sRtnErr)
            cn.ConnectionString = sHANAADOConnectionString
            cn.Open()

            cmd.Connection = cn
            ' Unqualified table names in the statements below depend on this schema switch, so it
            ' must run before the delete and the inserts.
            cmd.CommandText = "Set Schema FENBENEX"
            cmd.ExecuteNonQuery()

            ' The XML is read before the transaction starts, so a missing or malformed file ends
            ' in the outer handler before any row has been deleted.
            dt.ReadXml(sImportFileName)

            ' The delete and every insert share this transaction. The data is replaced only when
            ' the loop reaches the Commit call.
            cmd.Transaction = cn.BeginTransaction()
            sSQL = "Delete from wsviewfields"

            cmd.CommandText = sSQL
            Try
                cmd.ExecuteNonQuery()
            Catch exc As Exception
                sRtnErr = exc.Message
                ImportViewFieldsXML = -1
                Exit Function
            End Try

            ' Parameters are positional and must be added in the same order as the five question
            ' marks: Type, ColLength, FieldName, TermsID, includeinview.
            For Each row In dt.Rows
                sSQL = "insert into wsviewfields (Type,ColLength,FieldName,TermsID,includeinview) values (?,?,?,?,?)"

                cmd.CommandText = sSQL

                ' The same command is reused for every row, so the previous row's parameters are
                ' cleared before new ones are added.
                cmd.Parameters.Clear()
                par = GetNewHANAParameter(iFuncErr, sRtnErr)
                par.HanaDbType = GetHANADbType("VarChar", iFuncErr, sRtnErr)
                par.Value = row("Type").ToString()
                cmd.Parameters.Add(par)

                par = GetNewHANAParameter(iFuncErr, sRtnErr)
                par.HanaDbType = GetHANADbType("SmallInt", iFuncErr, sRtnErr)
                ' ColLength is passed as text and typed SmallInt, so the provider converts it. A
                ' value outside the SmallInt range fails that row's insert.
                par.Value = row("ColLength").ToString()
                cmd.Parameters.Add(par)

                par = GetNewHANAParameter(iFuncErr, sRtnErr)
                par.HanaDbType = GetHANADbType("VarChar", iFuncErr, sRtnErr)
                par.Value = row("FieldName").ToString()
                cmd.Parameters.Add(par)

                ' A blank or whitespace-only TermsID becomes 0. Any other text goes through an
                ' implicit string-to-Integer conversion, and a non-numeric value such as "abc"
                ' throws into the outer handler before commit.
                If row("TermsID").ToString.Trim = "" Then
                    iTermsId = 0
                Else
                    iTermsId = row("TermsID").ToString
                End If


                par = GetNewHANAParameter(iFuncErr, sRtnErr)
                par.HanaDbType = GetHANADbType("Integer", iFuncErr, sRtnErr)
                par.Value = iTermsId
                cmd.Parameters.Add(par)

                ' Only the exact strings "True" or "1" count as included. "true", "yes" or a blank
                ' value store 0.
                If row("includeinview").ToString = "True" Or row("includeinview").ToString = "1" Then
                    iIncludeInView = 1
                Else
                    iIncludeInView = 0
                End If
                par = GetNewHANAParameter(iFuncErr, sRtnErr)
                par.HanaDbType = GetHANADbType("TinyInt", iFuncErr, sRtnErr)
                par.Value = iIncludeInView
                cmd.Parameters.Add(par)

                Try
                    cmd.ExecuteNonQuery()
                Catch exc As Exception
                    sRtnErr = exc.Message
                    ImportViewFieldsXML = -1
                    Exit Function
                End Try
            Next
            ' Reached only when every row inserted without error.
            cmd.Transaction.Commit()
        Catch ex As Exception
            iErr = -1
            sRtnErr = ex.Message
        Finally
            ' Runs on every path, including the early Exit Function returns, so both objects are
            ' released however the method ends.
            If cmd IsNot Nothing Then cmd.Dispose()
            If cn IsNot Nothing Then cn.Dispose()
        End Try

        ImportViewFieldsXML = iErr

    End Function
    ''' <summary>
    ''' Runs the same UPDATE against each company database in m_aCompany. It sets Private to 1 on
    ''' layouts not named [default] or standard (compared in lower case) whose process type is not
    ''' UserForm. The confirmation box appears after the loop. An exception stops the loop at that
    ''' company and goes to ReportError, so the companies before it stay updated.
    ''' </summary>
    Private Sub CustomLayoutsMarkProtected()
        Dim sFields As String = String.Empty
        Dim sSQL As String = String.Empty
        Dim k As Integer = 0
        Dim sErr As String = String.Empty

        Try
            ' The join on wsProcess exists only to filter by process type. Layouts already private
            ' are left out by the Private = 0 condition.
            sSQL = "UPDATE wsLayout Set wsLayout.Private = 1 "
            sSQL = sSQL & "FROM wsLayout INNER JOIN wsProcess On wsLayout.ProcessID = wsPRocess.ProcessID "
            sSQL = sSQL & "WHERE LOWER(wsLayout.Name) Not In ('[default]','standard') "
            sSQL = sSQL & "AND wsProcess.TYPE <> 'UserForm' AND wsLayout.Private = 0 "
            For k = 0 To UBound(m_aCompany, 1)
                SQLControl.ExecuteSQLwDBODBC(sSQL, m_aCompany(k), "Fenbenex Product Updater")
            Next

            Call XtraMessageBox.Show(Me, "Successfully marked Custom Layout(s) as protected.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Catch ex As Exception
            ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sErr, Me.ProductVersion())
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when at least one company database holds a layout that
    ''' CustomLayoutsMarkProtected would mark private, using the same join and filters as a SELECT.
    ''' sDebugErrorPoint records how far the code got, and the error report includes it to locate a
    ''' failure.
    ''' </summary>
    Private Function CustomLayoutsDetectUnprotected() As Boolean
        Dim bReturnVal As Boolean = False
        Dim sFields As String = String.Empty
        Dim sSQL As String = String.Empty
        Dim ds As DataSet = Nothing
        Dim k As Integer = 0
        Dim sErr As String = String.Empty
        Dim sCo As String = String.Empty
        Dim sDebugErrorPoint As String = String.Empty
        Dim iTotalCo As Integer = -1
        Dim iRowCount As Integer = 0

        Try
            sDebugErrorPoint = "1"
            sSQL = "SELECT * FROM wsLayout INNER JOIN wsProcess ON wsLayout.ProcessID = wsProcess.ProcessID "
            sSQL &= " WHERE LOWER(wsLayout.Name) NOT IN ('[default]','standard') "
            sSQL &= " AND wsProcess.TYPE <> 'UserForm' AND wsLayout.Private = 0 "
            sDebugErrorPoint = "2"
            ' iTotalCo stays -1 when the first entry is Nothing, so the loop is skipped and the
            ' result is False.
            If Not IsNothing(m_aCompany(0)) Then
                iTotalCo = UBound(m_aCompany, 1)
            End If
            sDebugErrorPoint = "2.1"
            If iTotalCo >= 0 Then
                For k = 0 To iTotalCo
                    sDebugErrorPoint = "3"
                    sCo = m_aCompany(k).Trim
                    sDebugErrorPoint = "3.1"
                    ' Blank entries and the master database are skipped without querying.
                    If Not String.IsNullOrEmpty(sCo) Then
                        sDebugErrorPoint = "4"
                        If LCase(sCo) <> "master" Then
                            sDebugErrorPoint = "5"
                            ' The company name is used as the schema name in a catalog lookup,
                            ' with single quotes doubled. For example, O'Neil becomes 'O''Neil'.
                            ' The layout query runs only when that schema has a WSLAYOUT object.
                            iRowCount = SQLControl.GetOneValuewDBODBC("select count(1) from sys.objects where schema_name = '" & Replace(m_aCompany(k), "'", "''") & "' and object_name = 'WSLAYOUT'", "")
                            If iRowCount = 0 Then
                                bReturnVal = False
                            Else
                                ds = SQLControl.GetDataSetwDBODBC(sSQL, m_aCompany(k))
                                sDebugErrorPoint = "6"
                                If ds.Tables.Count > 0 Then
                                    sDebugErrorPoint = "7"
                                    ' One matching row in any company is enough to set the result.
                                    If ds.Tables(0).Rows.Count > 0 Then
                                        sDebugErrorPoint = "8"
                                        bReturnVal = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & "::" & System.Reflection.MethodBase.GetCurrentMethod.ToString & " ErrorPoint=" & sDebugErrorPoint & "Total Co.=" & iTotalCo.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sErr, Me.ProductVersion())
        End Try
        Return bReturnVal
    End Function


    ''' <summary>
    ''' Removes the wsProductUpdater row whose ItemCode equals the file name part of sFile. The
    ''' statement runs against the FENBENEX database. sRtnErr receives whatever ExecuteSQLwDBODBC
    ''' returns, and the function returns -1 only if an exception is thrown here.
    ''' </summary>
    Public Function DeleteFileFromDatabase(ByVal sFile As String, ByRef sRtnErr As String) As Short
        Dim sItemCode As String = String.Empty
        Dim iReturnValue As Short = 0
        Dim sSQL As String = String.Empty
        Dim x As Integer = 0

        Try
            x = sFile.LastIndexOf("\")
            ' Mid is 1-based, so x + 2 starts just after the last backslash. For "C:\a\b.dll", x
            ' is 4 and Mid starts at position 6, giving "b.dll". With no backslash, x is -1 and
            ' the whole string is kept.
            sItemCode = Mid(sFile, x + 2)
            sSQL = "DELETE FROM wsProductUpdater WHERE ItemCode = '" & Replace(sItemCode, "'", "''") & "'"
            sRtnErr = ExecuteSQLwDBODBC(sSQL, "FENBENEX", "Fenbenex Product Updater")
        Catch ex As Exception
            iReturnValue = -1
            sRtnErr = ex.Message & vbCrLf & vbCrLf & ex.StackTrace
        End Try

        Return iReturnValue
    End Function

    ''' <summary>
    ''' Deletes one file after GetFileType returns 0. A nonzero result shows a dialog, reports the
    ''' error and returns -1 without deleting. A missing file is not an error and returns 0.
    ''' </summary>
    Public Function DeleteFile(ByVal sFile As String, ByRef sRtnErr As String) As Short
        Dim iReturnValue As Short
        Dim iFileType As Short

        Try
            iFileType = GetFileType("15", sFile, "w", sMacVersion, "C:", sUser, pStr_WinDrive, sFile, False, False, sRtnErr)
            If iFileType <> 0 Then
                iReturnValue = -1
                Call XtraMessageBox.Show(Me, GetCurrentMethod.Name & " - " & sRtnErr, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & _
                           "Error: " & sRtnErr, sRtnErr, Me.ProductVersion())
                Return iReturnValue
            End If

            If File.Exists(sFile) Then
                File.Delete(sFile)
            End If
        Catch ex As Exception
            iReturnValue = -1
            sRtnErr = ex.Message & vbCrLf & vbCrLf & ex.StackTrace
        End Try

        Return iReturnValue

    End Function

    ''' <summary>
    ''' Same gate as DeleteFile. A folder that passes is deleted recursively with everything inside
    ''' it, and a missing folder returns 0.
    ''' </summary>
    Public Function DeleteFolder(ByVal sFolder As String, ByRef sRtnErr As String) As Short
        Dim iReturnValue As Short
        Dim iFileType As Short

        Try

            iFileType = GetFileType("15", sFolder, "w", sMacVersion, "C:", sUser, pStr_WinDrive, sFolder, False, False, sRtnErr)
            If iFileType <> 0 Then
                iReturnValue = -1
                Call XtraMessageBox.Show(Me, GetCurrentMethod.Name & " - " & sRtnErr, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & _
                           "Error: " & sRtnErr, sRtnErr, Me.ProductVersion())
                Return iReturnValue
            End If

            If Directory.Exists(sFolder) Then
                Directory.Delete(sFolder, True)
            End If
        Catch ex As Exception
            iReturnValue = -1
            sRtnErr = ex.Message & vbCrLf & vbCrLf & ex.StackTrace
        End Try

        Return iReturnValue

    End Function

    ''' <summary>
    ''' Removes an assembly from the global assembly cache by building its display name and passing
    ''' it to the external gacutil wrapper. Name, Version and PublicKeyToken are required, and each
    ''' missing one returns -1 at once. Culture and ProcessorArchitecture are appended only when
    ''' supplied. The function returns 0 only when ProcessFile reports success.
    ''' </summary>
    Private Function DeleteGlobalAssembly(ByVal sName As String, ByVal sVersion As String, ByVal sCulture As String, _
                                ByVal sPublicKeyToken As String, ByVal sProcessorArchitecture As String, _
                                ByVal sRtnErr As String) As Integer
        Dim sDebugErrorPoint = ""
        Dim oCls As Cls_NetCom = Nothing
        Dim sInput As String = String.Empty
        Dim sOutput As String = String.Empty
        Dim iExitCode As Integer = 0
        Dim iReturnVal As Integer = -1

        Try
            sDebugErrorPoint = "1.0"
            oCls = New Cls_NetCom
            sDebugErrorPoint = "2.0"

            If String.IsNullOrEmpty(sName) Then
                sRtnErr = "UnGAC: Missing parameter Name."
                Return -1
            Else
                sInput = sName
            End If

            If String.IsNullOrEmpty(sVersion) Then
                sRtnErr = "UnGAC: Missing parameter Version."
                Return -1
            Else
                sInput += ", Version=" & sVersion
            End If

            If String.IsNullOrEmpty(sPublicKeyToken) Then
                sRtnErr = "UnGAC: Missing parameter PublicKeyToken."
                Return -1
            Else
                sInput += ", PublicKeyToken=" & sPublicKeyToken
            End If

            If Not String.IsNullOrEmpty(sCulture) Then
                sInput += ", Culture=" & sCulture
            End If

            If Not String.IsNullOrEmpty(sProcessorArchitecture) Then
                sInput += ", ProcessorArchitecture=" & sProcessorArchitecture
            End If

            With oCls
                sDebugErrorPoint = "3.0"
                ' The tool folder depends on the detected OS bitness, because 32-bit programs sit
                ' under Program Files (x86) on a 64-bit OS.
                If g_b64BitDetected Then
                    .FenbeNexNetFolder = "Program Files (x86)\FenbeNex\Bin" 'Expected C:\Program Files (x86)\FenbeNex\Bin\gacutil.exe (64bit OS)
                Else
                    .FenbeNexNetFolder = "Program Files\FenbeNex\Bin" 'Expected C:\Program Files\FenbeNex\Bin\gacutil.exe (32bit OS)
                End If
                sDebugErrorPoint = "4.0"
                If Not .IsGacAvailable(3, sRtnErr) Then
                    Call XtraMessageBox.Show(Me, "<.Net Gacutil Not found >: " & sRtnErr, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return -1
                End If

                sDebugErrorPoint = "5.0"
                ' In VB, CInt(True) is -1 and CInt(False) is 0. So iExitCode is -1 on success and
                ' 0 on failure, and 0 is also its value when the code never gets here.
                iExitCode = CInt(.ProcessFile(6, sInput, False, sRtnErr) = True) '-1 True
                If iExitCode = 0 Then
                    Call XtraMessageBox.Show(Me, "<.Net Gacutil unregister problem>: " & sRtnErr, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End With

        Catch ex As Exception
            sRtnErr = "Error Point: " & sDebugErrorPoint & vbNewLine & ex.ToString
        End Try

        ' An exception or any early exit leaves iExitCode at 0, so the result stays -1.
        If iExitCode = -1 Then iReturnVal = 0

        Return iReturnVal
    End Function

    ''' <summary>
    ''' Downloads one item's zip from the update service in 65500-byte chunks into the stream fs
    ''' supplied by the caller. It then copies the temp copy of the item into sTargetDir,
    ''' overwriting any existing file, and deletes the temp copy. Progress is published through the
    ''' shared fields iCurrentDownloadSize, iComplete and iTotalComplete.
    ''' </summary>
    Public Sub GetCleanupFileFromServerBAK(ByVal row As System.Data.DataRow, ByVal iLoop As Integer, ByVal sFileLocation As String, ByVal localpointer As Byte(), ByVal AttachmentSize As Long, ByVal cn As SqlClient.SqlConnection, ByVal fs As System.IO.FileStream)
        Dim response As HttpWebResponse = Nothing
        Dim receiveStream As Stream = Nothing
        Try
            ' The item name comes from the data row, so it is checked against both the temp folder
            ' and the target folder before any file work. A name that leaves either folder throws
            ' into the handler below.
            If g_b64BitDetected Then
                EnsurePathInFolder(pStr_WinDrive & "\Program Files (x86)\FenbeNex\Updater\Temp", row.Item("item").ToString.Trim)
            Else
                EnsurePathInFolder(pStr_WinDrive & "\Program Files\FenbeNex\Updater\Temp", row.Item("item").ToString.Trim)
            End If
            EnsurePathInFolder(sTargetDir, row.Item("item").ToString.Trim)

            Dim request As HttpWebRequest = CType(HttpWebRequest.Create("https://updater.example/Download/{" & sUpdaterGUID & "}/" & row.Item("item").ToString.Trim & ".zip"), HttpWebRequest)
            response = CType(request.GetResponse(), HttpWebResponse)

            receiveStream = response.GetResponseStream()

            ' ContentLength is the size the server declares, and it is -1 when the server sends
            ' none.
            iCurrentDownloadSize = response.ContentLength
            Dim bufferSize As Integer = 65500
            Dim buffer As Byte() = New Byte(bufferSize - 1) {}

            Dim byteSize As Integer = buffer.Length
            Dim trackBytes As Integer = 0
            ' byteSize never changes, so the loop ends only when Read returns 0 at end of stream
            ' or an exception is raised.
            While byteSize > 0
                Dim readBytes As Integer = receiveStream.Read(buffer, 0, byteSize)
                If readBytes = 0 Then
                    Exit While
                End If
                fs.Write(buffer, 0, readBytes)
                trackBytes += readBytes
                ' iComplete counts bytes for this item only. iTotalComplete keeps adding across
                ' every call, giving overall progress.
                iComplete = trackBytes
                iTotalComplete = iTotalComplete + readBytes
            End While

            receiveStream.Close()

            fs.Close()

            If g_b64BitDetected Then
                System.IO.File.Copy(pStr_WinDrive & "\Program Files (x86)\FenbeNex\Updater\Temp\" & row.Item("item").ToString.Trim, sTargetDir & "\" & row.Item("item").ToString.Trim, True)
                System.IO.File.Delete(pStr_WinDrive & "\Program Files (x86)\FenbeNex\Updater\Temp\" & row.Item("item").ToString.Trim)
            Else
                System.IO.File.Copy(pStr_WinDrive & "\Program Files\FenbeNex\Updater\Temp\" & row.Item("item").ToString.Trim, sTargetDir & "\" & row.Item("item").ToString.Trim, True)
                System.IO.File.Delete(pStr_WinDrive & "\Program Files\FenbeNex\Updater\Temp\" & row.Item("item").ToString.Trim)
            End If
        Catch ex As Exception
            ' This one failure, matched on its exact message text, is handled by deleting the temp
            ' copy with no dialog. Every other error shows a dialog and is reported.
            If ex.Message.Trim = "The requested operation cannot be performed on a file with a user-mapped section open." Then
                If g_b64BitDetected Then
                    System.IO.File.Delete(pStr_WinDrive & "\Program Files (x86)\FenbeNex\Updater\Temp\" & row.Item("item").ToString.Trim)
                Else
                    System.IO.File.Delete(pStr_WinDrive & "\Program Files\FenbeNex\Updater\Temp\" & row.Item("item").ToString.Trim)
                End If
            Else
                Call XtraMessageBox.Show(Me, GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, "", Me.ProductVersion())
                Exit Sub
            End If
        Finally
            ' The Finally block closes the response and the caller's stream on every path, even
            ' though the normal path already closed some of them.
            If receiveStream IsNot Nothing Then receiveStream.Close()
            If response IsNot Nothing Then response.Close()
            If fs IsNot Nothing Then fs.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Downloads an item's zip straight to sTargetDir under the item's name, using g_sUpdateURL in
    ''' the address. It returns 0 on success and -1 on any exception, with no message shown.
    ''' </summary>
    Public Function GetCleanupFileFromServer(ByVal row As System.Data.DataRow, ByVal sRtnErr As String) As Short
        Dim dtDate As Date
        Dim iReturnValue As Short

        Try
            Dim wclient As New WebClient

            If dBackupDate = DateTime.MinValue Then
                dtDate = Date.Today
            Else
                dtDate = dBackupDate
            End If

            ' Blocks names such as "..\x" before the download writes outside sTargetDir.
            EnsurePathInFolder(sTargetDir, row.Item("item").ToString.Trim)
            wclient.DownloadFile("https://updater.example/Download/" & g_sUpdateURL & "/" & row.Item("item").ToString.Trim & ".zip", sTargetDir & "\" & row.Item("item").ToString.Trim)

        Catch ex As Exception
            iReturnValue = -1
        End Try

        Return iReturnValue

    End Function

    ''' <summary>
    ''' Throws UnauthorizedAccessException unless sFolder\sName, once normalised, lies strictly
    ''' inside sFolder. GetFullPath resolves ".." segments, so for folder C:\T and name "..\x" the
    ''' full path is C:\x. That path does not start with C:\T\, so the method throws.
    ''' </summary>
    Private Sub EnsurePathInFolder(ByVal sFolder As String, ByVal sName As String)
        Dim sBase As String = Path.GetFullPath(sFolder & "\")
        Dim sFull As String = Path.GetFullPath(sFolder & "\" & sName)
        ' The length test rejects a name that resolves to the folder itself, such as an empty name
        ' giving C:\T\. The prefix test ignores case, as Windows paths do.
        If sFull.Length <= sBase.Length OrElse Not sFull.StartsWith(sBase, StringComparison.OrdinalIgnoreCase) Then
            Throw New UnauthorizedAccessException("Item path is outside the target folder: " & sName)
        End If
    End Sub

End Class
