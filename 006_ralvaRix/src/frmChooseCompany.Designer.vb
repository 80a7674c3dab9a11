<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChooseCompany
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmChooseCompany))
        Me.pnGrid = New System.Windows.Forms.Panel()
        Me.gcCompanies = New DevExpress.XtraGrid.GridControl()
        Me.gvCompanies = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn6 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.chkSelected = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn5 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridColumn7 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.StatusImage = New DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit()
        Me.GridColumn8 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ConnectedImage = New DevExpress.XtraEditors.Repository.RepositoryItemImageEdit()
        Me.ToolTipController1 = New DevExpress.Utils.ToolTipController(Me.components)
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btRefresh = New DevExpress.XtraEditors.SimpleButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btOK = New DevExpress.XtraEditors.SimpleButton()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.btClose = New DevExpress.XtraEditors.SimpleButton()
        Me.pnHeader = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.lblHeader1 = New DevExpress.XtraEditors.LabelControl()
        Me.lblHeader2 = New DevExpress.XtraEditors.LabelControl()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.bwConnect = New System.ComponentModel.BackgroundWorker()
        Me.pnGrid.SuspendLayout()
        CType(Me.gcCompanies, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvCompanies, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkSelected, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ConnectedImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.pnHeader.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnGrid
        '
        Me.pnGrid.Controls.Add(Me.gcCompanies)
        Me.pnGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnGrid.Location = New System.Drawing.Point(0, 55)
        Me.pnGrid.Name = "pnGrid"
        Me.pnGrid.Padding = New System.Windows.Forms.Padding(10)
        Me.pnGrid.Size = New System.Drawing.Size(659, 188)
        Me.pnGrid.TabIndex = 2
        '
        'gcCompanies
        '
        Me.gcCompanies.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcCompanies.Location = New System.Drawing.Point(10, 10)
        Me.gcCompanies.MainView = Me.gvCompanies
        Me.gcCompanies.Name = "gcCompanies"
        Me.gcCompanies.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.StatusImage, Me.chkSelected, Me.RepositoryItemTextEdit1, Me.ConnectedImage})
        Me.gcCompanies.Size = New System.Drawing.Size(639, 168)
        Me.gcCompanies.TabIndex = 0
        Me.gcCompanies.ToolTipController = Me.ToolTipController1
        Me.gcCompanies.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvCompanies})
        '
        'gvCompanies
        '
        Me.gvCompanies.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn6, Me.GridColumn1, Me.GridColumn2, Me.GridColumn3, Me.GridColumn4, Me.GridColumn5, Me.GridColumn7, Me.GridColumn8})
        Me.gvCompanies.DetailHeight = 182
        Me.gvCompanies.FixedLineWidth = 1
        Me.gvCompanies.GridControl = Me.gcCompanies
        Me.gvCompanies.LevelIndent = 0
        Me.gvCompanies.Name = "gvCompanies"
        Me.gvCompanies.OptionsView.AnimationType = DevExpress.XtraGrid.Views.Base.GridAnimationType.AnimateAllContent
        Me.gvCompanies.OptionsView.ShowGroupPanel = False
        Me.gvCompanies.OptionsView.ShowIndicator = False
        Me.gvCompanies.PreviewIndent = 0
        '
        'GridColumn6
        '
        Me.GridColumn6.ColumnEdit = Me.chkSelected
        Me.GridColumn6.FieldName = "selected"
        Me.GridColumn6.MaxWidth = 15
        Me.GridColumn6.MinWidth = 15
        Me.GridColumn6.Name = "GridColumn6"
        Me.GridColumn6.OptionsColumn.AllowMove = False
        Me.GridColumn6.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridColumn6.OptionsColumn.ShowCaption = False
        Me.GridColumn6.Visible = True
        Me.GridColumn6.VisibleIndex = 0
        Me.GridColumn6.Width = 15
        '
        'chkSelected
        '
        Me.chkSelected.AutoHeight = False
        Me.chkSelected.Name = "chkSelected"
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "Company"
        Me.GridColumn1.FieldName = "name"
        Me.GridColumn1.MinWidth = 10
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.OptionsColumn.AllowEdit = False
        Me.GridColumn1.OptionsColumn.AllowFocus = False
        Me.GridColumn1.OptionsColumn.AllowMove = False
        Me.GridColumn1.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 1
        Me.GridColumn1.Width = 35
        '
        'GridColumn2
        '
        Me.GridColumn2.Caption = "Description"
        Me.GridColumn2.FieldName = "description"
        Me.GridColumn2.MinWidth = 10
        Me.GridColumn2.Name = "GridColumn2"
        Me.GridColumn2.OptionsColumn.AllowEdit = False
        Me.GridColumn2.OptionsColumn.AllowFocus = False
        Me.GridColumn2.OptionsColumn.AllowMove = False
        Me.GridColumn2.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridColumn2.Visible = True
        Me.GridColumn2.VisibleIndex = 2
        Me.GridColumn2.Width = 95
        '
        'GridColumn3
        '
        Me.GridColumn3.Caption = "Batch"
        Me.GridColumn3.FieldName = "batch"
        Me.GridColumn3.MinWidth = 10
        Me.GridColumn3.Name = "GridColumn3"
        Me.GridColumn3.OptionsColumn.AllowEdit = False
        Me.GridColumn3.OptionsColumn.AllowFocus = False
        Me.GridColumn3.OptionsColumn.AllowMove = False
        Me.GridColumn3.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridColumn3.Visible = True
        Me.GridColumn3.VisibleIndex = 3
        Me.GridColumn3.Width = 32
        '
        'GridColumn4
        '
        Me.GridColumn4.Caption = "User ID"
        Me.GridColumn4.FieldName = "userid"
        Me.GridColumn4.MinWidth = 10
        Me.GridColumn4.Name = "GridColumn4"
        Me.GridColumn4.Visible = True
        Me.GridColumn4.VisibleIndex = 4
        Me.GridColumn4.Width = 47
        '
        'GridColumn5
        '
        Me.GridColumn5.Caption = "Password"
        Me.GridColumn5.ColumnEdit = Me.RepositoryItemTextEdit1
        Me.GridColumn5.FieldName = "password"
        Me.GridColumn5.MinWidth = 10
        Me.GridColumn5.Name = "GridColumn5"
        Me.GridColumn5.Visible = True
        Me.GridColumn5.VisibleIndex = 5
        Me.GridColumn5.Width = 61
        '
        'RepositoryItemTextEdit1
        '
        Me.RepositoryItemTextEdit1.AutoHeight = False
        Me.RepositoryItemTextEdit1.Name = "RepositoryItemTextEdit1"
        Me.RepositoryItemTextEdit1.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        '
        'GridColumn7
        '
        Me.GridColumn7.AppearanceCell.BackColor = System.Drawing.Color.White
        Me.GridColumn7.AppearanceCell.Options.UseBackColor = True
        Me.GridColumn7.Caption = "Connected"
        Me.GridColumn7.ColumnEdit = Me.StatusImage
        Me.GridColumn7.FieldName = "connected"
        Me.GridColumn7.MinWidth = 10
        Me.GridColumn7.Name = "GridColumn7"
        Me.GridColumn7.OptionsColumn.AllowEdit = False
        Me.GridColumn7.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridColumn7.Visible = True
        Me.GridColumn7.VisibleIndex = 6
        Me.GridColumn7.Width = 32
        '
        'StatusImage
        '
        Me.StatusImage.Name = "StatusImage"
        Me.StatusImage.PictureStoreMode = DevExpress.XtraEditors.Controls.PictureStoreMode.Image
        '
        'GridColumn8
        '
        Me.GridColumn8.Caption = "GridColumn8"
        Me.GridColumn8.FieldName = "error"
        Me.GridColumn8.MinWidth = 10
        Me.GridColumn8.Name = "GridColumn8"
        Me.GridColumn8.Width = 37
        '
        'ConnectedImage
        '
        Me.ConnectedImage.AutoHeight = False
        Me.ConnectedImage.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ConnectedImage.Name = "ConnectedImage"
        '
        'ToolTipController1
        '
        Me.ToolTipController1.CloseOnClick = DevExpress.Utils.DefaultBoolean.[False]
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btRefresh)
        Me.Panel2.Controls.Add(Me.Panel1)
        Me.Panel2.Controls.Add(Me.btOK)
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Controls.Add(Me.btClose)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 243)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(10)
        Me.Panel2.Size = New System.Drawing.Size(659, 46)
        Me.Panel2.TabIndex = 3
        '
        'btRefresh
        '
        Me.btRefresh.Dock = System.Windows.Forms.DockStyle.Right
        Me.btRefresh.Location = New System.Drawing.Point(365, 10)
        Me.btRefresh.Name = "btRefresh"
        Me.btRefresh.Size = New System.Drawing.Size(102, 26)
        Me.btRefresh.TabIndex = 5
        Me.btRefresh.Text = "Test Connection"
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel1.Location = New System.Drawing.Point(467, 10)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(8, 26)
        Me.Panel1.TabIndex = 4
        '
        'btOK
        '
        Me.btOK.Dock = System.Windows.Forms.DockStyle.Right
        Me.btOK.Location = New System.Drawing.Point(475, 10)
        Me.btOK.Name = "btOK"
        Me.btOK.Size = New System.Drawing.Size(83, 26)
        Me.btOK.TabIndex = 3
        Me.btOK.Text = "OK"
        '
        'Panel3
        '
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel3.Location = New System.Drawing.Point(558, 10)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(8, 26)
        Me.Panel3.TabIndex = 2
        '
        'btClose
        '
        Me.btClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btClose.Dock = System.Windows.Forms.DockStyle.Right
        Me.btClose.Location = New System.Drawing.Point(566, 10)
        Me.btClose.Name = "btClose"
        Me.btClose.Size = New System.Drawing.Size(83, 26)
        Me.btClose.TabIndex = 0
        Me.btClose.Text = "Cancel"
        '
        'pnHeader
        '
        Me.pnHeader.BackColor = System.Drawing.Color.White
        Me.pnHeader.Controls.Add(Me.Panel4)
        Me.pnHeader.Controls.Add(Me.lblHeader1)
        Me.pnHeader.Controls.Add(Me.lblHeader2)
        Me.pnHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnHeader.Name = "pnHeader"
        Me.pnHeader.Size = New System.Drawing.Size(659, 55)
        Me.pnHeader.TabIndex = 1
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.FromArgb(CType(CType(104, Byte), Integer), CType(CType(148, Byte), Integer), CType(CType(206, Byte), Integer))
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel4.Location = New System.Drawing.Point(0, 54)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(659, 1)
        Me.Panel4.TabIndex = 3
        '
        'lblHeader1
        '
        Me.lblHeader1.Location = New System.Drawing.Point(12, 12)
        Me.lblHeader1.Name = "lblHeader1"
        Me.lblHeader1.Size = New System.Drawing.Size(311, 13)
        Me.lblHeader1.TabIndex = 2
        Me.lblHeader1.Text = "FenbeNex Product Updater needs to add tables to SAP Business One"
        '
        'lblHeader2
        '
        Me.lblHeader2.Location = New System.Drawing.Point(12, 31)
        Me.lblHeader2.Name = "lblHeader2"
        Me.lblHeader2.Size = New System.Drawing.Size(315, 13)
        Me.lblHeader2.TabIndex = 1
        Me.lblHeader2.Text = "Please select the databases where these tables should be added."
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Delete-Red.png")
        Me.ImageList1.Images.SetKeyName(1, "Tick.png")
        Me.ImageList1.Images.SetKeyName(2, "mm-Pause.png")
        Me.ImageList1.Images.SetKeyName(3, "Blue Indicator.gif")
        Me.ImageList1.Images.SetKeyName(4, "Updating.gif")
        Me.ImageList1.Images.SetKeyName(5, "Connecting.gif")
        '
        'bwConnect
        '
        '
        'frmChooseCompany
        '
        Me.AcceptButton = Me.btOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btClose
        Me.ClientSize = New System.Drawing.Size(659, 289)
        Me.Controls.Add(Me.pnGrid)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.pnHeader)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.IconOptions.ShowIcon = False
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmChooseCompany"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select Companies For Install"
        Me.pnGrid.ResumeLayout(False)
        CType(Me.gcCompanies, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvCompanies, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkSelected, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ConnectedImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.pnHeader.ResumeLayout(False)
        Me.pnHeader.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnGrid As System.Windows.Forms.Panel
    Friend WithEvents gcCompanies As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvCompanies As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn6 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents StatusImage As DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn3 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents btOK As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents btClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents chkSelected As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents pnHeader As System.Windows.Forms.Panel
    Friend WithEvents lblHeader1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblHeader2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents GridColumn4 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn5 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents GridColumn7 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ConnectedImage As DevExpress.XtraEditors.Repository.RepositoryItemImageEdit
    Friend WithEvents btRefresh As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ToolTipController1 As DevExpress.Utils.ToolTipController
    Friend WithEvents GridColumn8 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents bwConnect As System.ComponentModel.BackgroundWorker
End Class
