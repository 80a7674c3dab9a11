<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEmulateUser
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
        Me.gcName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.cmdCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.gvUserList = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gcLevel = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.riUserLevel = New DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox()
        Me.gcUserList = New DevExpress.XtraGrid.GridControl()
        Me.cmdOk = New DevExpress.XtraEditors.SimpleButton()
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        CType(Me.gvUserList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.riUserLevel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gcUserList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gcName
        '
        Me.gcName.Caption = "Name"
        Me.gcName.FieldName = "UserName"
        Me.gcName.Name = "gcName"
        Me.gcName.Visible = True
        Me.gcName.VisibleIndex = 0
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.Appearance.Options.UseFont = True
        Me.cmdCancel.CausesValidation = False
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(493, 185)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(90, 26)
        Me.cmdCancel.TabIndex = 25
        Me.cmdCancel.Text = "Cancel"
        '
        'gvUserList
        '
        Me.gvUserList.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gcName, Me.gcLevel})
        Me.gvUserList.GridControl = Me.gcUserList
        Me.gvUserList.Name = "gvUserList"
        Me.gvUserList.OptionsBehavior.Editable = False
        Me.gvUserList.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.gvUserList.OptionsView.EnableAppearanceEvenRow = True
        Me.gvUserList.OptionsView.EnableAppearanceOddRow = True
        Me.gvUserList.OptionsView.ShowGroupPanel = False
        Me.gvUserList.OptionsView.ShowIndicator = False
        '
        'gcLevel
        '
        Me.gcLevel.Caption = "Security Level"
        Me.gcLevel.ColumnEdit = Me.riUserLevel
        Me.gcLevel.FieldName = "SecurityLvl"
        Me.gcLevel.Name = "gcLevel"
        Me.gcLevel.Visible = True
        Me.gcLevel.VisibleIndex = 1
        '
        'riUserLevel
        '
        Me.riUserLevel.AutoHeight = False
        Me.riUserLevel.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(-5, DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.riUserLevel.Items.AddRange(New DevExpress.XtraEditors.Controls.ImageComboBoxItem() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem("User", CType(0, Short), -1), New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Administrator", CType(50, Short), -1), New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Developer", CType(80, Short), -1), New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Fenbenex Developer", CType(99, Short), -1)})
        Me.riUserLevel.Name = "riUserLevel"
        '
        'gcUserList
        '
        Me.gcUserList.Dock = System.Windows.Forms.DockStyle.Top
        Me.gcUserList.Location = New System.Drawing.Point(5, 5)
        Me.gcUserList.MainView = Me.gvUserList
        Me.gcUserList.Name = "gcUserList"
        Me.gcUserList.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.riUserLevel})
        Me.gcUserList.Size = New System.Drawing.Size(578, 172)
        Me.gcUserList.TabIndex = 26
        Me.gcUserList.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvUserList})
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOk.Appearance.Options.UseFont = True
        Me.cmdOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOk.Enabled = False
        Me.cmdOk.Location = New System.Drawing.Point(397, 185)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(90, 26)
        Me.cmdOk.TabIndex = 24
        Me.cmdOk.Text = "OK"
        '
        'frmEmulateUser
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(588, 217)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.gcUserList)
        Me.Controls.Add(Me.cmdOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEmulateUser"
        Me.Padding = New System.Windows.Forms.Padding(5)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Users"
        CType(Me.gvUserList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.riUserLevel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gcUserList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents gcName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents cmdCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents gvUserList As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gcUserList As DevExpress.XtraGrid.GridControl
    Friend WithEvents cmdOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents gcLevel As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents riUserLevel As DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
End Class
