''' <summary>
''' Loads a contract's backup list from the updater proxy into a grid once the form is shown, then
''' reports the user's choice through dBackupDate: OK stores the focused row's Date, and Cancel
''' stores the earliest possible date.
''' </summary>
Public Class frmBackupList
    Public sContract As String = ""
    Public dBackupDate As Date

    Public Function FillList()
        Dim pu As com.fenbenex.updater.ProductUpdater = Start.Proxy
        Dim oRESULT As Object, dt As DataTable, sMessage As String
        sMessage = ""
        pu.ReturnBackupList(sContract, dt, sMessage)
        If dt.Rows.Count = 0 Then
            lblNoBackups.Visible = True
        Else
            lblNoBackups.Visible = False
        End If
        gcBackup.DataSource = dt
        Return oRESULT

    End Function

    Private Sub frmBackupList_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Call FillList()
    End Sub

    Private Sub btCancel_Click(sender As Object, e As EventArgs) Handles btCancel.Click
        ' The earliest possible Date marks "no backup chosen", so a caller can tell a cancel apart
        ' from a real backup date.
        dBackupDate = CDate("1/1/0001 12:00:00 AM") 'assign dummy date
        Me.Close()
    End Sub

    Private Sub btOK_Click(sender As Object, e As EventArgs) Handles btOK.Click
        'assign the selected date - the date is the backup indicator
        dBackupDate = gvBackup.GetRowCellValue(gvBackup.FocusedRowHandle, "Date")
        Me.Close()
    End Sub
End Class
