' Dialog that shows servers from a supplied DataView as a checked list and exposes the items the
' user checked. The caller sets ServerList before showing the form and reads SelectedServers
' afterwards.
Imports DevExpress.XtraEditors

Public Class frmServerRemove
    Inherits DevExpress.XtraEditors.XtraForm

    Public ReadOnly Property SelectedServers() As DevExpress.XtraEditors.BaseCheckedListBoxControl.CheckedItemCollection
        Get
            Return clbServersToRemove.CheckedItems
        End Get
    End Property

    Public WriteOnly Property ServerList() As DataView
        Set(ByVal value As DataView)
            ' Binding replaces any earlier list. The view must have a Server column, because it
            ' supplies the text shown for each item.
            clbServersToRemove.DataSource = value
            clbServersToRemove.DisplayMember = "Server"
        End Set
    End Property

    Private Sub frmServerRemove_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' OK starts disabled and is enabled only while the list has a checked item.
    ''' </summary>
    Private Sub clbServersToRemove_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles clbServersToRemove.SelectedIndexChanged, clbServersToRemove.ItemCheck
        If clbServersToRemove.CheckedItems.Count > 0 Then
            cmdOK.Enabled = True
        Else
            cmdOK.Enabled = False
        End If
    End Sub

End Class
