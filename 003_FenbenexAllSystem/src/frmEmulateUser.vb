''' <summary>
''' Shows user rows in a grid and exposes the focused row through SelectedRow, which the caller
''' reads after a double-click closes the dialog with OK.
''' </summary>
Public Class frmEmulateUser

    Public ReadOnly Property SelectedRow() As DataRow
        Get
            Return gvUserList.GetDataRow(gvUserList.FocusedRowHandle)
        End Get
    End Property

    Private Sub frmEmulateUser_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Public Sub AssignUserDataTable(ByVal dtDataTable As DataTable)
        gcUserList.DataSource = dtDataTable
        ' An empty table leaves cmdOk in whatever enabled state it already had.
        If dtDataTable.Rows.Count > 0 Then
            cmdOk.Enabled = True
        End If

    End Sub

    Private Sub gvUserList_DoubleClick(sender As Object, e As EventArgs) Handles gvUserList.DoubleClick
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
