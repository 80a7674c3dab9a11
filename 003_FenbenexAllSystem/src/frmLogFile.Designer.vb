<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLogFile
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtMainSql = New System.Windows.Forms.RichTextBox()
        Me.pnlBottom = New DevExpress.XtraEditors.PanelControl()
        Me.cmdClipboard = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.pnlBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtMainSql
        '
        Me.txtMainSql.BackColor = System.Drawing.Color.White
        Me.txtMainSql.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMainSql.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtMainSql.Location = New System.Drawing.Point(0, 0)
        Me.txtMainSql.Name = "txtMainSql"
        Me.txtMainSql.ReadOnly = True
        Me.txtMainSql.Size = New System.Drawing.Size(529, 452)
        Me.txtMainSql.TabIndex = 20
        Me.txtMainSql.Text = ""
        '
        'pnlBottom
        '
        Me.pnlBottom.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.pnlBottom.Appearance.Options.UseBackColor = True
        Me.pnlBottom.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlBottom.Controls.Add(Me.cmdClipboard)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 452)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(529, 32)
        Me.pnlBottom.TabIndex = 21
        '
        'cmdClipboard
        '
        Me.cmdClipboard.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdClipboard.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClipboard.Appearance.Options.UseFont = True
        Me.cmdClipboard.CausesValidation = False
        Me.cmdClipboard.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClipboard.Location = New System.Drawing.Point(4, 3)
        Me.cmdClipboard.Name = "cmdClipboard"
        Me.cmdClipboard.Size = New System.Drawing.Size(90, 26)
        Me.cmdClipboard.TabIndex = 20
        Me.cmdClipboard.Text = "Clipboard"
        '
        'frmLogFile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(529, 484)
        Me.Controls.Add(Me.txtMainSql)
        Me.Controls.Add(Me.pnlBottom)
        Me.MinimizeBox = False
        Me.Name = "frmLogFile"
        Me.ShowIcon = False
        Me.Text = "Log File"
        CType(Me.pnlBottom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents txtMainSql As System.Windows.Forms.RichTextBox
    Friend WithEvents pnlBottom As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cmdClipboard As DevExpress.XtraEditors.SimpleButton
End Class
