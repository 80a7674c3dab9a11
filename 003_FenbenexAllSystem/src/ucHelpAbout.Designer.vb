<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucHelpAbout
    Inherits DevExpress.XtraEditors.XtraUserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucHelpAbout))
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.gvFileVersions = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gcFileName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gcVersion = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gcFileVersions = New DevExpress.XtraGrid.GridControl()
        Me.lblSeatViolation = New DevExpress.XtraEditors.LabelControl()
        Me.gvLicense = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gcLicense = New DevExpress.XtraGrid.GridControl()
        Me.tpUsers = New DevExpress.XtraTab.XtraTabPage()
        Me.gcUsers = New DevExpress.XtraGrid.GridControl()
        Me.gvUsers = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gvDeviceUsers = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gcUsersDevice = New DevExpress.XtraGrid.GridControl()
        Me.HyperLinkEdit3 = New DevExpress.XtraEditors.HyperLinkEdit()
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
        Me.lblAppName = New DevExpress.XtraEditors.LabelControl()
        Me.lblVersionServer = New DevExpress.XtraEditors.LabelControl()
        Me.HyperLinkEdit1 = New DevExpress.XtraEditors.HyperLinkEdit()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.lblCopyright = New DevExpress.XtraEditors.LabelControl()
        Me.HyperLinkEdit2 = New DevExpress.XtraEditors.HyperLinkEdit()
        Me.tpDeviceUsers = New DevExpress.XtraTab.XtraTabPage()
        Me.PictureEdit1 = New DevExpress.XtraEditors.PictureEdit()
        Me.tpLicensing = New DevExpress.XtraTab.XtraTabPage()
        Me.tpFileVersions = New DevExpress.XtraTab.XtraTabPage()
        Me.XtraTabControl1 = New DevExpress.XtraTab.XtraTabControl()
        CType(Me.gvFileVersions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gcFileVersions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvLicense, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gcLicense, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpUsers.SuspendLayout()
        CType(Me.gcUsers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvUsers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvDeviceUsers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gcUsersDevice, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HyperLinkEdit3.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpBuildInfo.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HyperLinkEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HyperLinkEdit2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpDeviceUsers.SuspendLayout()
        CType(Me.PictureEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpLicensing.SuspendLayout()
        Me.tpFileVersions.SuspendLayout()
        CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XtraTabControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'LabelControl1
        '
        Me.LabelControl1.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl1.Appearance.Options.UseFont = True
        Me.LabelControl1.Location = New System.Drawing.Point(13, 103)
        Me.LabelControl1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(123, 19)
        Me.LabelControl1.TabIndex = 1
        Me.LabelControl1.Text = "Visit us online at:"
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
        'gcFileVersions
        '
        Me.gcFileVersions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcFileVersions.EmbeddedNavigator.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.gcFileVersions.Location = New System.Drawing.Point(0, 0)
        Me.gcFileVersions.MainView = Me.gvFileVersions
        Me.gcFileVersions.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.gcFileVersions.Name = "gcFileVersions"
        Me.gcFileVersions.Size = New System.Drawing.Size(875, 216)
        Me.gcFileVersions.TabIndex = 2
        Me.gcFileVersions.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvFileVersions})
        '
        'lblSeatViolation
        '
        Me.lblSeatViolation.Appearance.BackColor = System.Drawing.Color.Tomato
        Me.lblSeatViolation.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSeatViolation.Appearance.Options.UseBackColor = True
        Me.lblSeatViolation.Appearance.Options.UseFont = True
        Me.lblSeatViolation.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblSeatViolation.Location = New System.Drawing.Point(12, 486)
        Me.lblSeatViolation.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lblSeatViolation.Name = "lblSeatViolation"
        Me.lblSeatViolation.Size = New System.Drawing.Size(572, 33)
        Me.lblSeatViolation.TabIndex = 25
        Me.lblSeatViolation.Visible = False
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
        'gcLicense
        '
        Me.gcLicense.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcLicense.EmbeddedNavigator.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.gcLicense.Location = New System.Drawing.Point(0, 0)
        Me.gcLicense.MainView = Me.gvLicense
        Me.gcLicense.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.gcLicense.Name = "gcLicense"
        Me.gcLicense.Size = New System.Drawing.Size(875, 216)
        Me.gcLicense.TabIndex = 1
        Me.gcLicense.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvLicense})
        '
        'tpUsers
        '
        Me.tpUsers.Controls.Add(Me.gcUsers)
        Me.tpUsers.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tpUsers.Name = "tpUsers"
        Me.tpUsers.Size = New System.Drawing.Size(875, 216)
        Me.tpUsers.Text = "Current Users"
        '
        'gcUsers
        '
        Me.gcUsers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcUsers.EmbeddedNavigator.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.gcUsers.Location = New System.Drawing.Point(0, 0)
        Me.gcUsers.MainView = Me.gvUsers
        Me.gcUsers.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.gcUsers.Name = "gcUsers"
        Me.gcUsers.Size = New System.Drawing.Size(875, 216)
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
        Me.gvDeviceUsers.OptionsView.ShowGroupPanel = False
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
        'gcUsersDevice
        '
        Me.gcUsersDevice.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcUsersDevice.EmbeddedNavigator.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.gcUsersDevice.Location = New System.Drawing.Point(0, 0)
        Me.gcUsersDevice.MainView = Me.gvDeviceUsers
        Me.gcUsersDevice.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.gcUsersDevice.Name = "gcUsersDevice"
        Me.gcUsersDevice.Size = New System.Drawing.Size(875, 216)
        Me.gcUsersDevice.TabIndex = 1
        Me.gcUsersDevice.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvDeviceUsers})
        '
        'HyperLinkEdit3
        '
        Me.HyperLinkEdit3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HyperLinkEdit3.EditValue = "http://www.fenbenex.example"
        Me.HyperLinkEdit3.Location = New System.Drawing.Point(712, 490)
        Me.HyperLinkEdit3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.HyperLinkEdit3.Name = "HyperLinkEdit3"
        Me.HyperLinkEdit3.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.HyperLinkEdit3.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HyperLinkEdit3.Properties.Appearance.Options.UseBackColor = True
        Me.HyperLinkEdit3.Properties.Appearance.Options.UseFont = True
        Me.HyperLinkEdit3.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.HyperLinkEdit3.Size = New System.Drawing.Size(167, 24)
        Me.HyperLinkEdit3.TabIndex = 26
        Me.HyperLinkEdit3.TabStop = False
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
        Me.tpBuildInfo.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tpBuildInfo.Name = "tpBuildInfo"
        Me.tpBuildInfo.Size = New System.Drawing.Size(875, 216)
        Me.tpBuildInfo.Text = "Build Info"
        '
        'lblDatabaseVersionText
        '
        Me.lblDatabaseVersionText.Appearance.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblDatabaseVersionText.Appearance.Options.UseFont = True
        Me.lblDatabaseVersionText.Location = New System.Drawing.Point(161, 57)
        Me.lblDatabaseVersionText.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lblDatabaseVersionText.Name = "lblDatabaseVersionText"
        Me.lblDatabaseVersionText.Size = New System.Drawing.Size(129, 21)
        Me.lblDatabaseVersionText.TabIndex = 23
        Me.lblDatabaseVersionText.Text = "Server version:"
        '
        'LabelControl5
        '
        Me.LabelControl5.Appearance.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.LabelControl5.Appearance.Options.UseFont = True
        Me.LabelControl5.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.LabelControl5.Location = New System.Drawing.Point(14, 57)
        Me.LabelControl5.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(139, 20)
        Me.LabelControl5.TabIndex = 22
        Me.LabelControl5.Text = "Database version:"
        '
        'lblServerVersionText
        '
        Me.lblServerVersionText.Appearance.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblServerVersionText.Appearance.Options.UseFont = True
        Me.lblServerVersionText.Location = New System.Drawing.Point(161, 37)
        Me.lblServerVersionText.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lblServerVersionText.Name = "lblServerVersionText"
        Me.lblServerVersionText.Size = New System.Drawing.Size(129, 21)
        Me.lblServerVersionText.TabIndex = 21
        Me.lblServerVersionText.Text = "Server version:"
        '
        'lblClientVersionText
        '
        Me.lblClientVersionText.Appearance.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblClientVersionText.Appearance.Options.UseFont = True
        Me.lblClientVersionText.Location = New System.Drawing.Point(161, 78)
        Me.lblClientVersionText.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lblClientVersionText.Name = "lblClientVersionText"
        Me.lblClientVersionText.Size = New System.Drawing.Size(123, 21)
        Me.lblClientVersionText.TabIndex = 20
        Me.lblClientVersionText.Text = "Client version:"
        '
        'lblVersionServerClient
        '
        Me.lblVersionServerClient.Appearance.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblVersionServerClient.Appearance.Options.UseFont = True
        Me.lblVersionServerClient.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblVersionServerClient.Location = New System.Drawing.Point(14, 78)
        Me.lblVersionServerClient.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lblVersionServerClient.Name = "lblVersionServerClient"
        Me.lblVersionServerClient.Size = New System.Drawing.Size(118, 20)
        Me.lblVersionServerClient.TabIndex = 19
        Me.lblVersionServerClient.Text = "Client version:"
        '
        'lblExecutingPath
        '
        Me.lblExecutingPath.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExecutingPath.Appearance.Options.UseFont = True
        Me.lblExecutingPath.Location = New System.Drawing.Point(125, 183)
        Me.lblExecutingPath.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lblExecutingPath.Name = "lblExecutingPath"
        Me.lblExecutingPath.Size = New System.Drawing.Size(0, 19)
        Me.lblExecutingPath.TabIndex = 18
        '
        'lblExecutingPathLabel
        '
        Me.lblExecutingPathLabel.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExecutingPathLabel.Appearance.Options.UseFont = True
        Me.lblExecutingPathLabel.Location = New System.Drawing.Point(13, 183)
        Me.lblExecutingPathLabel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lblExecutingPathLabel.Name = "lblExecutingPathLabel"
        Me.lblExecutingPathLabel.Size = New System.Drawing.Size(110, 19)
        Me.lblExecutingPathLabel.TabIndex = 17
        Me.lblExecutingPathLabel.Text = "Executing path:"
        '
        'txtMeetingID
        '
        Me.txtMeetingID.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.txtMeetingID.Location = New System.Drawing.Point(635, 4)
        Me.txtMeetingID.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtMeetingID.Name = "txtMeetingID"
        Me.txtMeetingID.Size = New System.Drawing.Size(19, 26)
        Me.txtMeetingID.TabIndex = 16
        Me.txtMeetingID.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(581, 4)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(46, 19)
        Me.PictureBox1.TabIndex = 15
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.Visible = False
        '
        'lblAppName
        '
        Me.lblAppName.Appearance.BackColor = System.Drawing.Color.Gold
        Me.lblAppName.Appearance.BackColor2 = System.Drawing.Color.Gold
        Me.lblAppName.Appearance.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblAppName.Appearance.Options.UseBackColor = True
        Me.lblAppName.Appearance.Options.UseFont = True
        Me.lblAppName.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblAppName.Location = New System.Drawing.Point(14, 6)
        Me.lblAppName.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lblAppName.Name = "lblAppName"
        Me.lblAppName.Size = New System.Drawing.Size(560, 25)
        Me.lblAppName.TabIndex = 8
        Me.lblAppName.Text = "WMS Pick Tickets"
        '
        'lblVersionServer
        '
        Me.lblVersionServer.Appearance.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblVersionServer.Appearance.Options.UseFont = True
        Me.lblVersionServer.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblVersionServer.Location = New System.Drawing.Point(14, 37)
        Me.lblVersionServer.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lblVersionServer.Name = "lblVersionServer"
        Me.lblVersionServer.Size = New System.Drawing.Size(118, 20)
        Me.lblVersionServer.TabIndex = 9
        Me.lblVersionServer.Text = "Server version:"
        '
        'HyperLinkEdit1
        '
        Me.HyperLinkEdit1.EditValue = "http://www.fenbenex.example"
        Me.HyperLinkEdit1.Location = New System.Drawing.Point(133, 101)
        Me.HyperLinkEdit1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.HyperLinkEdit1.Name = "HyperLinkEdit1"
        Me.HyperLinkEdit1.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.HyperLinkEdit1.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HyperLinkEdit1.Properties.Appearance.Options.UseBackColor = True
        Me.HyperLinkEdit1.Properties.Appearance.Options.UseFont = True
        Me.HyperLinkEdit1.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.HyperLinkEdit1.Size = New System.Drawing.Size(318, 24)
        Me.HyperLinkEdit1.TabIndex = 2
        Me.HyperLinkEdit1.TabStop = False
        '
        'LabelControl2
        '
        Me.LabelControl2.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl2.Appearance.Options.UseFont = True
        Me.LabelControl2.Location = New System.Drawing.Point(13, 127)
        Me.LabelControl2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(113, 19)
        Me.LabelControl2.TabIndex = 3
        Me.LabelControl2.Text = "Documentation:"
        '
        'lblCopyright
        '
        Me.lblCopyright.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCopyright.Appearance.Options.UseFont = True
        Me.lblCopyright.Location = New System.Drawing.Point(13, 150)
        Me.lblCopyright.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lblCopyright.Name = "lblCopyright"
        Me.lblCopyright.Size = New System.Drawing.Size(232, 19)
        Me.lblCopyright.TabIndex = 5
        Me.lblCopyright.Text = "Copyright 2003-2008 FenbeNex, LLc"
        '
        'HyperLinkEdit2
        '
        Me.HyperLinkEdit2.EditValue = "http://support.fenbenex.example/documentation/"
        Me.HyperLinkEdit2.Location = New System.Drawing.Point(133, 124)
        Me.HyperLinkEdit2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.HyperLinkEdit2.Name = "HyperLinkEdit2"
        Me.HyperLinkEdit2.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.HyperLinkEdit2.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HyperLinkEdit2.Properties.Appearance.Options.UseBackColor = True
        Me.HyperLinkEdit2.Properties.Appearance.Options.UseFont = True
        Me.HyperLinkEdit2.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.HyperLinkEdit2.Size = New System.Drawing.Size(336, 24)
        Me.HyperLinkEdit2.TabIndex = 4
        '
        'tpDeviceUsers
        '
        Me.tpDeviceUsers.Controls.Add(Me.gcUsersDevice)
        Me.tpDeviceUsers.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tpDeviceUsers.Name = "tpDeviceUsers"
        Me.tpDeviceUsers.Size = New System.Drawing.Size(875, 216)
        Me.tpDeviceUsers.Text = "Device Users"
        '
        'PictureEdit1
        '
        Me.PictureEdit1.Cursor = System.Windows.Forms.Cursors.Default
        Me.PictureEdit1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PictureEdit1.EditValue = resources.GetObject("PictureEdit1.EditValue")
        Me.PictureEdit1.Location = New System.Drawing.Point(0, 0)
        Me.PictureEdit1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PictureEdit1.Name = "PictureEdit1"
        Me.PictureEdit1.Properties.ReadOnly = True
        Me.PictureEdit1.Properties.ZoomAccelerationFactor = 1.0R
        Me.PictureEdit1.Size = New System.Drawing.Size(882, 226)
        Me.PictureEdit1.TabIndex = 21
        '
        'tpLicensing
        '
        Me.tpLicensing.Controls.Add(Me.gcLicense)
        Me.tpLicensing.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tpLicensing.Name = "tpLicensing"
        Me.tpLicensing.Size = New System.Drawing.Size(875, 216)
        Me.tpLicensing.Text = "Licensing"
        '
        'tpFileVersions
        '
        Me.tpFileVersions.Controls.Add(Me.gcFileVersions)
        Me.tpFileVersions.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tpFileVersions.Name = "tpFileVersions"
        Me.tpFileVersions.PageVisible = False
        Me.tpFileVersions.Size = New System.Drawing.Size(875, 216)
        Me.tpFileVersions.Text = "File versions"
        '
        'XtraTabControl1
        '
        Me.XtraTabControl1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.XtraTabControl1.Location = New System.Drawing.Point(0, 234)
        Me.XtraTabControl1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.XtraTabControl1.Name = "XtraTabControl1"
        Me.XtraTabControl1.SelectedTabPage = Me.tpBuildInfo
        Me.XtraTabControl1.Size = New System.Drawing.Size(882, 250)
        Me.XtraTabControl1.TabIndex = 24
        Me.XtraTabControl1.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.tpBuildInfo, Me.tpUsers, Me.tpDeviceUsers, Me.tpLicensing, Me.tpFileVersions})
        '
        'ucHelpAbout
        '
        Me.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.Appearance.Options.UseBackColor = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblSeatViolation)
        Me.Controls.Add(Me.HyperLinkEdit3)
        Me.Controls.Add(Me.PictureEdit1)
        Me.Controls.Add(Me.XtraTabControl1)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "ucHelpAbout"
        Me.Size = New System.Drawing.Size(882, 529)
        CType(Me.gvFileVersions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gcFileVersions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvLicense, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gcLicense, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpUsers.ResumeLayout(False)
        CType(Me.gcUsers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvUsers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvDeviceUsers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gcUsersDevice, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HyperLinkEdit3.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpBuildInfo.ResumeLayout(False)
        Me.tpBuildInfo.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HyperLinkEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HyperLinkEdit2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpDeviceUsers.ResumeLayout(False)
        CType(Me.PictureEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpLicensing.ResumeLayout(False)
        Me.tpFileVersions.ResumeLayout(False)
        CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XtraTabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents gvFileVersions As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gcFileName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gcVersion As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gcFileVersions As DevExpress.XtraGrid.GridControl
    Friend WithEvents lblSeatViolation As DevExpress.XtraEditors.LabelControl
    Friend WithEvents gvLicense As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gcLicense As DevExpress.XtraGrid.GridControl
    Friend WithEvents tpUsers As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents gcUsers As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvUsers As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gvDeviceUsers As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn3 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn4 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gcUsersDevice As DevExpress.XtraGrid.GridControl
    Friend WithEvents HyperLinkEdit3 As DevExpress.XtraEditors.HyperLinkEdit
    Friend WithEvents PictureEdit1 As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents XtraTabControl1 As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents tpBuildInfo As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents lblDatabaseVersionText As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblServerVersionText As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblClientVersionText As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblVersionServerClient As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblExecutingPath As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblExecutingPathLabel As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtMeetingID As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblAppName As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblVersionServer As DevExpress.XtraEditors.LabelControl
    Friend WithEvents HyperLinkEdit1 As DevExpress.XtraEditors.HyperLinkEdit
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblCopyright As DevExpress.XtraEditors.LabelControl
    Friend WithEvents HyperLinkEdit2 As DevExpress.XtraEditors.HyperLinkEdit
    Friend WithEvents tpDeviceUsers As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents tpLicensing As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents tpFileVersions As DevExpress.XtraTab.XtraTabPage
End Class
