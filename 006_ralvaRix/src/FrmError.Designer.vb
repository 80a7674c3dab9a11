Partial Class FrmError
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Rch_Sql As System.Windows.Forms.RichTextBox
    Friend WithEvents Rch_Error As System.Windows.Forms.RichTextBox
    Friend WithEvents btClose As System.Windows.Forms.Button
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmError))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Rch_Sql = New System.Windows.Forms.RichTextBox()
        Me.Rch_Error = New System.Windows.Forms.RichTextBox()
        Me.btClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Error Returned:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 120)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Sql Code:"
        '
        'Rch_Sql
        '
        Me.Rch_Sql.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Rch_Sql.HideSelection = False
        Me.Rch_Sql.Location = New System.Drawing.Point(8, 144)
        Me.Rch_Sql.Name = "Rch_Sql"
        Me.Rch_Sql.ReadOnly = True
        Me.Rch_Sql.Size = New System.Drawing.Size(704, 291)
        Me.Rch_Sql.TabIndex = 5
        Me.Rch_Sql.Text = ""
        '
        'Rch_Error
        '
        Me.Rch_Error.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Rch_Error.HideSelection = False
        Me.Rch_Error.Location = New System.Drawing.Point(8, 32)
        Me.Rch_Error.Name = "Rch_Error"
        Me.Rch_Error.ReadOnly = True
        Me.Rch_Error.Size = New System.Drawing.Size(704, 80)
        Me.Rch_Error.TabIndex = 6
        Me.Rch_Error.Text = ""
        '
        'btClose
        '
        Me.btClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btClose.Location = New System.Drawing.Point(626, 448)
        Me.btClose.Name = "btClose"
        Me.btClose.Size = New System.Drawing.Size(90, 26)
        Me.btClose.TabIndex = 7
        Me.btClose.Text = "E&xit"
        '
        'FrmError
        '
        Me.AcceptButton = Me.btClose
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btClose
        Me.ClientSize = New System.Drawing.Size(728, 486)
        Me.Controls.Add(Me.btClose)
        Me.Controls.Add(Me.Rch_Error)
        Me.Controls.Add(Me.Rch_Sql)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmError"
        Me.Text = "Sql Error:"
        Me.ResumeLayout(False)

    End Sub
End Class
