Namespace Global.Fenbenex.AllPrint

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class frmPrintPreview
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
            Me.lstPages = New System.Windows.Forms.ListBox()
            Me.pnlPage = New System.Windows.Forms.Panel()
            Me.picPage = New System.Windows.Forms.PictureBox()
            Me.pnlBottom = New DevExpress.XtraEditors.PanelControl()
            Me.cmdPrint = New DevExpress.XtraEditors.SimpleButton()
            Me.cmdClose = New DevExpress.XtraEditors.SimpleButton()
            Me.pnlPage.SuspendLayout()
            CType(Me.picPage, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.pnlBottom, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.pnlBottom.SuspendLayout()
            Me.SuspendLayout()
            '
            'lstPages
            '
            Me.lstPages.Dock = System.Windows.Forms.DockStyle.Left
            Me.lstPages.IntegralHeight = False
            Me.lstPages.Location = New System.Drawing.Point(0, 0)
            Me.lstPages.Name = "lstPages"
            Me.lstPages.Size = New System.Drawing.Size(200, 520)
            Me.lstPages.TabIndex = 0
            '
            'pnlPage
            '
            Me.pnlPage.AutoScroll = True
            Me.pnlPage.BackColor = System.Drawing.Color.Gray
            Me.pnlPage.Controls.Add(Me.picPage)
            Me.pnlPage.Dock = System.Windows.Forms.DockStyle.Fill
            Me.pnlPage.Location = New System.Drawing.Point(200, 0)
            Me.pnlPage.Name = "pnlPage"
            Me.pnlPage.Size = New System.Drawing.Size(584, 520)
            Me.pnlPage.TabIndex = 1
            '
            'picPage
            '
            Me.picPage.BackColor = System.Drawing.Color.White
            Me.picPage.Location = New System.Drawing.Point(8, 8)
            Me.picPage.Name = "picPage"
            Me.picPage.Size = New System.Drawing.Size(100, 100)
            Me.picPage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
            Me.picPage.TabIndex = 0
            Me.picPage.TabStop = False
            '
            'pnlBottom
            '
            Me.pnlBottom.Controls.Add(Me.cmdPrint)
            Me.pnlBottom.Controls.Add(Me.cmdClose)
            Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.pnlBottom.Location = New System.Drawing.Point(0, 520)
            Me.pnlBottom.Name = "pnlBottom"
            Me.pnlBottom.Size = New System.Drawing.Size(784, 36)
            Me.pnlBottom.TabIndex = 2
            '
            'cmdPrint
            '
            Me.cmdPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.cmdPrint.Location = New System.Drawing.Point(5, 5)
            Me.cmdPrint.Name = "cmdPrint"
            Me.cmdPrint.Size = New System.Drawing.Size(90, 26)
            Me.cmdPrint.TabIndex = 0
            Me.cmdPrint.Text = "Print..."
            '
            'cmdClose
            '
            Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.cmdClose.Location = New System.Drawing.Point(689, 5)
            Me.cmdClose.Name = "cmdClose"
            Me.cmdClose.Size = New System.Drawing.Size(90, 26)
            Me.cmdClose.TabIndex = 1
            Me.cmdClose.Text = "Close"
            '
            'frmPrintPreview
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.CancelButton = Me.cmdClose
            Me.ClientSize = New System.Drawing.Size(784, 556)
            Me.Controls.Add(Me.pnlPage)
            Me.Controls.Add(Me.lstPages)
            Me.Controls.Add(Me.pnlBottom)
            Me.MinimizeBox = False
            Me.Name = "frmPrintPreview"
            Me.ShowIcon = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "Print Preview"
            Me.pnlPage.ResumeLayout(False)
            CType(Me.picPage, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.pnlBottom, System.ComponentModel.ISupportInitialize).EndInit()
            Me.pnlBottom.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

        Friend WithEvents lstPages As System.Windows.Forms.ListBox
        Friend WithEvents pnlPage As System.Windows.Forms.Panel
        Friend WithEvents picPage As System.Windows.Forms.PictureBox
        Friend WithEvents pnlBottom As DevExpress.XtraEditors.PanelControl
        Friend WithEvents cmdPrint As DevExpress.XtraEditors.SimpleButton
        Friend WithEvents cmdClose As DevExpress.XtraEditors.SimpleButton
    End Class

End Namespace
