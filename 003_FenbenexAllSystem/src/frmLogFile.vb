''' <summary>
''' Puts the SQL text shown in the log form onto the clipboard, clearing the clipboard first so that
''' an empty text box leaves nothing behind.
''' </summary>
Public Class frmLogFile
    Private Sub cmdClipboard_Click(sender As System.Object, e As System.EventArgs) Handles cmdClipboard.Click
        Clipboard.Clear()
        If txtMainSql.Text.Length > 0 Then Clipboard.SetText(txtMainSql.Text)
    End Sub
End Class
