<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDesktopShortcut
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
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.chkDontAsk = New DevExpress.XtraEditors.CheckEdit()
        Me.btYes = New DevExpress.XtraEditors.SimpleButton()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.btNo = New DevExpress.XtraEditors.SimpleButton()
        Me.PictureEdit1 = New DevExpress.XtraEditors.PictureEdit()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.lblItem = New DevExpress.XtraEditors.LabelControl()
        Me.lblItemDesc = New DevExpress.XtraEditors.LabelControl()
        Me.Panel2.SuspendLayout()
        CType(Me.chkDontAsk.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.chkDontAsk)
        Me.Panel2.Controls.Add(Me.btYes)
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Controls.Add(Me.btNo)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 95)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(10)
        Me.Panel2.Size = New System.Drawing.Size(338, 46)
        Me.Panel2.TabIndex = 3
        '
        'chkDontAsk
        '
        Me.chkDontAsk.Location = New System.Drawing.Point(12, 15)
        Me.chkDontAsk.Name = "chkDontAsk"
        Me.chkDontAsk.Properties.Caption = "Don't Ask Again"
        Me.chkDontAsk.Size = New System.Drawing.Size(115, 19)
        Me.chkDontAsk.TabIndex = 4
        '
        'btYes
        '
        Me.btYes.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btYes.Dock = System.Windows.Forms.DockStyle.Right
        Me.btYes.Location = New System.Drawing.Point(140, 10)
        Me.btYes.Name = "btYes"
        Me.btYes.Size = New System.Drawing.Size(90, 26)
        Me.btYes.TabIndex = 3
        Me.btYes.Text = "Yes"
        '
        'Panel3
        '
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel3.Location = New System.Drawing.Point(230, 10)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(8, 26)
        Me.Panel3.TabIndex = 2
        '
        'btNo
        '
        Me.btNo.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btNo.Dock = System.Windows.Forms.DockStyle.Right
        Me.btNo.Location = New System.Drawing.Point(238, 10)
        Me.btNo.Name = "btNo"
        Me.btNo.Size = New System.Drawing.Size(90, 26)
        Me.btNo.TabIndex = 0
        Me.btNo.Text = "No"
        '
        'PictureEdit1
        '
        Me.PictureEdit1.EditValue = Global.ralvaRix.My.Resources.Resources.Question
        Me.PictureEdit1.Location = New System.Drawing.Point(14, 12)
        Me.PictureEdit1.Name = "PictureEdit1"
        Me.PictureEdit1.Properties.AllowFocused = False
        Me.PictureEdit1.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.PictureEdit1.Properties.Appearance.Options.UseBackColor = True
        Me.PictureEdit1.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.PictureEdit1.Properties.ReadOnly = True
        Me.PictureEdit1.Size = New System.Drawing.Size(50, 45)
        Me.PictureEdit1.TabIndex = 4
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(82, 22)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(189, 13)
        Me.LabelControl1.TabIndex = 5
        Me.LabelControl1.Text = "Would you like to create a shortcut for:"
        '
        'lblItem
        '
        Me.lblItem.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblItem.Location = New System.Drawing.Point(82, 41)
        Me.lblItem.Name = "lblItem"
        Me.lblItem.Size = New System.Drawing.Size(28, 13)
        Me.lblItem.TabIndex = 6
        Me.lblItem.Text = "Item"
        '
        'lblItemDesc
        '
        Me.lblItemDesc.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblItemDesc.Location = New System.Drawing.Point(82, 60)
        Me.lblItemDesc.Name = "lblItemDesc"
        Me.lblItemDesc.Size = New System.Drawing.Size(58, 13)
        Me.lblItemDesc.TabIndex = 7
        Me.lblItemDesc.Text = "Item Desc"
        '
        'frmDesktopShortcut
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(338, 141)
        Me.Controls.Add(Me.lblItemDesc)
        Me.Controls.Add(Me.lblItem)
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.PictureEdit1)
        Me.Controls.Add(Me.Panel2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDesktopShortcut"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Desktop Shortcut"
        Me.Panel2.ResumeLayout(False)
        CType(Me.chkDontAsk.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents btYes As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents btNo As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents chkDontAsk As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents PictureEdit1 As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblItem As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblItemDesc As DevExpress.XtraEditors.LabelControl

End Class
