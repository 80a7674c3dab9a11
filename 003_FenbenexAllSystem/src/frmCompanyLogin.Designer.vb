<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCompanyLogin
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCompanyLogin))
        Me.cmdCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdOk = New DevExpress.XtraEditors.SimpleButton()
        Me.gcCompanyList = New DevExpress.XtraGrid.GridControl()
        Me.gvCompanyList = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gcDatabase = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gcName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.cmdAdd = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdDelete = New DevExpress.XtraEditors.SimpleButton()
        Me.picAgilitySplash = New DevExpress.XtraEditors.PictureEdit()
        CType(Me.gcCompanyList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvCompanyList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picAgilitySplash.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.Appearance.Options.UseFont = True
        Me.cmdCancel.CausesValidation = False
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(414, 270)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(90, 26)
        Me.cmdCancel.TabIndex = 18
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOk.Appearance.Options.UseFont = True
        Me.cmdOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOk.Enabled = False
        Me.cmdOk.Location = New System.Drawing.Point(318, 270)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(90, 26)
        Me.cmdOk.TabIndex = 17
        Me.cmdOk.Text = "OK"
        '
        'gcCompanyList
        '
        Me.gcCompanyList.Location = New System.Drawing.Point(-1, 95)
        Me.gcCompanyList.MainView = Me.gvCompanyList
        Me.gcCompanyList.Name = "gcCompanyList"
        Me.gcCompanyList.Size = New System.Drawing.Size(512, 168)
        Me.gcCompanyList.TabIndex = 20
        Me.gcCompanyList.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvCompanyList})
        '
        'gvCompanyList
        '
        Me.gvCompanyList.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gcDatabase, Me.gcName})
        Me.gvCompanyList.GridControl = Me.gcCompanyList
        Me.gvCompanyList.Name = "gvCompanyList"
        Me.gvCompanyList.OptionsBehavior.Editable = False
        Me.gvCompanyList.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.gvCompanyList.OptionsView.EnableAppearanceEvenRow = True
        Me.gvCompanyList.OptionsView.EnableAppearanceOddRow = True
        Me.gvCompanyList.OptionsView.ShowGroupPanel = False
        Me.gvCompanyList.OptionsView.ShowIndicator = False
        '
        'gcDatabase
        '
        Me.gcDatabase.Caption = "Database"
        Me.gcDatabase.FieldName = "Database"
        Me.gcDatabase.Name = "gcDatabase"
        Me.gcDatabase.OptionsColumn.AllowEdit = False
        Me.gcDatabase.OptionsColumn.AllowFocus = False
        Me.gcDatabase.OptionsColumn.AllowIncrementalSearch = False
        Me.gcDatabase.OptionsColumn.AllowMove = False
        Me.gcDatabase.OptionsColumn.AllowShowHide = False
        Me.gcDatabase.OptionsColumn.AllowSize = False
        Me.gcDatabase.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gcDatabase.OptionsColumn.ShowInCustomizationForm = False
        Me.gcDatabase.OptionsColumn.TabStop = False
        Me.gcDatabase.Visible = True
        Me.gcDatabase.VisibleIndex = 0
        '
        'gcName
        '
        Me.gcName.Caption = "Name"
        Me.gcName.FieldName = "Name"
        Me.gcName.Name = "gcName"
        Me.gcName.Visible = True
        Me.gcName.VisibleIndex = 1
        '
        'cmdAdd
        '
        Me.cmdAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAdd.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAdd.Appearance.Options.UseFont = True
        Me.cmdAdd.Location = New System.Drawing.Point(5, 270)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(90, 26)
        Me.cmdAdd.TabIndex = 21
        Me.cmdAdd.Text = "Add"
        '
        'cmdDelete
        '
        Me.cmdDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDelete.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelete.Appearance.Options.UseFont = True
        Me.cmdDelete.Enabled = False
        Me.cmdDelete.Location = New System.Drawing.Point(101, 270)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(90, 26)
        Me.cmdDelete.TabIndex = 22
        Me.cmdDelete.Text = "Remove"
        '
        'picAgilitySplash
        '
        Me.picAgilitySplash.EditValue = My.Resources.Resources.Agility_Login
        Me.picAgilitySplash.Location = New System.Drawing.Point(-1, -6)
        Me.picAgilitySplash.Name = "picAgilitySplash"
        Me.picAgilitySplash.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        Me.picAgilitySplash.Size = New System.Drawing.Size(514, 111)
        Me.picAgilitySplash.TabIndex = 23
        '
        'frmCompanyLogin
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(511, 301)
        Me.ControlBox = False
        Me.Controls.Add(Me.gcCompanyList)
        Me.Controls.Add(Me.picAgilitySplash)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCompanyLogin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Company login"
        CType(Me.gcCompanyList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvCompanyList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picAgilitySplash.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents cmdCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents gcCompanyList As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvCompanyList As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gcDatabase As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gcName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents cmdAdd As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdDelete As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents picAgilitySplash As DevExpress.XtraEditors.PictureEdit
End Class
