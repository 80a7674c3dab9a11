Partial Class frmSAPAddToScreenMenu
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer = Nothing

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn
        Me.GridColumn5 = New DevExpress.XtraGrid.Columns.GridColumn
        Me.btClose = New DevExpress.XtraEditors.SimpleButton
        Me.btNew = New DevExpress.XtraEditors.SimpleButton
        Me.btDelete = New DevExpress.XtraEditors.SimpleButton
        Me.btProperties = New DevExpress.XtraEditors.SimpleButton
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GridControl1
        '
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GridControl1.Location = New System.Drawing.Point(5, 5)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(441, 167)
        Me.GridControl1.TabIndex = 0
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn2, Me.GridColumn1, Me.GridColumn3, Me.GridColumn4, Me.GridColumn5})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsView.ShowGroupPanel = False
        Me.GridView1.OptionsView.ShowIndicator = False
        '
        'GridColumn2
        '
        Me.GridColumn2.Caption = "Form Type"
        Me.GridColumn2.FieldName = "PARENTID"
        Me.GridColumn2.Name = "GridColumn2"
        Me.GridColumn2.Width = 73
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "B1 Form"
        Me.GridColumn1.FieldName = "NAME"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.OptionsColumn.AllowEdit = False
        Me.GridColumn1.OptionsColumn.AllowFocus = False
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 0
        Me.GridColumn1.Width = 200
        '
        'GridColumn3
        '
        Me.GridColumn3.Caption = "Type"
        Me.GridColumn3.FieldName = "LEVEL"
        Me.GridColumn3.Name = "GridColumn3"
        Me.GridColumn3.OptionsColumn.AllowEdit = False
        Me.GridColumn3.OptionsColumn.AllowFocus = False
        Me.GridColumn3.Visible = True
        Me.GridColumn3.VisibleIndex = 1
        Me.GridColumn3.Width = 150
        '
        'GridColumn4
        '
        Me.GridColumn4.Caption = "MAPPING"
        Me.GridColumn4.FieldName = "MAPPING"
        Me.GridColumn4.Name = "GridColumn4"
        '
        'GridColumn5
        '
        Me.GridColumn5.Caption = "CategoryID"
        Me.GridColumn5.FieldName = "CATEGORYID"
        Me.GridColumn5.Name = "GridColumn5"
        '
        'btClose
        '
        Me.btClose.Location = New System.Drawing.Point(341, 197)
        Me.btClose.Name = "btClose"
        Me.btClose.Size = New System.Drawing.Size(90, 26)
        Me.btClose.TabIndex = 5
        Me.btClose.Text = "Close"
        '
        'btNew
        '
        Me.btNew.Location = New System.Drawing.Point(245, 197)
        Me.btNew.Name = "btNew"
        Me.btNew.Size = New System.Drawing.Size(90, 26)
        Me.btNew.TabIndex = 6
        Me.btNew.Text = "New"
        '
        'btDelete
        '
        Me.btDelete.Location = New System.Drawing.Point(149, 197)
        Me.btDelete.Name = "btDelete"
        Me.btDelete.Size = New System.Drawing.Size(90, 26)
        Me.btDelete.TabIndex = 7
        Me.btDelete.Text = "Delete"
        '
        'btProperties
        '
        Me.btProperties.Location = New System.Drawing.Point(53, 197)
        Me.btProperties.Name = "btProperties"
        Me.btProperties.Size = New System.Drawing.Size(90, 26)
        Me.btProperties.TabIndex = 8
        Me.btProperties.Text = "Properties"
        '
        'frmSAPAddToScreenMenu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(451, 239)
        Me.Controls.Add(Me.btProperties)
        Me.Controls.Add(Me.btDelete)
        Me.Controls.Add(Me.btNew)
        Me.Controls.Add(Me.btClose)
        Me.Controls.Add(Me.GridControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmSAPAddToScreenMenu"
        Me.Padding = New System.Windows.Forms.Padding(5)
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Add to SAP Screen Menu"
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn3 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn4 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn5 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents btClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btNew As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btDelete As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btProperties As DevExpress.XtraEditors.SimpleButton
End Class
