<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmErrorMessage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmErrorMessage))
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel()
        Me.cmdCopy = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.pnlMain = New DevExpress.XtraEditors.PanelControl()
        Me.pnlHelpRef = New DevExpress.XtraEditors.PanelControl()
        Me.hyperHelp = New DevExpress.XtraEditors.HyperLinkEdit()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.txtErrorDetail = New DevExpress.XtraEditors.MemoEdit()
        Me.pnlMsgLabelFrame = New DevExpress.XtraEditors.PanelControl()
        Me.pnlMainInternal = New DevExpress.XtraEditors.PanelControl()
        Me.lblHelpMessageText = New DevExpress.XtraEditors.LabelControl()
        Me.lblHelpMsg = New DevExpress.XtraEditors.LabelControl()
        Me.pnlBottom = New DevExpress.XtraEditors.PanelControl()
        Me.HyperLinkEdit3 = New DevExpress.XtraEditors.HyperLinkEdit()
        Me.cmdDetail = New DevExpress.XtraEditors.SimpleButton()
        Me.PictureEdit1 = New DevExpress.XtraEditors.PictureEdit()
        Me.lblErrorMessage = New DevExpress.XtraEditors.MemoEdit()
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMain.SuspendLayout()
        CType(Me.pnlHelpRef, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlHelpRef.SuspendLayout()
        CType(Me.hyperHelp.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtErrorDetail.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlMsgLabelFrame, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMsgLabelFrame.SuspendLayout()
        CType(Me.pnlMainInternal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMainInternal.SuspendLayout()
        CType(Me.pnlBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBottom.SuspendLayout()
        CType(Me.HyperLinkEdit3.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblErrorMessage.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DefaultLookAndFeel1
        '
        Me.DefaultLookAndFeel1.LookAndFeel.SkinName = "FenbeNexBlue"
        '
        'cmdCopy
        '
        Me.cmdCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCopy.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCopy.Appearance.Options.UseFont = True
        Me.cmdCopy.Location = New System.Drawing.Point(561, 13)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.Size = New System.Drawing.Size(90, 26)
        Me.cmdCopy.TabIndex = 25
        Me.cmdCopy.Text = "Copy"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.Appearance.Options.UseFont = True
        Me.cmdCancel.CausesValidation = False
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(656, 13)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(90, 26)
        Me.cmdCancel.TabIndex = 24
        Me.cmdCancel.Text = "Close"
        '
        'LabelControl1
        '
        Me.LabelControl1.Appearance.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl1.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.LabelControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelControl1.Location = New System.Drawing.Point(5, 1)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(736, 19)
        Me.LabelControl1.TabIndex = 26
        Me.LabelControl1.Text = "Error Message"
        '
        'pnlMain
        '
        Me.pnlMain.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.pnlMain.Appearance.Options.UseBackColor = True
        Me.pnlMain.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlMain.Controls.Add(Me.txtErrorDetail)
        Me.pnlMain.Controls.Add(Me.pnlHelpRef)
        Me.pnlMain.Controls.Add(Me.pnlMsgLabelFrame)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(8, 95)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.pnlMain.Size = New System.Drawing.Size(746, 273)
        Me.pnlMain.TabIndex = 28
        '
        'pnlHelpRef
        '
        Me.pnlHelpRef.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.pnlHelpRef.Appearance.Options.UseBackColor = True
        Me.pnlHelpRef.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlHelpRef.Controls.Add(Me.hyperHelp)
        Me.pnlHelpRef.Controls.Add(Me.LabelControl2)
        Me.pnlHelpRef.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHelpRef.Location = New System.Drawing.Point(0, 132)
        Me.pnlHelpRef.Name = "pnlHelpRef"
        Me.pnlHelpRef.Padding = New System.Windows.Forms.Padding(6, 0, 0, 0)
        Me.pnlHelpRef.Size = New System.Drawing.Size(746, 19)
        Me.pnlHelpRef.TabIndex = 31
        '
        'hyperHelp
        '
        Me.hyperHelp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.hyperHelp.EditValue = ""
        Me.hyperHelp.Location = New System.Drawing.Point(102, 0)
        Me.hyperHelp.Name = "hyperHelp"
        Me.hyperHelp.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.hyperHelp.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.hyperHelp.Properties.Appearance.ForeColor = System.Drawing.Color.Blue
        Me.hyperHelp.Properties.Appearance.Options.UseBackColor = True
        Me.hyperHelp.Properties.Appearance.Options.UseFont = True
        Me.hyperHelp.Properties.Appearance.Options.UseForeColor = True
        Me.hyperHelp.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.hyperHelp.Size = New System.Drawing.Size(644, 20)
        Me.hyperHelp.TabIndex = 31
        Me.hyperHelp.TabStop = False
        '
        'LabelControl2
        '
        Me.LabelControl2.Appearance.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl2.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.LabelControl2.Dock = System.Windows.Forms.DockStyle.Left
        Me.LabelControl2.Location = New System.Drawing.Point(6, 0)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(96, 19)
        Me.LabelControl2.TabIndex = 30
        Me.LabelControl2.Text = "Help Reference:"
        '
        'txtErrorDetail
        '
        Me.txtErrorDetail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtErrorDetail.Location = New System.Drawing.Point(0, 151)
        Me.txtErrorDetail.Name = "txtErrorDetail"
        Me.txtErrorDetail.Properties.AppearanceDisabled.BackColor = System.Drawing.Color.White
        Me.txtErrorDetail.Properties.AppearanceDisabled.Options.UseBackColor = True
        Me.txtErrorDetail.Properties.AppearanceReadOnly.BackColor = System.Drawing.Color.White
        Me.txtErrorDetail.Properties.AppearanceReadOnly.Options.UseBackColor = True
        Me.txtErrorDetail.Properties.ReadOnly = True
        Me.txtErrorDetail.Size = New System.Drawing.Size(746, 122)
        Me.txtErrorDetail.TabIndex = 0
        '
        'pnlMsgLabelFrame
        '
        Me.pnlMsgLabelFrame.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.pnlMsgLabelFrame.Appearance.Options.UseBackColor = True
        Me.pnlMsgLabelFrame.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlMsgLabelFrame.Controls.Add(Me.pnlMainInternal)
        Me.pnlMsgLabelFrame.Controls.Add(Me.LabelControl1)
        Me.pnlMsgLabelFrame.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMsgLabelFrame.Location = New System.Drawing.Point(0, 6)
        Me.pnlMsgLabelFrame.Name = "pnlMsgLabelFrame"
        Me.pnlMsgLabelFrame.Padding = New System.Windows.Forms.Padding(5, 1, 5, 5)
        Me.pnlMsgLabelFrame.Size = New System.Drawing.Size(746, 126)
        Me.pnlMsgLabelFrame.TabIndex = 29
        '
        'pnlMainInternal
        '
        Me.pnlMainInternal.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.pnlMainInternal.Appearance.Options.UseBackColor = True
        Me.pnlMainInternal.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlMainInternal.Controls.Add(Me.lblErrorMessage)
        Me.pnlMainInternal.Controls.Add(Me.lblHelpMessageText)
        Me.pnlMainInternal.Controls.Add(Me.lblHelpMsg)
        Me.pnlMainInternal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMainInternal.Location = New System.Drawing.Point(5, 20)
        Me.pnlMainInternal.Name = "pnlMainInternal"
        Me.pnlMainInternal.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.pnlMainInternal.Size = New System.Drawing.Size(736, 101)
        Me.pnlMainInternal.TabIndex = 28
        '
        'lblHelpMessageText
        '
        Me.lblHelpMessageText.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHelpMessageText.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top
        Me.lblHelpMessageText.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.lblHelpMessageText.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.lblHelpMessageText.Location = New System.Drawing.Point(0, 61)
        Me.lblHelpMessageText.Name = "lblHelpMessageText"
        Me.lblHelpMessageText.Size = New System.Drawing.Size(579, 34)
        Me.lblHelpMessageText.TabIndex = 29
        '
        'lblHelpMsg
        '
        Me.lblHelpMsg.Appearance.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHelpMsg.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.lblHelpMsg.Location = New System.Drawing.Point(0, 40)
        Me.lblHelpMsg.Name = "lblHelpMsg"
        Me.lblHelpMsg.Size = New System.Drawing.Size(579, 23)
        Me.lblHelpMsg.TabIndex = 28
        Me.lblHelpMsg.Text = "Help Message"
        '
        'pnlBottom
        '
        Me.pnlBottom.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.pnlBottom.Appearance.Options.UseBackColor = True
        Me.pnlBottom.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlBottom.Controls.Add(Me.HyperLinkEdit3)
        Me.pnlBottom.Controls.Add(Me.cmdDetail)
        Me.pnlBottom.Controls.Add(Me.cmdCancel)
        Me.pnlBottom.Controls.Add(Me.cmdCopy)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(8, 368)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(746, 39)
        Me.pnlBottom.TabIndex = 29
        '
        'HyperLinkEdit3
        '
        Me.HyperLinkEdit3.EditValue = "http://www.vendor.example"
        Me.HyperLinkEdit3.Location = New System.Drawing.Point(104, 16)
        Me.HyperLinkEdit3.Name = "HyperLinkEdit3"
        Me.HyperLinkEdit3.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.HyperLinkEdit3.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HyperLinkEdit3.Properties.Appearance.ForeColor = System.Drawing.Color.Blue
        Me.HyperLinkEdit3.Properties.Appearance.Options.UseBackColor = True
        Me.HyperLinkEdit3.Properties.Appearance.Options.UseFont = True
        Me.HyperLinkEdit3.Properties.Appearance.Options.UseForeColor = True
        Me.HyperLinkEdit3.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.HyperLinkEdit3.Size = New System.Drawing.Size(225, 20)
        Me.HyperLinkEdit3.TabIndex = 27
        Me.HyperLinkEdit3.TabStop = False
        '
        'cmdDetail
        '
        Me.cmdDetail.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdDetail.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDetail.Appearance.Options.UseFont = True
        Me.cmdDetail.Location = New System.Drawing.Point(0, 13)
        Me.cmdDetail.Name = "cmdDetail"
        Me.cmdDetail.Size = New System.Drawing.Size(90, 26)
        Me.cmdDetail.TabIndex = 26
        Me.cmdDetail.Text = "Detail"
        '
        'PictureEdit1
        '
        Me.PictureEdit1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PictureEdit1.EditValue = resources.GetObject("PictureEdit1.EditValue")
        Me.PictureEdit1.Location = New System.Drawing.Point(8, 8)
        Me.PictureEdit1.Name = "PictureEdit1"
        Me.PictureEdit1.Properties.ReadOnly = True
        Me.PictureEdit1.Size = New System.Drawing.Size(746, 87)
        Me.PictureEdit1.TabIndex = 30
        '
        'lblErrorMessage
        '
        Me.lblErrorMessage.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblErrorMessage.Location = New System.Drawing.Point(0, 4)
        Me.lblErrorMessage.Name = "lblErrorMessage"
        Me.lblErrorMessage.Properties.AppearanceDisabled.BackColor = System.Drawing.Color.White
        Me.lblErrorMessage.Properties.AppearanceDisabled.Options.UseBackColor = True
        Me.lblErrorMessage.Properties.AppearanceReadOnly.BackColor = System.Drawing.Color.White
        Me.lblErrorMessage.Properties.AppearanceReadOnly.Options.UseBackColor = True
        Me.lblErrorMessage.Properties.ReadOnly = True
        Me.lblErrorMessage.Size = New System.Drawing.Size(736, 38)
        Me.lblErrorMessage.TabIndex = 30
        '
        'frmErrorMessage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(762, 411)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.PictureEdit1)
        Me.Controls.Add(Me.pnlBottom)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmErrorMessage"
        Me.Padding = New System.Windows.Forms.Padding(8, 8, 8, 4)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Error"
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMain.ResumeLayout(False)
        CType(Me.pnlHelpRef, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlHelpRef.ResumeLayout(False)
        CType(Me.hyperHelp.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtErrorDetail.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlMsgLabelFrame, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMsgLabelFrame.ResumeLayout(False)
        CType(Me.pnlMainInternal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMainInternal.ResumeLayout(False)
        CType(Me.pnlBottom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBottom.ResumeLayout(False)
        CType(Me.HyperLinkEdit3.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblErrorMessage.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents cmdCopy As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdCancel As DevExpress.XtraEditors.SimpleButton

    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents pnlMain As DevExpress.XtraEditors.PanelControl
    Friend WithEvents pnlBottom As DevExpress.XtraEditors.PanelControl
    Friend WithEvents pnlMainInternal As DevExpress.XtraEditors.PanelControl
    Friend WithEvents txtErrorDetail As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents cmdDetail As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents pnlMsgLabelFrame As DevExpress.XtraEditors.PanelControl
    Friend WithEvents PictureEdit1 As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents HyperLinkEdit3 As DevExpress.XtraEditors.HyperLinkEdit
    Friend WithEvents lblHelpMessageText As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblHelpMsg As DevExpress.XtraEditors.LabelControl
    Friend WithEvents pnlHelpRef As DevExpress.XtraEditors.PanelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents hyperHelp As DevExpress.XtraEditors.HyperLinkEdit
    Friend WithEvents lblErrorMessage As DevExpress.XtraEditors.MemoEdit
End Class
