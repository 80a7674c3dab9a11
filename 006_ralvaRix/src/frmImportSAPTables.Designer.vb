<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportSAPTables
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImportSAPTables))
        Me.gcTables = New DevExpress.XtraGrid.GridControl()
        Me.gvTables = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.StatusImage = New DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.bwImport = New System.ComponentModel.BackgroundWorker()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblCompany = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        CType(Me.gcTables, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvTables, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'gcTables
        '
        Me.gcTables.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcTables.Location = New System.Drawing.Point(10, 67)
        Me.gcTables.MainView = Me.gvTables
        Me.gcTables.Name = "gcTables"
        Me.gcTables.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.StatusImage})
        Me.gcTables.Size = New System.Drawing.Size(393, 368)
        Me.gcTables.TabIndex = 1
        Me.gcTables.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvTables})
        '
        'gvTables
        '
        Me.gvTables.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn2, Me.GridColumn1, Me.GridColumn3})
        Me.gvTables.GridControl = Me.gcTables
        Me.gvTables.Name = "gvTables"
        Me.gvTables.OptionsBehavior.Editable = False
        Me.gvTables.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.gvTables.OptionsSelection.EnableAppearanceFocusedRow = False
        Me.gvTables.OptionsSelection.UseIndicatorForSelection = False
        Me.gvTables.OptionsView.ShowGroupPanel = False
        Me.gvTables.OptionsView.ShowIndicator = False
        '
        'GridColumn2
        '
        Me.GridColumn2.ColumnEdit = Me.StatusImage
        Me.GridColumn2.FieldName = "icon"
        Me.GridColumn2.Name = "GridColumn2"
        Me.GridColumn2.OptionsColumn.AllowFocus = False
        Me.GridColumn2.OptionsColumn.ShowCaption = False
        Me.GridColumn2.Visible = True
        Me.GridColumn2.VisibleIndex = 0
        Me.GridColumn2.Width = 36
        '
        'StatusImage
        '
        Me.StatusImage.Name = "StatusImage"
        Me.StatusImage.ZoomAccelerationFactor = 1.0R
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "Table"
        Me.GridColumn1.FieldName = "tablename"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.OptionsColumn.AllowFocus = False
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 1
        Me.GridColumn1.Width = 156
        '
        'bwImport
        '
        Me.bwImport.WorkerReportsProgress = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblCompany)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(10, 10)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(393, 57)
        Me.Panel1.TabIndex = 2
        '
        'lblCompany
        '
        Me.lblCompany.AutoSize = True
        Me.lblCompany.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.lblCompany.Location = New System.Drawing.Point(3, 26)
        Me.lblCompany.Name = "lblCompany"
        Me.lblCompany.Size = New System.Drawing.Size(161, 17)
        Me.lblCompany.TabIndex = 1
        Me.lblCompany.Text = "Company: SAPCompany"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.Label1.Location = New System.Drawing.Point(3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(217, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Updating SAP Business One Tables"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Tick.png")
        Me.ImageList1.Images.SetKeyName(1, "Error.png")
        Me.ImageList1.Images.SetKeyName(2, "mm-Pause.png")
        Me.ImageList1.Images.SetKeyName(3, "Arrow Down-Green.png")
        Me.ImageList1.Images.SetKeyName(4, "Database-Process.png")
        '
        'GridColumn3
        '
        Me.GridColumn3.Caption = "Column"
        Me.GridColumn3.FieldName = "columnname"
        Me.GridColumn3.Name = "GridColumn3"
        Me.GridColumn3.Width = 199
        '
        'frmImportSAPTables
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(413, 445)
        Me.Controls.Add(Me.gcTables)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmImportSAPTables"
        Me.Padding = New System.Windows.Forms.Padding(10)
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Create FenbeNex Tables"
        CType(Me.gcTables, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvTables, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gcTables As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvTables As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents bwImport As System.ComponentModel.BackgroundWorker
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblCompany As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GridColumn2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents StatusImage As DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents GridColumn3 As DevExpress.XtraGrid.Columns.GridColumn
End Class
