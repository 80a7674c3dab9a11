Partial Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.StatusImage = New DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit()
        Me.pbStatus = New DevExpress.XtraEditors.Repository.RepositoryItemProgressBar()
        Me.pnTop = New System.Windows.Forms.Panel()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.txtRelease = New DevExpress.XtraEditors.TextEdit()
        Me.txtCompany = New DevExpress.XtraEditors.TextEdit()
        Me.txtContract = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.pnGrid = New System.Windows.Forms.Panel()
        Me.pnUpdate = New System.Windows.Forms.Panel()
        Me.lblUpdate = New System.Windows.Forms.Label()
        Me.PictureEdit1 = New DevExpress.XtraEditors.PictureEdit()
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
        Me.Bar2 = New DevExpress.XtraBars.Bar()
        Me.menuFile = New DevExpress.XtraBars.BarSubItem()
        Me.mnuConnect = New DevExpress.XtraBars.BarButtonItem()
        Me.mnuCreateCD = New DevExpress.XtraBars.BarButtonItem()
        Me.mnuExit = New DevExpress.XtraBars.BarButtonItem()
        Me.menuUpdate = New DevExpress.XtraBars.BarSubItem()
        Me.mnuUpdateCurrent = New DevExpress.XtraBars.BarButtonItem()
        Me.mnuUpdateAll = New DevExpress.XtraBars.BarButtonItem()
        Me.MnuUpdateFromCD = New DevExpress.XtraBars.BarButtonItem()
        Me.mnuUpdateFromBackup = New DevExpress.XtraBars.BarButtonItem()
        Me.mnuUpdateClient = New DevExpress.XtraBars.BarButtonItem()
        Me.mnuUpdateTables = New DevExpress.XtraBars.BarButtonItem()
        Me.mnuUpdateLicense = New DevExpress.XtraBars.BarButtonItem()
        Me.mnuUpdateProjects = New DevExpress.XtraBars.BarButtonItem()
        Me.menuView = New DevExpress.XtraBars.BarSubItem()
        Me.mnuLastUpdate = New DevExpress.XtraBars.BarButtonItem()
        Me.menuTools = New DevExpress.XtraBars.BarSubItem()
        Me.mnuProxyServer = New DevExpress.XtraBars.BarButtonItem()
        Me.mnuAddFenbeNexUser = New DevExpress.XtraBars.BarButtonItem()
        Me.menuHelp = New DevExpress.XtraBars.BarSubItem()
        Me.mnuHelpAbout = New DevExpress.XtraBars.BarButtonItem()
        Me.Bar3 = New DevExpress.XtraBars.Bar()
        Me.txtSQLServer = New DevExpress.XtraBars.BarStaticItem()
        Me.txtLoginName = New DevExpress.XtraBars.BarStaticItem()
        Me.bsiLastUpdate = New DevExpress.XtraBars.BarStaticItem()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.btUpdateCurrent = New DevExpress.XtraBars.BarButtonItem()
        Me.btUpdateAll = New DevExpress.XtraBars.BarButtonItem()
        Me.MnuUpdateFromCDButton = New DevExpress.XtraBars.BarButtonItem()
        Me.mnuUpdateTablesButton = New DevExpress.XtraBars.BarButtonItem()
        Me.btUpdateLicense = New DevExpress.XtraBars.BarButtonItem()
        Me.btUpdateForms = New DevExpress.XtraBars.BarButtonItem()
        Me.btUpdateProjects = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem20 = New DevExpress.XtraBars.BarButtonItem()
        Me.MnuDeskTopNoPrompt = New DevExpress.XtraBars.BarButtonItem()
        Me.mnuValidateGAC = New DevExpress.XtraBars.BarButtonItem()
        Me.chkValidateGAC = New DevExpress.XtraBars.BarCheckItem()
        Me.MnuNoPrompt = New DevExpress.XtraBars.BarCheckItem()
        Me.chkNoAcceleration = New DevExpress.XtraBars.BarCheckItem()
        Me.BarSubItem1 = New DevExpress.XtraBars.BarSubItem()
        Me.mnuBuildDebugFile = New DevExpress.XtraBars.BarButtonItem()
        Me.BarSubItem2 = New DevExpress.XtraBars.BarSubItem()
        Me.mnuDebugAll = New DevExpress.XtraBars.BarButtonItem()
        Me.mnuDebugAgilityTrxDesign = New DevExpress.XtraBars.BarButtonItem()
        Me.mnuDebugConnection = New DevExpress.XtraBars.BarButtonItem()
        Me.mnuDebugPP4ConfirmShipping = New DevExpress.XtraBars.BarButtonItem()
        Me.mnuDebugPrinting = New DevExpress.XtraBars.BarButtonItem()
        Me.mnuSetDebugFlags = New DevExpress.XtraBars.BarButtonItem()
        Me.mnuUpdateClientButton = New DevExpress.XtraBars.BarButtonItem()
        Me.mnuSetAutoUpdateFlag = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem2 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarSubItem3 = New DevExpress.XtraBars.BarSubItem()
        Me.gcFiles = New DevExpress.XtraGrid.GridControl()
        Me.gvFiles = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn6 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn8 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.pbFileStatus = New DevExpress.XtraEditors.Repository.RepositoryItemProgressBar()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn5 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn7 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn9 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn10 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.pbUpdate = New DevExpress.XtraEditors.ProgressBarControl()
        Me.pbFileUpdate = New DevExpress.XtraEditors.ProgressBarControl()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.UpdateAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpdateProjectsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lblUpdating = New System.Windows.Forms.Label()
        Me.btGetFiles = New DevExpress.XtraEditors.DropDownButton()
        Me.PopupMenu1 = New DevExpress.XtraBars.PopupMenu(Me.components)
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.btClose = New DevExpress.XtraEditors.SimpleButton()
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.FBD = New System.Windows.Forms.FolderBrowserDialog()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.bwCheckFiles = New System.ComponentModel.BackgroundWorker()
        Me.bwUpdate = New System.ComponentModel.BackgroundWorker()
        Me.bwSplash = New System.ComponentModel.BackgroundWorker()
        Me.PopupMenu2 = New DevExpress.XtraBars.PopupMenu(Me.components)
        Me.PopupMenu3 = New DevExpress.XtraBars.PopupMenu(Me.components)
        Me.SplashScreenManager1 = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(GettingFiles), True, True, DevExpress.XtraSplashScreen.SplashFormStartPosition.Manual, New System.Drawing.Point(0, 0))
        Me.btPostUpgrade = New DevExpress.XtraBars.BarButtonItem()
        CType(Me.StatusImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnTop.SuspendLayout()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.txtRelease.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCompany.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtContract.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnGrid.SuspendLayout()
        Me.pnUpdate.SuspendLayout()
        CType(Me.PictureEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gcFiles, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvFiles, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbFileStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbUpdate.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbFileUpdate.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.PopupMenu1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'StatusImage
        '
        Me.StatusImage.AllowFocused = False
        Me.StatusImage.Name = "StatusImage"
        Me.StatusImage.PictureStoreMode = DevExpress.XtraEditors.Controls.PictureStoreMode.Image
        Me.StatusImage.ZoomAccelerationFactor = 1.0R
        '
        'pbStatus
        '
        Me.pbStatus.AllowFocused = False
        Me.pbStatus.Name = "pbStatus"
        Me.pbStatus.ShowTitle = True
        '
        'pnTop
        '
        Me.pnTop.Controls.Add(Me.LayoutControl1)
        Me.pnTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnTop.Location = New System.Drawing.Point(0, 22)
        Me.pnTop.Name = "pnTop"
        Me.pnTop.Size = New System.Drawing.Size(759, 84)
        Me.pnTop.TabIndex = 0
        '
        'LayoutControl1
        '
        Me.LayoutControl1.AllowCustomization = False
        Me.LayoutControl1.Controls.Add(Me.txtRelease)
        Me.LayoutControl1.Controls.Add(Me.txtCompany)
        Me.LayoutControl1.Controls.Add(Me.txtContract)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Drawing.Rectangle(55, 174, 250, 350)
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(759, 80)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'txtRelease
        '
        Me.txtRelease.Location = New System.Drawing.Point(59, 58)
        Me.txtRelease.Name = "txtRelease"
        Me.txtRelease.Size = New System.Drawing.Size(690, 20)
        Me.txtRelease.StyleController = Me.LayoutControl1
        Me.txtRelease.TabIndex = 6
        '
        'txtCompany
        '
        Me.txtCompany.Location = New System.Drawing.Point(59, 10)
        Me.txtCompany.Name = "txtCompany"
        Me.txtCompany.Size = New System.Drawing.Size(690, 20)
        Me.txtCompany.StyleController = Me.LayoutControl1
        Me.txtCompany.TabIndex = 5
        '
        'txtContract
        '
        Me.txtContract.Location = New System.Drawing.Point(59, 34)
        Me.txtContract.Name = "txtContract"
        Me.txtContract.Size = New System.Drawing.Size(690, 20)
        Me.txtContract.StyleController = Me.LayoutControl1
        Me.txtContract.TabIndex = 4
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.AllowDrawBackground = False
        Me.LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1"
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem2, Me.LayoutControlItem1, Me.LayoutControlItem3})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "Root"
        Me.LayoutControlGroup1.OptionsItemText.TextToControlDistance = 0
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(759, 80)
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.txtCompany
        Me.LayoutControlItem2.CustomizationFormText = "Company:"
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem2.MinSize = New System.Drawing.Size(119, 32)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Padding = New DevExpress.XtraLayout.Utils.Padding(10, 10, 10, 2)
        Me.LayoutControlItem2.Size = New System.Drawing.Size(759, 32)
        Me.LayoutControlItem2.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.LayoutControlItem2.Text = "Company:"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(49, 13)
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.txtContract
        Me.LayoutControlItem1.CustomizationFormText = "Contract:"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 32)
        Me.LayoutControlItem1.MinSize = New System.Drawing.Size(119, 24)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Padding = New DevExpress.XtraLayout.Utils.Padding(10, 10, 2, 2)
        Me.LayoutControlItem1.Size = New System.Drawing.Size(759, 24)
        Me.LayoutControlItem1.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.LayoutControlItem1.Text = "Contract:"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(49, 13)
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.txtRelease
        Me.LayoutControlItem3.CustomizationFormText = "Release"
        Me.LayoutControlItem3.Location = New System.Drawing.Point(0, 56)
        Me.LayoutControlItem3.MinSize = New System.Drawing.Size(119, 24)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Padding = New DevExpress.XtraLayout.Utils.Padding(10, 10, 2, 2)
        Me.LayoutControlItem3.Size = New System.Drawing.Size(759, 24)
        Me.LayoutControlItem3.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.LayoutControlItem3.Text = "Release:"
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(49, 13)
        '
        'pnGrid
        '
        Me.pnGrid.Controls.Add(Me.pnUpdate)
        Me.pnGrid.Controls.Add(Me.gcFiles)
        Me.pnGrid.Controls.Add(Me.pbUpdate)
        Me.pnGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnGrid.Location = New System.Drawing.Point(0, 106)
        Me.pnGrid.Name = "pnGrid"
        Me.pnGrid.Padding = New System.Windows.Forms.Padding(10)
        Me.pnGrid.Size = New System.Drawing.Size(759, 466)
        Me.pnGrid.TabIndex = 1
        '
        'pnUpdate
        '
        Me.pnUpdate.BackColor = System.Drawing.Color.White
        Me.pnUpdate.Controls.Add(Me.lblUpdate)
        Me.pnUpdate.Controls.Add(Me.PictureEdit1)
        Me.pnUpdate.Location = New System.Drawing.Point(91, 65)
        Me.pnUpdate.Name = "pnUpdate"
        Me.pnUpdate.Size = New System.Drawing.Size(473, 117)
        Me.pnUpdate.TabIndex = 18
        Me.pnUpdate.Visible = False
        '
        'lblUpdate
        '
        Me.lblUpdate.BackColor = System.Drawing.Color.White
        Me.lblUpdate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblUpdate.Font = New System.Drawing.Font("Tahoma", 18.0!)
        Me.lblUpdate.ForeColor = System.Drawing.Color.FromArgb(CType(CType(36, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.lblUpdate.Location = New System.Drawing.Point(0, 0)
        Me.lblUpdate.Name = "lblUpdate"
        Me.lblUpdate.Size = New System.Drawing.Size(473, 46)
        Me.lblUpdate.TabIndex = 17
        Me.lblUpdate.Text = "Getting Files From Contoso..."
        Me.lblUpdate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PictureEdit1
        '
        Me.PictureEdit1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PictureEdit1.Location = New System.Drawing.Point(0, 46)
        Me.PictureEdit1.MenuManager = Me.BarManager1
        Me.PictureEdit1.Name = "PictureEdit1"
        Me.PictureEdit1.Properties.AllowFocused = False
        Me.PictureEdit1.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.PictureEdit1.Properties.ReadOnly = True
        Me.PictureEdit1.Properties.ZoomAccelerationFactor = 1.0R
        Me.PictureEdit1.Size = New System.Drawing.Size(473, 71)
        Me.PictureEdit1.TabIndex = 18
        '
        'BarManager1
        '
        Me.BarManager1.AllowCustomization = False
        Me.BarManager1.AllowMoveBarOnToolbar = False
        Me.BarManager1.AllowQuickCustomization = False
        Me.BarManager1.AllowShowToolbarsPopup = False
        Me.BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.Bar2, Me.Bar3})
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.Form = Me
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.menuFile, Me.mnuExit, Me.btUpdateCurrent, Me.btUpdateAll, Me.MnuUpdateFromCDButton, Me.mnuUpdateTablesButton, Me.btUpdateLicense, Me.btUpdateForms, Me.btUpdateProjects, Me.mnuConnect, Me.mnuCreateCD, Me.menuUpdate, Me.mnuUpdateCurrent, Me.mnuUpdateAll, Me.MnuUpdateFromCD, Me.mnuUpdateLicense, Me.BarButtonItem20, Me.mnuUpdateProjects, Me.menuView, Me.mnuLastUpdate, Me.menuTools, Me.mnuProxyServer, Me.mnuAddFenbeNexUser, Me.MnuDeskTopNoPrompt, Me.mnuValidateGAC, Me.menuHelp, Me.mnuHelpAbout, Me.chkValidateGAC, Me.MnuNoPrompt, Me.txtSQLServer, Me.txtLoginName, Me.bsiLastUpdate, Me.chkNoAcceleration, Me.mnuUpdateFromBackup, Me.mnuUpdateClient, Me.BarSubItem1, Me.mnuBuildDebugFile, Me.BarSubItem2, Me.mnuDebugAll, Me.mnuDebugAgilityTrxDesign, Me.mnuDebugConnection, Me.mnuDebugPP4ConfirmShipping, Me.mnuDebugPrinting, Me.mnuSetDebugFlags, Me.mnuUpdateClientButton, Me.mnuSetAutoUpdateFlag, Me.BarButtonItem1, Me.BarButtonItem2, Me.BarSubItem3, Me.mnuUpdateTables, Me.btPostUpgrade})
        Me.BarManager1.MainMenu = Me.Bar2
        Me.BarManager1.MaxItemId = 60
        Me.BarManager1.StatusBar = Me.Bar3
        '
        'Bar2
        '
        Me.Bar2.BarName = "Main menu"
        Me.Bar2.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Top
        Me.Bar2.DockCol = 0
        Me.Bar2.DockRow = 0
        Me.Bar2.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar2.FloatLocation = New System.Drawing.Point(97, 120)
        Me.Bar2.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.menuFile), New DevExpress.XtraBars.LinkPersistInfo(Me.menuUpdate), New DevExpress.XtraBars.LinkPersistInfo(Me.menuView), New DevExpress.XtraBars.LinkPersistInfo(Me.menuTools), New DevExpress.XtraBars.LinkPersistInfo(Me.menuHelp)})
        Me.Bar2.OptionsBar.AllowQuickCustomization = False
        Me.Bar2.OptionsBar.DisableCustomization = True
        Me.Bar2.OptionsBar.MultiLine = True
        Me.Bar2.OptionsBar.UseWholeRow = True
        Me.Bar2.Text = "Main menu"
        '
        'menuFile
        '
        Me.menuFile.Caption = "File"
        Me.menuFile.Id = 0
        Me.menuFile.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.mnuConnect), New DevExpress.XtraBars.LinkPersistInfo(Me.mnuCreateCD), New DevExpress.XtraBars.LinkPersistInfo(Me.mnuExit)})
        Me.menuFile.Name = "menuFile"
        '
        'mnuConnect
        '
        Me.mnuConnect.Caption = "Connect..."
        Me.mnuConnect.Id = 11
        Me.mnuConnect.Name = "mnuConnect"
        '
        'mnuCreateCD
        '
        Me.mnuCreateCD.Caption = "Create Install CD"
        Me.mnuCreateCD.Id = 12
        Me.mnuCreateCD.Name = "mnuCreateCD"
        Me.mnuCreateCD.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'mnuExit
        '
        Me.mnuExit.Caption = "Exit"
        Me.mnuExit.Id = 1
        Me.mnuExit.Name = "mnuExit"
        '
        'menuUpdate
        '
        Me.menuUpdate.Caption = "Update"
        Me.menuUpdate.Enabled = False
        Me.menuUpdate.Id = 14
        Me.menuUpdate.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.mnuUpdateCurrent), New DevExpress.XtraBars.LinkPersistInfo(Me.mnuUpdateAll), New DevExpress.XtraBars.LinkPersistInfo(Me.MnuUpdateFromCD), New DevExpress.XtraBars.LinkPersistInfo(Me.mnuUpdateFromBackup), New DevExpress.XtraBars.LinkPersistInfo(Me.mnuUpdateClient), New DevExpress.XtraBars.LinkPersistInfo(Me.mnuUpdateTables), New DevExpress.XtraBars.LinkPersistInfo(Me.mnuUpdateLicense), New DevExpress.XtraBars.LinkPersistInfo(Me.mnuUpdateProjects)})
        Me.menuUpdate.Name = "menuUpdate"
        '
        'mnuUpdateCurrent
        '
        Me.mnuUpdateCurrent.Caption = "Update Current"
        Me.mnuUpdateCurrent.Id = 15
        Me.mnuUpdateCurrent.Name = "mnuUpdateCurrent"
        '
        'mnuUpdateAll
        '
        Me.mnuUpdateAll.Caption = "Update All (Regardless of Date)"
        Me.mnuUpdateAll.Id = 16
        Me.mnuUpdateAll.Name = "mnuUpdateAll"
        '
        'MnuUpdateFromCD
        '
        Me.MnuUpdateFromCD.Caption = "From CD"
        Me.MnuUpdateFromCD.Id = 17
        Me.MnuUpdateFromCD.Name = "MnuUpdateFromCD"
        Me.MnuUpdateFromCD.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'mnuUpdateFromBackup
        '
        Me.mnuUpdateFromBackup.Caption = "From Backup..."
        Me.mnuUpdateFromBackup.Id = 43
        Me.mnuUpdateFromBackup.Name = "mnuUpdateFromBackup"
        Me.mnuUpdateFromBackup.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'mnuUpdateClient
        '
        Me.mnuUpdateClient.Caption = "Client Updater"
        Me.mnuUpdateClient.Id = 44
        Me.mnuUpdateClient.Name = "mnuUpdateClient"
        '
        'mnuUpdateTables
        '
        Me.mnuUpdateTables.Caption = "Tables"
        Me.mnuUpdateTables.Id = 19
        Me.mnuUpdateTables.Name = "mnuUpdateTables"
        '
        'mnuUpdateLicense
        '
        Me.mnuUpdateLicense.Caption = "License"
        Me.mnuUpdateLicense.Id = 20
        Me.mnuUpdateLicense.Name = "mnuUpdateLicense"
        '
        'mnuUpdateProjects
        '
        Me.mnuUpdateProjects.Caption = "Projects..."
        Me.mnuUpdateProjects.Id = 23
        Me.mnuUpdateProjects.Name = "mnuUpdateProjects"
        '
        'menuView
        '
        Me.menuView.Caption = "View"
        Me.menuView.Enabled = False
        Me.menuView.Id = 25
        Me.menuView.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.mnuLastUpdate)})
        Me.menuView.Name = "menuView"
        '
        'mnuLastUpdate
        '
        Me.mnuLastUpdate.Caption = "Last Update"
        Me.mnuLastUpdate.Id = 26
        Me.mnuLastUpdate.Name = "mnuLastUpdate"
        '
        'menuTools
        '
        Me.menuTools.Caption = "Tools"
        Me.menuTools.Id = 27
        Me.menuTools.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.mnuProxyServer), New DevExpress.XtraBars.LinkPersistInfo(Me.mnuAddFenbeNexUser), New DevExpress.XtraBars.LinkPersistInfo(Me.btPostUpgrade), New DevExpress.XtraBars.LinkPersistInfo(Me.mnuSetDebugFlags, True), New DevExpress.XtraBars.LinkPersistInfo(Me.mnuSetAutoUpdateFlag)})
        Me.menuTools.Name = "menuTools"
        '
        'mnuProxyServer
        '
        Me.mnuProxyServer.Caption = "Proxy Server"
        Me.mnuProxyServer.Id = 28
        Me.mnuProxyServer.Name = "mnuProxyServer"
        '
        'mnuAddFenbeNexUser
        '
        Me.mnuAddFenbeNexUser.Caption = "Update Contoso Security"
        Me.mnuAddFenbeNexUser.Id = 29
        Me.mnuAddFenbeNexUser.Name = "mnuAddFenbeNexUser"
        '
        'menuHelp
        '
        Me.menuHelp.Caption = "Help"
        Me.menuHelp.Id = 33
        Me.menuHelp.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.mnuHelpAbout)})
        Me.menuHelp.Name = "menuHelp"
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Caption = "About"
        Me.mnuHelpAbout.Id = 34
        Me.mnuHelpAbout.Name = "mnuHelpAbout"
        '
        'Bar3
        '
        Me.Bar3.BarName = "Status bar"
        Me.Bar3.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Bottom
        Me.Bar3.DockCol = 0
        Me.Bar3.DockRow = 0
        Me.Bar3.DockStyle = DevExpress.XtraBars.BarDockStyle.Bottom
        Me.Bar3.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.txtSQLServer), New DevExpress.XtraBars.LinkPersistInfo(Me.txtLoginName, True), New DevExpress.XtraBars.LinkPersistInfo(Me.bsiLastUpdate)})
        Me.Bar3.OptionsBar.AllowQuickCustomization = False
        Me.Bar3.OptionsBar.DrawDragBorder = False
        Me.Bar3.OptionsBar.UseWholeRow = True
        Me.Bar3.Text = "Status bar"
        '
        'txtSQLServer
        '
        Me.txtSQLServer.Border = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.txtSQLServer.Caption = "SQL Server"
        Me.txtSQLServer.Id = 37
        Me.txtSQLServer.Name = "txtSQLServer"
        Me.txtSQLServer.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'txtLoginName
        '
        Me.txtLoginName.Border = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.txtLoginName.Caption = "Login Name"
        Me.txtLoginName.Id = 38
        Me.txtLoginName.Name = "txtLoginName"
        Me.txtLoginName.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'bsiLastUpdate
        '
        Me.bsiLastUpdate.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.bsiLastUpdate.Border = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.bsiLastUpdate.Caption = "Last Update"
        Me.bsiLastUpdate.Id = 39
        Me.bsiLastUpdate.Name = "bsiLastUpdate"
        Me.bsiLastUpdate.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Manager = Me.BarManager1
        Me.barDockControlTop.Size = New System.Drawing.Size(759, 22)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 619)
        Me.barDockControlBottom.Manager = Me.BarManager1
        Me.barDockControlBottom.Size = New System.Drawing.Size(759, 25)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 22)
        Me.barDockControlLeft.Manager = Me.BarManager1
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 597)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(759, 22)
        Me.barDockControlRight.Manager = Me.BarManager1
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 597)
        '
        'btUpdateCurrent
        '
        Me.btUpdateCurrent.Caption = "Update Current"
        Me.btUpdateCurrent.Id = 2
        Me.btUpdateCurrent.ItemAppearance.Normal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btUpdateCurrent.ItemAppearance.Normal.Options.UseFont = True
        Me.btUpdateCurrent.Name = "btUpdateCurrent"
        '
        'btUpdateAll
        '
        Me.btUpdateAll.Caption = "Update All (Regardless of Date)"
        Me.btUpdateAll.Id = 3
        Me.btUpdateAll.Name = "btUpdateAll"
        '
        'MnuUpdateFromCDButton
        '
        Me.MnuUpdateFromCDButton.Caption = "Update From Install CD"
        Me.MnuUpdateFromCDButton.Id = 4
        Me.MnuUpdateFromCDButton.Name = "MnuUpdateFromCDButton"
        Me.MnuUpdateFromCDButton.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'mnuUpdateTablesButton
        '
        Me.mnuUpdateTablesButton.Caption = "Tables..."
        Me.mnuUpdateTablesButton.Id = 6
        Me.mnuUpdateTablesButton.Name = "mnuUpdateTablesButton"
        '
        'btUpdateLicense
        '
        Me.btUpdateLicense.Caption = "License"
        Me.btUpdateLicense.Id = 7
        Me.btUpdateLicense.Name = "btUpdateLicense"
        '
        'btUpdateForms
        '
        Me.btUpdateForms.Caption = "Forms..."
        Me.btUpdateForms.Id = 9
        Me.btUpdateForms.Name = "btUpdateForms"
        '
        'btUpdateProjects
        '
        Me.btUpdateProjects.Caption = "Projects..."
        Me.btUpdateProjects.Id = 10
        Me.btUpdateProjects.Name = "btUpdateProjects"
        '
        'BarButtonItem20
        '
        Me.BarButtonItem20.Caption = "Forms..."
        Me.BarButtonItem20.Id = 22
        Me.BarButtonItem20.Name = "BarButtonItem20"
        '
        'MnuDeskTopNoPrompt
        '
        Me.MnuDeskTopNoPrompt.Caption = "&Do Not Prompt to create Desktop Shortcuts"
        Me.MnuDeskTopNoPrompt.Id = 31
        Me.MnuDeskTopNoPrompt.Name = "MnuDeskTopNoPrompt"
        '
        'mnuValidateGAC
        '
        Me.mnuValidateGAC.Caption = "Validate GAC Install"
        Me.mnuValidateGAC.Id = 32
        Me.mnuValidateGAC.Name = "mnuValidateGAC"
        '
        'chkValidateGAC
        '
        Me.chkValidateGAC.Caption = "Validate GAC Install"
        Me.chkValidateGAC.Id = 35
        Me.chkValidateGAC.Name = "chkValidateGAC"
        Me.chkValidateGAC.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'MnuNoPrompt
        '
        Me.MnuNoPrompt.Caption = "Do Not Prompt to create Desktop Shortcuts"
        Me.MnuNoPrompt.Id = 36
        Me.MnuNoPrompt.Name = "MnuNoPrompt"
        Me.MnuNoPrompt.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'chkNoAcceleration
        '
        Me.chkNoAcceleration.Caption = "Do Not Accelerate Download"
        Me.chkNoAcceleration.Id = 42
        Me.chkNoAcceleration.Name = "chkNoAcceleration"
        Me.chkNoAcceleration.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'BarSubItem1
        '
        Me.BarSubItem1.Caption = "Set Debug"
        Me.BarSubItem1.Id = 45
        Me.BarSubItem1.Name = "BarSubItem1"
        '
        'mnuBuildDebugFile
        '
        Me.mnuBuildDebugFile.Caption = "Create debug options file"
        Me.mnuBuildDebugFile.Id = 46
        Me.mnuBuildDebugFile.Name = "mnuBuildDebugFile"
        Me.mnuBuildDebugFile.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'BarSubItem2
        '
        Me.BarSubItem2.Caption = "Debugging Flags"
        Me.BarSubItem2.Id = 47
        Me.BarSubItem2.Name = "BarSubItem2"
        '
        'mnuDebugAll
        '
        Me.mnuDebugAll.Caption = "All"
        Me.mnuDebugAll.Id = 48
        Me.mnuDebugAll.Name = "mnuDebugAll"
        '
        'mnuDebugAgilityTrxDesign
        '
        Me.mnuDebugAgilityTrxDesign.Caption = "Agility Trx Design"
        Me.mnuDebugAgilityTrxDesign.Id = 49
        Me.mnuDebugAgilityTrxDesign.Name = "mnuDebugAgilityTrxDesign"
        '
        'mnuDebugConnection
        '
        Me.mnuDebugConnection.Caption = "Connection"
        Me.mnuDebugConnection.Id = 50
        Me.mnuDebugConnection.Name = "mnuDebugConnection"
        '
        'mnuDebugPP4ConfirmShipping
        '
        Me.mnuDebugPP4ConfirmShipping.Caption = "Confirm Shipping"
        Me.mnuDebugPP4ConfirmShipping.Id = 51
        Me.mnuDebugPP4ConfirmShipping.Name = "mnuDebugPP4ConfirmShipping"
        '
        'mnuDebugPrinting
        '
        Me.mnuDebugPrinting.Caption = "Printing"
        Me.mnuDebugPrinting.Id = 52
        Me.mnuDebugPrinting.Name = "mnuDebugPrinting"
        '
        'mnuSetDebugFlags
        '
        Me.mnuSetDebugFlags.Caption = "Set Debug flags"
        Me.mnuSetDebugFlags.Id = 53
        Me.mnuSetDebugFlags.Name = "mnuSetDebugFlags"
        Me.mnuSetDebugFlags.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'mnuUpdateClientButton
        '
        Me.mnuUpdateClientButton.Caption = "Client Updater"
        Me.mnuUpdateClientButton.Id = 54
        Me.mnuUpdateClientButton.Name = "mnuUpdateClientButton"
        '
        'mnuSetAutoUpdateFlag
        '
        Me.mnuSetAutoUpdateFlag.Caption = "Set Clients Auto-Update flag"
        Me.mnuSetAutoUpdateFlag.Id = 55
        Me.mnuSetAutoUpdateFlag.Name = "mnuSetAutoUpdateFlag"
        Me.mnuSetAutoUpdateFlag.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'BarButtonItem1
        '
        Me.BarButtonItem1.AccessibleName = "UpdateAllToolStripMenuItem"
        Me.BarButtonItem1.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Left
        Me.BarButtonItem1.Caption = "Update All"
        Me.BarButtonItem1.Hint = Nothing
        Me.BarButtonItem1.Id = 56
        Me.BarButtonItem1.Name = "BarButtonItem1"
        Me.BarButtonItem1.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionInMenu
        '
        'BarButtonItem2
        '
        Me.BarButtonItem2.AccessibleName = "UpdateProjectsToolStripMenuItem"
        Me.BarButtonItem2.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Left
        Me.BarButtonItem2.Caption = "Update Projects"
        Me.BarButtonItem2.Hint = Nothing
        Me.BarButtonItem2.Id = 57
        Me.BarButtonItem2.Name = "BarButtonItem2"
        Me.BarButtonItem2.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionInMenu
        '
        'BarSubItem3
        '
        Me.BarSubItem3.Caption = "File"
        Me.BarSubItem3.Id = 58
        Me.BarSubItem3.Name = "BarSubItem3"
        '
        'gcFiles
        '
        Me.gcFiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcFiles.Location = New System.Drawing.Point(10, 10)
        Me.gcFiles.LookAndFeel.SkinName = "FenbenexOffice2010Blue"
        Me.gcFiles.MainView = Me.gvFiles
        Me.gcFiles.Name = "gcFiles"
        Me.gcFiles.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.pbFileStatus})
        Me.gcFiles.Size = New System.Drawing.Size(739, 436)
        Me.gcFiles.TabIndex = 0
        Me.gcFiles.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvFiles})
        '
        'gvFiles
        '
        Me.gvFiles.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn6, Me.GridColumn8, Me.GridColumn1, Me.GridColumn2, Me.GridColumn3, Me.GridColumn4, Me.GridColumn5, Me.GridColumn7, Me.GridColumn9, Me.GridColumn10})
        Me.gvFiles.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.gvFiles.GridControl = Me.gcFiles
        Me.gvFiles.Images = Me.ImageList1
        Me.gvFiles.Name = "gvFiles"
        Me.gvFiles.OptionsBehavior.Editable = False
        Me.gvFiles.OptionsCustomization.AllowColumnMoving = False
        Me.gvFiles.OptionsCustomization.AllowGroup = False
        Me.gvFiles.OptionsCustomization.AllowQuickHideColumns = False
        Me.gvFiles.OptionsCustomization.AllowSort = False
        Me.gvFiles.OptionsMenu.EnableGroupPanelMenu = False
        Me.gvFiles.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.gvFiles.OptionsSelection.EnableAppearanceFocusedRow = False
        Me.gvFiles.OptionsSelection.UseIndicatorForSelection = False
        Me.gvFiles.OptionsView.AnimationType = DevExpress.XtraGrid.Views.Base.GridAnimationType.AnimateAllContent
        Me.gvFiles.OptionsView.ShowGroupPanel = False
        Me.gvFiles.OptionsView.ShowIndicator = False
        '
        'GridColumn6
        '
        Me.GridColumn6.ColumnEdit = Me.StatusImage
        Me.GridColumn6.FieldName = "icon"
        Me.GridColumn6.MaxWidth = 30
        Me.GridColumn6.MinWidth = 30
        Me.GridColumn6.Name = "GridColumn6"
        Me.GridColumn6.OptionsColumn.AllowEdit = False
        Me.GridColumn6.OptionsColumn.AllowMove = False
        Me.GridColumn6.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridColumn6.OptionsColumn.ShowCaption = False
        Me.GridColumn6.Visible = True
        Me.GridColumn6.VisibleIndex = 0
        Me.GridColumn6.Width = 30
        '
        'GridColumn8
        '
        Me.GridColumn8.Caption = " "
        Me.GridColumn8.ColumnEdit = Me.pbFileStatus
        Me.GridColumn8.FieldName = "status"
        Me.GridColumn8.MaxWidth = 50
        Me.GridColumn8.MinWidth = 50
        Me.GridColumn8.Name = "GridColumn8"
        Me.GridColumn8.OptionsColumn.AllowEdit = False
        Me.GridColumn8.OptionsColumn.AllowMove = False
        Me.GridColumn8.OptionsColumn.AllowSize = False
        Me.GridColumn8.Visible = True
        Me.GridColumn8.VisibleIndex = 1
        Me.GridColumn8.Width = 50
        '
        'pbFileStatus
        '
        Me.pbFileStatus.Name = "pbFileStatus"
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "Item"
        Me.GridColumn1.FieldName = "itemcode"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.OptionsColumn.AllowEdit = False
        Me.GridColumn1.OptionsColumn.AllowFocus = False
        Me.GridColumn1.OptionsColumn.AllowMove = False
        Me.GridColumn1.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 2
        Me.GridColumn1.Width = 122
        '
        'GridColumn2
        '
        Me.GridColumn2.Caption = "Size"
        Me.GridColumn2.FieldName = "size"
        Me.GridColumn2.Name = "GridColumn2"
        Me.GridColumn2.OptionsColumn.AllowEdit = False
        Me.GridColumn2.OptionsColumn.AllowFocus = False
        Me.GridColumn2.OptionsColumn.AllowMove = False
        Me.GridColumn2.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridColumn2.Visible = True
        Me.GridColumn2.VisibleIndex = 4
        Me.GridColumn2.Width = 87
        '
        'GridColumn3
        '
        Me.GridColumn3.Caption = "Version"
        Me.GridColumn3.FieldName = "ver"
        Me.GridColumn3.Name = "GridColumn3"
        Me.GridColumn3.OptionsColumn.AllowEdit = False
        Me.GridColumn3.OptionsColumn.AllowFocus = False
        Me.GridColumn3.OptionsColumn.AllowMove = False
        Me.GridColumn3.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridColumn3.Width = 78
        '
        'GridColumn4
        '
        Me.GridColumn4.Caption = "Date"
        Me.GridColumn4.FieldName = "date"
        Me.GridColumn4.Name = "GridColumn4"
        Me.GridColumn4.OptionsColumn.AllowEdit = False
        Me.GridColumn4.OptionsColumn.AllowFocus = False
        Me.GridColumn4.OptionsColumn.AllowMove = False
        Me.GridColumn4.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridColumn4.Visible = True
        Me.GridColumn4.VisibleIndex = 5
        Me.GridColumn4.Width = 106
        '
        'GridColumn5
        '
        Me.GridColumn5.Caption = "Description"
        Me.GridColumn5.FieldName = "description"
        Me.GridColumn5.Name = "GridColumn5"
        Me.GridColumn5.OptionsColumn.AllowEdit = False
        Me.GridColumn5.OptionsColumn.AllowFocus = False
        Me.GridColumn5.OptionsColumn.AllowMove = False
        Me.GridColumn5.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridColumn5.Visible = True
        Me.GridColumn5.VisibleIndex = 3
        Me.GridColumn5.Width = 213
        '
        'GridColumn7
        '
        Me.GridColumn7.Caption = "GridColumn7"
        Me.GridColumn7.FieldName = "vers"
        Me.GridColumn7.Name = "GridColumn7"
        Me.GridColumn7.OptionsColumn.AllowMove = False
        Me.GridColumn7.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        '
        'GridColumn9
        '
        Me.GridColumn9.Caption = "GridColumn9"
        Me.GridColumn9.FieldName = "bytesize"
        Me.GridColumn9.Name = "GridColumn9"
        '
        'GridColumn10
        '
        Me.GridColumn10.Caption = "GridColumn10"
        Me.GridColumn10.FieldName = "isSet"
        Me.GridColumn10.Name = "GridColumn10"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Tick.png")
        Me.ImageList1.Images.SetKeyName(1, "Error.png")
        Me.ImageList1.Images.SetKeyName(2, "mm-Pause.png")
        Me.ImageList1.Images.SetKeyName(3, "Updating.gif")
        Me.ImageList1.Images.SetKeyName(4, "History.png")
        Me.ImageList1.Images.SetKeyName(5, "Arrow Down-Green.png")
        '
        'pbUpdate
        '
        Me.pbUpdate.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pbUpdate.Location = New System.Drawing.Point(10, 446)
        Me.pbUpdate.MenuManager = Me.BarManager1
        Me.pbUpdate.Name = "pbUpdate"
        Me.pbUpdate.Properties.Appearance.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pbUpdate.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pbUpdate.Size = New System.Drawing.Size(739, 10)
        Me.pbUpdate.TabIndex = 19
        '
        'pbFileUpdate
        '
        Me.pbFileUpdate.Location = New System.Drawing.Point(61, 96)
        Me.pbFileUpdate.MenuManager = Me.BarManager1
        Me.pbFileUpdate.Name = "pbFileUpdate"
        Me.pbFileUpdate.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pbFileUpdate.Properties.ShowTitle = True
        Me.pbFileUpdate.Size = New System.Drawing.Size(30, 20)
        Me.pbFileUpdate.TabIndex = 5
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UpdateAllToolStripMenuItem, Me.UpdateProjectsToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(158, 48)
        '
        'UpdateAllToolStripMenuItem
        '
        Me.UpdateAllToolStripMenuItem.Name = "UpdateAllToolStripMenuItem"
        Me.UpdateAllToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.UpdateAllToolStripMenuItem.Text = "Update All"
        '
        'UpdateProjectsToolStripMenuItem
        '
        Me.UpdateProjectsToolStripMenuItem.Name = "UpdateProjectsToolStripMenuItem"
        Me.UpdateProjectsToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.UpdateProjectsToolStripMenuItem.Text = "Update Projects"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lblUpdating)
        Me.Panel2.Controls.Add(Me.btGetFiles)
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Controls.Add(Me.btClose)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 573)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(10)
        Me.Panel2.Size = New System.Drawing.Size(759, 46)
        Me.Panel2.TabIndex = 2
        '
        'lblUpdating
        '
        Me.lblUpdating.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.lblUpdating.Location = New System.Drawing.Point(7, 10)
        Me.lblUpdating.Name = "lblUpdating"
        Me.lblUpdating.Size = New System.Drawing.Size(561, 26)
        Me.lblUpdating.TabIndex = 4
        Me.lblUpdating.Text = "Updating"
        '
        'btGetFiles
        '
        Me.btGetFiles.Dock = System.Windows.Forms.DockStyle.Right
        Me.btGetFiles.DropDownControl = Me.PopupMenu1
        Me.btGetFiles.Enabled = False
        Me.btGetFiles.Location = New System.Drawing.Point(574, 10)
        Me.btGetFiles.MenuManager = Me.BarManager1
        Me.btGetFiles.Name = "btGetFiles"
        Me.btGetFiles.Size = New System.Drawing.Size(92, 26)
        Me.btGetFiles.TabIndex = 3
        Me.btGetFiles.Text = "Update"
        '
        'PopupMenu1
        '
        Me.PopupMenu1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.btUpdateCurrent), New DevExpress.XtraBars.LinkPersistInfo(Me.btUpdateAll), New DevExpress.XtraBars.LinkPersistInfo(Me.MnuUpdateFromCDButton), New DevExpress.XtraBars.LinkPersistInfo(Me.mnuUpdateClientButton), New DevExpress.XtraBars.LinkPersistInfo(Me.mnuUpdateTablesButton), New DevExpress.XtraBars.LinkPersistInfo(Me.btUpdateLicense), New DevExpress.XtraBars.LinkPersistInfo(Me.btUpdateProjects)})
        Me.PopupMenu1.Manager = Me.BarManager1
        Me.PopupMenu1.Name = "PopupMenu1"
        '
        'Panel3
        '
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel3.Location = New System.Drawing.Point(666, 10)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(8, 26)
        Me.Panel3.TabIndex = 2
        '
        'btClose
        '
        Me.btClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btClose.Dock = System.Windows.Forms.DockStyle.Right
        Me.btClose.Location = New System.Drawing.Point(674, 10)
        Me.btClose.Name = "btClose"
        Me.btClose.Size = New System.Drawing.Size(75, 26)
        Me.btClose.TabIndex = 0
        Me.btClose.Text = "Close"
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Name = "ContextMenuStrip2"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(61, 4)
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 106)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(759, 1)
        Me.Panel4.TabIndex = 12
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel5.Location = New System.Drawing.Point(0, 572)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(759, 1)
        Me.Panel5.TabIndex = 13
        '
        'bwSplash
        '
        Me.bwSplash.WorkerReportsProgress = True
        Me.bwSplash.WorkerSupportsCancellation = True
        '
        'PopupMenu2
        '
        Me.PopupMenu2.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem2)})
        Me.PopupMenu2.Manager = Me.BarManager1
        Me.PopupMenu2.Name = "PopupMenu2"
        '
        'PopupMenu3
        '
        Me.PopupMenu3.Manager = Me.BarManager1
        Me.PopupMenu3.Name = "PopupMenu3"
        '
        'SplashScreenManager1
        '
        Me.SplashScreenManager1.ClosingDelay = 500
        '
        'btPostUpgrade
        '
        Me.btPostUpgrade.Caption = "Post-Upgrade Process"
        Me.btPostUpgrade.Id = 59
        Me.btPostUpgrade.Name = "btPostUpgrade"
        '
        'frmMain
        '
        Me.AcceptButton = Me.btGetFiles
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btClose
        Me.ClientSize = New System.Drawing.Size(759, 644)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.pnGrid)
        Me.Controls.Add(Me.pnTop)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.LookAndFeel.SkinName = "Visual Studio 2013 Light"
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Contoso Product Updater"
        CType(Me.StatusImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbStatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnTop.ResumeLayout(False)
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.txtRelease.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCompany.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtContract.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnGrid.ResumeLayout(False)
        Me.pnUpdate.ResumeLayout(False)
        CType(Me.PictureEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gcFiles, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvFiles, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbFileStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbUpdate.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbFileUpdate.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        CType(Me.PopupMenu1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
