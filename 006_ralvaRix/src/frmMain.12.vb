Imports System.IO
Imports DevExpress.XtraEditors

Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Streams one item's zip from the download server into the caller's open stream fs. It then
    ''' copies the file from the Updater\Temp folder into sTargetDir and deletes the temp copy. The
    ''' copy reads the temp-folder path, so fs has to be the stream the caller opened on that same
    ''' temp file. Otherwise the downloaded bytes are not what gets copied. fs is closed here on the
    ''' success path.
    ''' </summary>
    Public Sub GetCleanupFileFromServerNonAcceleratedBAK(ByVal row As DataRow, ByVal iLoop As Integer, ByVal sFileLocation As String, ByVal localpointer() As Byte, ByVal AttachmentSize As Long, ByVal cn As SqlClient.SqlConnection, ByVal fs As FileStream)
        Try
            ' The request path puts the updater GUID inside braces and appends the trimmed "item"
            ' column plus ".zip". The same trimmed value names the local file everywhere below.
            Dim req As Net.HttpWebRequest = Net.WebRequest.Create("https://updates.example/Download/{" & DLLRegister.sUpdaterGUID & "}/" & row.Item("item").ToString.Trim & ".zip")
            Dim resp As Net.HttpWebResponse = req.GetResponse
            Dim sr As IO.Stream = resp.GetResponseStream()
            ' iCurrentDownloadSize, iComplete and iTotalComplete are form-level fields that
            ' progress code can read. This method only writes them.
            iCurrentDownloadSize = resp.ContentLength
            ' A VB array bound is the highest index, so the buffer holds ContentLength + 1 bytes
            ' and the whole response can land in it without reusing space.
            Dim buffer(resp.ContentLength) As Byte
            Dim toRead As Integer = buffer.Length
            Dim read As Integer = 0
            Dim i As Integer
            ' Each pass reads into the buffer at offset read and writes that same slice to fs. For
            ' a 1000-byte response the buffer has 1001 slots. Reads of 600 and 400 leave toRead at
            ' 1, and the next Read returns 0 at end of stream, which ends the loop through the
            ' check below.
            While toRead > 0
                i = sr.Read(buffer, read, toRead)
                If i = 0 Then
                    Exit While
                End If
                fs.Write(buffer, read, i)
                read = read + i
                toRead = toRead - i
                ' iComplete counts bytes of this file only, while iTotalComplete keeps growing
                ' across calls and is not reset here.
                iComplete = read
                iTotalComplete = iTotalComplete + i
            End While
            sr.Close()
            fs.Close()
            ' g_b64BitDetected selects the Program Files (x86) tree. The copy passes True, so an
            ' existing file in the target folder is overwritten.
            If DLLRegister.g_b64BitDetected = True Then
                IO.File.Copy(LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files (x86)\FenbeNex\Updater\Temp", row.Item("item").ToString.Trim), LocalItemPath(sTargetDir, row.Item("item").ToString.Trim), True)
                IO.File.Delete(LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files (x86)\FenbeNex\Updater\Temp", row.Item("item").ToString.Trim))

            Else
                IO.File.Copy(LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files\FenbeNex\Updater\Temp", row.Item("item").ToString.Trim), LocalItemPath(sTargetDir, row.Item("item").ToString.Trim), True)
                IO.File.Delete(LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files\FenbeNex\Updater\Temp", row.Item("item").ToString.Trim))
            End If
        Catch ex As Exception
            ' The error is recognised by comparing its message text exactly. In that case the temp
            ' file is deleted and the method ends without showing or reporting anything.
            If ex.Message.Trim = "The requested operation cannot be performed on a file with a user-mapped section open." Then
                If DLLRegister.g_b64BitDetected = True Then
                    IO.File.Delete(LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files (x86)\FenbeNex\Updater\Temp", row.Item("item").ToString.Trim))
                Else
                    IO.File.Delete(LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files\FenbeNex\Updater\Temp", row.Item("item").ToString.Trim))
                End If
            Else
                ' Any other failure is shown to the user with the method name. It is then sent
                ' through DLLRegister.ReportError with company, contract and release taken from
                ' the form's text boxes.
                XtraMessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Dim sGlobalFault As String = ""
                DLLRegister.ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType().Name & " Method: " & System.Reflection.MethodInfo.GetCurrentMethod.ToString() & vbNewLine & "Error: " & ex.Message & vbNewLine & "Stack Trace: " & ex.StackTrace.ToString(), sGlobalFault, MyBase.ProductVersion)
                Exit Sub
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Downloads one item into the Updater\Temp folder and then copies it to its destination. Each
    ''' phase runs in its own loop that repeats until it succeeds or the user picks Ignore or Abort.
    ''' Results are 0 on success, -2 for Ignore, -3 for Abort, and -1 for an error escaping both
    ''' loops; sRtnErr carries the message. Progress is pushed through bwUpdate.ReportProgress with
    ''' iLoop, and the shared progress fields are updated as bytes arrive.
    ''' </summary>
    Public Function GetFileFromServer(ByVal row As DataRow, ByVal iLoop As Integer, ByVal sFileLocation As String, ByVal AttachmentSize As Long, ByRef sRtnErr As String) As Int16
        Try

            Dim iReturnCode As Int16 = 0
            Dim req As Net.HttpWebRequest
            Dim resp As Net.HttpWebResponse
            Dim sr As IO.Stream = Nothing
            Dim fs As FileStream = Nothing

            ' Every retry builds a fresh request and recreates the temp file, so a retried
            ' download starts again from the first byte.
            While True
                Try
                    ' This URL uses g_sUpdateURL as the path segment rather than the braced GUID
                    ' used by the BAK variants.
                    req = Net.WebRequest.Create("https://updates.example/Download/" & DLLRegister.g_sUpdateURL & "/" & row.Item("item").ToString.Trim & ".zip")
                    req.KeepAlive = False
                    req.Method = "GET"
                    ' A proxy is used only when an address is configured. The port is appended as
                    ' "address:port" only if one is set, and credentials are attached only when
                    ' g_bUserPassRequired is True.
                    If DLLRegister.g_sProxyAddress <> "" Then
                        Dim oProxy As Net.WebProxy
                        Dim sProxyString As String = ""
                        If DLLRegister.g_sProxyPort = "" Then
                            sProxyString = DLLRegister.g_sProxyAddress
                        Else
                            sProxyString = DLLRegister.g_sProxyAddress & ":" & DLLRegister.g_sProxyPort
                        End If
                        oProxy = New Net.WebProxy(sProxyString, DLLRegister.g_bByPassLocal)
                        If DLLRegister.g_bUserPassRequired Then
                            Dim nc As New Net.NetworkCredential(DLLRegister.g_sProxyUser, DLLRegister.g_sProxyPassword)
                            oProxy.Credentials = nc
                        End If
                        req.Proxy = oProxy
                        ' The five-minute timeout is set only on the proxy branch; direct requests
                        ' keep the request's default timeout.
                        req.Timeout = 300000 'five minutes
                    End If

                    resp = req.GetResponse
                    sr = resp.GetResponseStream()
                    iCurrentDownloadSize = resp.ContentLength

                    If DLLRegister.g_b64BitDetected = True Then
                        ' FileMode.Create truncates any temp file left by an earlier attempt.
                        fs = New FileStream(LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files (x86)\FenbeNex\Updater\Temp", row.Item("item").ToString.Trim), FileMode.Create, FileAccess.Write)
                    Else
                        fs = New FileStream(LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files\FenbeNex\Updater\Temp", row.Item("item").ToString.Trim), FileMode.Create, FileAccess.Write)
                    End If

                    ' Reported once before the first byte, so the progress handler sees the new
                    ' item even if the body is empty.
                    bwUpdate.ReportProgress(iLoop)

                    Dim iSaveBlockSize As Integer = 65500 'close to 64k
                    ' The bound iSaveBlockSize - 1 gives exactly 65500 elements, matching the
                    ' counts passed to Read.
                    Dim buffer(iSaveBlockSize - 1) As Byte
                    Dim readSoFar As Integer = 0
                    Dim i As Integer = -1

                    While i <> 0
                        ' When the length is known, the last read asks only for the remaining
                        ' bytes. For ContentLength 140000 the reads request 65500, 65500 and then
                        ' 9000. After that the remaining count is 0, Read returns 0 and the loop
                        ' exits. A length of -1 (unknown) skips this branch and reads full blocks
                        ' until the stream ends.
                        If resp.ContentLength >= 0 AndAlso resp.ContentLength - readSoFar < iSaveBlockSize Then
                            i = sr.Read(buffer, 0, resp.ContentLength - readSoFar)
                        Else
                            i = sr.Read(buffer, 0, iSaveBlockSize)
                        End If
                        If i = 0 Then
                            Exit While
                        End If

                        'write i bytes to disk
                        fs.Write(buffer, 0, i)
                        readSoFar = readSoFar + i
                        iComplete = readSoFar
                        iTotalComplete = iTotalComplete + i
                        bwUpdate.ReportProgress(iLoop)

                    End While

                    sr.Close()
                    fs.Close()

                    ' Leaves the retry loop only after both streams are closed, so the temp file
                    ' is complete and unlocked before the copy phase reads it.
                    Exit While

                Catch ex As Exception
                    ' Streams are closed before the dialog. This lets a retry recreate the temp
                    ' file, and leaves no handle open after Ignore or Abort.
                    If sr IsNot Nothing Then sr.Close()
                    If fs IsNot Nothing Then fs.Close()
                    Select Case XtraMessageBox.Show("Failed to download and write file [" & row.Item("item").ToString.Trim & "]" & vbNewLine & vbNewLine & ex.Message, Me.Text, MessageBoxButtons.AbortRetryIgnore, MessageBoxIcon.Question)
                        Case vbIgnore
                            iReturnCode = -2
                            sRtnErr = ex.Message
                            Return iReturnCode
                        Case vbAbort
                            iReturnCode = -3
                            ' Only the Abort path appends the reference tag to sRtnErr; Ignore
                            ' returns the bare message.
                            sRtnErr = ex.Message & vbNewLine & "Related to [00.053.361]"
                            Return iReturnCode
                        ' Retry falls out of the Select, and the outer While starts the download
                        ' over.
                        Case vbRetry
                            If sr IsNot Nothing Then sr.Close()
                            If fs IsNot Nothing Then fs.Close()
                    End Select
                End Try
            End While

            ' In the copy phase, the temp file goes to sTargetDir when pStr_TestLoc is "w" or "s",
            ' otherwise to the Device folder under the matching Program Files tree. The temp file
            ' is deleted only after the copy succeeds, so on Retry it is still there to copy
            ' again.
            While True
                Try
                    If DLLRegister.g_b64BitDetected Then

                        If pStr_TestLoc = "w" Or pStr_TestLoc = "s" Then
                            IO.File.Copy(LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files (x86)\FenbeNex\Updater\Temp", row.Item("item").ToString.Trim), LocalItemPath(sTargetDir, row.Item("item").ToString.Trim), True)
                        Else
                            IO.File.Copy(LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files (x86)\FenbeNex\Updater\Temp", row.Item("item").ToString.Trim), LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files (x86)\FenbeNex\Device", row.Item("item").ToString.Trim), True)
                        End If
                        IO.File.Delete(LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files (x86)\FenbeNex\Updater\Temp", row.Item("item").ToString.Trim))
                    Else
                        If pStr_TestLoc = "w" Or pStr_TestLoc = "s" Then
                            IO.File.Copy(LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files\FenbeNex\Updater\Temp", row.Item("item").ToString.Trim), LocalItemPath(sTargetDir, row.Item("item").ToString.Trim), True)
                        Else
                            IO.File.Copy(LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files\FenbeNex\Updater\Temp", row.Item("item").ToString.Trim), LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files\FenbeNex\Device", row.Item("item").ToString.Trim), True)
                        End If

                        IO.File.Delete(LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files\FenbeNex\Updater\Temp", row.Item("item").ToString.Trim))
                    End If
                    Exit While
                Catch ex As Exception
                    Select Case XtraMessageBox.Show(Me, "Failed to Copy File During Download: '" & row.Item("item").ToString.Trim & "'" & vbNewLine & vbNewLine & ex.Message, Me.Text, MessageBoxButtons.AbortRetryIgnore, MessageBoxIcon.Question)
                        Case vbIgnore
                            iReturnCode = -2
                            sRtnErr = ex.Message
                            Return iReturnCode
                        Case vbAbort
                            iReturnCode = -3
                            sRtnErr = ex.Message
                            Return iReturnCode
                        Case vbRetry
                    End Select
                End Try
            End While

            ' iReturnCode is still 0 on this path, the same value the Return 0 below gives.
            GetFileFromServer = iReturnCode
        Catch ex As Exception
            ' Matched by exact message text. The temp file is deleted and control falls through to
            ' Return 0, so this case reports success to the caller.
            If ex.Message.Trim = "The requested operation cannot be performed on a file with a user-mapped section open." Then
                If DLLRegister.g_b64BitDetected = True Then
                    IO.File.Delete(LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files (x86)\FenbeNex\Updater\Temp", row.Item("item").ToString.Trim))
                Else
                    IO.File.Delete(LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files\FenbeNex\Updater\Temp", row.Item("item").ToString.Trim))
                End If
            Else
                ' Errors that escape both retry loops return -1 with message and stack trace
                ' together in sRtnErr.
                sRtnErr = ex.Message & vbNewLine & vbNewLine & ex.StackTrace
                Return -1
            End If

        End Try

        Return 0

    End Function

    ''' <summary>
    ''' Downloads with a fixed 65500-byte buffer into the caller's stream fs and reports progress.
    ''' It then copies the temp file to sTargetDir or the Device folder as GetFileFromServer does,
    ''' and deletes it. There is no retry. On success no value is assigned, so the Int16 result is
    ''' the default 0; other failures return -1 with details in sRtnErr.
    ''' </summary>
    Public Function GetFileFromServerBAK(ByVal row As DataRow, ByVal iLoop As Integer, ByVal sFileLocation As String, ByVal localpointer() As Byte, ByVal AttachmentSize As Long, ByVal cn As SqlClient.SqlConnection, ByVal fs As FileStream, ByRef sRtnErr As String) As Int16
        ' Declared outside the Try so the Catch can close the response stream.
        Dim sr As IO.Stream = Nothing
        Try
            Dim iReturnCode As Int16 = 0
            Dim req As Net.HttpWebRequest = Net.WebRequest.Create("https://updates.example/Download/{" & DLLRegister.sUpdaterGUID & "}/" & row.Item("item").ToString.Trim & ".zip")
            Dim resp As Net.HttpWebResponse = req.GetResponse
            sr = resp.GetResponseStream()
            iCurrentDownloadSize = resp.ContentLength
            ' -1 is passed before any data arrives; the loop then reports with iLoop after each
            ' block.
            bwUpdate.ReportProgress(-1)
            Dim buffer(65499) As Byte
            Dim toRead As Integer = buffer.Length
            Dim read As Integer = 0
            Dim i As Integer
            ' toRead is never decreased here, so it stays 65500 and the loop ends only when Read
            ' returns 0 at end of stream. Every block is read into offset 0 and written out before
            ' the next read reuses the buffer.
            While toRead > 0
                i = sr.Read(buffer, 0, toRead)
                If i = 0 Then
                    Exit While
                End If
                fs.Write(buffer, 0, i)
                read = read + i
                iComplete = read
                iTotalComplete = iTotalComplete + i
                bwUpdate.ReportProgress(iLoop)
            End While
            sr.Close()
            fs.Close()
            If DLLRegister.g_b64BitDetected Then
                If pStr_TestLoc = "w" Or pStr_TestLoc = "s" Then
                    IO.File.Copy(LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files (x86)\FenbeNex\Updater\Temp", row.Item("item").ToString.Trim), LocalItemPath(sTargetDir, row.Item("item").ToString.Trim), True)
                Else
                    IO.File.Copy(LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files (x86)\FenbeNex\Updater\Temp", row.Item("item").ToString.Trim), LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files (x86)\FenbeNex\Device", row.Item("item").ToString.Trim), True)
                End If
                IO.File.Delete(LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files (x86)\FenbeNex\Updater\Temp", row.Item("item").ToString.Trim))
            Else
                If pStr_TestLoc = "w" Or pStr_TestLoc = "s" Then
                    IO.File.Copy(LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files\FenbeNex\Updater\Temp", row.Item("item").ToString.Trim), LocalItemPath(sTargetDir, row.Item("item").ToString.Trim), True)
                Else
                    IO.File.Copy(LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files\FenbeNex\Updater\Temp", row.Item("item").ToString.Trim), LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files\FenbeNex\Device", row.Item("item").ToString.Trim), True)
                End If
                IO.File.Delete(LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files\FenbeNex\Updater\Temp", row.Item("item").ToString.Trim))
            End If
        Catch ex As Exception
            If sr IsNot Nothing Then sr.Close()
            If fs IsNot Nothing Then fs.Close()
            ' Same exact-text check as in the other methods. The temp file is deleted and the
            ' function ends with its default result 0.
            If ex.Message.Trim = "The requested operation cannot be performed on a file with a user-mapped section open." Then
                If DLLRegister.g_b64BitDetected Then
                    IO.File.Delete(LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files (x86)\FenbeNex\Updater\Temp", row.Item("item").ToString.Trim))
                Else
                    IO.File.Delete(LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files\FenbeNex\Updater\Temp", row.Item("item").ToString.Trim))
                End If
            Else
                GetFileFromServerBAK = -1
                sRtnErr = ex.Message & vbNewLine & vbNewLine & ex.StackTrace
                Exit Function
            End If
        End Try

    End Function

    ''' <summary>
    ''' Downloads the item straight to its final path with WebClient.DownloadFile, with no temp
    ''' file, no progress reporting and no retry. The destination is sTargetDir when pStr_TestLoc is
    ''' "w" or "s". Otherwise it is the Device folder under the Program Files tree chosen by
    ''' g_b64BitDetected. Success leaves the Int16 result at its default 0; any exception returns -1
    ''' with message and stack trace.
    ''' </summary>
    Public Function GetFileFromServerNonAccelerated(ByVal row As DataRow, ByRef sRtnErr As String) As Int16
        Try
            Dim iReturnCode As Int16 = 0
            Dim myWebClient As New Net.WebClient()

            Dim dFrom As DateTime
            If DLLRegister.dBackupDate = DateTime.MinValue Then
                dFrom = DateTime.Today
            Else
                dFrom = DLLRegister.dBackupDate
            End If

            If pStr_TestLoc = "w" Or pStr_TestLoc = "s" Then
                myWebClient.DownloadFile("https://updates.example/Download/" & DLLRegister.g_sUpdateURL & "/" & row.Item("item").ToString.Trim & ".zip", LocalItemPath(sTargetDir, row.Item("item").ToString.Trim))
            Else
                If DLLRegister.g_b64BitDetected = True Then
                    myWebClient.DownloadFile("https://updates.example/Download/" & DLLRegister.g_sUpdateURL & "/" & row.Item("item").ToString.Trim & ".zip", LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files (x86)\FenbeNex\Device", row.Item("item").ToString.Trim))
                Else
                    myWebClient.DownloadFile("https://updates.example/Download/" & DLLRegister.g_sUpdateURL & "/" & row.Item("item").ToString.Trim & ".zip", LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files\FenbeNex\Device", row.Item("item").ToString.Trim))
                End If

            End If
        Catch ex As Exception
            sRtnErr = ex.Message & vbNewLine & vbNewLine & ex.StackTrace
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Fetches the item's bytes through Start.Proxy.GetFile, using the contract and release text
    ''' boxes and the row's "itemcode" column. It writes them with CreateFile to the same
    ''' destination choice as GetFileFromServerNonAccelerated. The local file name still comes from
    ''' the "item" column. A False result from CreateFile or any exception returns -1; otherwise the
    ''' result is the default 0.
    ''' </summary>
    Public Function GetFileFromServerNonAcceleratedBAK(ByVal row As DataRow, ByVal iLoop As Integer, ByVal sFileLocation As String, ByVal localpointer() As Byte, ByVal AttachmentSize As Long, ByVal cn As SqlClient.SqlConnection, ByVal fs As FileStream, ByRef sRtnErr As String) As Int16
        Try
            Dim iReturnCode As Int16 = 0
            Dim AttachmentData() As Byte = Start.Proxy.GetFile(txtContract.Text, txtRelease.Text, row.Item("itemcode"))

            If pStr_TestLoc = "w" Or pStr_TestLoc = "s" Then
                If CreateFile(sRtnErr, LocalItemPath(sTargetDir, row.Item("item").ToString.Trim), AttachmentData, False, sRtnErr) = False Then
                    Return -1
                End If
            Else
                If DLLRegister.g_b64BitDetected = True Then
                    If CreateFile(sRtnErr, LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files (x86)\FenbeNex\Device", row.Item("item").ToString.Trim), AttachmentData, False, sRtnErr) = False Then
                        Return -1
                    End If
                Else
                    If CreateFile(sRtnErr, LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files\FenbeNex\Device", row.Item("item").ToString.Trim), AttachmentData, False, sRtnErr) = False Then
                        Return -1
                    End If
                End If
            End If

        Catch ex As Exception
            sRtnErr = ex.Message & vbNewLine & vbNewLine & ex.StackTrace
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Downloads the item into the Updater\Temp folder, passes that file to CreateShortCut with a
    ''' target path in sTargetDir, and deletes the temp file. It retries on user request. Return
    ''' codes match GetFileFromServer: 0 on success, -2 for Ignore, -3 for Abort.
    ''' </summary>
    Public Function GetShortcutFromServer(ByVal row As DataRow, ByRef sRtnErr As String) As Int16
        Dim iReturnCode As Int16 = 0
        Dim dToday As DateTime
        Dim dFrom As DateTime
        Dim myWebClient As Net.WebClient = Nothing
        Dim sRemoteFile = String.Empty
        Dim sLocalFile = String.Empty

        Try
            ' Each attempt creates a new WebClient; the Finally below disposes the one held when
            ' the loop ends.
            Do While True
                Try
                    myWebClient = New Net.WebClient()
                    myWebClient.Headers.Add(Net.HttpRequestHeader.Accept, "*/*")

                    If DLLRegister.dBackupDate = DateTime.MinValue Then
                        dFrom = DateTime.Today
                    Else
                        dFrom = DLLRegister.dBackupDate
                    End If

                    sRemoteFile = "https://updates.example/Download/" & DLLRegister.g_sUpdateURL & "/" & row.Item("item").ToString.Trim & ".zip"

                    If DLLRegister.g_b64BitDetected = True Then
                        sLocalFile = LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files (x86)\FenbeNex\Updater\Temp", row.Item("item").ToString.Trim)
                        myWebClient.DownloadFile(sRemoteFile, sLocalFile)
                        CreateShortCut(sLocalFile, LocalItemPath(sTargetDir, row.Item("item").ToString.Trim))

                        ' The temp file is deleted only after CreateShortCut returns. A failure
                        ' there leaves it in place, and a retry downloads it again over the old
                        ' copy.
                        IO.File.Delete(sLocalFile)
                    Else
                        sLocalFile = LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files\FenbeNex\Updater\Temp", row.Item("item").ToString.Trim)
                        myWebClient.DownloadFile(sRemoteFile, sLocalFile)
                        CreateShortCut(sLocalFile, LocalItemPath(sTargetDir, row.Item("item").ToString.Trim))

                        IO.File.Delete(sLocalFile)
                    End If

                    Exit Do

                Catch ex As Exception
                    Select Case XtraMessageBox.Show(Me, "Failed to download and write file [" & row.Item("item").ToString.Trim & "]" & vbNewLine & vbNewLine & ex.Message, Me.Text, MessageBoxButtons.AbortRetryIgnore, MessageBoxIcon.Question)
                        Case vbIgnore
                            iReturnCode = -2
                            sRtnErr = ex.Message
                            Return iReturnCode
                        ' Abort shows general network advice first and offers technical details in
                        ' a second dialog before reporting.
                        Case vbAbort
                            Dim sNetError As String = String.Empty
                            sNetError = "Please check your network connectivity and while updating temporarily disable any: " & vbNewLine &
                                "Firewall, anti-virus, web filtering or VPN solution affecting the machine where you are performing the download and retry."
                            ' sRtnErr briefly holds the local file path and any inner exception
                            ' message, so both the details dialog and ReportError include them. It
                            ' is replaced below with the message and reference tag that go back to
                            ' the caller.
                            sRtnErr = "Local file: " & sLocalFile
                            If ex.InnerException IsNot Nothing Then
                                sRtnErr &= vbNewLine & "Inner: " & ex.InnerException.Message
                            End If
                            If XtraMessageBox.Show(Me, "Error: " & sNetError & vbNewLine & vbNewLine &
                                     "Show technical details?", Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Error) = Windows.Forms.DialogResult.Yes Then

                                Dim hID As DialogResult = XtraMessageBox.Show(Me, Me.GetType().Name & "::GetShortcutFromServer()" & vbNewLine &
                                                "Error: " & ex.Message & vbNewLine &
                                                sRtnErr, "Technical Details", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            End If

                            ' sRtnErr is passed in the same argument position as sGlobalFault in
                            ' the other ReportError call. It is overwritten right after, so
                            ' whatever ReportError does with it does not reach the caller.
                            DLLRegister.ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text,
                                "" & vbNewLine &
                                "Error: " & ex.Message & vbNewLine &
                                "Related to [00.053.361]." & vbNewLine &
                                 sRtnErr & vbNewLine &
                                 ex.GetType().Name & " Stack trace: " & ex.StackTrace.ToString, sRtnErr, MyBase.ProductVersion)
                            iReturnCode = -3
                            sRtnErr = ex.Message & vbNewLine & "Related to [00.053.361]"
                            Return iReturnCode
                        Case vbRetry
                            'nothing here.  keep running the loop
                    End Select
                End Try
            Loop

        Catch
            'go fly a kite
        Finally
            ' Runs on every exit, including the Returns inside the loop. If something escapes the
            ' inner handler, the bare Catch above swallows it and the function returns the default
            ' 0.
            If Not IsNothing(myWebClient) Then myWebClient.Dispose()
            myWebClient = Nothing
        End Try

    End Function


    ''' <summary>
    ''' Performs the same download as GetCleanupFileFromServerNonAcceleratedBAK into the caller's
    ''' stream fs. The temp file is then handed to CreateShortCut with a path in sTargetDir instead
    ''' of being copied, and deleted afterwards. The user-mapped-section case only deletes the temp
    ''' file and leaves the default result 0. Other errors return -1 with details.
    ''' </summary>
    Public Function GetShortcutFromServerBAK(ByVal row As DataRow, ByVal iLoop As Integer, ByVal sFileLocation As String, ByVal localpointer() As Byte, ByVal AttachmentSize As Long, ByVal cn As SqlClient.SqlConnection, ByVal fs As FileStream, ByRef sRtnErr As String) As Int16
        Try

            Dim req As Net.HttpWebRequest = Net.WebRequest.Create("https://updates.example/Download/{" & DLLRegister.sUpdaterGUID & "}/" & row.Item("item").ToString.Trim & ".zip")
            Dim resp As Net.HttpWebResponse = req.GetResponse
            Dim sr As IO.Stream = resp.GetResponseStream()
            iCurrentDownloadSize = resp.ContentLength
            ' A bound of ContentLength gives ContentLength + 1 slots. Reads advance by offset read
            ' until toRead is used up or the stream ends, as traced in
            ' GetCleanupFileFromServerNonAcceleratedBAK.
            Dim buffer(resp.ContentLength) As Byte
            Dim toRead As Integer = buffer.Length
            Dim read As Integer = 0
            Dim i As Integer
            While toRead > 0
                i = sr.Read(buffer, read, toRead)
                If i = 0 Then
                    Exit While
                End If
                fs.Write(buffer, read, i)
                read = read + i
                toRead = toRead - i
                iComplete = read
                iTotalComplete = iTotalComplete + i
            End While
            sr.Close()
            fs.Close()

            If DLLRegister.g_b64BitDetected = True Then
                Call CreateShortCut(LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files (x86)" & "\FenbeNex\Updater\Temp", row.Item("item").ToString.Trim), LocalItemPath(sTargetDir, row.Item("item").ToString.Trim))
                IO.File.Delete(LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files (x86)\FenbeNex\Updater\Temp", row.Item("item").ToString.Trim))
            Else
                Call CreateShortCut(LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files\FenbeNex\Updater\Temp", row.Item("item").ToString.Trim), LocalItemPath(sTargetDir, row.Item("item").ToString.Trim))
                IO.File.Delete(LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files\FenbeNex\Updater\Temp", row.Item("item").ToString.Trim))
            End If
        Catch ex As Exception
            If ex.Message.Trim = "The requested operation cannot be performed on a file with a user-mapped section open." Then
                If DLLRegister.g_b64BitDetected = True Then
                    IO.File.Delete(LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files (x86)\FenbeNex\Updater\Temp", row.Item("item").ToString.Trim))
                Else
                    IO.File.Delete(LocalItemPath(DLLRegister.pStr_WinDrive & "\Program Files\FenbeNex\Updater\Temp", row.Item("item").ToString.Trim))
                End If
            Else
                GetShortcutFromServerBAK = -1
                sRtnErr = ex.Message & vbNewLine & vbNewLine & ex.StackTrace
                Exit Function
            End If
        End Try

    End Function

    ''' <summary>
    ''' Downloads interop.IWshRuntimeLibrary.dll.zip from the update path and saves it as
    ''' Interop.IWshRuntimeLibrary.dll in the process's current directory. Returns 0 on success, and
    ''' -1 with the URL included in sRtnErr on failure.
    ''' </summary>
    Public Function GetiWshRuntimeLibraryFromServer(ByRef sRtnErr As String) As Int16
        Dim iReturnCode As Int16 = 0
        ' Declared outside the Try so the error text can report which URL failed.
        Dim sFileName As String = String.Empty
        Dim dToday As DateTime
        Dim dFrom As DateTime

        Try
            Dim myWebClient As New Net.WebClient()

            If DLLRegister.dBackupDate = DateTime.MinValue Then
                dFrom = DateTime.Today
            Else
                dFrom = DLLRegister.dBackupDate
            End If

            sFileName = "https://updates.example/Download/" & DLLRegister.g_sUpdateURL & "/interop.IWshRuntimeLibrary.dll" & ".zip"
            ' Environment.CurrentDirectory is the working directory at call time, which need not
            ' be the executable's folder.
            myWebClient.DownloadFile(sFileName, Environment.CurrentDirectory & "\Interop.IWshRuntimeLibrary.dll")

        Catch ex As Exception
            GetiWshRuntimeLibraryFromServer = -1
            sRtnErr = ex.Message & vbNewLine & "File: " & sFileName & vbNewLine & ex.StackTrace
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Joins folder and item with a backslash and throws IOException for any item whose resolved
    ''' path leaves the folder. Item paths in the methods above are built here, so the exception
    ''' lands in the calling method's Catch. For example, folder C:\X\Temp with item a.dll resolves
    ''' to C:\X\Temp\a.dll and passes. Item ..\a.dll resolves to C:\X\a.dll and throws.
    ''' </summary>
    Private Function LocalItemPath(ByVal sFolder As String, ByVal sItem As String) As String
        Dim sPath As String = sFolder & "\" & sItem
        ' Resolving folder & "\" gives a base ending in a separator, so a sibling such as
        ' C:\X\TempOld does not count as lying inside C:\X\Temp.
        Dim sBase As String = Path.GetFullPath(sFolder & "\")
        ' Both sides are fully resolved before comparing, and case is ignored to match Windows
        ' path rules.
        If Not Path.GetFullPath(sPath).StartsWith(sBase, StringComparison.OrdinalIgnoreCase) Then
            Throw New IOException("File name '" & sItem & "' does not lie in folder '" & sFolder & "'.")
        End If
        ' The unresolved joined path is returned, not the full path used for the check.
        Return sPath
    End Function

End Class
