''' <summary>
''' The SQL error form FrmError with the choice to run the failed script again: with bAllowRetry set
''' a Retry button shows, and pressing it sets bRetry and closes the form.
''' </summary>
Public Class frmSQLError
    Inherits FrmError

    Public bAllowRetry As Boolean = False
    Public bRetry As Boolean = False

    Private WithEvents btRetry As New System.Windows.Forms.Button

    Private Sub frmSQLError_Load(sender As Object, e As EventArgs) Handles Me.Load
        btRetry.Text = "&Retry"
        btRetry.Size = btClose.Size
        btRetry.Location = New System.Drawing.Point(btClose.Left - btClose.Width - 6, btClose.Top)
        btRetry.Anchor = btClose.Anchor
        btRetry.Visible = bAllowRetry
        Me.Controls.Add(btRetry)
    End Sub

    Private Sub btRetry_Click(sender As Object, e As EventArgs) Handles btRetry.Click
        bRetry = True
        Me.Close()
    End Sub

End Class
