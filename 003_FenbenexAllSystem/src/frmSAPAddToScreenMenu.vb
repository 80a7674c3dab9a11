' Dialog that lists the right-click categories linked to one process and lets the user add, edit
' or delete them. Load stores the connection and process ID and then shows the form modally, so
' the form's Load handler can query with them. Every button action except Close ends by re-running
' LoadCategories, so the grid is refreshed from the database. Adding and editing are handed to
' frmSAPAddB1RightClickMapping. Deleting runs two SQL statements on one opened connection and
' commits only if both succeed.
Imports DevExpress

Public Class frmSAPAddToScreenMenu

    Private c_sProcessID As String = ""
    Private sFormID As String
    Private Conn As New ConnectionInfo
    ''' <summary>
    ''' Runs once for the type, before any instance exists, so DevExpress form skins are enabled
    ''' before this dialog is built.
    ''' </summary>
    Shared Sub New()
        DevExpress.Skins.SkinManager.EnableFormSkins()
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The fields must be set before ShowDialog, because the Load event fires during ShowDialog and
    ''' LoadCategories reads them.
    ''' </summary>
    Public Function Load(ByVal oConn As ConnectionInfo, ByVal sProcessID As String) As Object
        Conn = oConn
        c_sProcessID = sProcessID

        Me.ShowDialog()
    End Function

    Private Sub frmSAPAddToScreenMenu_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sRtnErr As String = ""
        Call LoadCategories(sRtnErr)
    End Sub

    ''' <summary>
    ''' Returns the code from ReturnValues. The grid is rebound only when that code is 0, so on
    ''' failure the old rows stay and the message is left in sRtnErr. Level 0 rows show as Header
    ''' and all others as Detail. A quote in the process ID is doubled, so AB'C is sent as 'AB''C'.
    ''' </summary>
    Private Function LoadCategories(ByRef sRtnErr As String) As Integer
        Dim sSQL As String = ""
        Dim oDT As DataTable
        Dim bRecordsFound As Boolean = False

        sSQL = "select c.name as ""NAME"","
        sSQL = sSQL & "case when c.level = 0 then 'Header' else 'Detail' end as ""LEVEL"","
        sSQL = sSQL & "c.parentid as ""PARENTID"","
        sSQL = sSQL & "c.image16 as ""MAPPING"","
        sSQL = sSQL & "c.categoryid as ""CATEGORYID"" "
        sSQL = sSQL & "from wsprocesslinkage p inner join wscategory c "
        sSQL = sSQL & "on p.categoryid = c.categoryid and c.type = 'RIGHTCLICK' "
        sSQL = sSQL & "where p.processid = '" & Replace(c_sProcessID, "'", "''") & "' "
        sSQL = sSQL & "and c.isdeleted = 0"

        LoadCategories = Conn.SqlProcessor.ReturnValues(sSQL, False, oDT, bRecordsFound, sRtnErr)

        If LoadCategories = 0 Then
            GridControl1.DataSource = oDT
        End If
    End Function

    Private Sub btClose_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btClose.Click
        Me.Close()
    End Sub

    Private Sub btNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btNew.Click
        Dim sRtnErr As String = ""
        Dim frmNew As New frmSAPAddB1RightClickMapping

        ' A nonzero result shows the returned error, but the grid is reloaded in either case.
        If frmNew.LoadAdd(Conn, c_sProcessID, sRtnErr) <> 0 Then
            MsgBox(sRtnErr)
        End If

        Call LoadCategories(sRtnErr)
    End Sub

    Private Sub btDelete_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDelete.Click
        Dim sSQL As String = ""
        Dim sRtnErr As String = ""
        Dim bRecordsFound As Boolean = False
        Dim oCmd As New SqlClient.SqlCommand

        ' If no row is focused or the row has no CATEGORYID, there is nothing to delete.
        If GridView1.GetRowCellValue(GridView1.FocusedRowHandle, GridView1.Columns("CATEGORYID")) Is Nothing Then Exit Sub

        Call Conn.OpenFenbenexConnection(True, sRtnErr)

        sSQL = "delete from wscategory where categoryid = " & _
            "'" & Replace(GridView1.GetRowCellValue(GridView1.FocusedRowHandle, GridView1.Columns("CATEGORYID")).ToString, "'", "''") & "'"

        ' On failure the connection is closed with Rollback, which undoes this batch before the
        ' error is shown.
        If Conn.SqlProcessor.ProcessSQL(sSQL, True, sRtnErr) <> 0 Then
            Call Conn.CloseFenbenexConnection(TrxEnums.TransactionAction.Rollback, sRtnErr)
            MsgBox(sRtnErr)
            Exit Sub
        End If

        sSQL = "delete from wsprocesslinkage where categoryid = " & _
            "'" & Replace(GridView1.GetRowCellValue(GridView1.FocusedRowHandle, GridView1.Columns("CATEGORYID")).ToString, "'", "''") & "'" & _
            " and processid = '" & Replace(c_sProcessID, "'", "''") & "'"

        If Conn.SqlProcessor.ProcessSQL(sSQL, True, sRtnErr) <> 0 Then
            Call Conn.CloseFenbenexConnection(TrxEnums.TransactionAction.Rollback, sRtnErr)
            MsgBox(sRtnErr)
            Exit Sub
        End If

        ' Commit is reached only after both deletes have returned 0.
        Call Conn.CloseFenbenexConnection(TrxEnums.TransactionAction.Commit, sRtnErr)
        Call LoadCategories(sRtnErr)
    End Sub

    Private Sub btProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btProperties.Click
        Dim sRtnErr As String = ""
        Dim frmNew As New frmSAPAddB1RightClickMapping

        If GridView1.GetRowCellValue(GridView1.FocusedRowHandle, GridView1.Columns("CATEGORYID")) Is Nothing Then Exit Sub

        If frmNew.LoadEdit(Conn, c_sProcessID, GridView1.GetRowCellValue(GridView1.FocusedRowHandle, GridView1.Columns("CATEGORYID")).ToString, sRtnErr) <> 0 Then
            MsgBox(sRtnErr)
        End If

        Call LoadCategories(sRtnErr)
    End Sub
End Class
