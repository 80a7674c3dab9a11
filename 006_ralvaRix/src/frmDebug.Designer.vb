<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDebug
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.clbFlags = New System.Windows.Forms.CheckedListBox()
        Me.btSave = New System.Windows.Forms.Button()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'clbFlags
        '
        Me.clbFlags.CheckOnClick = True
        Me.clbFlags.Location = New System.Drawing.Point(12, 12)
        Me.clbFlags.Name = "clbFlags"
        Me.clbFlags.Size = New System.Drawing.Size(260, 169)
        Me.clbFlags.TabIndex = 0
        '
        'btSave
        '
        Me.btSave.Location = New System.Drawing.Point(96, 191)
        Me.btSave.Name = "btSave"
        Me.btSave.Size = New System.Drawing.Size(85, 26)
        Me.btSave.TabIndex = 1
        Me.btSave.Text = "&Save"
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btCancel.Location = New System.Drawing.Point(187, 191)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.Size = New System.Drawing.Size(85, 26)
        Me.btCancel.TabIndex = 2
        Me.btCancel.Text = "&Cancel"
        '
        'frmDebug
        '
        Me.AcceptButton = Me.btSave
        Me.CancelButton = Me.btCancel
        Me.ClientSize = New System.Drawing.Size(284, 229)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btSave)
        Me.Controls.Add(Me.clbFlags)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDebug"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Debug Flags"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents clbFlags As System.Windows.Forms.CheckedListBox
    Friend WithEvents btSave As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
End Class
