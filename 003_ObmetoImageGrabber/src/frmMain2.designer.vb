Partial Class frmMain2
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain2))
        Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer()
        Me.status = New System.Windows.Forms.StatusStrip()
        Me.pgb = New System.Windows.Forms.ToolStripProgressBar()
        Me.lblStatus1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.sbtnStats = New System.Windows.Forms.ToolStripSplitButton()
        Me.sbtnCB = New System.Windows.Forms.ToolStripSplitButton()
        Me.lblAutoDown = New System.Windows.Forms.ToolStripStatusLabel()
        Me.sbtnUpdate = New System.Windows.Forms.ToolStripSplitButton()
        Me.splitMain = New System.Windows.Forms.SplitContainer()
        Me.treLinks = New System.Windows.Forms.TreeView()
        Me.ctxTre = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ctxReloadLnk = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctxReloadIE = New System.Windows.Forms.ToolStripMenuItem()
        Me.imlTre = New System.Windows.Forms.ImageList(Me.components)
        Me.tabMain = New System.Windows.Forms.TabControl()
        Me.tabLnks = New System.Windows.Forms.TabPage()
        Me.pnlInfo = New System.Windows.Forms.Panel()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.lnkPage = New System.Windows.Forms.LinkLabel()
        Me.lblTopTilte = New System.Windows.Forms.Label()
        Me.picShot = New System.Windows.Forms.PictureBox()
        Me.ToolStripContainer2 = New System.Windows.Forms.ToolStripContainer()
        Me.lstImages = New System.Windows.Forms.ListView()
        Me.colFilename = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colStatus = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colUrl = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ctxGrd = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuViewImage = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBrow = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMin = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuCopyLnk = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAddToIgnore = New System.Windows.Forms.ToolStripMenuItem()
        Me.imlLst = New System.Windows.Forms.ImageList(Me.components)
        Me.tsList = New System.Windows.Forms.ToolStrip()
        Me.tsbViewImg = New System.Windows.Forms.ToolStripButton()
        Me.tsbBrow = New System.Windows.Forms.ToolStripButton()
        Me.tsbMin = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbCopy = New System.Windows.Forms.ToolStripButton()
        Me.tsbIgnore = New System.Windows.Forms.ToolStripButton()
        Me.btnDetect = New System.Windows.Forms.Button()
        Me.txtTag = New System.Windows.Forms.TextBox()
        Me.chkTag = New System.Windows.Forms.CheckBox()
        Me.brpGroup = New System.Windows.Forms.GroupBox()
        Me.rdbGroupByDay = New System.Windows.Forms.RadioButton()
        Me.rdbGroupByMonth = New System.Windows.Forms.RadioButton()
        Me.rdbGroupByYear = New System.Windows.Forms.RadioButton()
        Me.rdbGroupByNothing = New System.Windows.Forms.RadioButton()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.chkNames = New System.Windows.Forms.CheckBox()
        Me.btnDestination = New System.Windows.Forms.Button()
        Me.txtDestination = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtTitle = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tabWeb = New System.Windows.Forms.TabPage()
        Me.web = New System.Windows.Forms.WebBrowser()
        Me.toolWeb = New System.Windows.Forms.ToolStrip()
        Me.btnWebBack = New System.Windows.Forms.ToolStripButton()
        Me.btnWebForward = New System.Windows.Forms.ToolStripButton()
        Me.btnWebReload = New System.Windows.Forms.ToolStripButton()
        Me.btnWebStop = New System.Windows.Forms.ToolStripButton()
        Me.txtWebpageLink = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnSaveCookies = New System.Windows.Forms.ToolStripButton()
        Me.toolMain = New System.Windows.Forms.ToolStrip()
        Me.txtLink = New System.Windows.Forms.ToolStripTextBox()
        Me.btnAddLink = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnRemoveLink = New System.Windows.Forms.ToolStripButton()
        Me.btnRemFin = New System.Windows.Forms.ToolStripButton()
        Me.btnRemoveAll = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnAddLinks = New System.Windows.Forms.ToolStripButton()
        Me.btnAddFromClipBoard = New System.Windows.Forms.ToolStripButton()
        Me.btnSave = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnDownloadPics = New System.Windows.Forms.ToolStripSplitButton()
        Me.btnDownladAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnCounters = New System.Windows.Forms.ToolStripButton()
        Me.btnUpdates = New System.Windows.Forms.ToolStripButton()
        Me.btnStats2 = New System.Windows.Forms.ToolStripButton()
        Me.btnSettings = New System.Windows.Forms.ToolStripButton()
        Me.btnExit = New System.Windows.Forms.ToolStripButton()
        Me.timerCB = New System.Windows.Forms.Timer(Me.components)
        Me.NFCB = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ctxTray = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuShow = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPause = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuRemFin = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDownAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.timerResumeCB = New System.Windows.Forms.Timer(Me.components)
        Me.ToolStripContainer1.BottomToolStripPanel.SuspendLayout()
        Me.ToolStripContainer1.ContentPanel.SuspendLayout()
        Me.ToolStripContainer1.TopToolStripPanel.SuspendLayout()
        Me.ToolStripContainer1.SuspendLayout()
        Me.status.SuspendLayout()
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.Panel2.SuspendLayout()
        Me.splitMain.SuspendLayout()
        Me.ctxTre.SuspendLayout()
        Me.tabMain.SuspendLayout()
        Me.tabLnks.SuspendLayout()
        Me.pnlInfo.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        CType(Me.picShot, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStripContainer2.ContentPanel.SuspendLayout()
        Me.ToolStripContainer2.TopToolStripPanel.SuspendLayout()
        Me.ToolStripContainer2.SuspendLayout()
        Me.ctxGrd.SuspendLayout()
        Me.tsList.SuspendLayout()
        Me.brpGroup.SuspendLayout()
        Me.tabWeb.SuspendLayout()
        Me.toolWeb.SuspendLayout()
        Me.toolMain.SuspendLayout()
        Me.ctxTray.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStripContainer1
        '
        '
        'ToolStripContainer1.BottomToolStripPanel
        '
        Me.ToolStripContainer1.BottomToolStripPanel.Controls.Add(Me.status)
        '
        'ToolStripContainer1.ContentPanel
        '
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.splitMain)
        Me.ToolStripContainer1.ContentPanel.Size = New System.Drawing.Size(985, 618)
        Me.ToolStripContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripContainer1.Name = "ToolStripContainer1"
        Me.ToolStripContainer1.Size = New System.Drawing.Size(985, 682)
        Me.ToolStripContainer1.TabIndex = 0
        Me.ToolStripContainer1.Text = "ToolStripContainer1"
        '
        'ToolStripContainer1.TopToolStripPanel
        '
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.toolMain)
        '
        'status
        '
        Me.status.Dock = System.Windows.Forms.DockStyle.None
        Me.status.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pgb, Me.lblStatus1, Me.sbtnStats, Me.sbtnCB, Me.lblAutoDown, Me.sbtnUpdate})
        Me.status.Location = New System.Drawing.Point(0, 0)
        Me.status.Name = "status"
        Me.status.ShowItemToolTips = True
        Me.status.Size = New System.Drawing.Size(985, 25)
        Me.status.TabIndex = 2
        Me.status.Text = "StatusStrip1"
        '
        'pgb
        '
        Me.pgb.Name = "pgb"
        Me.pgb.Size = New System.Drawing.Size(100, 19)
        '
        'lblStatus1
        '
        Me.lblStatus1.DoubleClickEnabled = True
        Me.lblStatus1.Image = My.Resources.Resources.check
        Me.lblStatus1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblStatus1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.lblStatus1.Name = "lblStatus1"
        Me.lblStatus1.Size = New System.Drawing.Size(473, 20)
        Me.lblStatus1.Spring = True
        Me.lblStatus1.Tag = "#ready"
        Me.lblStatus1.Text = "Ready"
        Me.lblStatus1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'sbtnStats
        '
        Me.sbtnStats.DropDownButtonWidth = 0
        Me.sbtnStats.Image = My.Resources.Resources.line_chart16
        Me.sbtnStats.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.sbtnStats.Name = "sbtnStats"
        Me.sbtnStats.Size = New System.Drawing.Size(234, 23)
        Me.sbtnStats.Text = "Images Downloaded: {0} | Total size: {1}"
        Me.sbtnStats.ToolTipText = "#show_stats"
        '
        'sbtnCB
        '
        Me.sbtnCB.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.sbtnCB.DropDownButtonWidth = 0
        Me.sbtnCB.Image = My.Resources.Resources.clipboard1
        Me.sbtnCB.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.sbtnCB.Name = "sbtnCB"
        Me.sbtnCB.Size = New System.Drawing.Size(21, 23)
        Me.sbtnCB.ToolTipText = "#cb_monitor_txt"
        '
        'lblAutoDown
        '
        Me.lblAutoDown.Image = My.Resources.Resources.import21
        Me.lblAutoDown.Name = "lblAutoDown"
        Me.lblAutoDown.Size = New System.Drawing.Size(16, 20)
        Me.lblAutoDown.ToolTipText = "#auto_down_off"
        '
        'sbtnUpdate
        '
        Me.sbtnUpdate.DropDownButtonWidth = 0
        Me.sbtnUpdate.Image = My.Resources.Resources.Main_16
        Me.sbtnUpdate.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.sbtnUpdate.Name = "sbtnUpdate"
        Me.sbtnUpdate.Size = New System.Drawing.Size(124, 23)
        Me.sbtnUpdate.Tag = "#chk_updt"
        Me.sbtnUpdate.Text = "Check for updates"
        Me.sbtnUpdate.ToolTipText = "#upd_launch_msu"
        '
        'splitMain
        '
        Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitMain.Location = New System.Drawing.Point(0, 0)
        Me.splitMain.Name = "splitMain"
        '
        'splitMain.Panel1
        '
        Me.splitMain.Panel1.Controls.Add(Me.treLinks)
        '
        'splitMain.Panel2
        '
        Me.splitMain.Panel2.Controls.Add(Me.tabMain)
        Me.splitMain.Size = New System.Drawing.Size(985, 618)
        Me.splitMain.SplitterDistance = 270
        Me.splitMain.TabIndex = 0
        '
        'treLinks
        '
        Me.treLinks.AllowDrop = True
        Me.treLinks.ContextMenuStrip = Me.ctxTre
        Me.treLinks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treLinks.HideSelection = False
        Me.treLinks.ImageIndex = 0
        Me.treLinks.ImageList = Me.imlTre
        Me.treLinks.Location = New System.Drawing.Point(0, 0)
        Me.treLinks.Name = "treLinks"
        Me.treLinks.SelectedImageIndex = 0
        Me.treLinks.ShowLines = False
        Me.treLinks.Size = New System.Drawing.Size(270, 618)
        Me.treLinks.TabIndex = 0
        '
        'ctxTre
        '
        Me.ctxTre.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ctxReloadLnk, Me.ctxReloadIE})
        Me.ctxTre.Name = "ctxTre"
        Me.ctxTre.Size = New System.Drawing.Size(168, 48)
        '
        'ctxReloadLnk
        '
        Me.ctxReloadLnk.Image = My.Resources.Resources.refresh
        Me.ctxReloadLnk.Name = "ctxReloadLnk"
        Me.ctxReloadLnk.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.ctxReloadLnk.Size = New System.Drawing.Size(167, 22)
        Me.ctxReloadLnk.Text = "#reload_webp"
        '
        'ctxReloadIE
        '
        Me.ctxReloadIE.Image = My.Resources.Resources.IE9_logo
        Me.ctxReloadIE.Name = "ctxReloadIE"
        Me.ctxReloadIE.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F5), System.Windows.Forms.Keys)
        Me.ctxReloadIE.Size = New System.Drawing.Size(167, 22)
        Me.ctxReloadIE.Text = "#load_ie"
        '
        'imlTre
        '
        Me.imlTre.ImageStream = CType(resources.GetObject("imlTre.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlTre.TransparentColor = System.Drawing.Color.Transparent
        Me.imlTre.Images.SetKeyName(0, "recycle.png")
        Me.imlTre.Images.SetKeyName(1, "environment.png")
        Me.imlTre.Images.SetKeyName(2, "warning.png")
        Me.imlTre.Images.SetKeyName(3, "arrow_right_green.png")
        '
        'tabMain
        '
        Me.tabMain.Controls.Add(Me.tabLnks)
        Me.tabMain.Controls.Add(Me.tabWeb)
        Me.tabMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabMain.Location = New System.Drawing.Point(0, 0)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.SelectedIndex = 0
        Me.tabMain.Size = New System.Drawing.Size(711, 618)
        Me.tabMain.TabIndex = 0
        Me.tabMain.Tag = ""
        '
        'tabLnks
        '
        Me.tabLnks.Controls.Add(Me.pnlInfo)
        Me.tabLnks.Location = New System.Drawing.Point(4, 22)
        Me.tabLnks.Name = "tabLnks"
        Me.tabLnks.Padding = New System.Windows.Forms.Padding(3)
        Me.tabLnks.Size = New System.Drawing.Size(703, 592)
        Me.tabLnks.TabIndex = 0
        Me.tabLnks.Tag = "#down_job"
        Me.tabLnks.Text = "Download job"
        Me.tabLnks.UseVisualStyleBackColor = True
        '
        'pnlInfo
        '
        Me.pnlInfo.Controls.Add(Me.pnlTop)
        Me.pnlInfo.Controls.Add(Me.ToolStripContainer2)
        Me.pnlInfo.Controls.Add(Me.btnDetect)
        Me.pnlInfo.Controls.Add(Me.txtTag)
        Me.pnlInfo.Controls.Add(Me.chkTag)
        Me.pnlInfo.Controls.Add(Me.brpGroup)
        Me.pnlInfo.Controls.Add(Me.txtName)
        Me.pnlInfo.Controls.Add(Me.chkNames)
        Me.pnlInfo.Controls.Add(Me.btnDestination)
        Me.pnlInfo.Controls.Add(Me.txtDestination)
        Me.pnlInfo.Controls.Add(Me.Label2)
        Me.pnlInfo.Controls.Add(Me.txtTitle)
        Me.pnlInfo.Controls.Add(Me.Label1)
        Me.pnlInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlInfo.Location = New System.Drawing.Point(3, 3)
        Me.pnlInfo.Name = "pnlInfo"
        Me.pnlInfo.Size = New System.Drawing.Size(697, 586)
        Me.pnlInfo.TabIndex = 0
        '
        'pnlTop
        '
        Me.pnlTop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlTop.BackgroundImage = CType(resources.GetObject("pnlTop.BackgroundImage"), System.Drawing.Image)
        Me.pnlTop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTop.Controls.Add(Me.lnkPage)
        Me.pnlTop.Controls.Add(Me.lblTopTilte)
        Me.pnlTop.Controls.Add(Me.picShot)
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(697, 60)
        Me.pnlTop.TabIndex = 32
        '
        'lnkPage
        '
        Me.lnkPage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkPage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkPage.Location = New System.Drawing.Point(65, 31)
        Me.lnkPage.Name = "lnkPage"
        Me.lnkPage.Size = New System.Drawing.Size(626, 15)
        Me.lnkPage.TabIndex = 2
        Me.lnkPage.TabStop = True
        Me.lnkPage.Text = "http://www.sample-vendor.example"
        '
        'lblTopTilte
        '
        Me.lblTopTilte.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTopTilte.AutoEllipsis = True
        Me.lblTopTilte.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTopTilte.ForeColor = System.Drawing.Color.Blue
        Me.lblTopTilte.Location = New System.Drawing.Point(64, 6)
        Me.lblTopTilte.Name = "lblTopTilte"
        Me.lblTopTilte.Size = New System.Drawing.Size(627, 25)
        Me.lblTopTilte.TabIndex = 1
        Me.lblTopTilte.Tag = "#paste"
        Me.lblTopTilte.Text = "Title"
        '
        'picShot
        '
        Me.picShot.Location = New System.Drawing.Point(7, 7)
        Me.picShot.Name = "picShot"
        Me.picShot.Size = New System.Drawing.Size(51, 38)
        Me.picShot.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picShot.TabIndex = 0
        Me.picShot.TabStop = False
        '
        'ToolStripContainer2
        '
        Me.ToolStripContainer2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        '
        'ToolStripContainer2.ContentPanel
        '
        Me.ToolStripContainer2.ContentPanel.Controls.Add(Me.lstImages)
        Me.ToolStripContainer2.ContentPanel.Size = New System.Drawing.Size(692, 292)
        Me.ToolStripContainer2.Location = New System.Drawing.Point(0, 252)
        Me.ToolStripContainer2.Name = "ToolStripContainer2"
        Me.ToolStripContainer2.Size = New System.Drawing.Size(692, 331)
        Me.ToolStripContainer2.TabIndex = 31
        Me.ToolStripContainer2.Text = "ToolStripContainer2"
        '
        'ToolStripContainer2.TopToolStripPanel
        '
        Me.ToolStripContainer2.TopToolStripPanel.Controls.Add(Me.tsList)
        '
        'lstImages
        '
        Me.lstImages.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colFilename, Me.colStatus, Me.colUrl})
        Me.lstImages.ContextMenuStrip = Me.ctxGrd
        Me.lstImages.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstImages.FullRowSelect = True
        Me.lstImages.LargeImageList = Me.imlLst
        Me.lstImages.Location = New System.Drawing.Point(0, 0)
        Me.lstImages.Name = "lstImages"
        Me.lstImages.Size = New System.Drawing.Size(692, 292)
        Me.lstImages.TabIndex = 29
        Me.lstImages.UseCompatibleStateImageBehavior = False
        Me.lstImages.View = System.Windows.Forms.View.Details
        '
        'colFilename
        '
        Me.colFilename.Tag = "#filename"
        Me.colFilename.Text = "Filename"
        Me.colFilename.Width = 150
        '
        'colStatus
        '
        Me.colStatus.Tag = "#status"
        Me.colStatus.Text = "Status"
        Me.colStatus.Width = 217
        '
        'colUrl
        '
        Me.colUrl.Tag = "#lnk"
        Me.colUrl.Text = "Link"
        Me.colUrl.Width = 250
        '
        'ctxGrd
        '
        Me.ctxGrd.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuViewImage, Me.mnuBrow, Me.mnuMin, Me.ToolStripSeparator4, Me.mnuCopyLnk, Me.mnuAddToIgnore})
        Me.ctxGrd.Name = "ctxGrd"
        Me.ctxGrd.Size = New System.Drawing.Size(147, 120)
        '
        'mnuViewImage
        '
        Me.mnuViewImage.Image = My.Resources.Resources.photo_scenery
        Me.mnuViewImage.Name = "mnuViewImage"
        Me.mnuViewImage.Size = New System.Drawing.Size(146, 22)
        Me.mnuViewImage.Text = "#vw_img"
        Me.mnuViewImage.ToolTipText = "#vw_img_tip"
        '
        'mnuBrow
        '
        Me.mnuBrow.Image = My.Resources.Resources.environment
        Me.mnuBrow.Name = "mnuBrow"
        Me.mnuBrow.Size = New System.Drawing.Size(146, 22)
        Me.mnuBrow.Text = "#load_brow"
        '
        'mnuMin
        '
        Me.mnuMin.CheckOnClick = True
        Me.mnuMin.Image = My.Resources.Resources.photo_portrait1
        Me.mnuMin.Name = "mnuMin"
        Me.mnuMin.Size = New System.Drawing.Size(146, 22)
        Me.mnuMin.Text = "#vw_min"
        Me.mnuMin.ToolTipText = "#vw_min"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(143, 6)
        '
        'mnuCopyLnk
        '
        Me.mnuCopyLnk.Image = My.Resources.Resources.copy
        Me.mnuCopyLnk.Name = "mnuCopyLnk"
        Me.mnuCopyLnk.Size = New System.Drawing.Size(146, 22)
        Me.mnuCopyLnk.Text = "#copy_lnk_cb"
        Me.mnuCopyLnk.ToolTipText = "#copy_lnk_cb_tip"
        '
        'mnuAddToIgnore
        '
        Me.mnuAddToIgnore.Image = My.Resources.Resources.forbidden
        Me.mnuAddToIgnore.Name = "mnuAddToIgnore"
        Me.mnuAddToIgnore.Size = New System.Drawing.Size(146, 22)
        Me.mnuAddToIgnore.Text = "#add_ignore"
        Me.mnuAddToIgnore.ToolTipText = "#add_ignore_tip"
        '
        'imlLst
        '
        Me.imlLst.ImageStream = CType(resources.GetObject("imlLst.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlLst.TransparentColor = System.Drawing.Color.Transparent
        Me.imlLst.Images.SetKeyName(0, "selection_recycle.png")
        '
        'tsList
        '
        Me.tsList.Dock = System.Windows.Forms.DockStyle.None
        Me.tsList.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsList.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbViewImg, Me.tsbBrow, Me.tsbMin, Me.ToolStripSeparator6, Me.tsbCopy, Me.tsbIgnore})
        Me.tsList.Location = New System.Drawing.Point(0, 0)
        Me.tsList.Name = "tsList"
        Me.tsList.Padding = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.tsList.Size = New System.Drawing.Size(692, 39)
        Me.tsList.Stretch = True
        Me.tsList.TabIndex = 0
        '
        'tsbViewImg
        '
        Me.tsbViewImg.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbViewImg.Image = My.Resources.Resources.photo_scenery32
        Me.tsbViewImg.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbViewImg.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbViewImg.Name = "tsbViewImg"
        Me.tsbViewImg.Size = New System.Drawing.Size(36, 36)
        Me.tsbViewImg.Text = "#vw_img"
        Me.tsbViewImg.ToolTipText = "#vw_img_tip"
        '
        'tsbBrow
        '
        Me.tsbBrow.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbBrow.Image = My.Resources.Resources.environment32
        Me.tsbBrow.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbBrow.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbBrow.Name = "tsbBrow"
        Me.tsbBrow.Size = New System.Drawing.Size(36, 36)
        Me.tsbBrow.Text = "#load_brow"
        '
        'tsbMin
        '
        Me.tsbMin.CheckOnClick = True
        Me.tsbMin.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbMin.Image = My.Resources.Resources.Galery
        Me.tsbMin.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbMin.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbMin.Name = "tsbMin"
        Me.tsbMin.Size = New System.Drawing.Size(36, 36)
        Me.tsbMin.Text = "#vw_min"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 39)
        '
        'tsbCopy
        '
        Me.tsbCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbCopy.Image = My.Resources.Resources.copy32
        Me.tsbCopy.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbCopy.Name = "tsbCopy"
        Me.tsbCopy.Size = New System.Drawing.Size(36, 36)
        Me.tsbCopy.Text = "#copy_lnk_cb"
        Me.tsbCopy.ToolTipText = "#copy_lnk_cb_tip"
        '
        'tsbIgnore
        '
        Me.tsbIgnore.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbIgnore.Image = My.Resources.Resources.forbidden32
        Me.tsbIgnore.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbIgnore.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbIgnore.Name = "tsbIgnore"
        Me.tsbIgnore.Size = New System.Drawing.Size(36, 36)
        Me.tsbIgnore.Text = "#add_ignore"
        Me.tsbIgnore.ToolTipText = "#add_ignore_tip"
        '
        'btnDetect
        '
        Me.btnDetect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDetect.Image = My.Resources.Resources.refresh
        Me.btnDetect.Location = New System.Drawing.Point(667, 77)
        Me.btnDetect.Name = "btnDetect"
        Me.btnDetect.Size = New System.Drawing.Size(25, 23)
        Me.btnDetect.TabIndex = 30
        Me.btnDetect.UseVisualStyleBackColor = True
        '
        'txtTag
        '
        Me.txtTag.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTag.Enabled = False
        Me.txtTag.Location = New System.Drawing.Point(113, 142)
        Me.txtTag.Name = "txtTag"
        Me.txtTag.Size = New System.Drawing.Size(579, 20)
        Me.txtTag.TabIndex = 25
        '
        'chkTag
        '
        Me.chkTag.AutoSize = True
        Me.chkTag.Location = New System.Drawing.Point(3, 144)
        Me.chkTag.Name = "chkTag"
        Me.chkTag.Size = New System.Drawing.Size(69, 17)
        Me.chkTag.TabIndex = 24
        Me.chkTag.Tag = "#autotag"
        Me.chkTag.Text = "Auto-tag:"
        Me.chkTag.UseVisualStyleBackColor = True
        '
        'brpGroup
        '
        Me.brpGroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.brpGroup.Controls.Add(Me.rdbGroupByDay)
        Me.brpGroup.Controls.Add(Me.rdbGroupByMonth)
        Me.brpGroup.Controls.Add(Me.rdbGroupByYear)
        Me.brpGroup.Controls.Add(Me.rdbGroupByNothing)
        Me.brpGroup.Location = New System.Drawing.Point(3, 194)
        Me.brpGroup.Name = "brpGroup"
        Me.brpGroup.Size = New System.Drawing.Size(689, 52)
        Me.brpGroup.TabIndex = 28
        Me.brpGroup.TabStop = False
        Me.brpGroup.Tag = "#group_by"
        Me.brpGroup.Text = "Group by"
        '
        'rdbGroupByDay
        '
        Me.rdbGroupByDay.AutoSize = True
        Me.rdbGroupByDay.Location = New System.Drawing.Point(188, 19)
        Me.rdbGroupByDay.Name = "rdbGroupByDay"
        Me.rdbGroupByDay.Size = New System.Drawing.Size(44, 17)
        Me.rdbGroupByDay.TabIndex = 3
        Me.rdbGroupByDay.Tag = "#day"
        Me.rdbGroupByDay.Text = "Day"
        Me.rdbGroupByDay.UseVisualStyleBackColor = True
        '
        'rdbGroupByMonth
        '
        Me.rdbGroupByMonth.AutoSize = True
        Me.rdbGroupByMonth.Location = New System.Drawing.Point(127, 19)
        Me.rdbGroupByMonth.Name = "rdbGroupByMonth"
        Me.rdbGroupByMonth.Size = New System.Drawing.Size(55, 17)
        Me.rdbGroupByMonth.TabIndex = 2
        Me.rdbGroupByMonth.Tag = "#month"
        Me.rdbGroupByMonth.Text = "Month"
        Me.rdbGroupByMonth.UseVisualStyleBackColor = True
        '
        'rdbGroupByYear
        '
        Me.rdbGroupByYear.AutoSize = True
        Me.rdbGroupByYear.Location = New System.Drawing.Point(74, 19)
        Me.rdbGroupByYear.Name = "rdbGroupByYear"
        Me.rdbGroupByYear.Size = New System.Drawing.Size(47, 17)
        Me.rdbGroupByYear.TabIndex = 1
        Me.rdbGroupByYear.Tag = "#year"
        Me.rdbGroupByYear.Text = "Year"
        Me.rdbGroupByYear.UseVisualStyleBackColor = True
        '
        'rdbGroupByNothing
        '
        Me.rdbGroupByNothing.AutoSize = True
        Me.rdbGroupByNothing.Checked = True
        Me.rdbGroupByNothing.Location = New System.Drawing.Point(6, 19)
        Me.rdbGroupByNothing.Name = "rdbGroupByNothing"
        Me.rdbGroupByNothing.Size = New System.Drawing.Size(62, 17)
        Me.rdbGroupByNothing.TabIndex = 0
        Me.rdbGroupByNothing.TabStop = True
        Me.rdbGroupByNothing.Tag = "#nothing"
        Me.rdbGroupByNothing.Text = "Nothing"
        Me.rdbGroupByNothing.UseVisualStyleBackColor = True
        '
        'txtName
        '
        Me.txtName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtName.Enabled = False
        Me.txtName.Location = New System.Drawing.Point(113, 168)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(579, 20)
        Me.txtName.TabIndex = 27
        '
        'chkNames
        '
        Me.chkNames.AutoSize = True
        Me.chkNames.Location = New System.Drawing.Point(3, 170)
        Me.chkNames.Name = "chkNames"
        Me.chkNames.Size = New System.Drawing.Size(104, 17)
        Me.chkNames.TabIndex = 26
        Me.chkNames.Tag = "#gen_names"
        Me.chkNames.Text = "Generate names"
        Me.chkNames.UseVisualStyleBackColor = True
        '
        'btnDestination
        '
        Me.btnDestination.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDestination.Image = My.Resources.Resources.folder
        Me.btnDestination.Location = New System.Drawing.Point(667, 116)
        Me.btnDestination.Name = "btnDestination"
        Me.btnDestination.Size = New System.Drawing.Size(25, 23)
        Me.btnDestination.TabIndex = 23
        Me.btnDestination.UseVisualStyleBackColor = True
        '
        'txtDestination
        '
        Me.txtDestination.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDestination.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.txtDestination.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.FileSystemDirectories
        Me.txtDestination.Location = New System.Drawing.Point(3, 118)
        Me.txtDestination.Name = "txtDestination"
        Me.txtDestination.Size = New System.Drawing.Size(658, 20)
        Me.txtDestination.TabIndex = 22
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 102)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(70, 13)
        Me.Label2.TabIndex = 21
        Me.Label2.Tag = "#down_to"
        Me.Label2.Text = "Download to:"
        '
        'txtTitle
        '
        Me.txtTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTitle.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.txtTitle.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.txtTitle.Location = New System.Drawing.Point(3, 79)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(658, 20)
        Me.txtTitle.TabIndex = 20
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 63)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(30, 13)
        Me.Label1.TabIndex = 19
        Me.Label1.Tag = "#job_title"
        Me.Label1.Text = "Title:"
        '
        'tabWeb
        '
        Me.tabWeb.Controls.Add(Me.web)
        Me.tabWeb.Controls.Add(Me.toolWeb)
        Me.tabWeb.Location = New System.Drawing.Point(4, 22)
        Me.tabWeb.Name = "tabWeb"
        Me.tabWeb.Size = New System.Drawing.Size(703, 592)
        Me.tabWeb.TabIndex = 2
        Me.tabWeb.Tag = "#webpage"
        Me.tabWeb.Text = "Webpage"
        Me.tabWeb.UseVisualStyleBackColor = True
        '
        'web
        '
        Me.web.Dock = System.Windows.Forms.DockStyle.Fill
        Me.web.Location = New System.Drawing.Point(0, 0)
        Me.web.MinimumSize = New System.Drawing.Size(20, 20)
        Me.web.Name = "web"
        Me.web.Size = New System.Drawing.Size(703, 592)
        Me.web.TabIndex = 1
        '
        'toolWeb
        '
        Me.toolWeb.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnWebBack, Me.btnWebForward, Me.btnWebReload, Me.btnWebStop, Me.txtWebpageLink, Me.ToolStripSeparator5, Me.btnSaveCookies})
        Me.toolWeb.Location = New System.Drawing.Point(0, 0)
        Me.toolWeb.Name = "toolWeb"
        Me.toolWeb.Size = New System.Drawing.Size(557, 25)
        Me.toolWeb.TabIndex = 0
        Me.toolWeb.Text = "ToolStrip1"
        Me.toolWeb.Visible = False
        '
        'btnWebBack
        '
        Me.btnWebBack.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnWebBack.Image = My.Resources.Resources.arrow_left_blue
        Me.btnWebBack.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnWebBack.Name = "btnWebBack"
        Me.btnWebBack.Size = New System.Drawing.Size(23, 22)
        Me.btnWebBack.Text = "#goback"
        Me.btnWebBack.ToolTipText = "#goback"
        '
        'btnWebForward
        '
        Me.btnWebForward.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnWebForward.Image = My.Resources.Resources.arrow_right_blue
        Me.btnWebForward.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnWebForward.Name = "btnWebForward"
        Me.btnWebForward.Size = New System.Drawing.Size(23, 22)
        Me.btnWebForward.Text = "#goforward"
        '
        'btnWebReload
        '
        Me.btnWebReload.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnWebReload.Image = My.Resources.Resources.refresh
        Me.btnWebReload.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnWebReload.Name = "btnWebReload"
        Me.btnWebReload.Size = New System.Drawing.Size(23, 22)
        Me.btnWebReload.Text = "#reload_webp"
        '
        'btnWebStop
        '
        Me.btnWebStop.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnWebStop.Image = My.Resources.Resources.delete21
        Me.btnWebStop.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnWebStop.Name = "btnWebStop"
        Me.btnWebStop.Size = New System.Drawing.Size(23, 22)
        Me.btnWebStop.Text = "#stop"
        '
        'txtWebpageLink
        '
        Me.txtWebpageLink.Name = "txtWebpageLink"
        Me.txtWebpageLink.Overflow = System.Windows.Forms.ToolStripItemOverflow.Always
        Me.txtWebpageLink.ReadOnly = True
        Me.txtWebpageLink.Size = New System.Drawing.Size(300, 23)
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        Me.ToolStripSeparator5.Visible = False
        '
        'btnSaveCookies
        '
        Me.btnSaveCookies.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSaveCookies.Image = My.Resources.Resources.scroll
        Me.btnSaveCookies.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSaveCookies.Name = "btnSaveCookies"
        Me.btnSaveCookies.Size = New System.Drawing.Size(23, 22)
        Me.btnSaveCookies.Text = "save cookies"
        Me.btnSaveCookies.Visible = False
        '
        'toolMain
        '
        Me.toolMain.Dock = System.Windows.Forms.DockStyle.None
        Me.toolMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolMain.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.toolMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.txtLink, Me.btnAddLink, Me.ToolStripSeparator9, Me.btnRemoveLink, Me.btnRemFin, Me.btnRemoveAll, Me.ToolStripSeparator2, Me.btnAddLinks, Me.btnAddFromClipBoard, Me.btnSave, Me.ToolStripSeparator1, Me.btnDownloadPics, Me.ToolStripSeparator3, Me.btnCounters, Me.btnUpdates, Me.btnStats2, Me.btnSettings, Me.btnExit})
        Me.toolMain.Location = New System.Drawing.Point(0, 0)
        Me.toolMain.Name = "toolMain"
        Me.toolMain.Size = New System.Drawing.Size(985, 39)
        Me.toolMain.Stretch = True
        Me.toolMain.TabIndex = 0
        '
        'txtLink
        '
        Me.txtLink.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.txtLink.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.AllUrl
        Me.txtLink.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLink.HideSelection = False
        Me.txtLink.Name = "txtLink"
        Me.txtLink.Size = New System.Drawing.Size(300, 39)
        Me.txtLink.Tag = ""
        Me.txtLink.ToolTipText = "#enter_url"
        '
        'btnAddLink
        '
        Me.btnAddLink.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnAddLink.Image = My.Resources.Resources.document_new
        Me.btnAddLink.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnAddLink.Name = "btnAddLink"
        Me.btnAddLink.Size = New System.Drawing.Size(36, 36)
        Me.btnAddLink.Text = "#add_lnk"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(6, 39)
        '
        'btnRemoveLink
        '
        Me.btnRemoveLink.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnRemoveLink.Image = My.Resources.Resources.document_delete
        Me.btnRemoveLink.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRemoveLink.Name = "btnRemoveLink"
        Me.btnRemoveLink.Size = New System.Drawing.Size(36, 36)
        Me.btnRemoveLink.Text = "#rem_lnk"
        '
        'btnRemFin
        '
        Me.btnRemFin.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnRemFin.Image = My.Resources.Resources.document_ok
        Me.btnRemFin.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRemFin.Name = "btnRemFin"
        Me.btnRemFin.Size = New System.Drawing.Size(36, 36)
        Me.btnRemFin.Text = "#rem_fin"
        '
        'btnRemoveAll
        '
        Me.btnRemoveAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnRemoveAll.Image = My.Resources.Resources.delete2
        Me.btnRemoveAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRemoveAll.Name = "btnRemoveAll"
        Me.btnRemoveAll.Size = New System.Drawing.Size(36, 36)
        Me.btnRemoveAll.Text = "#rem_all_lnk"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 39)
        '
        'btnAddLinks
        '
        Me.btnAddLinks.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnAddLinks.Image = My.Resources.Resources.document
        Me.btnAddLinks.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnAddLinks.Name = "btnAddLinks"
        Me.btnAddLinks.Size = New System.Drawing.Size(36, 36)
        Me.btnAddLinks.Text = "#add_lst_lnk"
        Me.btnAddLinks.ToolTipText = "#add_lst_lnk_tip"
        '
        'btnAddFromClipBoard
        '
        Me.btnAddFromClipBoard.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnAddFromClipBoard.Image = My.Resources.Resources.clipboard
        Me.btnAddFromClipBoard.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnAddFromClipBoard.Name = "btnAddFromClipBoard"
        Me.btnAddFromClipBoard.Size = New System.Drawing.Size(36, 36)
        Me.btnAddFromClipBoard.Text = "#add_lnk_cb"
        '
        'btnSave
        '
        Me.btnSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSave.Image = My.Resources.Resources.disk_blue
        Me.btnSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(36, 36)
        Me.btnSave.Text = "#save_jobs"
        Me.btnSave.Visible = False
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 39)
        '
        'btnDownloadPics
        '
        Me.btnDownloadPics.DropDownButtonWidth = 15
        Me.btnDownloadPics.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnDownladAll})
        Me.btnDownloadPics.Image = My.Resources.Resources.import2
        Me.btnDownloadPics.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnDownloadPics.Name = "btnDownloadPics"
        Me.btnDownloadPics.Size = New System.Drawing.Size(127, 36)
        Me.btnDownloadPics.Tag = "D"
        Me.btnDownloadPics.Text = "#down_imgs"
        Me.btnDownloadPics.ToolTipText = "#down_imgs_tip"
        '
        'btnDownladAll
        '
        Me.btnDownladAll.Name = "btnDownladAll"
        Me.btnDownladAll.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.btnDownladAll.Size = New System.Drawing.Size(170, 22)
        Me.btnDownladAll.Text = "#down_all"
        Me.btnDownladAll.ToolTipText = "#down_all_tip"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 39)
        '
        'btnCounters
        '
        Me.btnCounters.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnCounters.Image = My.Resources.Resources.line_chart
        Me.btnCounters.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCounters.Name = "btnCounters"
        Me.btnCounters.Size = New System.Drawing.Size(36, 36)
        Me.btnCounters.Text = "#counters"
        Me.btnCounters.ToolTipText = "#counters_btn_descr"
        Me.btnCounters.Visible = False
        '
        'btnUpdates
        '
        Me.btnUpdates.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnUpdates.Image = My.Resources.Resources.earth_new
        Me.btnUpdates.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnUpdates.Name = "btnUpdates"
        Me.btnUpdates.Size = New System.Drawing.Size(36, 36)
        Me.btnUpdates.Text = "#send_feed"
        Me.btnUpdates.ToolTipText = "#send_feed"
        '
        'btnStats2
        '
        Me.btnStats2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnStats2.Image = My.Resources.Resources.BuyNow
        Me.btnStats2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnStats2.Name = "btnStats2"
        Me.btnStats2.Size = New System.Drawing.Size(36, 36)
        Me.btnStats2.Text = "#msg13"
        Me.btnStats2.Visible = False
        '
        'btnSettings
        '
        Me.btnSettings.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSettings.Image = My.Resources.Resources.gear
        Me.btnSettings.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSettings.Name = "btnSettings"
        Me.btnSettings.Size = New System.Drawing.Size(36, 36)
        Me.btnSettings.Text = "#settings"
        '
        'btnExit
        '
        Me.btnExit.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btnExit.AutoToolTip = False
        Me.btnExit.Image = My.Resources.Resources._exit
        Me.btnExit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnExit.Name = "btnExit"
        Me.btnExit.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.btnExit.Size = New System.Drawing.Size(77, 36)
        Me.btnExit.Text = "#close"
        '
        'timerCB
        '
        Me.timerCB.Interval = 1000
        '
        'NFCB
        '
        Me.NFCB.BalloonTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.NFCB.BalloonTipText = "The clipboard monitor is running"
        Me.NFCB.BalloonTipTitle = "mig - Clipboard monitor"
        Me.NFCB.ContextMenuStrip = Me.ctxTray
        Me.NFCB.Icon = CType(resources.GetObject("NFCB.Icon"), System.Drawing.Icon)
        Me.NFCB.Text = "mig - Clipboard monitor"
        '
        'ctxTray
        '
        Me.ctxTray.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuShow, Me.mnuPause, Me.ToolStripSeparator7, Me.mnuRemFin, Me.mnuDownAll, Me.ToolStripSeparator8, Me.mnuClose})
        Me.ctxTray.Name = "ctxTray"
        Me.ctxTray.Size = New System.Drawing.Size(136, 126)
        '
        'mnuShow
        '
        Me.mnuShow.Image = My.Resources.Resources.window_application
        Me.mnuShow.Name = "mnuShow"
        Me.mnuShow.Size = New System.Drawing.Size(135, 22)
        Me.mnuShow.Text = "#show_mig"
        '
        'mnuPause
        '
        Me.mnuPause.Image = My.Resources.Resources.clipboard_err
        Me.mnuPause.Name = "mnuPause"
        Me.mnuPause.Size = New System.Drawing.Size(135, 22)
        Me.mnuPause.Text = "#pause_for"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(132, 6)
        '
        'mnuRemFin
        '
        Me.mnuRemFin.Image = My.Resources.Resources.document_ok16
        Me.mnuRemFin.Name = "mnuRemFin"
        Me.mnuRemFin.Size = New System.Drawing.Size(135, 22)
        Me.mnuRemFin.Text = "#rem_fin"
        '
        'mnuDownAll
        '
        Me.mnuDownAll.Image = My.Resources.Resources.import21
        Me.mnuDownAll.Name = "mnuDownAll"
        Me.mnuDownAll.Size = New System.Drawing.Size(135, 22)
        Me.mnuDownAll.Text = "#down_all"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(132, 6)
        '
        'mnuClose
        '
        Me.mnuClose.Image = My.Resources.Resources._error
        Me.mnuClose.Name = "mnuClose"
        Me.mnuClose.Size = New System.Drawing.Size(135, 22)
        Me.mnuClose.Text = "#close"
        '
        'timerResumeCB
        '
        Me.timerResumeCB.Interval = 1000
        '
        'frmMain2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(985, 682)
        Me.Controls.Add(Me.ToolStripContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmMain2"
        Me.Text = "frmMain2"
        Me.ToolStripContainer1.BottomToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer1.BottomToolStripPanel.PerformLayout()
        Me.ToolStripContainer1.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.PerformLayout()
        Me.ToolStripContainer1.ResumeLayout(False)
        Me.ToolStripContainer1.PerformLayout()
        Me.status.ResumeLayout(False)
        Me.status.PerformLayout()
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel2.ResumeLayout(False)
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.ResumeLayout(False)
        Me.ctxTre.ResumeLayout(False)
        Me.tabMain.ResumeLayout(False)
        Me.tabLnks.ResumeLayout(False)
        Me.pnlInfo.ResumeLayout(False)
        Me.pnlInfo.PerformLayout()
        Me.pnlTop.ResumeLayout(False)
        CType(Me.picShot, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStripContainer2.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainer2.TopToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer2.TopToolStripPanel.PerformLayout()
        Me.ToolStripContainer2.ResumeLayout(False)
        Me.ToolStripContainer2.PerformLayout()
        Me.ctxGrd.ResumeLayout(False)
        Me.tsList.ResumeLayout(False)
        Me.tsList.PerformLayout()
        Me.brpGroup.ResumeLayout(False)
        Me.brpGroup.PerformLayout()
        Me.tabWeb.ResumeLayout(False)
        Me.tabWeb.PerformLayout()
        Me.toolWeb.ResumeLayout(False)
        Me.toolWeb.PerformLayout()
        Me.toolMain.ResumeLayout(False)
        Me.toolMain.PerformLayout()
        Me.ctxTray.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
