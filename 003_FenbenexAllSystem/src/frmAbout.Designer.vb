<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbout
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAbout))
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.HyperLinkEdit1 = New DevExpress.XtraEditors.HyperLinkEdit()
        Me.HyperLinkEdit2 = New DevExpress.XtraEditors.HyperLinkEdit()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.lblCopyright = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.lblAppName = New DevExpress.XtraEditors.LabelControl()
        Me.lblVersionServer = New DevExpress.XtraEditors.LabelControl()
        Me.btOK = New DevExpress.XtraEditors.SimpleButton()
        Me.scButtons = New DevExpress.XtraEditors.StyleController(Me.components)
        Me.PictureEdit1 = New DevExpress.XtraEditors.PictureEdit()
        Me.XtraTabControl1 = New DevExpress.XtraTab.XtraTabControl()
        Me.tpBuildInfo = New DevExpress.XtraTab.XtraTabPage()
        Me.lblDatabaseVersionText = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        Me.lblServerVersionText = New DevExpress.XtraEditors.LabelControl()
        Me.lblClientVersionText = New DevExpress.XtraEditors.LabelControl()
        Me.lblVersionServerClient = New DevExpress.XtraEditors.LabelControl()
        Me.lblExecutingPath = New DevExpress.XtraEditors.LabelControl()
        Me.lblExecutingPathLabel = New DevExpress.XtraEditors.LabelControl()
        Me.txtMeetingID = New System.Windows.Forms.TextBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.tpUsers = New DevExpress.XtraTab.XtraTabPage()
        Me.gcUsers = New DevExpress.XtraGrid.GridControl()
        Me.gvUsers = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.tpDeviceUsers = New DevExpress.XtraTab.XtraTabPage()
        Me.gcUsersDevice = New DevExpress.XtraGrid.GridControl()
        Me.gvDeviceUsers = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.tpLicensing = New DevExpress.XtraTab.XtraTabPage()
        Me.gcLicense = New DevExpress.XtraGrid.GridControl()
        Me.gvLicense = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.tpFileVersions = New DevExpress.XtraTab.XtraTabPage()
        Me.gcFileVersions = New DevExpress.XtraGrid.GridControl()
        Me.gvFileVersions = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gcFileName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gcVersion = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.lblSeatViolation = New DevExpress.XtraEditors.LabelControl()
        Me.HyperLinkEdit3 = New DevExpress.XtraEditors.HyperLinkEdit()
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
        Me.Bar3 = New DevExpress.XtraBars.Bar()
        Me.BarStaticItem1 = New DevExpress.XtraBars.BarStaticItem()
        Me.bsiServerName = New DevExpress.XtraBars.BarStaticItem()
        Me.bsiSpacer = New DevExpress.XtraBars.BarStaticItem()
        Me.bsiDatabaseLabel = New DevExpress.XtraBars.BarStaticItem()
        Me.bsiDatabase = New DevExpress.XtraBars.BarStaticItem()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        CType(Me.HyperLinkEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HyperLinkEdit2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.scButtons, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XtraTabControl1.SuspendLayout()
        Me.tpBuildInfo.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpUsers.SuspendLayout()
        CType(Me.gcUsers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvUsers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpDeviceUsers.SuspendLayout()
        CType(Me.gcUsersDevice, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvDeviceUsers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpLicensing.SuspendLayout()
        CType(Me.gcLicense, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvLicense, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpFileVersions.SuspendLayout()
        CType(Me.gcFileVersions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvFileVersions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HyperLinkEdit3.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelControl1
        '
        Me.LabelControl1.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl1.Appearance.Options.UseFont = True
        Me.LabelControl1.Location = New System.Drawing.Point(11, 84)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(123, 19)
        Me.LabelControl1.TabIndex = 1
        Me.LabelControl1.Text = "Visit us online at:"
        '
        'HyperLinkEdit1
        '
        Me.HyperLinkEdit1.EditValue = "http://www.vendor.example"
        Me.HyperLinkEdit1.Location = New System.Drawing.Point(114, 82)
        Me.HyperLinkEdit1.Name = "HyperLinkEdit1"
        Me.HyperLinkEdit1.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.HyperLinkEdit1.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HyperLinkEdit1.Properties.Appearance.Options.UseBackColor = True
        Me.HyperLinkEdit1.Properties.Appearance.Options.UseFont = True
        Me.HyperLinkEdit1.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.HyperLinkEdit1.Size = New System.Drawing.Size(273, 24)
        Me.HyperLinkEdit1.TabIndex = 2
        Me.HyperLinkEdit1.TabStop = False
        '
        'HyperLinkEdit2
        '
        Me.HyperLinkEdit2.EditValue = "http://support.vendor.example/documentation/"
        Me.HyperLinkEdit2.Location = New System.Drawing.Point(114, 101)
        Me.HyperLinkEdit2.Name = "HyperLinkEdit2"
        Me.HyperLinkEdit2.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.HyperLinkEdit2.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HyperLinkEdit2.Properties.Appearance.Options.UseBackColor = True
        Me.HyperLinkEdit2.Properties.Appearance.Options.UseFont = True
        Me.HyperLinkEdit2.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.HyperLinkEdit2.Size = New System.Drawing.Size(288, 24)
        Me.HyperLinkEdit2.TabIndex = 4
        '
        'LabelControl2
        '
        Me.LabelControl2.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl2.Appearance.Options.UseFont = True
        Me.LabelControl2.Location = New System.Drawing.Point(11, 103)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(113, 19)
        Me.LabelControl2.TabIndex = 3
        Me.LabelControl2.Text = "Documentation:"
        '
        'lblCopyright
        '
        Me.lblCopyright.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCopyright.Appearance.Options.UseFont = True
        Me.lblCopyright.Location = New System.Drawing.Point(11, 122)
        Me.lblCopyright.Name = "lblCopyright"
        Me.lblCopyright.Size = New System.Drawing.Size(232, 19)
        Me.lblCopyright.TabIndex = 5
        Me.lblCopyright.Text = "Copyright 2003-2008 FenbeNex, LLc"
        '
        'LabelControl4
        '
        Me.LabelControl4.Location = New System.Drawing.Point(15, 321)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(133, 16)
        Me.LabelControl4.TabIndex = 6
        Me.LabelControl4.Text = "ALL RIGHTS RESERVED"
        '
        'lblAppName
        '
        Me.lblAppName.Appearance.BackColor = System.Drawing.Color.Gold
        Me.lblAppName.Appearance.BackColor2 = System.Drawing.Color.Gold
        Me.lblAppName.Appearance.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblAppName.Appearance.Options.UseBackColor = True
        Me.lblAppName.Appearance.Options.UseFont = True
        Me.lblAppName.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.lblAppName.Location = New System.Drawing.Point(12, 5)
        Me.lblAppName.Name = "lblAppName"
        Me.lblAppName.Size = New System.Drawing.Size(480, 20)
        Me.lblAppName.TabIndex = 8
        Me.lblAppName.Text = "WMS Pick Tickets"
        '
        'lblVersionServer
        '
        Me.lblVersionServer.Appearance.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblVersionServer.Appearance.Options.UseFont = True
        Me.lblVersionServer.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.lblVersionServer.Location = New System.Drawing.Point(12, 30)
        Me.lblVersionServer.Name = "lblVersionServer"
        Me.lblVersionServer.Size = New System.Drawing.Size(101, 16)
        Me.lblVersionServer.TabIndex = 9
        Me.lblVersionServer.Text = "Server version:"
        '
        'btOK
        '
        Me.btOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btOK.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btOK.Appearance.Options.UseFont = True
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btOK.Location = New System.Drawing.Point(657, 389)
        Me.btOK.LookAndFeel.SkinName = "Office 2010 Blue"
        Me.btOK.Name = "btOK"
        Me.btOK.Size = New System.Drawing.Size(90, 26)
        Me.btOK.TabIndex = 7
        Me.btOK.Text = "Close"
        '
        'scButtons
        '
        Me.scButtons.LookAndFeel.SkinName = "Office 2007 Blue"
        Me.scButtons.LookAndFeel.UseDefaultLookAndFeel = False
        Me.scButtons.LookAndFeel.UseWindowsXPTheme = True
        '
        'PictureEdit1
        '
        Me.PictureEdit1.Cursor = System.Windows.Forms.Cursors.Default
        Me.PictureEdit1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PictureEdit1.EditValue = resources.GetObject("PictureEdit1.EditValue")
        Me.PictureEdit1.Location = New System.Drawing.Point(0, 0)
        Me.PictureEdit1.Name = "PictureEdit1"
        Me.PictureEdit1.Properties.ReadOnly = True
        Me.PictureEdit1.Properties.ZoomAccelerationFactor = 1.0R
        Me.PictureEdit1.Size = New System.Drawing.Size(757, 184)
        Me.PictureEdit1.TabIndex = 0
        '
        'XtraTabControl1
        '
        Me.XtraTabControl1.Location = New System.Drawing.Point(7, 188)
        Me.XtraTabControl1.Name = "XtraTabControl1"
        Me.XtraTabControl1.SelectedTabPage = Me.tpBuildInfo
        Me.XtraTabControl1.Size = New System.Drawing.Size(743, 198)
        Me.XtraTabControl1.TabIndex = 18
        Me.XtraTabControl1.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.tpBuildInfo, Me.tpUsers, Me.tpDeviceUsers, Me.tpLicensing, Me.tpFileVersions})
        '
        'tpBuildInfo
        '
        Me.tpBuildInfo.Controls.Add(Me.lblDatabaseVersionText)
        Me.tpBuildInfo.Controls.Add(Me.LabelControl5)
        Me.tpBuildInfo.Controls.Add(Me.lblServerVersionText)
        Me.tpBuildInfo.Controls.Add(Me.lblClientVersionText)
        Me.tpBuildInfo.Controls.Add(Me.lblVersionServerClient)
        Me.tpBuildInfo.Controls.Add(Me.lblExecutingPath)
        Me.tpBuildInfo.Controls.Add(Me.lblExecutingPathLabel)
        Me.tpBuildInfo.Controls.Add(Me.txtMeetingID)
        Me.tpBuildInfo.Controls.Add(Me.PictureBox1)
        Me.tpBuildInfo.Controls.Add(Me.lblAppName)
        Me.tpBuildInfo.Controls.Add(Me.lblVersionServer)
        Me.tpBuildInfo.Controls.Add(Me.LabelControl1)
        Me.tpBuildInfo.Controls.Add(Me.HyperLinkEdit1)
        Me.tpBuildInfo.Controls.Add(Me.LabelControl2)
        Me.tpBuildInfo.Controls.Add(Me.lblCopyright)
        Me.tpBuildInfo.Controls.Add(Me.HyperLinkEdit2)
        Me.tpBuildInfo.Name = "tpBuildInfo"
        Me.tpBuildInfo.Size = New System.Drawing.Size(736, 164)
        Me.tpBuildInfo.Text = "Build Info"
        '
        'lblDatabaseVersionText
        '
        Me.lblDatabaseVersionText.Appearance.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblDatabaseVersionText.Appearance.Options.UseFont = True
        Me.lblDatabaseVersionText.Location = New System.Drawing.Point(138, 46)
        Me.lblDatabaseVersionText.Name = "lblDatabaseVersionText"
        Me.lblDatabaseVersionText.Size = New System.Drawing.Size(129, 21)
        Me.lblDatabaseVersionText.TabIndex = 23
        Me.lblDatabaseVersionText.Text = "Server version:"
        '
        'LabelControl5
        '
        Me.LabelControl5.Appearance.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.LabelControl5.Appearance.Options.UseFont = True
        Me.LabelControl5.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.LabelControl5.Location = New System.Drawing.Point(12, 46)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(119, 16)
        Me.LabelControl5.TabIndex = 22
        Me.LabelControl5.Text = "Database version:"
        '
        'lblServerVersionText
        '
        Me.lblServerVersionText.Appearance.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblServerVersionText.Appearance.Options.UseFont = True
        Me.lblServerVersionText.Location = New System.Drawing.Point(138, 30)
        Me.lblServerVersionText.Name = "lblServerVersionText"
        Me.lblServerVersionText.Size = New System.Drawing.Size(129, 21)
        Me.lblServerVersionText.TabIndex = 21
        Me.lblServerVersionText.Text = "Server version:"
        '
        'lblClientVersionText
        '
        Me.lblClientVersionText.Appearance.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblClientVersionText.Appearance.Options.UseFont = True
        Me.lblClientVersionText.Location = New System.Drawing.Point(138, 63)
        Me.lblClientVersionText.Name = "lblClientVersionText"
        Me.lblClientVersionText.Size = New System.Drawing.Size(123, 21)
        Me.lblClientVersionText.TabIndex = 20
        Me.lblClientVersionText.Text = "Client version:"
        '
        'lblVersionServerClient
        '
        Me.lblVersionServerClient.Appearance.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblVersionServerClient.Appearance.Options.UseFont = True
        Me.lblVersionServerClient.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.lblVersionServerClient.Location = New System.Drawing.Point(12, 63)
        Me.lblVersionServerClient.Name = "lblVersionServerClient"
        Me.lblVersionServerClient.Size = New System.Drawing.Size(101, 16)
        Me.lblVersionServerClient.TabIndex = 19
        Me.lblVersionServerClient.Text = "Client version:"
        '
        'lblExecutingPath
        '
        Me.lblExecutingPath.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExecutingPath.Appearance.Options.UseFont = True
        Me.lblExecutingPath.Location = New System.Drawing.Point(107, 149)
        Me.lblExecutingPath.Name = "lblExecutingPath"
        Me.lblExecutingPath.Size = New System.Drawing.Size(0, 19)
        Me.lblExecutingPath.TabIndex = 18
        '
        'lblExecutingPathLabel
        '
        Me.lblExecutingPathLabel.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExecutingPathLabel.Appearance.Options.UseFont = True
        Me.lblExecutingPathLabel.Location = New System.Drawing.Point(11, 149)
        Me.lblExecutingPathLabel.Name = "lblExecutingPathLabel"
        Me.lblExecutingPathLabel.Size = New System.Drawing.Size(110, 19)
        Me.lblExecutingPathLabel.TabIndex = 17
        Me.lblExecutingPathLabel.Text = "Executing path:"
        '
        'txtMeetingID
        '
        Me.txtMeetingID.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.txtMeetingID.Location = New System.Drawing.Point(544, 3)
        Me.txtMeetingID.Name = "txtMeetingID"
        Me.txtMeetingID.Size = New System.Drawing.Size(17, 26)
        Me.txtMeetingID.TabIndex = 16
        Me.txtMeetingID.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(498, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(40, 16)
        Me.PictureBox1.TabIndex = 15
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.Visible = False
        '
        'tpUsers
        '
        Me.tpUsers.Controls.Add(Me.gcUsers)
        Me.tpUsers.Name = "tpUsers"
        Me.tpUsers.Size = New System.Drawing.Size(736, 164)
        Me.tpUsers.Text = "Current Users"
        '
        'gcUsers
        '
        Me.gcUsers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcUsers.Location = New System.Drawing.Point(0, 0)
        Me.gcUsers.MainView = Me.gvUsers
        Me.gcUsers.Name = "gcUsers"
        Me.gcUsers.Size = New System.Drawing.Size(736, 164)
        Me.gcUsers.TabIndex = 0
        Me.gcUsers.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvUsers})
        '
        'gvUsers
        '
        Me.gvUsers.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn1, Me.GridColumn2})
        Me.gvUsers.GridControl = Me.gcUsers
        Me.gvUsers.Name = "gvUsers"
        Me.gvUsers.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.gvUsers.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.gvUsers.OptionsBehavior.Editable = False
        Me.gvUsers.OptionsMenu.EnableColumnMenu = False
        Me.gvUsers.OptionsMenu.EnableGroupPanelMenu = False
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "User Name"
        Me.GridColumn1.FieldName = "User Name"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.OptionsColumn.AllowGroup = DevExpress.Utils.DefaultBoolean.[True]
        Me.GridColumn1.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count)})
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 0
        '
        'GridColumn2
        '
        Me.GridColumn2.Caption = "Product"
        Me.GridColumn2.FieldName = "Product"
        Me.GridColumn2.Name = "GridColumn2"
        Me.GridColumn2.OptionsColumn.AllowEdit = False
        Me.GridColumn2.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridColumn2.Visible = True
        Me.GridColumn2.VisibleIndex = 1
        '
        'tpDeviceUsers
        '
        Me.tpDeviceUsers.Controls.Add(Me.gcUsersDevice)
        Me.tpDeviceUsers.Name = "tpDeviceUsers"
        Me.tpDeviceUsers.PageVisible = False
        Me.tpDeviceUsers.Size = New System.Drawing.Size(736, 164)
        Me.tpDeviceUsers.Text = "Device Users"
        '
        'gcUsersDevice
        '
        Me.gcUsersDevice.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcUsersDevice.Location = New System.Drawing.Point(0, 0)
        Me.gcUsersDevice.MainView = Me.gvDeviceUsers
        Me.gcUsersDevice.Name = "gcUsersDevice"
        Me.gcUsersDevice.Size = New System.Drawing.Size(736, 164)
        Me.gcUsersDevice.TabIndex = 1
        Me.gcUsersDevice.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvDeviceUsers})
        '
        'gvDeviceUsers
        '
        Me.gvDeviceUsers.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn3, Me.GridColumn4})
        Me.gvDeviceUsers.GridControl = Me.gcUsersDevice
        Me.gvDeviceUsers.Name = "gvDeviceUsers"
        Me.gvDeviceUsers.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.gvDeviceUsers.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.gvDeviceUsers.OptionsBehavior.Editable = False
        Me.gvDeviceUsers.OptionsMenu.EnableColumnMenu = False
        Me.gvDeviceUsers.OptionsMenu.EnableGroupPanelMenu = False
        '
        'GridColumn3
        '
        Me.GridColumn3.Caption = "User Name"
        Me.GridColumn3.FieldName = "User Name"
        Me.GridColumn3.Name = "GridColumn3"
        Me.GridColumn3.OptionsColumn.AllowGroup = DevExpress.Utils.DefaultBoolean.[True]
        Me.GridColumn3.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count)})
        Me.GridColumn3.Visible = True
        Me.GridColumn3.VisibleIndex = 0
        '
        'GridColumn4
        '
        Me.GridColumn4.Caption = "Product"
        Me.GridColumn4.FieldName = "Product"
        Me.GridColumn4.Name = "GridColumn4"
        Me.GridColumn4.OptionsColumn.AllowEdit = False
        Me.GridColumn4.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridColumn4.Visible = True
        Me.GridColumn4.VisibleIndex = 1
        '
        'tpLicensing
        '
        Me.tpLicensing.Controls.Add(Me.gcLicense)
        Me.tpLicensing.Name = "tpLicensing"
        Me.tpLicensing.Size = New System.Drawing.Size(736, 164)
        Me.tpLicensing.Text = "Licensing"
        '
        'gcLicense
        '
        Me.gcLicense.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcLicense.Location = New System.Drawing.Point(0, 0)
        Me.gcLicense.MainView = Me.gvLicense
        Me.gcLicense.Name = "gcLicense"
        Me.gcLicense.Size = New System.Drawing.Size(736, 164)
        Me.gcLicense.TabIndex = 1
        Me.gcLicense.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvLicense})
        '
        'gvLicense
        '
        Me.gvLicense.GridControl = Me.gcLicense
        Me.gvLicense.Name = "gvLicense"
        Me.gvLicense.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.gvLicense.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.gvLicense.OptionsBehavior.Editable = False
        Me.gvLicense.OptionsCustomization.AllowColumnMoving = False
        Me.gvLicense.OptionsCustomization.AllowFilter = False
        Me.gvLicense.OptionsCustomization.AllowGroup = False
        Me.gvLicense.OptionsView.ShowGroupPanel = False
        '
        'tpFileVersions
        '
        Me.tpFileVersions.Controls.Add(Me.gcFileVersions)
        Me.tpFileVersions.Name = "tpFileVersions"
        Me.tpFileVersions.PageVisible = False
        Me.tpFileVersions.Size = New System.Drawing.Size(736, 164)
        Me.tpFileVersions.Text = "File versions"
        '
        'gcFileVersions
        '
        Me.gcFileVersions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcFileVersions.Location = New System.Drawing.Point(0, 0)
        Me.gcFileVersions.MainView = Me.gvFileVersions
        Me.gcFileVersions.Name = "gcFileVersions"
        Me.gcFileVersions.Size = New System.Drawing.Size(736, 164)
        Me.gcFileVersions.TabIndex = 2
        Me.gcFileVersions.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvFileVersions})
        '
        'gvFileVersions
        '
        Me.gvFileVersions.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gcFileName, Me.gcVersion})
        Me.gvFileVersions.GridControl = Me.gcFileVersions
        Me.gvFileVersions.Name = "gvFileVersions"
        Me.gvFileVersions.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.gvFileVersions.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.gvFileVersions.OptionsBehavior.Editable = False
        Me.gvFileVersions.OptionsCustomization.AllowColumnMoving = False
        Me.gvFileVersions.OptionsCustomization.AllowFilter = False
        Me.gvFileVersions.OptionsCustomization.AllowGroup = False
        Me.gvFileVersions.OptionsView.ShowGroupPanel = False
        '
        'gcFileName
        '
        Me.gcFileName.Caption = "File Name"
        Me.gcFileName.FieldName = "FileName"
        Me.gcFileName.Name = "gcFileName"
        Me.gcFileName.Visible = True
        Me.gcFileName.VisibleIndex = 0
        '
        'gcVersion
        '
        Me.gcVersion.Caption = "Version"
        Me.gcVersion.FieldName = "FileVersion"
        Me.gcVersion.Name = "gcVersion"
        Me.gcVersion.Visible = True
        Me.gcVersion.VisibleIndex = 1
        '
        'lblSeatViolation
        '
        Me.lblSeatViolation.Appearance.BackColor = System.Drawing.Color.Tomato
        Me.lblSeatViolation.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSeatViolation.Appearance.Options.UseBackColor = True
        Me.lblSeatViolation.Appearance.Options.UseFont = True
        Me.lblSeatViolation.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.lblSeatViolation.Location = New System.Drawing.Point(10, 388)
        Me.lblSeatViolation.Name = "lblSeatViolation"
        Me.lblSeatViolation.Size = New System.Drawing.Size(490, 27)
        Me.lblSeatViolation.TabIndex = 19
        Me.lblSeatViolation.Visible = False
        '
        'HyperLinkEdit3
        '
        Me.HyperLinkEdit3.EditValue = "http://www.vendor.example"
        Me.HyperLinkEdit3.Location = New System.Drawing.Point(506, 391)
        Me.HyperLinkEdit3.Name = "HyperLinkEdit3"
        Me.HyperLinkEdit3.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.HyperLinkEdit3.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HyperLinkEdit3.Properties.Appearance.Options.UseBackColor = True
        Me.HyperLinkEdit3.Properties.Appearance.Options.UseFont = True
        Me.HyperLinkEdit3.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.HyperLinkEdit3.Size = New System.Drawing.Size(143, 24)
        Me.HyperLinkEdit3.TabIndex = 20
        Me.HyperLinkEdit3.TabStop = False
        '
        'DefaultLookAndFeel1
        '
        Me.DefaultLookAndFeel1.LookAndFeel.SkinName = "Fenbenex2016"
        '
        'BarManager1
        '
        Me.BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.Bar3})
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.Form = Me
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.BarStaticItem1, Me.bsiServerName, Me.bsiSpacer, Me.bsiDatabaseLabel, Me.bsiDatabase})
        Me.BarManager1.MaxItemId = 7
        Me.BarManager1.StatusBar = Me.Bar3
        '
        'Bar3
        '
        Me.Bar3.BarName = "Status bar"
        Me.Bar3.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Bottom
        Me.Bar3.DockCol = 0
        Me.Bar3.DockRow = 0
        Me.Bar3.DockStyle = DevExpress.XtraBars.BarDockStyle.Bottom
        Me.Bar3.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarStaticItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.bsiServerName), New DevExpress.XtraBars.LinkPersistInfo(Me.bsiSpacer), New DevExpress.XtraBars.LinkPersistInfo(Me.bsiDatabaseLabel), New DevExpress.XtraBars.LinkPersistInfo(Me.bsiDatabase)})
        Me.Bar3.OptionsBar.AllowQuickCustomization = False
        Me.Bar3.OptionsBar.DrawDragBorder = False
        Me.Bar3.OptionsBar.UseWholeRow = True
        Me.Bar3.Text = "Status bar"
        '
        'BarStaticItem1
        '
        Me.BarStaticItem1.AutoSize = DevExpress.XtraBars.BarStaticItemSize.None
        Me.BarStaticItem1.Caption = "Server"
        Me.BarStaticItem1.Id = 0
        Me.BarStaticItem1.Name = "BarStaticItem1"
        Me.BarStaticItem1.Size = New System.Drawing.Size(60, 0)
        Me.BarStaticItem1.TextAlignment = System.Drawing.StringAlignment.Near
        Me.BarStaticItem1.Width = 60
        '
        'bsiServerName
        '
        Me.bsiServerName.Id = 1
        Me.bsiServerName.Name = "bsiServerName"
        Me.bsiServerName.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.Caption
        Me.bsiServerName.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'bsiSpacer
        '
        Me.bsiSpacer.AutoSize = DevExpress.XtraBars.BarStaticItemSize.None
        Me.bsiSpacer.Id = 3
        Me.bsiSpacer.Name = "bsiSpacer"
        Me.bsiSpacer.Size = New System.Drawing.Size(32, 0)
        Me.bsiSpacer.TextAlignment = System.Drawing.StringAlignment.Near
        Me.bsiSpacer.Width = 32
        '
        'bsiDatabaseLabel
        '
        Me.bsiDatabaseLabel.AutoSize = DevExpress.XtraBars.BarStaticItemSize.None
        Me.bsiDatabaseLabel.Caption = "Database"
        Me.bsiDatabaseLabel.Id = 5
        Me.bsiDatabaseLabel.Name = "bsiDatabaseLabel"
        Me.bsiDatabaseLabel.Size = New System.Drawing.Size(60, 0)
        Me.bsiDatabaseLabel.TextAlignment = System.Drawing.StringAlignment.Near
        Me.bsiDatabaseLabel.Width = 60
        '
        'bsiDatabase
        '
        Me.bsiDatabase.Id = 6
        Me.bsiDatabase.Name = "bsiDatabase"
        Me.bsiDatabase.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Manager = Me.BarManager1
        Me.barDockControlTop.Size = New System.Drawing.Size(757, 0)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 410)
        Me.barDockControlBottom.Manager = Me.BarManager1
        Me.barDockControlBottom.Size = New System.Drawing.Size(757, 34)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlLeft.Manager = Me.BarManager1
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 410)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(757, 0)
        Me.barDockControlRight.Manager = Me.BarManager1
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 410)
        '
        'frmAbout
        '
        Me.AcceptButton = Me.btOK
        Me.CancelButton = Me.btOK
        Me.ClientSize = New System.Drawing.Size(757, 444)
        Me.Controls.Add(Me.HyperLinkEdit3)
        Me.Controls.Add(Me.lblSeatViolation)
        Me.Controls.Add(Me.XtraTabControl1)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.LabelControl4)
        Me.Controls.Add(Me.PictureEdit1)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.LookAndFeel.SkinName = "Office 2010 Blue"
        Me.LookAndFeel.UseDefaultLookAndFeel = False
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAbout"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About"
        CType(Me.HyperLinkEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HyperLinkEdit2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.scButtons, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XtraTabControl1.ResumeLayout(False)
        Me.tpBuildInfo.ResumeLayout(False)
        Me.tpBuildInfo.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpUsers.ResumeLayout(False)
        CType(Me.gcUsers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvUsers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpDeviceUsers.ResumeLayout(False)
        CType(Me.gcUsersDevice, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvDeviceUsers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpLicensing.ResumeLayout(False)
        CType(Me.gcLicense, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvLicense, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpFileVersions.ResumeLayout(False)
        CType(Me.gcFileVersions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvFileVersions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HyperLinkEdit3.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureEdit1 As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents HyperLinkEdit1 As DevExpress.XtraEditors.HyperLinkEdit
    Friend WithEvents HyperLinkEdit2 As DevExpress.XtraEditors.HyperLinkEdit
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblCopyright As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btOK As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblAppName As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblVersionServer As DevExpress.XtraEditors.LabelControl
    Friend WithEvents scButtons As DevExpress.XtraEditors.StyleController
    Friend WithEvents XtraTabControl1 As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents tpBuildInfo As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents tpUsers As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents tpLicensing As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents txtMeetingID As System.Windows.Forms.TextBox
    Friend WithEvents gcUsers As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvUsers As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gcLicense As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvLicense As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents lblSeatViolation As DevExpress.XtraEditors.LabelControl
    Friend WithEvents HyperLinkEdit3 As DevExpress.XtraEditors.HyperLinkEdit
    Friend WithEvents tpFileVersions As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents gcFileVersions As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvFileVersions As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gcFileName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gcVersion As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents lblExecutingPath As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblExecutingPathLabel As DevExpress.XtraEditors.LabelControl
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents lblVersionServerClient As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblServerVersionText As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblClientVersionText As DevExpress.XtraEditors.LabelControl
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents Bar3 As DevExpress.XtraBars.Bar
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents BarStaticItem1 As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents bsiServerName As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents bsiSpacer As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents bsiDatabaseLabel As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents bsiDatabase As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents lblDatabaseVersionText As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents tpDeviceUsers As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents gcUsersDevice As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvDeviceUsers As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn3 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn4 As DevExpress.XtraGrid.Columns.GridColumn
End Class
