<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmChoosePrinter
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmChoosePrinter))
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Me.cmdCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdOK = New DevExpress.XtraEditors.SimpleButton()
        Me.lvPrinters = New System.Windows.Forms.ListView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.grpDocumentInfo = New DevExpress.XtraEditors.GroupControl()
        Me.chkRemember = New DevExpress.XtraEditors.CheckEdit()
        Me.icbOutput = New DevExpress.XtraEditors.ImageComboBoxEdit()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.lblDocumentType = New DevExpress.XtraEditors.LabelControl()
        Me.lblDocumentName = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.PanelControl2 = New DevExpress.XtraEditors.PanelControl()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.grpDocumentInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpDocumentInfo.SuspendLayout()
        CType(Me.chkRemember.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.icbOutput.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl2.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Appearance.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.Appearance.Options.UseFont = True
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(386, 7)
        Me.cmdCancel.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(105, 32)
        Me.cmdCancel.TabIndex = 15
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Appearance.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.Appearance.Options.UseFont = True
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(274, 7)
        Me.cmdOK.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(105, 32)
        Me.cmdOK.TabIndex = 14
        Me.cmdOK.Text = "OK"
        '
        'lvPrinters
        '
        Me.lvPrinters.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvPrinters.HideSelection = False
        Me.lvPrinters.LargeImageList = Me.ImageList1
        Me.lvPrinters.Location = New System.Drawing.Point(0, 5)
        Me.lvPrinters.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lvPrinters.MultiSelect = False
        Me.lvPrinters.Name = "lvPrinters"
        Me.lvPrinters.Size = New System.Drawing.Size(492, 230)
        Me.lvPrinters.TabIndex = 16
        Me.lvPrinters.UseCompatibleStateImageBehavior = False
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Printer 2.gif")
        Me.ImageList1.Images.SetKeyName(1, "Printer 2 Check.gif")
        '
        'PanelControl1
        '
        Me.PanelControl1.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.PanelControl1.Appearance.Options.UseBackColor = True
        Me.PanelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.PanelControl1.Controls.Add(Me.cmdCancel)
        Me.PanelControl1.Controls.Add(Me.cmdOK)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelControl1.Location = New System.Drawing.Point(9, 385)
        Me.PanelControl1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(492, 47)
        Me.PanelControl1.TabIndex = 17
        '
        'grpDocumentInfo
        '
        Me.grpDocumentInfo.Controls.Add(Me.chkRemember)
        Me.grpDocumentInfo.Controls.Add(Me.icbOutput)
        Me.grpDocumentInfo.Controls.Add(Me.LabelControl2)
        Me.grpDocumentInfo.Controls.Add(Me.lblDocumentType)
        Me.grpDocumentInfo.Controls.Add(Me.lblDocumentName)
        Me.grpDocumentInfo.Controls.Add(Me.LabelControl1)
        Me.grpDocumentInfo.Controls.Add(Me.LabelControl3)
        Me.grpDocumentInfo.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpDocumentInfo.Location = New System.Drawing.Point(9, 5)
        Me.grpDocumentInfo.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.grpDocumentInfo.Name = "grpDocumentInfo"
        Me.grpDocumentInfo.Size = New System.Drawing.Size(492, 145)
        Me.grpDocumentInfo.TabIndex = 18
        Me.grpDocumentInfo.Text = "Document"
        Me.grpDocumentInfo.Visible = False
        '
        'chkRemember
        '
        Me.chkRemember.Location = New System.Drawing.Point(300, 100)
        Me.chkRemember.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkRemember.Name = "chkRemember"
        Me.chkRemember.Properties.Caption = "Remember this choice"
        Me.chkRemember.Size = New System.Drawing.Size(148, 20)
        ToolTipTitleItem1.Text = "Remember this choice"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = resources.GetString("ToolTipItem1.Text")
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        Me.chkRemember.SuperTip = SuperToolTip1
        Me.chkRemember.TabIndex = 21
        '
        'icbOutput
        '
        Me.icbOutput.Location = New System.Drawing.Point(135, 100)
        Me.icbOutput.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.icbOutput.Name = "icbOutput"
        Me.icbOutput.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.icbOutput.Size = New System.Drawing.Size(133, 22)
        Me.icbOutput.TabIndex = 20
        '
        'LabelControl2
        '
        Me.LabelControl2.Appearance.ForeColor = System.Drawing.Color.Black
        Me.LabelControl2.Appearance.Options.UseForeColor = True
        Me.LabelControl2.Appearance.Options.UseTextOptions = True
        Me.LabelControl2.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl2.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.LabelControl2.Location = New System.Drawing.Point(19, 102)
        Me.LabelControl2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(110, 20)
        Me.LabelControl2.TabIndex = 19
        Me.LabelControl2.Text = "Output Options:"
        '
        'lblDocumentType
        '
        Me.lblDocumentType.Appearance.Options.UseTextOptions = True
        Me.lblDocumentType.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.lblDocumentType.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.lblDocumentType.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblDocumentType.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.lblDocumentType.Location = New System.Drawing.Point(135, 71)
        Me.lblDocumentType.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lblDocumentType.Name = "lblDocumentType"
        Me.lblDocumentType.Size = New System.Drawing.Size(313, 23)
        Me.lblDocumentType.TabIndex = 18
        '
        'lblDocumentName
        '
        Me.lblDocumentName.Appearance.Options.UseTextOptions = True
        Me.lblDocumentName.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.lblDocumentName.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.lblDocumentName.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblDocumentName.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.lblDocumentName.Location = New System.Drawing.Point(135, 41)
        Me.lblDocumentName.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lblDocumentName.Name = "lblDocumentName"
        Me.lblDocumentName.Size = New System.Drawing.Size(313, 23)
        Me.lblDocumentName.TabIndex = 17
        '
        'LabelControl1
        '
        Me.LabelControl1.Appearance.ForeColor = System.Drawing.Color.Gray
        Me.LabelControl1.Appearance.Options.UseForeColor = True
        Me.LabelControl1.Appearance.Options.UseTextOptions = True
        Me.LabelControl1.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl1.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.LabelControl1.Location = New System.Drawing.Point(19, 73)
        Me.LabelControl1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(110, 20)
        Me.LabelControl1.TabIndex = 15
        Me.LabelControl1.Text = "Document Type:"
        '
        'LabelControl3
        '
        Me.LabelControl3.Appearance.ForeColor = System.Drawing.Color.Gray
        Me.LabelControl3.Appearance.Options.UseForeColor = True
        Me.LabelControl3.Appearance.Options.UseTextOptions = True
        Me.LabelControl3.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl3.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.LabelControl3.Location = New System.Drawing.Point(19, 43)
        Me.LabelControl3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(110, 20)
        Me.LabelControl3.TabIndex = 14
        Me.LabelControl3.Text = "Document Name:"
        '
        'PanelControl2
        '
        Me.PanelControl2.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.PanelControl2.Controls.Add(Me.lvPrinters)
        Me.PanelControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl2.Location = New System.Drawing.Point(9, 150)
        Me.PanelControl2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PanelControl2.Name = "PanelControl2"
        Me.PanelControl2.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.PanelControl2.Size = New System.Drawing.Size(492, 235)
        Me.PanelControl2.TabIndex = 19
        '
        'frmChoosePrinter
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(510, 432)
        Me.Controls.Add(Me.PanelControl2)
        Me.Controls.Add(Me.grpDocumentInfo)
        Me.Controls.Add(Me.PanelControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmChoosePrinter"
        Me.Padding = New System.Windows.Forms.Padding(9, 5, 9, 0)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Printers"
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.grpDocumentInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpDocumentInfo.ResumeLayout(False)
        CType(Me.chkRemember.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.icbOutput.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdOK As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lvPrinters As System.Windows.Forms.ListView
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents grpDocumentInfo As DevExpress.XtraEditors.GroupControl
    Friend WithEvents PanelControl2 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents icbOutput As DevExpress.XtraEditors.ImageComboBoxEdit
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblDocumentType As DevExpress.XtraEditors.LabelControl
    Friend WithEvents chkRemember As DevExpress.XtraEditors.CheckEdit
    Public WithEvents lblDocumentName As DevExpress.XtraEditors.LabelControl
End Class
