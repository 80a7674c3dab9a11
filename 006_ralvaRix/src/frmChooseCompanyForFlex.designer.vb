<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmChooseCompanyForFlex
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.chkEveryone = New DevExpress.XtraEditors.CheckEdit()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.gcUsers = New DevExpress.XtraGrid.GridControl()
        Me.gvUsers = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn6 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.chkSelected = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.StatusImage = New DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.lblCompany = New DevExpress.XtraEditors.LabelControl()
        Me.btOK = New DevExpress.XtraEditors.SimpleButton()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.btClose = New DevExpress.XtraEditors.SimpleButton()
        Me.Panel2.SuspendLayout()
        CType(Me.chkEveryone.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.gcUsers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvUsers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkSelected, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel5.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.chkEveryone)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(10, 261)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(253, 28)
        Me.Panel2.TabIndex = 4
        '
        'chkEveryone
        '
        Me.chkEveryone.Location = New System.Drawing.Point(2, 10)
        Me.chkEveryone.Name = "chkEveryone"
        Me.chkEveryone.Properties.Caption = "Everyone"
        Me.chkEveryone.Size = New System.Drawing.Size(75, 19)
        Me.chkEveryone.TabIndex = 3
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.GroupControl1)
        Me.Panel1.Controls.Add(Me.Panel5)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(10)
        Me.Panel1.Size = New System.Drawing.Size(273, 299)
        Me.Panel1.TabIndex = 5
        '
        'GroupControl1
        '
        Me.GroupControl1.Controls.Add(Me.gcUsers)
        Me.GroupControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupControl1.Location = New System.Drawing.Point(10, 38)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(253, 223)
        Me.GroupControl1.TabIndex = 2
        Me.GroupControl1.Text = "Users"
        '
        'gcUsers
        '
        Me.gcUsers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcUsers.Location = New System.Drawing.Point(2, 22)
        Me.gcUsers.MainView = Me.gvUsers
        Me.gcUsers.Name = "gcUsers"
        Me.gcUsers.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.StatusImage, Me.chkSelected})
        Me.gcUsers.Size = New System.Drawing.Size(249, 199)
        Me.gcUsers.TabIndex = 1
        Me.gcUsers.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvUsers})
        '
        'gvUsers
        '
        Me.gvUsers.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn6, Me.GridColumn1, Me.GridColumn2})
        Me.gvUsers.GridControl = Me.gcUsers
        Me.gvUsers.Name = "gvUsers"
        Me.gvUsers.OptionsView.AnimationType = DevExpress.XtraGrid.Views.Base.GridAnimationType.AnimateAllContent
        Me.gvUsers.OptionsView.ShowColumnHeaders = False
        Me.gvUsers.OptionsView.ShowGroupPanel = False
        Me.gvUsers.OptionsView.ShowIndicator = False
        '
        'GridColumn6
        '
        Me.GridColumn6.ColumnEdit = Me.chkSelected
        Me.GridColumn6.FieldName = "selected"
        Me.GridColumn6.MaxWidth = 30
        Me.GridColumn6.MinWidth = 30
        Me.GridColumn6.Name = "GridColumn6"
        Me.GridColumn6.OptionsColumn.AllowMove = False
        Me.GridColumn6.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridColumn6.OptionsColumn.ShowCaption = False
        Me.GridColumn6.Visible = True
        Me.GridColumn6.VisibleIndex = 0
        Me.GridColumn6.Width = 30
        '
        'chkSelected
        '
        Me.chkSelected.AutoHeight = False
        Me.chkSelected.Name = "chkSelected"
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "User"
        Me.GridColumn1.FieldName = "user"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.OptionsColumn.AllowEdit = False
        Me.GridColumn1.OptionsColumn.AllowMove = False
        Me.GridColumn1.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 1
        Me.GridColumn1.Width = 83
        '
        'GridColumn2
        '
        Me.GridColumn2.Caption = "GridColumn2"
        Me.GridColumn2.FieldName = "res_id"
        Me.GridColumn2.Name = "GridColumn2"
        '
        'StatusImage
        '
        Me.StatusImage.AllowFocused = False
        Me.StatusImage.Name = "StatusImage"
        Me.StatusImage.PictureStoreMode = DevExpress.XtraEditors.Controls.PictureStoreMode.Image
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.lblCompany)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(10, 10)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(253, 28)
        Me.Panel5.TabIndex = 5
        '
        'lblCompany
        '
        Me.lblCompany.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblCompany.Location = New System.Drawing.Point(8, 5)
        Me.lblCompany.Name = "lblCompany"
        Me.lblCompany.Size = New System.Drawing.Size(53, 13)
        Me.lblCompany.TabIndex = 0
        Me.lblCompany.Text = "Company"
        '
        'btOK
        '
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btOK.Dock = System.Windows.Forms.DockStyle.Right
        Me.btOK.Location = New System.Drawing.Point(89, 10)
        Me.btOK.Name = "btOK"
        Me.btOK.Size = New System.Drawing.Size(83, 26)
        Me.btOK.TabIndex = 3
        Me.btOK.Text = "OK"
        '
        'Panel4
        '
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel4.Location = New System.Drawing.Point(172, 10)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(8, 26)
        Me.Panel4.TabIndex = 2
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.btOK)
        Me.Panel3.Controls.Add(Me.Panel4)
        Me.Panel3.Controls.Add(Me.btClose)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(0, 299)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Padding = New System.Windows.Forms.Padding(10)
        Me.Panel3.Size = New System.Drawing.Size(273, 46)
        Me.Panel3.TabIndex = 6
        '
        'btClose
        '
        Me.btClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btClose.Dock = System.Windows.Forms.DockStyle.Right
        Me.btClose.Location = New System.Drawing.Point(180, 10)
        Me.btClose.Name = "btClose"
        Me.btClose.Size = New System.Drawing.Size(83, 26)
        Me.btClose.TabIndex = 0
        Me.btClose.Text = "Cancel"
        '
        'frmChooseCompanyForFlex
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(273, 345)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmChooseCompanyForFlex"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Flex Update: ES"
        Me.Panel2.ResumeLayout(False)
        CType(Me.chkEveryone.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        CType(Me.gcUsers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvUsers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkSelected, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents chkEveryone As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents gcUsers As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvUsers As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn6 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents chkSelected As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents StatusImage As DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
    Friend WithEvents btOK As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents btClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Panel5 As Panel
    Friend WithEvents lblCompany As DevExpress.XtraEditors.LabelControl
    Friend WithEvents GridColumn2 As DevExpress.XtraGrid.Columns.GridColumn
End Class
