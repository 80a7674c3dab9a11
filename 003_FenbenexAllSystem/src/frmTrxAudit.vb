' Shows an audit trail as a list of lines, each with an icon chosen by AuditImageType. A line can
' also carry the SqlCommand it logged. The command is kept in a keyed Collection, with the key
' built from the list position the line takes. Selecting a line looks that key up and fills the
' SQL text tab and the parameter grid. Two check boxes decide whether the detail tab control and
' its splitter are shown, and which tab pages are visible. Two buttons copy either the whole trail
' or the SQL text to the clipboard.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls

Public Class frmTrxAudit
    Inherits DevExpress.XtraEditors.XtraForm


    ''' <summary>
    ''' Each value is used directly as the list box ImageIndex, so the order must match the images
    ''' in the control's image list.
    ''' </summary>
    Public Enum AuditImageType
        Warning = 0
        Cancel = 1
        ErrorSymbol = 2
        Exclamation = 3
        Database = 4
        GreenBall = 5
        Dialog = 6
        Grid = 7
        ObjTrx = 8
        StoredProc = 9
        Crystal = 10
        Checkbox = 11
        Lightning = 12
        NiceLabel = 13
        SqlScript = 14
        Mail = 15
        Phone = 16
        Globe = 17
        Home = 18
        eMail = 19
        IfStatement = 20
        Printer = 21
    End Enum

    Private f_colCollectionOfSqlCommandObjs As New Collection

    Sub AddAuditLine(enumImage As AuditImageType, sText As String)

        Dim oItem As New ImageListBoxItem
        oItem.ImageIndex = enumImage
        oItem.Value = sText
        Me.ImageListBoxControl1.Items.Add(oItem)
    End Sub

    Sub AddAuditLine(enumImage As AuditImageType, sText As String, oSqlCommandObj As System.Data.SqlClient.SqlCommand)

        Dim oItem As New ImageListBoxItem
        oItem.ImageIndex = enumImage
        oItem.Value = sText
        If oSqlCommandObj Is Nothing = False Then

            Dim iItem As Int16

            ' Count is read before the item is added, so it equals the index the new item will
            ' get, for example 7 gives "ListKey0007". Count is narrowed to Int16, so this
            ' assignment throws once the list holds more than 32767 items.
            iItem = Me.ImageListBoxControl1.Items.Count
            Dim sKey As String = "ListKey" & iItem.ToString.Trim.PadLeft(4, "0")
            f_colCollectionOfSqlCommandObjs.Add(oSqlCommandObj, sKey)
        End If

        Me.ImageListBoxControl1.Items.Add(oItem)

    End Sub

    ''' <summary>
    ''' Because the parameter is ByRef, the caller's variable is replaced by a new table with three
    ''' untyped columns, one per parameter attribute.
    ''' </summary>
    Private Sub BuildSqlParamDataTable(ByRef dtRtnParamters As DataTable)
        'Declare La fonction est primordial afin d'avoir une nouvelle réference de la Datatable

        dtRtnParamters = New DataTable("SqlParameters")
        Dim col As New DataColumn

        dtRtnParamters.Clear()
        dtRtnParamters.Columns.Clear()

        With dtRtnParamters
            .Columns.Add("ParameterName")
            .Columns.Add("ParameterType")
            .Columns.Add("ParameterValue")
        End With

    End Sub

    Private Sub cmdClipboard_Click(sender As Object, e As EventArgs) Handles cmdClipboard.Click
        Clipboard.Clear()

        Dim iLoop As Int16 = 0
        Dim sText As String = ""

        For iLoop = 0 To (Me.ImageListBoxControl1.Items.Count - 1)
            ' Each item's ToString becomes one CRLF-terminated line.
            sText = sText & Me.ImageListBoxControl1.Items(iLoop).ToString & Chr(13) & Chr(10)
        Next

        ' Clipboard.SetText rejects an empty string, so an empty list leaves the clipboard
        ' cleared.
        If sText.Length > 0 Then Clipboard.SetText(sText)
    End Sub

    Private Sub LabelControl1_Click(sender As Object, e As EventArgs) Handles lblListName.Click

    End Sub

    Private Sub ImageListBoxControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ImageListBoxControl1.SelectedIndexChanged
        ' get SQL text cached with the item index, and display it on the SQL text tab..

        If f_colCollectionOfSqlCommandObjs Is Nothing Then Exit Sub
        If f_colCollectionOfSqlCommandObjs.Count = 0 Then Exit Sub

        ' With no selection, SelectedIndex is -1, which pads to "ListKey00-1" and matches no key.
        ' Lines added without a command also have no key, so the previous SQL text and grid stay
        ' on screen.
        Dim sKey As String = "ListKey" & Me.ImageListBoxControl1.SelectedIndex.ToString.Trim.PadLeft(4, "0")

        If f_colCollectionOfSqlCommandObjs.Contains(sKey) = False Then Exit Sub

        ' Any exception while reading the command leaves the panel partly filled or unchanged.
        Try
            Dim oCmd As SqlClient.SqlCommand
            oCmd = f_colCollectionOfSqlCommandObjs(sKey)

            Me.txtSqlText.Text = oCmd.CommandText


            Dim dt As New DataTable
            Call BuildSqlParamDataTable(dt)

            Dim oParams As SqlClient.SqlParameterCollection
            Dim oRow As DataRow
            oParams = oCmd.Parameters

            Dim oParam As SqlClient.SqlParameter


            For Each oParam In oParams
                oRow = dt.NewRow
                oRow("ParameterName") = oParam.ParameterName
                oRow("ParameterType") = oParam.SqlDbType.ToString
                oRow("ParameterValue") = oParam.Value

                dt.Rows.Add(oRow)
            Next

            Me.GridControl1.DataSource = dt

        Catch ex As Exception

        End Try

    End Sub
    Private Sub frmTrxAudit_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' At load only the SQL detail box is considered. The change handlers also take the
        ' start-up values box into account.
        Me.XtraTabControl1.Visible = chkShowSqlDetail.Checked
        Me.SplitterControl1.Visible = chkShowSqlDetail.Checked
    End Sub

    Private Sub pnlBottom_Paint(sender As Object, e As PaintEventArgs) Handles pnlBottom.Paint

    End Sub

    ''' <summary>
    ''' This body matches chkShowStartUpVals_CheckedChanged, so both boxes give the same layout
    ''' whichever one changes. The tab control and splitter show if either box is checked, and each
    ''' page follows its own box.
    ''' </summary>
    Private Sub chkShowSqlDetail_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowSqlDetail.CheckedChanged

        If Me.chkShowSqlDetail.Checked Or Me.chkShowStartUpVals.Checked Then
            Me.XtraTabControl1.Visible = True
            Me.SplitterControl1.Visible = True
        Else
            Me.XtraTabControl1.Visible = False
            Me.SplitterControl1.Visible = False
        End If

        If Me.chkShowStartUpVals.Checked Then
            Me.tpStartUpValues.PageVisible = True
        Else
            Me.tpStartUpValues.PageVisible = False
        End If

        If Me.chkShowSqlDetail.Checked Then
            Me.tpSqlDetail.PageVisible = True
        Else
            Me.tpSqlDetail.PageVisible = False
        End If

    End Sub

    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        Clipboard.Clear()
        Clipboard.Clear()
        ' The length check avoids passing an empty string to SetText.
        If Me.txtSqlText.Text.Length > 0 Then Clipboard.SetText(Me.txtSqlText.Text)
    End Sub


    ''' <summary>
    ''' Keep this in step with chkShowSqlDetail_CheckedChanged.
    ''' </summary>
    Private Sub chkShowStartUpVals_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowStartUpVals.CheckedChanged

        If Me.chkShowSqlDetail.Checked Or Me.chkShowStartUpVals.Checked Then
            Me.XtraTabControl1.Visible = True
            Me.SplitterControl1.Visible = True
        Else
            Me.XtraTabControl1.Visible = False
            Me.SplitterControl1.Visible = False
        End If

        If Me.chkShowStartUpVals.Checked Then
            Me.tpStartUpValues.PageVisible = True
        Else
            Me.tpStartUpValues.PageVisible = False
        End If

        If Me.chkShowSqlDetail.Checked Then
            Me.tpSqlDetail.PageVisible = True
        Else
            Me.tpSqlDetail.PageVisible = False
        End If

    End Sub
End Class
