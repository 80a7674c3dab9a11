<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBackupList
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
        Me.gcBackup = New DevExpress.XtraGrid.GridControl()
        Me.gvBackup = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.pbFileStatus = New DevExpress.XtraEditors.Repository.RepositoryItemProgressBar()
        Me.btCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.btOK = New DevExpress.XtraEditors.SimpleButton()
        Me.lblNoBackups = New System.Windows.Forms.Label()
        CType(Me.gcBackup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvBackup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbFileStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gcBackup
        '
        Me.gcBackup.Dock = System.Windows.Forms.DockStyle.Top
        Me.gcBackup.Location = New System.Drawing.Point(10, 10)
        Me.gcBackup.MainView = Me.gvBackup
        Me.gcBackup.Name = "gcBackup"
        Me.gcBackup.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.pbFileStatus})
        Me.gcBackup.Size = New System.Drawing.Size(318, 209)
        Me.gcBackup.TabIndex = 1
        Me.gcBackup.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvBackup})
        '
        'gvBackup
        '
        Me.gvBackup.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn1})
        Me.gvBackup.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.gvBackup.GridControl = Me.gcBackup
        Me.gvBackup.Name = "gvBackup"
        Me.gvBackup.OptionsBehavior.Editable = False
        Me.gvBackup.OptionsCustomization.AllowColumnMoving = False
        Me.gvBackup.OptionsCustomization.AllowGroup = False
        Me.gvBackup.OptionsCustomization.AllowQuickHideColumns = False
        Me.gvBackup.OptionsCustomization.AllowSort = False
        Me.gvBackup.OptionsMenu.EnableGroupPanelMenu = False
        Me.gvBackup.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.gvBackup.OptionsSelection.UseIndicatorForSelection = False
        Me.gvBackup.OptionsView.AnimationType = DevExpress.XtraGrid.Views.Base.GridAnimationType.AnimateAllContent
        Me.gvBackup.OptionsView.ShowColumnHeaders = False
        Me.gvBackup.OptionsView.ShowGroupPanel = False
        Me.gvBackup.OptionsView.ShowIndicator = False
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "Date"
        Me.GridColumn1.FieldName = "Date"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 0
        '
        'pbFileStatus
        '
        Me.pbFileStatus.Name = "pbFileStatus"
        '
        'btCancel
        '
        Me.btCancel.Location = New System.Drawing.Point(238, 238)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.Size = New System.Drawing.Size(90, 26)
        Me.btCancel.TabIndex = 2
        Me.btCancel.Text = "Cancel"
        '
        'btOK
        '
        Me.btOK.Location = New System.Drawing.Point(142, 238)
        Me.btOK.Name = "btOK"
        Me.btOK.Size = New System.Drawing.Size(90, 26)
        Me.btOK.TabIndex = 3
        Me.btOK.Text = "OK"
        '
        'lblNoBackups
        '
        Me.lblNoBackups.BackColor = System.Drawing.Color.White
        Me.lblNoBackups.Font = New System.Drawing.Font("Tahoma", 14.0!)
        Me.lblNoBackups.ForeColor = System.Drawing.Color.FromArgb(CType(CType(36, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.lblNoBackups.Location = New System.Drawing.Point(13, 44)
        Me.lblNoBackups.Name = "lblNoBackups"
        Me.lblNoBackups.Size = New System.Drawing.Size(312, 46)
        Me.lblNoBackups.TabIndex = 18
        Me.lblNoBackups.Text = "No Backups Available"
        Me.lblNoBackups.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmBackupList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(338, 277)
        Me.Controls.Add(Me.lblNoBackups)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.gcBackup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmBackupList"
        Me.Padding = New System.Windows.Forms.Padding(10)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Backup List"
        CType(Me.gcBackup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvBackup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbFileStatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gcBackup As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvBackup As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents pbFileStatus As DevExpress.XtraEditors.Repository.RepositoryItemProgressBar
    Friend WithEvents btCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btOK As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblNoBackups As System.Windows.Forms.Label
End Class
