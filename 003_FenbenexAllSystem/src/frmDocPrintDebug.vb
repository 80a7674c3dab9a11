Imports DevExpress.XtraEditors
Imports Fenbenex.AllPrint

Public Class frmDocPrintDebug
    ''' <summary>
    ''' text to show in the main sql window
    ''' </summary>
    ''' <param name="value"></param>
    Public WriteOnly Property SqlTextDetail As String
        Set(value As String)
            ' Set the text before formatting, because FormatSQL reads the SQL back from
            ' txtMainSql.
            Me.txtMainSql.Text = value
            '----Format it
            FormatSQL(False)
            ' value must not be Nothing or Trim throws. Whitespace-only text leaves the splitter
            ' and copy button as they were, and nothing here hides them again.
            If value.Trim <> "" Then
                SplitterControl1.Visible = True
                cmdClipBoardDetail.Visible = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' color sql correctly
    ''' </summary>
    ''' <param name="bMain">True for main, false for detail</param>
    Private Sub FormatSQL(ByVal bMain As Boolean)
        '----Get the SQL
        Using o As New cQueryUtility
            Dim sErr As String = ""
            Try
                o.FormatRichTextSQL(txtMainSql.Text, txtMainSql.Rtf, sErr)
            Catch ex As Exception
            End Try
        End Using
    End Sub
    '----Button handlers
    Private Sub cmdClipBoardDetail_Click(sender As Object, e As EventArgs) Handles cmdClipBoardDetail.Click
        Clipboard.Clear()
        If txtMainSql.Text.Length > 0 Then Clipboard.SetText(txtMainSql.Text)
    End Sub
End Class
