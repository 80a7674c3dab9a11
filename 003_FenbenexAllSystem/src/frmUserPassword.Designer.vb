<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUserPassword
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUserPassword))
        Me.pnlBottom = New DevExpress.XtraEditors.PanelControl()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdOK = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.pnlFenbenexUserInfo = New DevExpress.XtraEditors.PanelControl()
        Me.GroupControl3 = New DevExpress.XtraEditors.GroupControl()
        Me.txtServer = New DevExpress.XtraEditors.TextEdit()
        Me.lblServer = New System.Windows.Forms.Label()
        Me.txtUser = New DevExpress.XtraEditors.TextEdit()
        Me.txtPassword = New DevExpress.XtraEditors.TextEdit()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.lblUser = New System.Windows.Forms.Label()
        Me.pnlLabel = New DevExpress.XtraEditors.PanelControl()
        Me.lblMainLabel = New System.Windows.Forms.Label()
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        CType(Me.pnlBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBottom.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        CType(Me.pnlFenbenexUserInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFenbenexUserInfo.SuspendLayout()
        CType(Me.GroupControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl3.SuspendLayout()
        CType(Me.txtServer.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtUser.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPassword.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlLabel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLabel.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBottom
        '
        Me.pnlBottom.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlBottom.Controls.Add(Me.TableLayoutPanel2)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBottom.Location = New System.Drawing.Point(0, 233)
        Me.pnlBottom.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(407, 45)
        Me.pnlBottom.TabIndex = 48
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.cmdOK, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdCancel, 1, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(185, 0)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(210, 42)
        Me.TableLayoutPanel2.TabIndex = 3
        '
        'cmdOK
        '
        Me.cmdOK.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.Appearance.Options.UseFont = True
        Me.cmdOK.Enabled = False
        Me.cmdOK.Location = New System.Drawing.Point(3, 5)
        Me.cmdOK.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(99, 32)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.Appearance.Options.UseFont = True
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(108, 5)
        Me.cmdCancel.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(99, 32)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cancel"
        '
        'pnlFenbenexUserInfo
        '
        Me.pnlFenbenexUserInfo.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlFenbenexUserInfo.Controls.Add(Me.GroupControl3)
        Me.pnlFenbenexUserInfo.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFenbenexUserInfo.Location = New System.Drawing.Point(0, 87)
        Me.pnlFenbenexUserInfo.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.pnlFenbenexUserInfo.Name = "pnlFenbenexUserInfo"
        Me.pnlFenbenexUserInfo.Padding = New System.Windows.Forms.Padding(12)
        Me.pnlFenbenexUserInfo.Size = New System.Drawing.Size(407, 146)
        Me.pnlFenbenexUserInfo.TabIndex = 47
        '
        'GroupControl3
        '
        Me.GroupControl3.Controls.Add(Me.txtServer)
        Me.GroupControl3.Controls.Add(Me.lblServer)
        Me.GroupControl3.Controls.Add(Me.txtUser)
        Me.GroupControl3.Controls.Add(Me.txtPassword)
        Me.GroupControl3.Controls.Add(Me.lblPassword)
        Me.GroupControl3.Controls.Add(Me.lblUser)
        Me.GroupControl3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupControl3.Location = New System.Drawing.Point(12, 12)
        Me.GroupControl3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupControl3.Name = "GroupControl3"
        Me.GroupControl3.ShowCaption = False
        Me.GroupControl3.Size = New System.Drawing.Size(383, 122)
        Me.GroupControl3.TabIndex = 4
        '
        'txtServer
        '
        Me.txtServer.Location = New System.Drawing.Point(135, 6)
        Me.txtServer.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtServer.Properties.Appearance.Options.UseFont = True
        Me.txtServer.Properties.Mask.ShowPlaceHolders = False
        Me.txtServer.Size = New System.Drawing.Size(243, 22)
        Me.txtServer.TabIndex = 0
        '
        'lblServer
        '
        Me.lblServer.Location = New System.Drawing.Point(10, 3)
        Me.lblServer.Name = "lblServer"
        Me.lblServer.Size = New System.Drawing.Size(119, 28)
        Me.lblServer.TabIndex = 35
        Me.lblServer.Text = "Server"
        Me.lblServer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtUser
        '
        Me.txtUser.Location = New System.Drawing.Point(135, 42)
        Me.txtUser.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUser.Properties.Appearance.Options.UseFont = True
        Me.txtUser.Properties.Mask.ShowPlaceHolders = False
        Me.txtUser.Size = New System.Drawing.Size(243, 22)
        Me.txtUser.TabIndex = 1
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(135, 77)
        Me.txtPassword.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPassword.Properties.Appearance.Options.UseFont = True
        Me.txtPassword.Properties.Mask.ShowPlaceHolders = False
        Me.txtPassword.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(243, 22)
        Me.txtPassword.TabIndex = 2
        '
        'lblPassword
        '
        Me.lblPassword.Location = New System.Drawing.Point(10, 74)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(119, 28)
        Me.lblPassword.TabIndex = 33
        Me.lblPassword.Text = "SQL Password"
        Me.lblPassword.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblUser
        '
        Me.lblUser.Location = New System.Drawing.Point(10, 39)
        Me.lblUser.Name = "lblUser"
        Me.lblUser.Size = New System.Drawing.Size(119, 28)
        Me.lblUser.TabIndex = 32
        Me.lblUser.Text = "SQL User"
        Me.lblUser.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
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
        Me.pnlLabel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.pnlLabel.Name = "pnlLabel"
        Me.pnlLabel.Padding = New System.Windows.Forms.Padding(12, 12, 12, 0)
        Me.pnlLabel.Size = New System.Drawing.Size(407, 87)
        Me.pnlLabel.TabIndex = 45
        '
        'lblMainLabel
        '
        Me.lblMainLabel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblMainLabel.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMainLabel.ForeColor = System.Drawing.Color.White
        Me.lblMainLabel.Location = New System.Drawing.Point(12, 37)
        Me.lblMainLabel.Name = "lblMainLabel"
        Me.lblMainLabel.Size = New System.Drawing.Size(383, 50)
        Me.lblMainLabel.TabIndex = 0
        Me.lblMainLabel.Text = "Fenbenex"
        Me.lblMainLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DefaultLookAndFeel1
        '
        Me.DefaultLookAndFeel1.LookAndFeel.SkinName = "Black"
        '
        'frmUserPassword
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(407, 278)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlFenbenexUserInfo)
        Me.Controls.Add(Me.pnlLabel)
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "frmUserPassword"
        Me.Text = "User name and password"
        CType(Me.pnlBottom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBottom.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        CType(Me.pnlFenbenexUserInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFenbenexUserInfo.ResumeLayout(False)
        CType(Me.GroupControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl3.ResumeLayout(False)
        CType(Me.txtServer.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtUser.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPassword.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlLabel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLabel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlBottom As DevExpress.XtraEditors.PanelControl
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdOK As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents pnlFenbenexUserInfo As DevExpress.XtraEditors.PanelControl
    Friend WithEvents GroupControl3 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents txtUser As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtPassword As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents lblUser As System.Windows.Forms.Label
    Friend WithEvents pnlLabel As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblMainLabel As System.Windows.Forms.Label
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents txtServer As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblServer As System.Windows.Forms.Label
End Class
