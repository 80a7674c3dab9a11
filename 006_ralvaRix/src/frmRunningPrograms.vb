''' <summary>
''' Shown before an update when programs that the update replaces are running: lists the EXE items
''' of dsFiles whose process is running, so the user can close them. Retry checks again and closes
''' the form once none is left; Continue goes on with the update as it is.
''' </summary>
Public Class frmRunningPrograms

    ''' <summary>
    ''' The files of the update; the first table has an "item" column of file names.
    ''' </summary>
    Public dsFiles As DataSet

    Private Sub frmRunningPrograms_Load(sender As Object, e As EventArgs) Handles Me.Load
        FillList()
    End Sub

    ''' <summary>
    ''' Returns the number of programs listed.
    ''' </summary>
    Private Function FillList() As Integer
        lstPrograms.Items.Clear()
        If dsFiles Is Nothing OrElse dsFiles.Tables.Count = 0 Then Return 0
        For Each dr As DataRow In dsFiles.Tables(0).Rows
            Dim sItem As String = dr("item").ToString.Trim
            If sItem.ToUpper.EndsWith(".EXE") Then
                Dim sName As String = IO.Path.GetFileNameWithoutExtension(sItem)
                If Process.GetProcessesByName(sName).Length > 0 AndAlso Not lstPrograms.Items.Contains(sItem) Then
                    lstPrograms.Items.Add(sItem)
                End If
            End If
        Next
        Return lstPrograms.Items.Count
    End Function

    Private Sub btRetry_Click(sender As Object, e As EventArgs) Handles btRetry.Click
        If FillList() = 0 Then Me.Close()
    End Sub

    Private Sub btContinue_Click(sender As Object, e As EventArgs) Handles btContinue.Click
        Me.Close()
    End Sub

End Class
