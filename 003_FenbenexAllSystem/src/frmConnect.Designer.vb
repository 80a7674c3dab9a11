<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConnect
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConnect))
        Dim SerializableAppearanceObject2 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Me.cmdOK = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.GroupControl3 = New DevExpress.XtraEditors.GroupControl()
        Me.txtFenbenexUser = New DevExpress.XtraEditors.TextEdit()
        Me.txtFenbenexPassword = New DevExpress.XtraEditors.TextEdit()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupControl2 = New DevExpress.XtraEditors.GroupControl()
        Me.cmbDataBases = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cmbServers = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.pnlLabel = New DevExpress.XtraEditors.PanelControl()
        Me.lblMainLabel = New System.Windows.Forms.Label()
        Me.pnlServerDatabase = New DevExpress.XtraEditors.PanelControl()
        Me.pnlFenbenexUserInfo = New DevExpress.XtraEditors.PanelControl()
        Me.pnlBottom = New DevExpress.XtraEditors.PanelControl()
        Me.cmdChange = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.GroupControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl3.SuspendLayout()
        CType(Me.txtFenbenexUser.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFenbenexPassword.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl2.SuspendLayout()
        CType(Me.cmbDataBases.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbServers.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlLabel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLabel.SuspendLayout()
        CType(Me.pnlServerDatabase, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlServerDatabase.SuspendLayout()
        CType(Me.pnlFenbenexUserInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFenbenexUserInfo.SuspendLayout()
        CType(Me.pnlBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.Appearance.Options.UseFont = True
        Me.cmdOK.Enabled = False
        Me.cmdOK.Location = New System.Drawing.Point(157, 11)
        Me.cmdOK.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(90, 26)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.Appearance.Options.UseFont = True
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(253, 11)
        Me.cmdCancel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(90, 26)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cancel"
        '
        'GroupControl3
        '
        Me.GroupControl3.Controls.Add(Me.txtFenbenexUser)
        Me.GroupControl3.Controls.Add(Me.txtFenbenexPassword)
        Me.GroupControl3.Controls.Add(Me.Label3)
        Me.GroupControl3.Controls.Add(Me.Label6)
        Me.GroupControl3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupControl3.Location = New System.Drawing.Point(10, 10)
        Me.GroupControl3.Name = "GroupControl3"
        Me.GroupControl3.ShowCaption = False
        Me.GroupControl3.Size = New System.Drawing.Size(333, 74)
        Me.GroupControl3.TabIndex = 4
        '
        'txtFenbenexUser
        '
        Me.txtFenbenexUser.Location = New System.Drawing.Point(112, 12)
        Me.txtFenbenexUser.Name = "txtFenbenexUser"
        Me.txtFenbenexUser.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFenbenexUser.Properties.Appearance.Options.UseFont = True
        Me.txtFenbenexUser.Properties.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtFenbenexUser.Properties.Mask.ShowPlaceHolders = False
        Me.txtFenbenexUser.Size = New System.Drawing.Size(208, 22)
        Me.txtFenbenexUser.TabIndex = 0
        '
        'txtFenbenexPassword
        '
        Me.txtFenbenexPassword.Location = New System.Drawing.Point(112, 41)
        Me.txtFenbenexPassword.Name = "txtFenbenexPassword"
        Me.txtFenbenexPassword.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFenbenexPassword.Properties.Appearance.Options.UseFont = True
        Me.txtFenbenexPassword.Properties.Mask.ShowPlaceHolders = False
        Me.txtFenbenexPassword.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtFenbenexPassword.Size = New System.Drawing.Size(208, 22)
        Me.txtFenbenexPassword.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(5, 41)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(102, 23)
        Me.Label3.TabIndex = 33
        Me.Label3.Text = "Password"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(5, 12)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(108, 23)
        Me.Label6.TabIndex = 32
        Me.Label6.Text = "Progression User"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupControl2
        '
        Me.GroupControl2.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        Me.GroupControl2.Controls.Add(Me.cmbDataBases)
        Me.GroupControl2.Controls.Add(Me.cmbServers)
        Me.GroupControl2.Controls.Add(Me.Label1)
        Me.GroupControl2.Controls.Add(Me.Label2)
        Me.GroupControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupControl2.Location = New System.Drawing.Point(10, 10)
        Me.GroupControl2.Name = "GroupControl2"
        Me.GroupControl2.ShowCaption = False
        Me.GroupControl2.Size = New System.Drawing.Size(333, 77)
        Me.GroupControl2.TabIndex = 36
        Me.GroupControl2.Text = "GroupControl2"
        '
        'cmbDataBases
        '
        Me.cmbDataBases.Location = New System.Drawing.Point(112, 41)
        Me.cmbDataBases.Name = "cmbDataBases"
        Me.cmbDataBases.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbDataBases.Properties.Appearance.Options.UseFont = True
        Me.cmbDataBases.Properties.AppearanceDropDown.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbDataBases.Properties.AppearanceDropDown.Options.UseFont = True
        Me.cmbDataBases.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbDataBases.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbDataBases.Size = New System.Drawing.Size(208, 22)
        Me.cmbDataBases.TabIndex = 31
        '
        'cmbServers
        '
        Me.cmbServers.Location = New System.Drawing.Point(112, 12)
        Me.cmbServers.Name = "cmbServers"
        Me.cmbServers.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbServers.Properties.Appearance.Options.UseFont = True
        Me.cmbServers.Properties.AppearanceDropDown.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbServers.Properties.AppearanceDropDown.Options.UseFont = True
        Me.cmbServers.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo), New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "", -1, True, True, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, CType(resources.GetObject("cmbServers.Properties.Buttons"), System.Drawing.Image), New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject2, "Get list of servers", Nothing, Nothing, False)})
        Me.cmbServers.Size = New System.Drawing.Size(208, 22)
        Me.cmbServers.TabIndex = 30
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(5, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 23)
        Me.Label1.TabIndex = 22
        Me.Label1.Text = "SQL Server"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(5, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 23)
        Me.Label2.TabIndex = 29
        Me.Label2.Text = "Database"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlLabel
        '
        Me.pnlLabel.Appearance.BackColor = System.Drawing.Color.SteelBlue
        Me.pnlLabel.Appearance.Options.UseBackColor = True
        Me.pnlLabel.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlLabel.Controls.Add(Me.lblMainLabel)
        Me.pnlLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlLabel.Location = New System.Drawing.Point(0, 0)
        Me.pnlLabel.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat
        Me.pnlLabel.LookAndFeel.UseDefaultLookAndFeel = False
        Me.pnlLabel.Name = "pnlLabel"
        Me.pnlLabel.Padding = New System.Windows.Forms.Padding(10, 10, 10, 0)
        Me.pnlLabel.Size = New System.Drawing.Size(353, 71)
        Me.pnlLabel.TabIndex = 41
        '
        'lblMainLabel
        '
        Me.lblMainLabel.BackColor = System.Drawing.Color.SteelBlue
        Me.lblMainLabel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblMainLabel.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMainLabel.ForeColor = System.Drawing.Color.White
        Me.lblMainLabel.Location = New System.Drawing.Point(10, 30)
        Me.lblMainLabel.Name = "lblMainLabel"
        Me.lblMainLabel.Size = New System.Drawing.Size(333, 41)
        Me.lblMainLabel.TabIndex = 0
        Me.lblMainLabel.Text = "Fenbenex"
        Me.lblMainLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlServerDatabase
        '
        Me.pnlServerDatabase.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlServerDatabase.Controls.Add(Me.GroupControl2)
        Me.pnlServerDatabase.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlServerDatabase.Location = New System.Drawing.Point(0, 71)
        Me.pnlServerDatabase.Name = "pnlServerDatabase"
        Me.pnlServerDatabase.Padding = New System.Windows.Forms.Padding(10)
        Me.pnlServerDatabase.Size = New System.Drawing.Size(353, 97)
        Me.pnlServerDatabase.TabIndex = 42
        '
        'pnlFenbenexUserInfo
        '
        Me.pnlFenbenexUserInfo.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlFenbenexUserInfo.Controls.Add(Me.GroupControl3)
        Me.pnlFenbenexUserInfo.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFenbenexUserInfo.Location = New System.Drawing.Point(0, 168)
        Me.pnlFenbenexUserInfo.Name = "pnlFenbenexUserInfo"
        Me.pnlFenbenexUserInfo.Padding = New System.Windows.Forms.Padding(10)
        Me.pnlFenbenexUserInfo.Size = New System.Drawing.Size(353, 94)
        Me.pnlFenbenexUserInfo.TabIndex = 43
        '
        'pnlBottom
        '
        Me.pnlBottom.Appearance.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlBottom.Appearance.Options.UseBackColor = True
        Me.pnlBottom.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlBottom.Controls.Add(Me.cmdCancel)
        Me.pnlBottom.Controls.Add(Me.cmdOK)
        Me.pnlBottom.Controls.Add(Me.cmdChange)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBottom.Location = New System.Drawing.Point(0, 262)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(353, 43)
        Me.pnlBottom.TabIndex = 44
        '
        'cmdChange
        '
        Me.cmdChange.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdChange.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdChange.Appearance.Options.UseFont = True
        Me.cmdChange.Location = New System.Drawing.Point(10, 11)
        Me.cmdChange.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdChange.Name = "cmdChange"
        Me.cmdChange.Size = New System.Drawing.Size(90, 26)
        Me.cmdChange.TabIndex = 4
        Me.cmdChange.Text = "Edit"
        Me.cmdChange.Visible = False
        '
        'frmConnect
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(353, 305)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlFenbenexUserInfo)
        Me.Controls.Add(Me.pnlServerDatabase)
        Me.Controls.Add(Me.pnlLabel)
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConnect"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Connection"
        CType(Me.GroupControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl3.ResumeLayout(False)
        CType(Me.txtFenbenexUser.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFenbenexPassword.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl2.ResumeLayout(False)
        CType(Me.cmbDataBases.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbServers.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlLabel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLabel.ResumeLayout(False)
        CType(Me.pnlServerDatabase, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlServerDatabase.ResumeLayout(False)
        CType(Me.pnlFenbenexUserInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFenbenexUserInfo.ResumeLayout(False)
        CType(Me.pnlBottom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdOK As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GroupControl3 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupControl2 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtFenbenexUser As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtFenbenexPassword As DevExpress.XtraEditors.TextEdit
    Friend WithEvents cmbServers As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cmbDataBases As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents pnlLabel As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblMainLabel As System.Windows.Forms.Label
    Friend WithEvents pnlServerDatabase As DevExpress.XtraEditors.PanelControl
    Friend WithEvents pnlFenbenexUserInfo As DevExpress.XtraEditors.PanelControl
    Friend WithEvents pnlBottom As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cmdChange As DevExpress.XtraEditors.SimpleButton
End Class
