' Turns a yes or no answer, together with the state of the don't-ask checkbox, into one of four
' dialog results.
Imports DevExpress.XtraEditors

Public Class frmDesktopShortcut

    Public pStr_Title As String

    Private Sub btYes_Click(sender As Object, e As EventArgs) Handles btYes.Click
        ' Yes with the box checked returns Yes and without it returns OK, so callers can tell the
        ' two apart.
        If chkDontAsk.Checked Then
            Me.DialogResult = DialogResult.Yes
        Else
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
        Me.Close()
    End Sub

    Private Sub btNo_Click(sender As Object, e As EventArgs) Handles btNo.Click
        ' A no returns Abort when the box is checked and Cancel otherwise.
        If chkDontAsk.Checked Then
            Me.DialogResult = DialogResult.Abort
        Else
            Me.DialogResult = DialogResult.Cancel
        End If
        Me.Close()
    End Sub
End Class
