''' <summary>
''' Displays a caller-supplied error message, SQL text and window caption, all filled in through
''' SetValues; the close button only closes the form.
''' </summary>
Public Class FrmError
    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub SetValues(ByVal vErr As String, ByVal vSql As String, ByVal vCaption As String)
        Me.Text = vCaption
        Rch_Error.Text = vErr
        Rch_Sql.Text = vSql
    End Sub

    Private Sub btClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btClose.Click
        Me.Close()
    End Sub
End Class
