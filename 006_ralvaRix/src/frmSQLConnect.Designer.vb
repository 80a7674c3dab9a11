<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSQLConnect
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
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PictureEdit2 = New DevExpress.XtraEditors.PictureEdit()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.btOK = New DevExpress.XtraEditors.SimpleButton()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtHANAHostName = New DevExpress.XtraEditors.TextEdit()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtPort = New DevExpress.XtraEditors.TextEdit()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtHANAPassword = New DevExpress.XtraEditors.TextEdit()
        Me.txtHANAUser = New DevExpress.XtraEditors.TextEdit()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtTenantName = New DevExpress.XtraEditors.TextEdit()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtTenantPort = New DevExpress.XtraEditors.TextEdit()
        Me.chkLoginSSO = New DevExpress.XtraEditors.CheckEdit()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureEdit2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtHANAHostName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPort.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtHANAPassword.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtHANAUser.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTenantName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTenantPort.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkLoginSSO.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(1, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(199, Byte), Integer))
        Me.Panel1.Controls.Add(Me.PictureEdit2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(354, 58)
        Me.Panel1.TabIndex = 2
        '
        'PictureEdit2
        '
        Me.PictureEdit2.Cursor = System.Windows.Forms.Cursors.Default
        Me.PictureEdit2.Dock = System.Windows.Forms.DockStyle.Left
        Me.PictureEdit2.EditValue = My.Resources.Lock2
        Me.PictureEdit2.Location = New System.Drawing.Point(0, 0)
        Me.PictureEdit2.Name = "PictureEdit2"
        Me.PictureEdit2.Properties.AllowFocused = False
        Me.PictureEdit2.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.PictureEdit2.Properties.Appearance.Options.UseBackColor = True
        Me.PictureEdit2.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.PictureEdit2.Properties.ReadOnly = True
        Me.PictureEdit2.Size = New System.Drawing.Size(76, 58)
        Me.PictureEdit2.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 12.0!)
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(73, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(136, 19)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "HANA Credentials"
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btCancel.Location = New System.Drawing.Point(233, 275)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.Size = New System.Drawing.Size(90, 26)
        Me.btCancel.TabIndex = 8
        Me.btCancel.Text = "Cancel"
        '
        'btOK
        '
        Me.btOK.Location = New System.Drawing.Point(137, 275)
        Me.btOK.Name = "btOK"
        Me.btOK.Size = New System.Drawing.Size(90, 26)
        Me.btOK.TabIndex = 7
        Me.btOK.Text = "OK"
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.Transparent
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 58)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(354, 1)
        Me.Panel3.TabIndex = 11
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(22, 84)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(63, 13)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Host Name:"
        '
        'txtHANAHostName
        '
        Me.txtHANAHostName.Location = New System.Drawing.Point(101, 80)
        Me.txtHANAHostName.Name = "txtHANAHostName"
        Me.txtHANAHostName.Size = New System.Drawing.Size(222, 20)
        Me.txtHANAHostName.TabIndex = 0
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(22, 109)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(31, 13)
        Me.Label6.TabIndex = 15
        Me.Label6.Text = "Port:"
        '
        'txtPort
        '
        Me.txtPort.Location = New System.Drawing.Point(101, 105)
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(222, 20)
        Me.txtPort.TabIndex = 1
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(22, 211)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(57, 13)
        Me.Label7.TabIndex = 19
        Me.Label7.Text = "Password:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(22, 186)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(63, 13)
        Me.Label8.TabIndex = 18
        Me.Label8.Text = "User Name:"
        '
        'txtHANAPassword
        '
        Me.txtHANAPassword.Location = New System.Drawing.Point(101, 207)
        Me.txtHANAPassword.Name = "txtHANAPassword"
        Me.txtHANAPassword.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtHANAPassword.Size = New System.Drawing.Size(222, 20)
        Me.txtHANAPassword.TabIndex = 6
        '
        'txtHANAUser
        '
        Me.txtHANAUser.Location = New System.Drawing.Point(101, 182)
        Me.txtHANAUser.Name = "txtHANAUser"
        Me.txtHANAUser.Size = New System.Drawing.Size(222, 20)
        Me.txtHANAUser.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(22, 136)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(75, 13)
        Me.Label3.TabIndex = 104
        Me.Label3.Text = "Tenant Name:"
        '
        'txtTenantName
        '
        Me.txtTenantName.Location = New System.Drawing.Point(101, 132)
        Me.txtTenantName.Name = "txtTenantName"
        Me.txtTenantName.Size = New System.Drawing.Size(222, 20)
        Me.txtTenantName.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(22, 161)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(68, 13)
        Me.Label4.TabIndex = 106
        Me.Label4.Text = "Tenant Port:"
        '
        'txtTenantPort
        '
        Me.txtTenantPort.Location = New System.Drawing.Point(101, 157)
        Me.txtTenantPort.Name = "txtTenantPort"
        Me.txtTenantPort.Size = New System.Drawing.Size(222, 20)
        Me.txtTenantPort.TabIndex = 4
        '
        'chkLoginSSO
        '
        Me.chkLoginSSO.Location = New System.Drawing.Point(101, 234)
        Me.chkLoginSSO.Name = "chkLoginSSO"
        Me.chkLoginSSO.Properties.Appearance.Options.UseTextOptions = True
        Me.chkLoginSSO.Properties.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.chkLoginSSO.Properties.Caption = "Single Sign On (Login Using Windows Domain Account)"
        Me.chkLoginSSO.Size = New System.Drawing.Size(238, 30)
        Me.chkLoginSSO.TabIndex = 107
        '
        'frmSQLConnect
        '
        Me.AcceptButton = Me.btOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btCancel
        Me.ClientSize = New System.Drawing.Size(354, 312)
        Me.Controls.Add(Me.chkLoginSSO)
        Me.Controls.Add(Me.txtTenantPort)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtTenantName)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.txtHANAPassword)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.txtHANAUser)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.txtHANAHostName)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtPort)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSQLConnect"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "HANA Credentials"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.PictureEdit2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtHANAHostName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPort.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtHANAPassword.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtHANAUser.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTenantName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTenantPort.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkLoginSSO.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureEdit1 As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Label1 As Label
    Friend WithEvents btCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btOK As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Panel3 As Panel
    Friend WithEvents PictureEdit2 As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents Label5 As Label
    Friend WithEvents txtHANAHostName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label6 As Label
    Friend WithEvents txtPort As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents txtHANAPassword As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtHANAUser As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label3 As Label
    Friend WithEvents txtTenantName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label4 As Label
    Friend WithEvents txtTenantPort As DevExpress.XtraEditors.TextEdit
    Friend WithEvents chkLoginSSO As DevExpress.XtraEditors.CheckEdit
End Class
