<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmAbout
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

    Friend WithEvents btClose As System.Windows.Forms.Button
    Friend WithEvents LblVer As System.Windows.Forms.Label
    Friend WithEvents LinkFenbenex As System.Windows.Forms.LinkLabel
    Friend WithEvents LblNumber As System.Windows.Forms.Label
    Friend WithEvents LblCmp As System.Windows.Forms.Label
    Friend WithEvents LinkDoc As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkProdInfo As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkKnowledge As System.Windows.Forms.LinkLabel
    Friend WithEvents LsvVersions As System.Windows.Forms.ListView
    Friend WithEvents ColName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColVersion As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColBatch As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColBDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColUDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents LinkRelease As System.Windows.Forms.LinkLabel
    Friend WithEvents PicGoToMeeting As System.Windows.Forms.PictureBox
    Friend WithEvents txtMeetingID As System.Windows.Forms.TextBox
    Friend WithEvents PicFenbenex As System.Windows.Forms.PictureBox
    Friend WithEvents PnlTop As System.Windows.Forms.Panel
    Friend WithEvents LblContract As System.Windows.Forms.Label
    Friend WithEvents TxtContract As System.Windows.Forms.TextBox
    Friend WithEvents TxtCompany As System.Windows.Forms.TextBox
    Friend WithEvents CmdContractInfo As System.Windows.Forms.Button
    Friend WithEvents LsvContractInfo As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    '''<summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    '''</summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmAbout))
        Me.btClose = New System.Windows.Forms.Button()
        Me.LblVer = New System.Windows.Forms.Label()
        Me.LinkFenbenex = New System.Windows.Forms.LinkLabel()
        Me.LblNumber = New System.Windows.Forms.Label()
        Me.LblCmp = New System.Windows.Forms.Label()
        Me.LinkDoc = New System.Windows.Forms.LinkLabel()
        Me.LinkProdInfo = New System.Windows.Forms.LinkLabel()
        Me.LinkKnowledge = New System.Windows.Forms.LinkLabel()
        Me.LsvVersions = New System.Windows.Forms.ListView()
        Me.ColName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColVersion = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColBatch = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColBDate = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColUDate = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.LinkRelease = New System.Windows.Forms.LinkLabel()
        Me.PicGoToMeeting = New System.Windows.Forms.PictureBox()
        Me.txtMeetingID = New System.Windows.Forms.TextBox()
        Me.PicFenbenex = New System.Windows.Forms.PictureBox()
        Me.PnlTop = New System.Windows.Forms.Panel()
        Me.LblContract = New System.Windows.Forms.Label()
        Me.TxtContract = New System.Windows.Forms.TextBox()
        Me.TxtCompany = New System.Windows.Forms.TextBox()
        Me.CmdContractInfo = New System.Windows.Forms.Button()
        Me.LsvContractInfo = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        CType(Me.PicGoToMeeting, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicFenbenex, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btClose
        '
        Me.btClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btClose.Image = CType(resources.GetObject("btClose.Image"), System.Drawing.Image)
        Me.btClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btClose.Location = New System.Drawing.Point(613, 455)
        Me.btClose.Name = "btClose"
        Me.btClose.Size = New System.Drawing.Size(64, 23)
        Me.btClose.TabIndex = 6
        Me.btClose.Text = "E&xit"
        '
        'LblVer
        '
        Me.LblVer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LblVer.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblVer.Location = New System.Drawing.Point(5, 478)
        Me.LblVer.Name = "LblVer"
        Me.LblVer.Size = New System.Drawing.Size(112, 16)
        Me.LblVer.TabIndex = 11
        Me.LblVer.Text = "Updater Version:"
        '
        'LinkFenbenex
        '
        Me.LinkFenbenex.DisabledLinkColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.LinkFenbenex.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkFenbenex.LinkArea = New System.Windows.Forms.LinkArea(6, 5)
        Me.LinkFenbenex.Location = New System.Drawing.Point(12, 314)
        Me.LinkFenbenex.Name = "LinkFenbenex"
        Me.LinkFenbenex.Size = New System.Drawing.Size(91, 30)
        Me.LinkFenbenex.TabIndex = 12
        Me.LinkFenbenex.TabStop = True
        Me.LinkFenbenex.Text = "Visit Fenbenex"
        Me.LinkFenbenex.UseCompatibleTextRendering = True
        '
        'LblNumber
        '
        Me.LblNumber.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LblNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblNumber.Location = New System.Drawing.Point(128, 481)
        Me.LblNumber.Name = "LblNumber"
        Me.LblNumber.Size = New System.Drawing.Size(200, 16)
        Me.LblNumber.TabIndex = 13
        '
        'LblCmp
        '
        Me.LblCmp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LblCmp.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblCmp.Location = New System.Drawing.Point(6, 454)
        Me.LblCmp.Name = "LblCmp"
        Me.LblCmp.Size = New System.Drawing.Size(75, 24)
        Me.LblCmp.TabIndex = 14
        Me.LblCmp.Text = "Company:"
        '
        'LinkDoc
        '
        Me.LinkDoc.DisabledLinkColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.LinkDoc.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkDoc.LinkArea = New System.Windows.Forms.LinkArea(8, 12)
        Me.LinkDoc.Location = New System.Drawing.Point(114, 314)
        Me.LinkDoc.Name = "LinkDoc"
        Me.LinkDoc.Size = New System.Drawing.Size(179, 30)
        Me.LinkDoc.TabIndex = 16
        Me.LinkDoc.TabStop = True
        Me.LinkDoc.Text = "Product Documenation"
        Me.LinkDoc.UseCompatibleTextRendering = True
        '
        'LinkProdInfo
        '
        Me.LinkProdInfo.DisabledLinkColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.LinkProdInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkProdInfo.LinkArea = New System.Windows.Forms.LinkArea(0, 8)
        Me.LinkProdInfo.Location = New System.Drawing.Point(302, 314)
        Me.LinkProdInfo.Name = "LinkProdInfo"
        Me.LinkProdInfo.Size = New System.Drawing.Size(82, 30)
        Me.LinkProdInfo.TabIndex = 17
        Me.LinkProdInfo.TabStop = True
        Me.LinkProdInfo.Text = "OverView"
        '
        'LinkKnowledge
        '
        Me.LinkKnowledge.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LinkKnowledge.DisabledLinkColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.LinkKnowledge.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkKnowledge.LinkArea = New System.Windows.Forms.LinkArea(0, 13)
        Me.LinkKnowledge.Location = New System.Drawing.Point(406, 330)
        Me.LinkKnowledge.Name = "LinkKnowledge"
        Me.LinkKnowledge.Size = New System.Drawing.Size(135, 30)
        Me.LinkKnowledge.TabIndex = 18
        Me.LinkKnowledge.TabStop = True
        Me.LinkKnowledge.Text = "KnowledgeBase"
        Me.LinkKnowledge.Visible = False
        '
        'LsvVersions
        '
        Me.LsvVersions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LsvVersions.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColName, Me.ColVersion, Me.ColBatch, Me.ColBDate, Me.ColUDate})
        Me.LsvVersions.FullRowSelect = True
        Me.LsvVersions.GridLines = True
        Me.LsvVersions.Location = New System.Drawing.Point(8, 210)
        Me.LsvVersions.MultiSelect = False
        Me.LsvVersions.Name = "LsvVersions"
        Me.LsvVersions.Size = New System.Drawing.Size(669, 98)
        Me.LsvVersions.TabIndex = 1
        Me.LsvVersions.UseCompatibleStateImageBehavior = False
        Me.LsvVersions.View = System.Windows.Forms.View.Details
        '
        'ColName
        '
        Me.ColName.Text = "Product"
        Me.ColName.Width = 81
        '
        'ColVersion
        '
        Me.ColVersion.Text = "Version"
        Me.ColVersion.Width = 85
        '
        'ColBatch
        '
        Me.ColBatch.Text = "Build"
        Me.ColBatch.Width = 93
        '
        'ColBDate
        '
        Me.ColBDate.Text = "Build Date"
        Me.ColBDate.Width = 204
        '
        'ColUDate
        '
        Me.ColUDate.Text = "Updated"
        Me.ColUDate.Width = 197
        '
        'LinkRelease
        '
        Me.LinkRelease.DisabledLinkColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.LinkRelease.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkRelease.LinkArea = New System.Windows.Forms.LinkArea(0, 13)
        Me.LinkRelease.Location = New System.Drawing.Point(395, 314)
        Me.LinkRelease.Name = "LinkRelease"
        Me.LinkRelease.Size = New System.Drawing.Size(116, 24)
        Me.LinkRelease.TabIndex = 19
        Me.LinkRelease.TabStop = True
        Me.LinkRelease.Text = "Release Notes"
        '
        'PicGoToMeeting
        '
        Me.PicGoToMeeting.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PicGoToMeeting.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicGoToMeeting.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PicGoToMeeting.Image = CType(resources.GetObject("PicGoToMeeting.Image"), System.Drawing.Image)
        Me.PicGoToMeeting.Location = New System.Drawing.Point(517, 314)
        Me.PicGoToMeeting.Name = "PicGoToMeeting"
        Me.PicGoToMeeting.Size = New System.Drawing.Size(160, 135)
        Me.PicGoToMeeting.TabIndex = 20
        Me.PicGoToMeeting.TabStop = False
        '
        'txtMeetingID
        '
        Me.txtMeetingID.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMeetingID.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.txtMeetingID.Location = New System.Drawing.Point(547, 346)
        Me.txtMeetingID.Name = "txtMeetingID"
        Me.txtMeetingID.Size = New System.Drawing.Size(100, 22)
        Me.txtMeetingID.TabIndex = 2
        '
        'PicFenbenex
        '
        Me.PicFenbenex.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.PicFenbenex.Image = CType(resources.GetObject("PicFenbenex.Image"), System.Drawing.Image)
        Me.PicFenbenex.Location = New System.Drawing.Point(97, 1)
        Me.PicFenbenex.Name = "PicFenbenex"
        Me.PicFenbenex.Size = New System.Drawing.Size(478, 199)
        Me.PicFenbenex.TabIndex = 22
        Me.PicFenbenex.TabStop = False
        '
        'PnlTop
        '
        Me.PnlTop.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.PnlTop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTop.Location = New System.Drawing.Point(0, 0)
        Me.PnlTop.Name = "PnlTop"
        Me.PnlTop.Size = New System.Drawing.Size(685, 202)
        Me.PnlTop.TabIndex = 23
        '
        'LblContract
        '
        Me.LblContract.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LblContract.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblContract.Location = New System.Drawing.Point(299, 454)
        Me.LblContract.Name = "LblContract"
        Me.LblContract.Size = New System.Drawing.Size(66, 24)
        Me.LblContract.TabIndex = 24
        Me.LblContract.Text = "Contract:"
        '
        'TxtContract
        '
        Me.TxtContract.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TxtContract.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.TxtContract.Location = New System.Drawing.Point(364, 455)
        Me.TxtContract.Name = "TxtContract"
        Me.TxtContract.Size = New System.Drawing.Size(146, 22)
        Me.TxtContract.TabIndex = 4
        '
        'TxtCompany
        '
        Me.TxtCompany.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TxtCompany.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.TxtCompany.Location = New System.Drawing.Point(81, 454)
        Me.TxtCompany.Name = "TxtCompany"
        Me.TxtCompany.Size = New System.Drawing.Size(212, 22)
        Me.TxtCompany.TabIndex = 3
        '
        'CmdContractInfo
        '
        Me.CmdContractInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdContractInfo.Image = CType(resources.GetObject("CmdContractInfo.Image"), System.Drawing.Image)
        Me.CmdContractInfo.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CmdContractInfo.Location = New System.Drawing.Point(528, 455)
        Me.CmdContractInfo.Name = "CmdContractInfo"
        Me.CmdContractInfo.Size = New System.Drawing.Size(64, 23)
        Me.CmdContractInfo.TabIndex = 5
        Me.CmdContractInfo.Text = "I&nfo"
        '
        'LsvContractInfo
        '
        Me.LsvContractInfo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LsvContractInfo.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader5})
        Me.LsvContractInfo.FullRowSelect = True
        Me.LsvContractInfo.GridLines = True
        Me.LsvContractInfo.Location = New System.Drawing.Point(8, 341)
        Me.LsvContractInfo.MultiSelect = False
        Me.LsvContractInfo.Name = "LsvContractInfo"
        Me.LsvContractInfo.Size = New System.Drawing.Size(502, 107)
        Me.LsvContractInfo.TabIndex = 25
        Me.LsvContractInfo.UseCompatibleStateImageBehavior = False
        Me.LsvContractInfo.View = System.Windows.Forms.View.Details
        Me.LsvContractInfo.Visible = False
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Description"
        Me.ColumnHeader1.Width = 254
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Quantity"
        Me.ColumnHeader2.Width = 69
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Active"
        Me.ColumnHeader3.Width = 49
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Item"
        Me.ColumnHeader5.Width = 99
        '
        'FrmAbout
        '
        Me.AcceptButton = Me.btClose
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btClose
        Me.ClientSize = New System.Drawing.Size(685, 497)
        Me.Controls.Add(Me.LsvContractInfo)
        Me.Controls.Add(Me.CmdContractInfo)
        Me.Controls.Add(Me.TxtCompany)
        Me.Controls.Add(Me.TxtContract)
        Me.Controls.Add(Me.LblContract)
        Me.Controls.Add(Me.PicFenbenex)
        Me.Controls.Add(Me.txtMeetingID)
        Me.Controls.Add(Me.PicGoToMeeting)
        Me.Controls.Add(Me.LinkRelease)
        Me.Controls.Add(Me.LsvVersions)
        Me.Controls.Add(Me.LinkKnowledge)
        Me.Controls.Add(Me.LinkProdInfo)
        Me.Controls.Add(Me.LinkDoc)
        Me.Controls.Add(Me.LblCmp)
        Me.Controls.Add(Me.LblNumber)
        Me.Controls.Add(Me.LinkFenbenex)
        Me.Controls.Add(Me.LblVer)
        Me.Controls.Add(Me.btClose)
        Me.Controls.Add(Me.PnlTop)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmAbout"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Fenbenex Product Updater About"
        CType(Me.PicGoToMeeting, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicFenbenex, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
