Imports DevExpress.XtraEditors

Public Class frmMissingCategory

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Shows modally and binds the "image" and "name" columns of dtMissing.
    ''' </summary>
    Public Sub LoadMissingCategories(ByVal dtMissing As DataTable)
        GridControl1.DataSource = dtMissing
        Me.ShowDialog()
    End Sub
End Class
