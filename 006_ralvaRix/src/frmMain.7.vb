Imports System.IO
Imports DevExpress.XtraEditors

Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Decides whether the stored batch for an assortment matches the requested batch. It first
    ''' makes sure the history database exists, then reads FSize from the wsHistUpdater row whose
    ''' FDate is 'Update' and whose Contract is the trimmed assortment. A missing row counts as a
    ''' match. So does equal text after both sides are trimmed: stored " 42 " with vBatch "42" gives
    ''' True, while "41" gives False. On any exception the error is shown and reported, and the
    ''' Boolean result keeps its default of False.
    ''' </summary>
    Private Function GetCurrBatchDB(vDb As String, vAssortment As String,
                                vBatch As String) As Boolean
        Dim lExisting As Boolean = False
        Try

            Dim sFsize As String = ""

            ' The history database has to exist before the lookup below can query it.
            SQLControl.CreateSAPHistDB(vDb)

            ' Single quotes inside the assortment are doubled so the value stays one SQL string
            ' literal, e.g. a'b becomes a''b.
            sFsize = SQLControl.GetOneValuewDBODBC("select FSize from wsHistUpdater where FDate = 'Update' and Contract = '" & vAssortment.Trim.Replace("'", "''") & "'", vDb)
            ' A Nothing result means no matching row was found, and that case is treated as the
            ' current batch rather than as a mismatch.
            If Not IsNothing(sFsize) Then
                If sFsize.Trim = vBatch.Trim Then
                    lExisting = True
                End If
            Else
                lExisting = True
            End If

            GetCurrBatchDB = lExisting
        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sRtnErr As String = ""
            ReportError(Me.txtCompany.Text, Me.txtContract.Text, Me.txtRelease.Text, "Class: " & Me.GetType.Name & " Method: " &
                System.Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sRtnErr, Me.ProductVersion)
        End Try
    End Function

    ''' <summary>
    ''' Runs each SQL script found directly in vTargetDir against the databases in aCompany by
    ''' handing it to UpdateSQL. When vCheck is True and the attachments set has a first table, a
    ''' script runs only if that table lists it. The listing must be a FileType "2" row whose item
    ''' equals the file name, compared case-insensitively after trimming. The first script that
    ''' fails is reported and ends the loop, so later files in the directory are not run. An
    ''' exception returns its message, and finishing the loop returns an empty string.
    ''' </summary>
    Private Function UpdateTables(ByVal aCompany() As String, ByVal vTargetDir As String,
                               vCheck As Boolean,
                               vdsAttachments As System.Data.DataSet) As String
        Dim lUpdate As Boolean = True
        Dim sFile As String
        Dim Counter As Integer = 0
        Dim sFldName As String = ""
        Dim sRtnErr As String = ""
        Try
            ' The Refresh calls repaint the form between files so it keeps redrawing while the
            ' scripts run.
            Me.Refresh()

            For Each sFile In IO.Directory.GetFiles(vTargetDir)

                ' Add to see if we should update the database from a sql file
                Counter += 1

                Me.Refresh()

                ' Only the last three characters are compared, upper-cased. For "a.sql" that is
                ' Mid(sFile, 3, 3) = "sql", and a name ending in those letters matches even
                ' without a dot.
                If UCase(Mid(sFile, Len(sFile) - 2, 3)) = "SQL" Then
                    ' Reset for each file so the previous file's filter result does not carry
                    ' over.
                    lUpdate = True
                    'Skip the return value, we will get it from Target directory

                    If vCheck = True Then
                        If Not IsNothing(vdsAttachments.Tables(0)) Then
                            ' With a filter table present, the script is skipped unless a matching
                            ' row is found in the loop below.
                            lUpdate = False
                            'Replace sFldname to item name reflected in the table
                            sFldName = Path.GetFileName(sFile).ToUpper.Trim
                            For Each r As DataRow In vdsAttachments.Tables(0).Rows
                                If r("FileType") = "2" Then
                                    If r("item").ToString.ToUpper.Trim = sFldName Then
                                        lUpdate = True
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                    End If

                    If lUpdate Then
                        ' UpdateSQL fills sRtnErr, which is then passed to ReportError as the
                        ' detail text.
                        If Not UpdateSQL(aCompany, sFile, sRtnErr) Then
                            ReportError(Me.txtCompany.Text, Me.txtContract.Text, Me.txtRelease.Text, "Class: " & Me.GetType.Name & " Method: " &
                                        System.Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & "Error: " & sRtnErr, sRtnErr, Me.ProductVersion)
                            ' Leaves on the first failing script without running the remaining
                            ' files.
                            Exit Function
                        End If
                    End If
                End If

            Next
            Me.Refresh()

        Catch ex As Exception
            Return ex.Message
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Reads a script file in one piece and executes it against each database named in aCompany. A
    ''' failed run is noted in lSuccess, but the remaining databases are still tried. While
    ''' pBol_SqlFirst is set, each database also gets the app role and two user setups. After the
    ''' loop, users are added to a fixed database, the EDI target, and ScreensDB when it is
    ''' non-empty. Any nonzero code from a user step shows sRtnErr and leaves early with False, and
    ''' pBol_SqlFirst stays set so the next call repeats the setup.
    ''' </summary>
    Public Function UpdateSQL(ByVal aCompany() As String, sFileName As String, ByRef sRtnErr As String) As Boolean
        Dim sSql As String
        Dim i As Integer
        Dim lSuccess As Boolean = True
        Try
            ' Set first so that each early Exit Function below returns False.
            UpdateSQL = False

            Dim streamReader As StreamReader = New StreamReader(sFileName)

            ' The whole file is sent as one batch, and nothing here splits it into separate
            ' statements.
            sSql = streamReader.ReadToEnd()

            streamReader.Close()

            ' An empty aCompany array gives UBound of -1, so no database runs the script and only
            ' the user steps after the loop execute.
            For i = 0 To UBound(aCompany)
                ' A non-empty string from ExecuteSQLwDB counts as a failure for that database, but
                ' the loop goes on to the next one.
                If SQLControl.ExecuteSQLwDB(sSql, aCompany(i), sFileName).Length > 0 Then
                    lSuccess = False
                End If
                If pBol_SqlFirst Then
                    SQLControl.AppRoleAdd(aCompany(i), True)
                    ' CShort turns the returned code into a number; 0 means success, and anything
                    ' else aborts the whole call.
                    If CShort(SQLControl.AddFenbeNexLabelUserODBC(aCompany(i), sRtnErr)) <> 0 Then
                        XtraMessageBox.Show(Me, sRtnErr, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Function
                    End If

                    ' Inserting FENBENEX user to DEV server for Version of the Product
                    If CShort(SQLControl.AddFenbeNexUser(aCompany(i), sRtnErr)) <> 0 Then
                        XtraMessageBox.Show(Me, sRtnErr, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Function
                    End If
                End If
            Next

            ' Inserting FENBENEX user to PW server to keep track of the number of times our product is opened.
            If CShort(SQLControl.AddFenbeNexUser("FENBENEX", sRtnErr)) <> 0 Then
                XtraMessageBox.Show(Me, sRtnErr, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Function
            End If

            If SQLControl.AddFenbeNexUserToEDI(sRtnErr) <> 0 Then
                XtraMessageBox.Show(Me, sRtnErr, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Function
            End If
            ' ScreensDB is optional, and an empty name skips this step.
            If ScreensDB <> "" Then
                If CShort(SQLControl.AddFenbeNexUser(ScreensDB, sRtnErr)) <> 0 Then
                    XtraMessageBox.Show(Me, sRtnErr, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Function
                End If
            End If


            ' Cleared only after every user step has succeeded, so later calls skip the
            ' per-database setup while a failed setup is retried.
            pBol_SqlFirst = False
            UpdateSQL = lSuccess

        Catch ex As Exception
            UpdateSQL = False
            ' The message and stack trace go back through sRtnErr for the caller to report.
            sRtnErr = ex.Message & vbNewLine & vbNewLine & ex.StackTrace
        End Try
    End Function

    ''' <summary>
    ''' Expands a gzip byte array back into the original bytes. The output size comes from the gzip
    ''' trailer, whose last four bytes hold the uncompressed length, so the buffer is allocated
    ''' once. For example, a 4096-byte original gives buffercount 4096 and byteOut indexes 0 to
    ''' 4095. Any error, such as input shorter than four bytes or data that is not gzip, returns
    ''' Nothing.
    ''' </summary>
    Public Function DecompressByte(byteCompressed() As Byte) As Byte()
        'Convert a byte array holding the bytes of a GZipped file
        'back to the bytes of the original file.
        Try
            Dim memStream As New MemoryStream(byteCompressed)
            Dim gzipStream As New System.IO.Compression.GZipStream(memStream,
            System.IO.Compression.CompressionMode.Decompress)

            Dim byteLength As Byte() = New [Byte](3) {}
            ' Reading the trailer moves the stream position, so it is reset to 0 before
            ' decompression starts.
            memStream.Position = memStream.Length - 4
            memStream.Read(byteLength, 0, 4)

            ' BitConverter reads in machine byte order, and the gzip length field is
            ' little-endian.
            Dim buffercount As Integer = BitConverter.ToInt32(byteLength, 0)
            memStream.Position = 0

            ' VB array declarations give the upper index, hence buffercount - 1.
            Dim byteOut(buffercount - 1) As Byte
            Dim iRead As Integer = 0
            Dim iTotal As Integer = 0
            ' Read may return fewer bytes than requested, so the loop keeps filling from iTotal
            ' until the buffer is full or the stream reports 0 bytes.
            Do
                iRead = gzipStream.Read(byteOut, iTotal, buffercount - iTotal)
                iTotal += iRead
            Loop While iRead > 0 AndAlso iTotal < buffercount

            gzipStream.Dispose()
            memStream.Dispose()
            Return byteOut
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Writes attachment bytes to the file path in sTargetDir, first expanding them with
    ''' DecompressByte when bCompressed is True; FileMode.Create replaces any existing file. Error
    ''' handling branches on the VB Err.Number. Code 57 with the user-mapped-section message returns
    ''' True with vMsg empty, and other code 57 errors set vMsg and return False. Every other error
    ''' returns True with the message and stack trace in sRtnErr.
    ''' </summary>
    Private Function CreateFile(ByRef vMsg As String, ByVal sTargetDir As String, ByVal sAttachment() As Byte, ByVal bCompressed As Boolean, ByRef sRtnErr As String) As Boolean
        'Used to create file from table in SAP
        vMsg = ""
        Try
            CreateFile = True
            Dim byteAttach() As Byte
            If bCompressed Then
                byteAttach = DecompressByte(sAttachment)
            Else
                byteAttach = sAttachment
            End If
            'This routine will create a file
            Using fs As New FileStream(sTargetDir, FileMode.Create, FileAccess.Write)
                fs.Write(byteAttach, 0, byteAttach.Length)
                fs.Flush()
                fs.Close()
            End Using

        Catch ex As Exception
            If Err.Number = 57 Then
                ' The exact message text is compared, so only that specific mapped-file case is
                ' let through.
                If ex.Message.Trim = "The requested operation cannot be performed on a file with a user-mapped section open." Then
                    CreateFile = True
                    Exit Function
                End If
                vMsg = "Cannot Copy File:" & vbCr & ex.Message
            Else
                CreateFile = True
                sRtnErr = ex.Message & vbNewLine & vbNewLine & ex.StackTrace
                Exit Function
            End If
            CreateFile = False
            Exit Function
        End Try
        CreateFile = True
    End Function

    ''' <summary>
    ''' Records the Windows drive and the CD-ROM drive, then sets pBol_FromCD when the current
    ''' directory is on that CD drive. Only first characters are compared, e.g. "D:\setup" against
    ''' "D:\" gives True. With no CD drive, GetDriveCD returns an empty string, Mid gives "", and
    ''' the flag is False. The ready flag from GetDriveCD is not used here.
    ''' </summary>
    Public Sub CompareDrives()
        Dim lReady As Boolean
        Try
            pStr_Drive = GetWinDrive()

            pStr_CDDrive = GetDriveCD(lReady)


            If Mid(Environment.CurrentDirectory, 1, 1) = Mid(pStr_CDDrive, 1, 1) Then
                pBol_FromCD = True
            Else
                pBol_FromCD = False
            End If

        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sRtnErr As String = ""
            ReportError(Me.txtCompany.Text, Me.txtContract.Text, Me.txtRelease.Text, "Class: " & Me.GetType.Name & " Method: " &
                System.Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sRtnErr, Me.ProductVersion)
        End Try

    End Sub
    ''' <summary>
    ''' Downloads the renew executable into the current directory when the service lists a different
    ''' timestamp than the one stored in the file-data XML. If a row matches that stored value to
    ''' the second and the file is already present, the download is skipped. Otherwise the file is
    ''' fetched, written through GetPathInFolder, and the new timestamp saved. An empty result shows
    ''' a proxy message and returns False. A proxy authentication failure offers the proxy form and
    ''' retries the whole check, and declining exits the application.
    ''' </summary>
    Public Function CheckUpdaterRenew() As Boolean
        Dim lFileCreated As Boolean = False

        Dim oProductUpdater As com.fenbenex.updater.ProductUpdater = Nothing

        Dim sFileDateTime2 As String = String.Empty
        Dim sProxyString As String = String.Empty
        Dim oProxy As System.Net.WebProxy = Nothing
        Dim ds As System.Data.DataSet = Nothing
        Dim lstDateTime As Date = Nothing

        Dim arrAttachment() As Byte
        Dim lIsNewDateTime As Boolean = False

        ' Check RalvaRixRenew.exe update in the Images
        Try
            ' A missing entry or unreadable XML leaves the stored timestamp empty, which forces a
            ' download below.
            sFileDateTime2 = m_oUpdaterCommons.FilesXmlFindValue(g_sFileDataXML, "RalvaRixRenew.exe", "AttachmentDateTime")
        Catch ex As Exception
            sFileDateTime2 = ""
        End Try

        Try

            oProductUpdater = New ralvaRix.com.fenbenex.updater.ProductUpdater

            ' Proxy setup is skipped when no address is configured, and the service object then
            ' keeps its own settings.
            If g_sProxyAddress <> "" Then
                ' Build the complete proxy string (if the port number was specified)
                If g_sProxyPort = "" Then
                    ' For example, address host with port 8080 becomes "host:8080".
                    sProxyString = g_sProxyAddress
                Else
                    sProxyString = g_sProxyAddress & ":" & g_sProxyPort
                End If
                ' Create the proxy object to assign to the HTTP web request instance used to access the web service
                oProxy = New System.Net.WebProxy(sProxyString, g_bByPassLocal)
                ' Username authentication
                If g_bUserPassRequired Then
                    Dim oCredentials As System.Net.NetworkCredential = New System.Net.NetworkCredential(g_sProxyUser, g_sProxyPassword)
                    oProxy.Credentials = oCredentials
                End If
                ' Assign the proxy object to the webservice
                oProductUpdater.Proxy = oProxy
                ' 300000 ms is five minutes, applied only on the proxy path.
                oProductUpdater.Timeout = 300000
            End If

            ds = oProductUpdater.CheckSAPHANAUpdaterRenew

            Dim lCount As Integer = 0
            Dim lFileCount As Integer = 0
            If Not IsNothing(ds) Then
                lFileCount = ds.Tables(0).Rows.Count
            End If

            ' Zero rows, including a Nothing dataset, is treated as a connection problem and ends
            ' with the default False.
            If lFileCount = 0 Then
                XtraMessageBox.Show(Me, "Proxy Server error encountered please disconnect vpn", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Function
            End If

            For Each r In ds.Tables(0).Rows
                sTargetDir = Environment.CurrentDirectory

                If sFileDateTime2 <> "" Then
                    Try
                        ' The stored text is parsed with the same DateFormat as the service value.
                        ' A parse failure falls back to midnight, which the code uses to mean "no
                        ' stored time".
                        lstDateTime = Convert.ToDateTime(sFileDateTime2, DateFormat)
                    Catch ex As Exception
                        lstDateTime = #12:00:00 AM#
                    End Try
                Else
                    lstDateTime = #12:00:00 AM#
                End If
                lIsNewDateTime = False
                If lstDateTime <> #12:00:00 AM# Then
                    ' The stored and service times must be equal to the second and the file must
                    ' exist in the current directory; a one-second difference or a missing file
                    ' triggers a download.
                    If DateDiff(DateInterval.Second, Convert.ToDateTime(r("attachmentdatetime"), DateFormat), lstDateTime) = 0 And IO.File.Exists(sTargetDir & "\" & r("attachmentfilename").ToString) Then
                        lFileCount -= 1
                    Else
                        lIsNewDateTime = True
                    End If
                Else
                    lIsNewDateTime = True
                End If

                If lIsNewDateTime Then
                    ' GetPathInFolder throws if the listed name would land outside the current
                    ' directory, and the outer Catch then reports it and returns False.
                    Dim sRenewFile As String = GetPathInFolder(sTargetDir, r("attachmentfilename").ToString)
                    arrAttachment = oProductUpdater.GetSAPHANAUpdaterRenew()
                    m_oUpdaterCommons.CreateFile(sRenewFile, arrAttachment)
                    Try
                        ' The timestamp is stored after the file write, so if the write throws,
                        ' the old value stays and the next check downloads again.
                        lFileCreated = m_oUpdaterCommons.StoreValueToFilesXml(g_sFileDataXML, r("attachmentfilename").ToString, r("attachmentdatetime").ToString)
                        lFileCreated = True
                    Catch ex As Exception
                        lFileCreated = False
                        XtraMessageBox.Show(Me, "Error in UpdaterRenew while working with the File System." & vbNewLine & ex.Message,
                            Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                Else
                    lFileCreated = True
                End If
                lCount += 1
            Next

        Catch ex As Exception
            ' InStr returns a position, and any nonzero position counts as True here.
            If InStr(ex.Message, "Proxy Authentication Required") Then
                If XtraMessageBox.Show(Me, "Proxy Authentication Failed" & vbCrLf & vbCrLf & "Would you like to define your proxy server?",
                        "FenbeNex Product Updater",
                        MessageBoxButtons.YesNo,
                        MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then

                    Dim oProxyForm As New frmProxyServer
                    oProxyForm.LoadProxy()
                    ' The retry builds a fresh service object and proxy from the global settings,
                    ' and each further authentication failure offers the form again.
                    Return CheckUpdaterRenew()
                Else
                    Application.Exit()
                    Exit Function
                End If
            Else
                XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Dim sRtnErr As String = ""
                ReportError(Me.txtCompany.Text, Me.txtContract.Text, Me.txtRelease.Text, "Class: " & Me.GetType.Name & " Method: " &
                System.Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sRtnErr, Me.ProductVersion)

                Return False
            End If
        End Try
        ' Reflects only the last row processed.
        Return lFileCreated
    End Function
    ''' <summary>
    ''' Asks whether the user wants to update the main executable when the service lists a timestamp
    ''' that differs from the one stored in the file-data XML. It returns True only when the user
    ''' accepts and the renew executable exists in the current directory; a missing renew file shows
    ''' an error and returns False. The first accepted prompt decides the result. If every row is
    ''' current or each prompt is declined, the loop ends and the function returns False. Proxy
    ''' handling and the empty-result message follow CheckUpdaterRenew.
    ''' </summary>
    Public Function CheckUpdater() As Boolean
        Dim oProductUpdater As com.fenbenex.updater.ProductUpdater = Nothing
        Dim dr As DataRow = Nothing
        Dim sNewDir As String = String.Empty
        Dim sFileDateTime As String = String.Empty
        Dim lstDateTime As Date = Nothing
        Dim ds As Data.DataSet = Nothing
        Dim oProxy As System.Net.WebProxy = Nothing
        Dim sProxyString As String = String.Empty

        Try
            sFileDateTime = m_oUpdaterCommons.FilesXmlFindValue(g_sFileDataXML, "ralvaRix.exe", "AttachmentDateTime")
        Catch ex As Exception
            sFileDateTime = ""
        End Try

        Try

            oProductUpdater = New ralvaRix.com.fenbenex.updater.ProductUpdater

            If g_sProxyAddress <> "" Then
                ' Build the complete proxy string (if the port number was specified)
                If g_sProxyPort = "" Then
                    sProxyString = g_sProxyAddress
                Else
                    sProxyString = g_sProxyAddress & ":" & g_sProxyPort
                End If
                ' Create the proxy object to assign to the HTTP web request instance used to access the web service
                oProxy = New System.Net.WebProxy(sProxyString, g_bByPassLocal)
                ' Username authentication
                If g_bUserPassRequired Then
                    Dim oCredentials As System.Net.NetworkCredential = New System.Net.NetworkCredential(g_sProxyUser, g_sProxyPassword)
                    oProxy.Credentials = oCredentials
                End If
                ' Assign the proxy object to the webservice
                oProductUpdater.Proxy = oProxy
                oProductUpdater.Timeout = 300000
            End If

            ds = oProductUpdater.CheckSAPHANAUpdater

            Dim lCount As Integer = 0
            Dim lFileCount As Integer = 0
            If Not IsNothing(ds) Then
                lFileCount = ds.Tables(0).Rows.Count
            End If

            If lFileCount = 0 Then
                XtraMessageBox.Show(Me, "Proxy Server error encountered please disconnect vpn", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Function
            End If

            For Each dr In ds.Tables(0).Rows
                sNewDir = Environment.CurrentDirectory

                If sFileDateTime <> "" Then
                    Try
                        lstDateTime = Convert.ToDateTime(sFileDateTime, DateFormat)
                    Catch ex As Exception
                        lstDateTime = #12:00:00 AM#
                    End Try
                Else
                    lstDateTime = #12:00:00 AM#
                End If

                ' Without a stored time there is nothing to compare, so the user is asked
                ' directly.
                If lstDateTime <> #12:00:00 AM# Then
                    ' A same-second match plus the file being present counts as current, and the
                    ' loop moves to the next row without asking.
                    If DateDiff(DateInterval.Second, Convert.ToDateTime(dr("attachmentdatetime"), DateFormat), lstDateTime) = 0 And IO.File.Exists(sNewDir & "\" & dr("attachmentfilename").ToString) Then
                        lFileCount -= 1
                    Else
                        If XtraMessageBox.Show(Me, "A newer version of FenbeNex Product Updater is available." & vbCrLf & vbCrLf & "Would you like to update now?", Me.Text,
                        MessageBoxButtons.YesNo) = System.Windows.Forms.DialogResult.Yes Then
                            ' The renew executable must sit in the current directory, where
                            ' CheckUpdaterRenew writes it.
                            If Not IO.File.Exists(sNewDir & "\RalvaRixRenew.exe") Then
                                XtraMessageBox.Show(Me, "Cannot find ralvaRixRenew at " & sNewDir, Me.Text,
                                 MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Return False
                            End If
                            Return True
                        End If
                    End If
                Else
                    If XtraMessageBox.Show(Me, "There is a newer version of FenbeNex Product Updater available." & vbCrLf & vbCrLf & "Would you like to update now?", Me.Text,
                    MessageBoxButtons.YesNo) = System.Windows.Forms.DialogResult.Yes Then
                        If Not IO.File.Exists(sNewDir & "\RalvaRixRenew.exe") Then
                            XtraMessageBox.Show(Me, "Cannot find ralvaRixRenew", Me.Text,
                             MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return False
                        End If
                        Return True
                    End If
                End If
                lCount += 1
            Next
        Catch ex As Exception
            If InStr(ex.Message, "Proxy Authentication Required") Then
                If XtraMessageBox.Show(Me, "Proxy Authentication Failed" & vbCrLf & vbCrLf & "Would you like to define your proxy server?",
                        "FenbeNex Product Updater",
                        MessageBoxButtons.YesNo,
                        MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then

                    Dim oProxyForm As New frmProxyServer
                    oProxyForm.LoadProxy()
                    Return CheckUpdater()
                Else
                    Application.Exit()
                End If
            Else
                XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Dim sRtnErr As String = ""
                ReportError(Me.txtCompany.Text, Me.txtContract.Text, Me.txtRelease.Text, "Class: " & Me.GetType.Name & " Method: " &
                System.Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sRtnErr, Me.ProductVersion)

                Return False
            End If
        End Try
    End Function

    ''' <summary>
    ''' Builds a full path for vFileName inside vFolder and refuses names that resolve outside it.
    ''' The base is normalised and given a trailing separator so that a folder such as C:\app does
    ''' not also accept C:\app2\x. Example: vFolder "C:\app" with "a.exe" gives "C:\app\a.exe",
    ''' while "..\a.exe" resolves to "C:\a.exe" and throws IOException. An empty folder means the
    ''' current directory.
    ''' </summary>
    Private Function GetPathInFolder(ByVal vFolder As String, ByVal vFileName As String) As String
        Dim sBase As String = Path.GetFullPath(If(String.IsNullOrEmpty(vFolder), ".", vFolder))
        If Not sBase.EndsWith(Path.DirectorySeparatorChar.ToString) Then
            sBase &= Path.DirectorySeparatorChar
        End If
        Dim sFull As String = Path.GetFullPath(Path.Combine(sBase, vFileName))
        ' The comparison ignores case, in line with Windows path rules.
        If Not sFull.StartsWith(sBase, StringComparison.OrdinalIgnoreCase) Then
            Throw New IOException("Invalid file name: " & vFileName)
        End If
        Return sFull
    End Function

    ''' <summary>
    ''' Returns the root of a CD-ROM drive, or an empty string when there is none. When several
    ''' exist, the last one enumerated is returned, and vReady is True when any CD-ROM drive reports
    ''' ready. On an exception the error is shown and reported, and the result is Nothing.
    ''' </summary>
    Private Function GetDriveCD(ByRef vReady As Boolean) As String
        Dim drive As DriveInfo

        Dim sRtnDrive As String = ""
        Try
            vReady = False

            For Each drive In DriveInfo.GetDrives()
                If drive.DriveType = DriveType.CDRom Then
                    sRtnDrive = drive.RootDirectory.ToString
                    If drive.IsReady Then
                        vReady = True
                    End If
                End If
            Next
            GetDriveCD = sRtnDrive
        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sRtnErr As String = ""
            ReportError(Me.txtCompany.Text, Me.txtContract.Text, Me.txtRelease.Text, "Class: " & Me.GetType.Name & " Method: " &
                System.Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sRtnErr, Me.ProductVersion)
        End Try
    End Function
    ''' <summary>
    ''' Loads the embedded updating animation once and keeps it in UpdateImage. imgStream doubles as
    ''' the "already loaded" marker and is kept open, because an Image made with Image.FromStream
    ''' needs its stream for the image's lifetime. If the resource is not found, the stream is
    ''' Nothing, Image.FromStream throws, and the error is shown and reported, so a later call tries
    ''' again.
    ''' </summary>
    Public Sub GetUpdatingImage()
        Try
            If IsNothing(imgStream) Then
                Dim oAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
                imgStream = oAssembly.GetManifestResourceStream("ralvaRix.Updating.gif")
                UpdateImage = Image.FromStream(imgStream)
            End If
        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sRtnErr As String = ""
            ReportError(Me.txtCompany.Text, Me.txtContract.Text, Me.txtRelease.Text, "Class: " & Me.GetType.Name & " Method: " &
                System.Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sRtnErr, Me.ProductVersion)
        End Try
    End Sub

End Class
