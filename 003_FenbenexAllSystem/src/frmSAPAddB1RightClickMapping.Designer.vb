<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSAPAddB1RightClickMapping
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
    Private components As System.ComponentModel.IContainer = Nothing

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblName = New DevExpress.XtraEditors.LabelControl()
        Me.txtName = New DevExpress.XtraEditors.TextEdit()
        Me.lblFormType = New DevExpress.XtraEditors.LabelControl()
        Me.txtFormType = New DevExpress.XtraEditors.TextEdit()
        Me.lblLevel = New DevExpress.XtraEditors.LabelControl()
        Me.cmbLevel = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.lblMapping = New DevExpress.XtraEditors.LabelControl()
        Me.txtMapping = New DevExpress.XtraEditors.TextEdit()
        Me.btSave = New DevExpress.XtraEditors.SimpleButton()
        Me.btCancel = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.txtName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFormType.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbLevel.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMapping.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblName
        '
        Me.lblName.Location = New System.Drawing.Point(12, 15)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(40, 13)
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "B1 Form"
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(100, 12)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(250, 20)
        Me.txtName.TabIndex = 1
        '
        'lblFormType
        '
        Me.lblFormType.Location = New System.Drawing.Point(12, 41)
        Me.lblFormType.Name = "lblFormType"
        Me.lblFormType.Size = New System.Drawing.Size(52, 13)
        Me.lblFormType.TabIndex = 2
        Me.lblFormType.Text = "Form Type"
        '
        'txtFormType
        '
        Me.txtFormType.Location = New System.Drawing.Point(100, 38)
        Me.txtFormType.Name = "txtFormType"
        Me.txtFormType.Size = New System.Drawing.Size(250, 20)
        Me.txtFormType.TabIndex = 3
        '
        'lblLevel
        '
        Me.lblLevel.Location = New System.Drawing.Point(12, 67)
        Me.lblLevel.Name = "lblLevel"
        Me.lblLevel.Size = New System.Drawing.Size(24, 13)
        Me.lblLevel.TabIndex = 4
        Me.lblLevel.Text = "Type"
        '
        'cmbLevel
        '
        Me.cmbLevel.Location = New System.Drawing.Point(100, 64)
        Me.cmbLevel.Name = "cmbLevel"
        Me.cmbLevel.Properties.Items.AddRange(New Object() {"Header", "Detail"})
        Me.cmbLevel.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbLevel.Size = New System.Drawing.Size(250, 20)
        Me.cmbLevel.TabIndex = 5
        '
        'lblMapping
        '
        Me.lblMapping.Location = New System.Drawing.Point(12, 93)
        Me.lblMapping.Name = "lblMapping"
        Me.lblMapping.Size = New System.Drawing.Size(40, 13)
        Me.lblMapping.TabIndex = 6
        Me.lblMapping.Text = "Mapping"
        '
        'txtMapping
        '
        Me.txtMapping.Location = New System.Drawing.Point(100, 90)
        Me.txtMapping.Name = "txtMapping"
        Me.txtMapping.Size = New System.Drawing.Size(250, 20)
        Me.txtMapping.TabIndex = 7
        '
        'btSave
        '
        Me.btSave.Location = New System.Drawing.Point(164, 126)
        Me.btSave.Name = "btSave"
        Me.btSave.Size = New System.Drawing.Size(90, 26)
        Me.btSave.TabIndex = 8
        Me.btSave.Text = "Save"
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btCancel.Location = New System.Drawing.Point(260, 126)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.Size = New System.Drawing.Size(90, 26)
        Me.btCancel.TabIndex = 9
        Me.btCancel.Text = "Cancel"
        '
        'frmSAPAddB1RightClickMapping
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btCancel
        Me.ClientSize = New System.Drawing.Size(364, 164)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btSave)
        Me.Controls.Add(Me.txtMapping)
        Me.Controls.Add(Me.lblMapping)
        Me.Controls.Add(Me.cmbLevel)
        Me.Controls.Add(Me.lblLevel)
        Me.Controls.Add(Me.txtFormType)
        Me.Controls.Add(Me.lblFormType)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lblName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmSAPAddB1RightClickMapping"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "B1 Right Click Mapping"
        CType(Me.txtName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFormType.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbLevel.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMapping.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblName As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblFormType As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtFormType As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblLevel As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cmbLevel As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblMapping As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtMapping As DevExpress.XtraEditors.TextEdit
    Friend WithEvents btSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btCancel As DevExpress.XtraEditors.SimpleButton
End Class
