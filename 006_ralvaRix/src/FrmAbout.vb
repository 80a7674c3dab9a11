' An about dialog that shows the running product version, the company and contract handed in by
' the caller, and a set of help links. It also lists update records read from a local history
' database. On load, the two public fields fill their text boxes, each link label gets its target,
' and FillVersions fills the versions list. Every link click goes through LinkProcess. The
' contract button asks the remote updater service for the contract's items, using the configured
' proxy when one is set, and shows them in a second list. The public fields are read only in the
' Load handler, so they must be set before the form is shown.
Imports DevExpress.XtraEditors
Public Class FrmAbout
    ''' <summary>
    ''' Copied into TxtCompany at load. Later edits live in the text box, and GetContractInfo reads
    ''' the text box, not this field.
    ''' </summary>
    Public pStr_CompanyName As String = ""
    Public pStr_Contract As String = ""

    Private Sub btClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btClose.Click
        Me.Close()
    End Sub

    Private Sub FrmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LblNumber.Text = Application.ProductVersion
        TxtCompany.Text = pStr_CompanyName
        TxtContract.Text = pStr_Contract

        ' Each label's first link carries its target in LinkData. LinkProcess uses that string to
        ' decide whether to open it.
        LinkFenbenex.Links(0).LinkData = "www.fenbenex.example"
        LinkDoc.Links(0).LinkData = "www.fenbenex.example/support/documentation/"
        LinkProdInfo.Links(0).LinkData = "www.fenbenex.example/products.html"
        LinkKnowledge.Links(0).LinkData = "www.fenbenex.example/support-kb.aspx"
        LinkRelease.Links(0).LinkData = "www.fenbenex.example/support-kb.aspx"
        FillVersions()
    End Sub

    Private Sub LinkFenbenex_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkFenbenex.LinkClicked
        LinkProcess(sender, e)
    End Sub

    Private Sub LinkDoc_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkDoc.LinkClicked
        LinkProcess(sender, e)
    End Sub

    Private Sub LinkKnowledge_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkKnowledge.LinkClicked
        LinkProcess(sender, e)
    End Sub

    Private Sub LinkProdInfo_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkProdInfo.LinkClicked
        LinkProcess(sender, e)
    End Sub
    ''' <summary>
    ''' Shared handler for all five link labels, so the open-or-show decision lives in one place.
    ''' </summary>
    Private Sub LinkProcess(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Dim pLinkData As String
        pLinkData = e.Link.LinkData

        ' A null LinkData fails the first test and falls to the Else branch, where the message
        ' shows only the prefix text.
        If Not pLinkData Is Nothing AndAlso pLinkData.StartsWith("www") Then
            ' It's a hyperlink, so open it in the browser.
            System.Diagnostics.Process.Start(pLinkData)
        Else
            ' It's something else - show its contents in a messagebox.
            MessageBox.Show("Item clicked: " & pLinkData)
        End If

    End Sub
    ''' <summary>
    ''' Queries wsHistUpdater for rows whose FDate holds 'Update', ordered by contract, and adds one
    ''' list row per record. Any failure is caught and shown, leaving the list filled only up to the
    ''' failing row.
    ''' </summary>
    Private Sub FillVersions()

        Try
            ' Get Version information for Maintenance Programs
            Dim sname As String = ""
            Dim sDisplayName As String = ""
            Dim sAsmVersion As String = ""
            Dim sbuildDate As String = ""
            Dim sFName As String = ""
            Dim sDesc As String = ""

            Dim ds As DataSet = New DataSet
            Dim dr As DataRow

            ' Runs with the same database name as the query that follows.
            SQLControl.CreateHistDB("FENBENEX")
            ds = SQLControl.GetDataSetwDBODBC("select Contract,FName,FSize,FStatus,FDate,FDesc,FVersion,FDone from wsHistUpdater " & _
                    "where  FDate = 'Update' order by Contract", "FENBENEX")

            LsvVersions.Items.Clear()
            If ds.Tables.Count > 0 Then
                If ds.Tables(0).Rows.Count > 0 Then

                    For Each dr In ds.Tables(0).Rows
                        ' Contract is assigned without ToString, unlike the other columns. A
                        ' DBNull there throws, ending the loop through the catch.
                        sDisplayName = dr("Contract")
                        sbuildDate = dr("FSize").ToString
                        sFName = dr("FName").ToString
                        sDesc = dr("FDesc").ToString
                        sAsmVersion = dr("FVersion").ToString

                        Dim itm As ListViewItem
                        ' Codes are trimmed before matching, so ' TS ' maps like 'TS'. Unmatched
                        ' codes are shown exactly as read, untrimmed.
                        Select Case sDisplayName.Trim
                            Case "PES"
                                sname = "Pocket ES"
                            Case "TS"
                                sname = "TaxSys"
                            Case Else
                                sname = sDisplayName
                        End Select

                        ' Subitems must follow the list's column order: version, build-date text
                        ' (from FSize), file name, description.
                        itm = New ListViewItem(sname)
                        itm.SubItems.Add(sAsmVersion.Trim)
                        itm.SubItems.Add(sbuildDate.Trim)
                        itm.SubItems.Add(sFName.Trim)
                        itm.SubItems.Add(sDesc.Trim)
                        LsvVersions.Items.Add(itm)
                    Next
                End If
            End If

        Catch ex As Exception

            XtraMessageBox.Show(Me, "FillVersions :" & ex.Message)

        End Try
    End Sub

    Private Sub LinkRelease_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkRelease.LinkClicked
        LinkProcess(sender, e)
    End Sub

    Private Sub PicGoToMeeting_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PicGoToMeeting.Click
        ' The meeting ID is escaped so spaces or slashes stay inside the path segment. For
        ' example, 'ab c' becomes 'ab%20c'.
        System.Diagnostics.Process.Start("iexplore", "http://www.gotomeeting.com/join/" & Uri.EscapeDataString(txtMeetingID.Text))
    End Sub

    Private Sub txtMeetingID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMeetingID.TextChanged

    End Sub

    Private Sub PnlTop_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PnlTop.Paint

    End Sub

    Private Sub PnlTop_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PnlTop.Resize
        ' Centres the logo horizontally. With a 600-wide panel and a 200-wide picture, Left = 300
        ' - 100 = 200. The Double result is converted back to Integer on assignment.
        PicFenbenex.Left = (PnlTop.Size.Width / 2) - (PicFenbenex.Size.Width / 2)

    End Sub
    Private Sub CmdContractInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdContractInfo.Click
        GetContractInfo()

    End Sub

    ''' <summary>
    ''' Builds the updater client, requests the contract's item list, screens the returned status
    ''' text, then fills LsvContractInfo.
    ''' </summary>
    Private Sub GetContractInfo()

        Try
            Dim datasetContract As DataSet
            Dim sCoName As String

            Dim wProxy As Net.WebProxy
            Dim ProdUpdater As com.fenbenex.updater.ProductUpdater
            Dim sURL As String

            ProdUpdater = New com.fenbenex.updater.ProductUpdater
            ' A proxy is attached only when an address is configured. The port is appended only if
            ' it is set, so 'proxy' with port '8080' gives 'proxy:8080'. Credentials are added
            ' only when the settings require a login.
            If DLLRegister.g_sProxyAddress <> "" Then
                If DLLRegister.g_sProxyPort = "" Then
                    sURL = DLLRegister.g_sProxyAddress
                Else
                    sURL = DLLRegister.g_sProxyAddress & ":" & DLLRegister.g_sProxyPort
                End If
                wProxy = New Net.WebProxy(sURL, DLLRegister.g_bByPassLocal)
                If DLLRegister.g_bUserPassRequired = True Then
                    Dim myCredentials As New Net.NetworkCredential(DLLRegister.g_sProxyUser, DLLRegister.g_sProxyPassword)
                    wProxy.Credentials = myCredentials
                End If
                ProdUpdater.Proxy = wProxy
            End If

            datasetContract = New DataSet()

            ' The company name passes through SQL_Str before it is sent to the service.
            sCoName = DLLRegister.SQL_Str(TxtCompany.Text)
            ' Added 3.4.1
            sURL = "CONTRACTINFO"
            ' After this call, sURL is read as a status. Text starting with 'Y' is shown as a
            ' warning and stops the method. Any other non-empty text is tried as a date.
            datasetContract = ProdUpdater.GetServerFileListwCheckEnhanced(TxtContract.Text, "", sCoName, "", sURL, DLLRegister.EnhancedFeedback(Me.ProductVersion))
            If sURL <> "" Then
                If Mid(sURL, 1, 1) = "Y" Then
                    XtraMessageBox.Show(Me, sURL & vbCr & vbCr & "Make sure the company name is spelled exactly as it was sent to you." & vbCr _
                                                            & vbCr & "Please contact the FenbeNex sales office if you are having difficulties.", "FenbeNex Product Updater", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                Else
                    Dim ds As DateTime
                    Try
                        ' Converting non-date text throws, and the empty Catch swallows it so the
                        ' list is still filled. A date earlier than now reports the contract as
                        ' inactive and stops.
                        ds = sURL
                        If ds < Now Then
                            XtraMessageBox.Show(Me, "Contract " & TxtContract.Text & " has become inactive - as of " & ds & vbCrLf & _
                                                                 " Please contact Alex Turner at 555-0100 or email aturner@fenbenex.example to re-activate your Contract.")
                            Exit Sub
                        End If

                    Catch
                    End Try
                End If

            End If

            Dim contractCount As Integer = 0
            If datasetContract.Tables.Count > 0 Then contractCount = datasetContract.Tables(0).Rows.Count

            Dim dr As DataRow
            LsvContractInfo.Items.Clear()

            ' The list becomes visible whenever a table came back, even one with no rows. It is
            ' cleared first, so it never shows stale items.
            If datasetContract.Tables.Count > 0 Then
                If datasetContract.Tables(0).Rows.Count > 0 Then
                    For Each dr In datasetContract.Tables(0).Rows
                        Dim itm As ListViewItem = New ListViewItem(dr("Description").ToString.Trim)

                        itm.SubItems.Add(dr("Quantity").ToString.Trim)
                        itm.SubItems.Add(dr("active").ToString.Trim)
                        itm.SubItems.Add(dr("item").ToString.Trim)
                        LsvContractInfo.Items.Add(itm)
                    Next
                End If

                LsvContractInfo.Visible = True

            End If
        Catch ex As Exception
            ' Any failure, including a missing column in the returned rows, ends here with the
            ' list only partly filled.
            XtraMessageBox.Show(Me, "Error in GetContractInfo:" & ex.Message)

        End Try


    End Sub
End Class
