''' <summary>
''' Tools > Set Debug Flags: the flags of DebugOptions.ini, the file that 003's DebugFlags keeps too, through
''' cDebugFlagsClone's table of the file. Load ticks each flag line that is on; Save writes every line of the
''' table back with the ticks, so the flags that only the other programs know stay as they were.
''' </summary>
Public Class frmDebug

    Private m_oDebugFlags As New cDebugFlagsClone
    Private m_dtFlags As DataTable = Nothing
    Private m_lstFlagRows As New List(Of DataRow)

    Private Sub frmDebug_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim bFound As Boolean = False
        Dim sErrMsg As String = ""
        Dim iRtn As Integer = m_oDebugFlags.ReturnFileDataTable(bFound, m_dtFlags, sErrMsg)
        ' With no file yet the table stays Nothing: the file is built first, every known flag off.
        If iRtn = 0 AndAlso m_dtFlags Is Nothing Then
            iRtn = m_oDebugFlags.BuildDebugOptionFile(sErrMsg)
            If iRtn = 0 Then iRtn = m_oDebugFlags.ReturnFileDataTable(bFound, m_dtFlags, sErrMsg)
        End If
        If iRtn <> 0 Then
            m_dtFlags = Nothing
            DevExpress.XtraEditors.XtraMessageBox.Show(Me, sErrMsg, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        ' The section lines ("[SYSTEM]") are GROUP rows; only the VALUE rows are flags.
        For Each drFlag As DataRow In m_dtFlags.Select("Type = 'VALUE'", "SeqNo")
            m_lstFlagRows.Add(drFlag)
            clbFlags.Items.Add(drFlag("Name").ToString, CBool(drFlag("SettingValue")))
        Next
    End Sub

    Private Sub btSave_Click(sender As Object, e As EventArgs) Handles btSave.Click
        Dim sErrMsg As String = ""
        ' The items are in the order of m_lstFlagRows.
        For iItem As Integer = 0 To m_lstFlagRows.Count - 1
            m_lstFlagRows(iItem)("SettingValue") = clbFlags.GetItemChecked(iItem)
        Next
        If m_oDebugFlags.SaveSettings(m_dtFlags, sErrMsg) <> 0 Then
            DevExpress.XtraEditors.XtraMessageBox.Show(Me, sErrMsg, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        Me.Close()
    End Sub

    Private Sub btCancel_Click(sender As Object, e As EventArgs) Handles btCancel.Click
        Me.Close()
    End Sub

End Class
