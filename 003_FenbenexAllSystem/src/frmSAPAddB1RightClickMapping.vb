Imports System.Data.SqlClient

''' <summary>
''' Adds or edits one right-click mapping of an SAP B1 form for a process: a wscategory row of type
''' RIGHTCLICK (NAME = the B1 form, PARENTID = its form type, LEVEL 0 header or 1 detail, IMAGE16 = the
''' mapping) and, when added, its wsprocesslinkage row.
''' </summary>
Public Class frmSAPAddB1RightClickMapping

    Private Conn As ConnectionInfo
    Private c_sProcessID As String = ""
    Private c_sCategoryID As String = ""
    Private c_bAddMode As Boolean = True

    Public Sub New()
        InitializeComponent()
        cmbLevel.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Shows the form empty; Save adds the mapping to the process. Returns 0, also when cancelled.
    ''' </summary>
    Public Function LoadAdd(ByVal oConn As ConnectionInfo, ByVal sProcessID As String, ByRef sRtnErr As String) As Integer
        Conn = oConn
        c_sProcessID = sProcessID
        c_sCategoryID = Guid.NewGuid.ToString.ToUpper
        c_bAddMode = True
        Me.ShowDialog()
        Return 0
    End Function

    ''' <summary>
    ''' Shows the mapping sCategoryID; Save updates it. Returns -1 with sRtnErr set when it cannot be
    ''' read, otherwise 0.
    ''' </summary>
    Public Function LoadEdit(ByVal oConn As ConnectionInfo, ByVal sProcessID As String, ByVal sCategoryID As String, ByRef sRtnErr As String) As Integer
        Conn = oConn
        c_sProcessID = sProcessID
        c_sCategoryID = sCategoryID
        c_bAddMode = False
        Dim drRow As DataRow = Nothing
        Dim bFound As Boolean = False
        Using oCmd As New SqlCommand("select name as ""NAME"", level as ""LEVEL"", parentid as ""PARENTID"", image16 as ""MAPPING"" from wscategory where categoryid = @CategoryID")
            oCmd.Parameters.AddWithValue("@CategoryID", sCategoryID)
            If Conn.SqlProcessor.ReturnSingleRow(oCmd, False, drRow, bFound, sRtnErr) <> 0 Then Return -1
        End Using
        If Not bFound Then
            sRtnErr = "Mapping " & sCategoryID & " not found"
            Return -1
        End If
        txtName.Text = drRow("NAME").ToString
        txtFormType.Text = drRow("PARENTID").ToString
        cmbLevel.SelectedIndex = If(Val(drRow("LEVEL").ToString) = 0, 0, 1)
        txtMapping.Text = drRow("MAPPING").ToString
        Me.ShowDialog()
        Return 0
    End Function

    ''' <summary>
    ''' Both statements of an add run in one transaction, committed only when both succeed.
    ''' </summary>
    Private Function SaveMapping(ByRef sRtnErr As String) As Integer
        Dim oCmds As New List(Of SqlCommand)
        Dim oCmd As SqlCommand
        If c_bAddMode Then
            oCmd = New SqlCommand("insert into wscategory (categoryid, name, level, parentid, image16, type, isdeleted) " & _
                                  "values (@CategoryID, @Name, @Level, @ParentID, @Mapping, 'RIGHTCLICK', 0)")
            oCmds.Add(oCmd)
            Dim oLink As New SqlCommand("insert into wsprocesslinkage (processid, categoryid) values (@ProcessID, @CategoryID)")
            oLink.Parameters.AddWithValue("@ProcessID", c_sProcessID)
            oLink.Parameters.AddWithValue("@CategoryID", c_sCategoryID)
            oCmds.Add(oLink)
        Else
            oCmd = New SqlCommand("update wscategory set name = @Name, level = @Level, parentid = @ParentID, image16 = @Mapping " & _
                                  "where categoryid = @CategoryID")
            oCmds.Add(oCmd)
        End If
        oCmd.Parameters.AddWithValue("@CategoryID", c_sCategoryID)
        oCmd.Parameters.AddWithValue("@Name", txtName.Text.Trim)
        oCmd.Parameters.AddWithValue("@Level", cmbLevel.SelectedIndex)
        oCmd.Parameters.AddWithValue("@ParentID", txtFormType.Text.Trim)
        oCmd.Parameters.AddWithValue("@Mapping", txtMapping.Text.Trim)

        If Conn.OpenFenbenexConnection(True, sRtnErr) <> 0 Then Return -1
        For Each oSave As SqlCommand In oCmds
            If Conn.SqlProcessor.ProcessSQL(oSave, True, sRtnErr) <> 0 Then
                Dim sRollbackErr As String = ""
                Conn.CloseFenbenexConnection(TrxEnums.TransactionAction.Rollback, sRollbackErr)
                Return -1
            End If
        Next
        Return Conn.CloseFenbenexConnection(TrxEnums.TransactionAction.Commit, sRtnErr)
    End Function

    Private Sub btSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSave.Click
        Dim sRtnErr As String = ""
        If txtName.Text.Trim = "" Then
            MsgBox("Enter the B1 form.")
            Exit Sub
        End If
        If SaveMapping(sRtnErr) <> 0 Then
            MsgBox(sRtnErr)
            Exit Sub
        End If
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
