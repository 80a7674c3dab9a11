''' <summary>
''' A modal prompt asking whether to update from the current build to a new one. The caller sets the
''' three public fields, then calls LoadMessage, which shows the form and returns the result that
''' btYes or btNo stored before closing it; closing the form any other way returns the default value
''' None. When the whole-number part of the new build is higher, Yes stays disabled until the
''' confirmation box is checked.
''' </summary>
Public Class frmBatchUpdate
    Public sCurrentBatch As String
    Public sNewBatch As String
    Public sFileCount As String

    Dim oUpdate As Windows.Forms.DialogResult

    Private Sub frmBatchUpdate_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblCurrent.Text = "Current Build: " & sCurrentBatch
        lblNew.Text = "New Build: " & sNewBatch
        lblClickHere.Text = "Click here to see what's new in Build " & sNewBatch
        txtWhatsNewLink.Text = "What's New in Build " & sNewBatch
        Dim links As New LinkLabel.Link()
        links.LinkData = "http://docs.example/sapdocumentation/#t=What_s_New_in_Build_" & sNewBatch & ".htm"
        ' The link spans the label's whole text.
        txtWhatsNewLink.Links.Add(0, Len(txtWhatsNewLink.Text), links)

        If sFileCount.Trim = "1" Then
            lblFiles.Text = "There is 1 file that need to be updated for the new build."
        Else
            lblFiles.Text = "There are " & sFileCount.Trim & " files that need to be updated for the new build."
        End If

        ' A build string that fails to parse leaves its value at 0. For example, 4.2 to 5.0
        ' compares 4 with 5 and requires confirmation, while 4.1 to 4.3 does not.
        Dim dCurrent As Double
        Double.TryParse(sCurrentBatch, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, dCurrent)
        Dim dNew As Double
        Double.TryParse(sNewBatch, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, dNew)
        If Math.Floor(dCurrent) < Math.Floor(dNew) Then
            chkConfirm.Checked = False
            chkConfirm.Visible = True
            btYes.Enabled = False
        End If

    End Sub

    Private Sub txtWhatsNewLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles txtWhatsNewLink.LinkClicked
        ' Opens the address rebuilt from sNewBatch, not the stored LinkData.
        System.Diagnostics.Process.Start("http://docs.example/sapdocumentation/#t=What_s_New_in_Build_" & sNewBatch & ".htm")
    End Sub

    Public Function LoadMessage() As System.Windows.Forms.DialogResult
        Me.ShowDialog()

        Return oUpdate
    End Function

    Private Sub btYes_Click(sender As Object, e As EventArgs) Handles btYes.Click
        ' Yes takes effect only while the box is checked, even when the box is hidden.
        If chkConfirm.Checked Then
            oUpdate = Windows.Forms.DialogResult.Yes
            Me.Close()
        End If
    End Sub

    Private Sub btNo_Click(sender As Object, e As EventArgs) Handles btNo.Click
        oUpdate = Windows.Forms.DialogResult.No
        Me.Close()
    End Sub

    Private Sub chkConfirm_CheckedChanged(sender As Object, e As EventArgs) Handles chkConfirm.CheckedChanged
        ' Unchecking disables Yes again.
        btYes.Enabled = chkConfirm.Checked
    End Sub

End Class
