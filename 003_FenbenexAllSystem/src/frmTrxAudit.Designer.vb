<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTrxAudit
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTrxAudit))
        Me.pnlTop = New DevExpress.XtraEditors.PanelControl()
        Me.chkShowStartUpVals = New DevExpress.XtraEditors.CheckEdit()
        Me.chkShowSqlDetail = New DevExpress.XtraEditors.CheckEdit()
        Me.lblListName = New DevExpress.XtraEditors.LabelControl()
        Me.pnlBottom = New DevExpress.XtraEditors.PanelControl()
        Me.cmdClipboard = New DevExpress.XtraEditors.SimpleButton()
        Me.ImageListBoxControl1 = New DevExpress.XtraEditors.ImageListBoxControl()
        Me.ImageCollection1 = New DevExpress.Utils.ImageCollection()
        Me.SplitterControl1 = New DevExpress.XtraEditors.SplitterControl()
        Me.XtraTabControl1 = New DevExpress.XtraTab.XtraTabControl()
        Me.tpSqlDetail = New DevExpress.XtraTab.XtraTabPage()
        Me.txtSqlText = New System.Windows.Forms.RichTextBox()
        Me.SplitterControl2 = New DevExpress.XtraEditors.SplitterControl()
        Me.pnlSqlDetailTop = New DevExpress.XtraEditors.PanelControl()
        Me.SimpleButton1 = New DevExpress.XtraEditors.SimpleButton()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.tpStartUpValues = New DevExpress.XtraTab.XtraTabPage()
        Me.vgStartup = New DevExpress.XtraVerticalGrid.VGridControl()
        CType(Me.pnlTop, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTop.SuspendLayout()
        CType(Me.chkShowStartUpVals.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkShowSqlDetail.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBottom.SuspendLayout()
        CType(Me.ImageListBoxControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XtraTabControl1.SuspendLayout()
        Me.tpSqlDetail.SuspendLayout()
        CType(Me.pnlSqlDetailTop, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSqlDetailTop.SuspendLayout()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpStartUpValues.SuspendLayout()
        CType(Me.vgStartup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.chkShowStartUpVals)
        Me.pnlTop.Controls.Add(Me.chkShowSqlDetail)
        Me.pnlTop.Controls.Add(Me.lblListName)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Padding = New System.Windows.Forms.Padding(9, 10, 9, 10)
        Me.pnlTop.Size = New System.Drawing.Size(1021, 50)
        Me.pnlTop.TabIndex = 0
        '
        'chkShowStartUpVals
        '
        Me.chkShowStartUpVals.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkShowStartUpVals.Location = New System.Drawing.Point(720, 16)
        Me.chkShowStartUpVals.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkShowStartUpVals.Name = "chkShowStartUpVals"
        Me.chkShowStartUpVals.Properties.Caption = "Show startup values"
        Me.chkShowStartUpVals.Size = New System.Drawing.Size(162, 20)
        Me.chkShowStartUpVals.TabIndex = 2
        '
        'chkShowSqlDetail
        '
        Me.chkShowSqlDetail.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkShowSqlDetail.Location = New System.Drawing.Point(889, 17)
        Me.chkShowSqlDetail.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkShowSqlDetail.Name = "chkShowSqlDetail"
        Me.chkShowSqlDetail.Properties.Caption = "Show SQL Detail"
        Me.chkShowSqlDetail.Size = New System.Drawing.Size(118, 20)
        Me.chkShowSqlDetail.TabIndex = 1
        '
        'lblListName
        '
        Me.lblListName.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblListName.Appearance.Options.UseFont = True
        Me.lblListName.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblListName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblListName.Location = New System.Drawing.Point(11, 12)
        Me.lblListName.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lblListName.Name = "lblListName"
        Me.lblListName.Size = New System.Drawing.Size(999, 26)
        Me.lblListName.TabIndex = 0
        Me.lblListName.Text = "Transaction audit list"
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.cmdClipboard)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 636)
        Me.pnlBottom.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(1021, 52)
        Me.pnlBottom.TabIndex = 2
        '
        'cmdClipboard
        '
        Me.cmdClipboard.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClipboard.Appearance.Options.UseFont = True
        Me.cmdClipboard.Location = New System.Drawing.Point(6, 9)
        Me.cmdClipboard.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdClipboard.Name = "cmdClipboard"
        Me.cmdClipboard.Size = New System.Drawing.Size(122, 34)
        Me.cmdClipboard.TabIndex = 21
        Me.cmdClipboard.TabStop = False
        Me.cmdClipboard.Text = "Copy to Clipboard"
        '
        'ImageListBoxControl1
        '
        Me.ImageListBoxControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ImageListBoxControl1.ImageList = Me.ImageCollection1
        Me.ImageListBoxControl1.Location = New System.Drawing.Point(0, 50)
        Me.ImageListBoxControl1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ImageListBoxControl1.Name = "ImageListBoxControl1"
        Me.ImageListBoxControl1.Size = New System.Drawing.Size(449, 586)
        Me.ImageListBoxControl1.TabIndex = 3
        '
        'ImageCollection1
        '
        Me.ImageCollection1.ImageStream = CType(resources.GetObject("ImageCollection1.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageCollection1.Images.SetKeyName(0, "warning.ico")
        Me.ImageCollection1.Images.SetKeyName(1, "none.ico")
        Me.ImageCollection1.Images.SetKeyName(2, "error.ico")
        Me.ImageCollection1.Images.SetKeyName(3, "eventlogInfo.ico")
        Me.ImageCollection1.Images.SetKeyName(4, "dbs.ico")
        Me.ImageCollection1.Images.SetKeyName(5, "bullet_ball_glass_green.ico")
        Me.ImageCollection1.Images.SetKeyName(6, "Dialog.png")
        Me.ImageCollection1.Images.SetKeyName(7, "Grid.png")
        Me.ImageCollection1.Images.SetKeyName(8, "Object-Transaction.png")
        Me.ImageCollection1.Images.SetKeyName(9, "Stored-Procedure.png")
        Me.ImageCollection1.Images.SetKeyName(10, "Crystal-Reports.png")
        Me.ImageCollection1.Images.SetKeyName(11, "Symbol Check.png")
        Me.ImageCollection1.Images.SetKeyName(12, "lightning-3-16.png")
        Me.ImageCollection1.Images.SetKeyName(13, "NiceLabel-16.png")
        Me.ImageCollection1.Images.SetKeyName(14, "SQL Script.png")
        Me.ImageCollection1.Images.SetKeyName(15, "mail_16.png")
        Me.ImageCollection1.Images.SetKeyName(16, "PDA.gif")
        Me.ImageCollection1.Images.SetKeyName(17, "globe.png")
        Me.ImageCollection1.Images.SetKeyName(18, "home.png")
        Me.ImageCollection1.Images.SetKeyName(19, "Email.gif")
        Me.ImageCollection1.Images.SetKeyName(20, "arrow_split.png")
        Me.ImageCollection1.Images.SetKeyName(21, "print.png")
        '
        'SplitterControl1
        '
        Me.SplitterControl1.Dock = System.Windows.Forms.DockStyle.Right
        Me.SplitterControl1.Location = New System.Drawing.Point(449, 50)
        Me.SplitterControl1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SplitterControl1.Name = "SplitterControl1"
        Me.SplitterControl1.Size = New System.Drawing.Size(6, 586)
        Me.SplitterControl1.TabIndex = 4
        Me.SplitterControl1.TabStop = False
        '
        'XtraTabControl1
        '
        Me.XtraTabControl1.Dock = System.Windows.Forms.DockStyle.Right
        Me.XtraTabControl1.Location = New System.Drawing.Point(455, 50)
        Me.XtraTabControl1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.XtraTabControl1.Name = "XtraTabControl1"
        Me.XtraTabControl1.SelectedTabPage = Me.tpSqlDetail
        Me.XtraTabControl1.Size = New System.Drawing.Size(566, 586)
        Me.XtraTabControl1.TabIndex = 5
        Me.XtraTabControl1.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.tpSqlDetail, Me.tpStartUpValues})
        '
        'tpSqlDetail
        '
        Me.tpSqlDetail.Controls.Add(Me.txtSqlText)
        Me.tpSqlDetail.Controls.Add(Me.SplitterControl2)
        Me.tpSqlDetail.Controls.Add(Me.pnlSqlDetailTop)
        Me.tpSqlDetail.Controls.Add(Me.GroupControl1)
        Me.tpSqlDetail.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tpSqlDetail.Name = "tpSqlDetail"
        Me.tpSqlDetail.Size = New System.Drawing.Size(559, 552)
        Me.tpSqlDetail.Text = "SQL Detail"
        '
        'txtSqlText
        '
        Me.txtSqlText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtSqlText.Location = New System.Drawing.Point(0, 38)
        Me.txtSqlText.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtSqlText.Name = "txtSqlText"
        Me.txtSqlText.ReadOnly = True
        Me.txtSqlText.Size = New System.Drawing.Size(559, 332)
        Me.txtSqlText.TabIndex = 10
        Me.txtSqlText.Text = ""
        '
        'SplitterControl2
        '
        Me.SplitterControl2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SplitterControl2.Location = New System.Drawing.Point(0, 370)
        Me.SplitterControl2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SplitterControl2.Name = "SplitterControl2"
        Me.SplitterControl2.Size = New System.Drawing.Size(559, 6)
        Me.SplitterControl2.TabIndex = 11
        Me.SplitterControl2.TabStop = False
        '
        'pnlSqlDetailTop
        '
        Me.pnlSqlDetailTop.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlSqlDetailTop.Controls.Add(Me.SimpleButton1)
        Me.pnlSqlDetailTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSqlDetailTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlSqlDetailTop.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.pnlSqlDetailTop.Name = "pnlSqlDetailTop"
        Me.pnlSqlDetailTop.Size = New System.Drawing.Size(559, 38)
        Me.pnlSqlDetailTop.TabIndex = 2
        '
        'SimpleButton1
        '
        Me.SimpleButton1.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SimpleButton1.Appearance.Options.UseFont = True
        Me.SimpleButton1.Location = New System.Drawing.Point(5, 2)
        Me.SimpleButton1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SimpleButton1.Name = "SimpleButton1"
        Me.SimpleButton1.Size = New System.Drawing.Size(122, 34)
        Me.SimpleButton1.TabIndex = 22
        Me.SimpleButton1.TabStop = False
        Me.SimpleButton1.Text = "Copy to Clipboard"
        '
        'GroupControl1
        '
        Me.GroupControl1.Controls.Add(Me.GridControl1)
        Me.GroupControl1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupControl1.Location = New System.Drawing.Point(0, 376)
        Me.GroupControl1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(559, 176)
        Me.GroupControl1.TabIndex = 1
        Me.GroupControl1.Text = "SQL Parameters"
        '
        'GridControl1
        '
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Left
        '
        'GridControl1.EmbeddedNavigator
        '
        Me.GridControl1.EmbeddedNavigator.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GridControl1.Location = New System.Drawing.Point(2, 25)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(310, 149)
        Me.GridControl1.TabIndex = 1
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn1, Me.GridColumn2, Me.GridColumn3})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridView1.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridView1.OptionsBehavior.Editable = False
        Me.GridView1.OptionsMenu.EnableColumnMenu = False
        Me.GridView1.OptionsMenu.EnableFooterMenu = False
        Me.GridView1.OptionsMenu.EnableGroupPanelMenu = False
        Me.GridView1.OptionsMenu.ShowAutoFilterRowItem = False
        Me.GridView1.OptionsMenu.ShowDateTimeGroupIntervalItems = False
        Me.GridView1.OptionsMenu.ShowGroupSortSummaryItems = False
        Me.GridView1.OptionsView.ShowGroupPanel = False
        Me.GridView1.OptionsView.ShowIndicator = False
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "Name"
        Me.GridColumn1.FieldName = "ParameterName"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 0
        '
        'GridColumn2
        '
        Me.GridColumn2.Caption = "Type"
        Me.GridColumn2.FieldName = "ParameterType"
        Me.GridColumn2.Name = "GridColumn2"
        Me.GridColumn2.Visible = True
        Me.GridColumn2.VisibleIndex = 1
        '
        'GridColumn3
        '
        Me.GridColumn3.Caption = "Value"
        Me.GridColumn3.FieldName = "ParameterValue"
        Me.GridColumn3.Name = "GridColumn3"
        Me.GridColumn3.Visible = True
        Me.GridColumn3.VisibleIndex = 2
        '
        'tpStartUpValues
        '
        Me.tpStartUpValues.Controls.Add(Me.vgStartup)
        Me.tpStartUpValues.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tpStartUpValues.Name = "tpStartUpValues"
        Me.tpStartUpValues.PageVisible = False
        Me.tpStartUpValues.Size = New System.Drawing.Size(559, 552)
        Me.tpStartUpValues.Text = "StartUp Values"
        '
        'vgStartup
        '
        Me.vgStartup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.vgStartup.Location = New System.Drawing.Point(0, 0)
        Me.vgStartup.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.vgStartup.Name = "vgStartup"
        Me.vgStartup.Size = New System.Drawing.Size(559, 552)
        Me.vgStartup.TabIndex = 0
        '
        'frmTrxAudit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1021, 688)
        Me.Controls.Add(Me.ImageListBoxControl1)
        Me.Controls.Add(Me.SplitterControl1)
        Me.Controls.Add(Me.XtraTabControl1)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlTop)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTrxAudit"
        Me.Text = "Audit"
        CType(Me.pnlTop, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTop.ResumeLayout(False)
        CType(Me.chkShowStartUpVals.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkShowSqlDetail.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlBottom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBottom.ResumeLayout(False)
        CType(Me.ImageListBoxControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XtraTabControl1.ResumeLayout(False)
        Me.tpSqlDetail.ResumeLayout(False)
        CType(Me.pnlSqlDetailTop, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSqlDetailTop.ResumeLayout(False)
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpStartUpValues.ResumeLayout(False)
        CType(Me.vgStartup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlTop As DevExpress.XtraEditors.PanelControl
    Friend WithEvents pnlBottom As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblListName As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cmdClipboard As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ImageListBoxControl1 As DevExpress.XtraEditors.ImageListBoxControl
    Friend WithEvents ImageCollection1 As DevExpress.Utils.ImageCollection
    Friend WithEvents chkShowSqlDetail As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents SplitterControl1 As DevExpress.XtraEditors.SplitterControl
    Friend WithEvents XtraTabControl1 As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents tpSqlDetail As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents pnlSqlDetailTop As DevExpress.XtraEditors.PanelControl
    Friend WithEvents SimpleButton1 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn3 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents txtSqlText As System.Windows.Forms.RichTextBox
    Friend WithEvents SplitterControl2 As DevExpress.XtraEditors.SplitterControl
    Friend WithEvents tpStartUpValues As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents vgStartup As DevExpress.XtraVerticalGrid.VGridControl
    Friend WithEvents chkShowStartUpVals As DevExpress.XtraEditors.CheckEdit
End Class
