Partial Class Form1
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.refresh = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.BulkToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.StopLoadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.save2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem
        Me.editmedia = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SaveImageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.StartToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AutoCoverToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CoverAndMetadataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CoverOnlyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem
        Me.RegisterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SupportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RegisterToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem
        Me.BackgroundWorker2 = New System.ComponentModel.BackgroundWorker
        Me.PTimer = New System.Windows.Forms.Timer(Me.components)
        Me.Tborder = New System.Windows.Forms.Timer(Me.components)
        Me.TabControler = New System.Windows.Forms.TabControl
        Me.TabCover = New System.Windows.Forms.TabPage
        Me.SC = New System.Windows.Forms.SplitContainer
        Me.FL = New System.Windows.Forms.FlowLayoutPanel
        Me.artwork = New System.Windows.Forms.FlowLayoutPanel
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.dvdart = New System.Windows.Forms.RadioButton
        Me.txtsearch = New System.Windows.Forms.TextBox
        Me.search2 = New System.Windows.Forms.RadioButton
        Me.search1 = New System.Windows.Forms.RadioButton
        Me.Movieart = New System.Windows.Forms.RadioButton
        Me.Albumart = New System.Windows.Forms.RadioButton
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.wb1 = New System.Windows.Forms.WebBrowser
        Me.GBVIDEO = New System.Windows.Forms.GroupBox
        Me.BTN_MARK2 = New System.Windows.Forms.Button
        Me.M_EpisodeNum = New System.Windows.Forms.TextBox
        Me.M_SeasonNum = New System.Windows.Forms.TextBox
        Me.M_Description = New System.Windows.Forms.TextBox
        Me.M_EpisodeID = New System.Windows.Forms.TextBox
        Me.M_Show = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.livestatus = New System.Windows.Forms.Panel
        Me.plswait = New System.Windows.Forms.Label
        Me.lblpercent = New System.Windows.Forms.Label
        Me.ProgressBar = New System.Windows.Forms.ProgressBar
        Me.Label21 = New System.Windows.Forms.Label
        Me.btncancel = New System.Windows.Forms.Button
        Me.upnext = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.currentpic = New System.Windows.Forms.PictureBox
        Me.wartwork = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.wmetadata = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.mfilename = New System.Windows.Forms.Label
        Me.filenamemedia = New System.Windows.Forms.Label
        Me.countdown = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.thumb_pic = New System.Windows.Forms.PictureBox
        Me.markedon1 = New System.Windows.Forms.Label
        Me.GBINFO = New System.Windows.Forms.GroupBox
        Me.BTN_MARK1 = New System.Windows.Forms.Button
        Me.reviews = New System.Windows.Forms.Button
        Me.namelookup = New System.Windows.Forms.Button
        Me.Label9 = New System.Windows.Forms.Label
        Me.M_Genre = New System.Windows.Forms.TextBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.M_BPM = New System.Windows.Forms.TextBox
        Me.M_Disk1 = New System.Windows.Forms.TextBox
        Me.M_Track1 = New System.Windows.Forms.TextBox
        Me.M_Year = New System.Windows.Forms.TextBox
        Me.M_Comments = New System.Windows.Forms.TextBox
        Me.M_Composer = New System.Windows.Forms.TextBox
        Me.M_Grouping = New System.Windows.Forms.TextBox
        Me.M_Album = New System.Windows.Forms.TextBox
        Me.M_Album_Artist = New System.Windows.Forms.TextBox
        Me.M_Artist = New System.Windows.Forms.TextBox
        Me.M_Name = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.foundmov = New System.Windows.Forms.FlowLayoutPanel
        Me.PlayersCMS = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.PlayersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CMSClear = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MNUCLEAR = New System.Windows.Forms.ToolStripMenuItem
        Me.PlaySourceFileToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.CMSSearch = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem
        Me.NewSetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AppendSetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem
        Me.NewSetToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.AppendSetToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem
        Me.ConvertMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopySelectedToCoverToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.BackgroundWorker3 = New System.ComponentModel.BackgroundWorker
        Me.readoutput = New System.Windows.Forms.Timer(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.BackgroundWorker4 = New System.ComponentModel.BackgroundWorker
        Me.refresh.SuspendLayout()
        Me.save2.SuspendLayout()
        Me.editmedia.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.TabControler.SuspendLayout()
        Me.TabCover.SuspendLayout()
        Me.SC.Panel1.SuspendLayout()
        Me.SC.Panel2.SuspendLayout()
        Me.SC.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.GBVIDEO.SuspendLayout()
        Me.livestatus.SuspendLayout()
        CType(Me.currentpic, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.thumb_pic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GBINFO.SuspendLayout()
        Me.PlayersCMS.SuspendLayout()
        Me.CMSClear.SuspendLayout()
        Me.CMSSearch.SuspendLayout()
        Me.ConvertMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'refresh
        '
        Me.refresh.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BulkToolStripMenuItem, Me.ToolStripSeparator2, Me.StopLoadToolStripMenuItem})
        Me.refresh.Name = "refresh"
        Me.refresh.ShowImageMargin = False
        Me.refresh.Size = New System.Drawing.Size(170, 54)
        '
        'BulkToolStripMenuItem
        '
        Me.BulkToolStripMenuItem.Name = "BulkToolStripMenuItem"
        Me.BulkToolStripMenuItem.Size = New System.Drawing.Size(169, 22)
        Me.BulkToolStripMenuItem.Text = "Bulk Cover Mode"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(166, 6)
        '
        'StopLoadToolStripMenuItem
        '
        Me.StopLoadToolStripMenuItem.Name = "StopLoadToolStripMenuItem"
        Me.StopLoadToolStripMenuItem.Size = New System.Drawing.Size(169, 22)
        Me.StopLoadToolStripMenuItem.Text = "Stop Media Load (ESC)"
        '
        'save2
        '
        Me.save2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem3})
        Me.save2.Name = "save2"
        Me.save2.ShowImageMargin = False
        Me.save2.Size = New System.Drawing.Size(110, 26)
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(109, 22)
        Me.ToolStripMenuItem3.Text = "Save Image"
        '
        'editmedia
        '
        Me.editmedia.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveImageToolStripMenuItem})
        Me.editmedia.Name = "artstrip"
        Me.editmedia.ShowImageMargin = False
        Me.editmedia.Size = New System.Drawing.Size(110, 26)
        '
        'SaveImageToolStripMenuItem
        '
        Me.SaveImageToolStripMenuItem.Name = "SaveImageToolStripMenuItem"
        Me.SaveImageToolStripMenuItem.Size = New System.Drawing.Size(109, 22)
        Me.SaveImageToolStripMenuItem.Text = "Save Image"
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.Color.White
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StartToolStripMenuItem, Me.AutoCoverToolStripMenuItem, Me.ToolStripMenuItem2, Me.ToolStripMenuItem12, Me.ToolStripMenuItem1, Me.ToolStripMenuItem4, Me.RegisterToolStripMenuItem, Me.ToolStripMenuItem5})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1276, 24)
        Me.MenuStrip1.TabIndex = 4
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'StartToolStripMenuItem
        '
        Me.StartToolStripMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.StartToolStripMenuItem.ForeColor = System.Drawing.Color.Black
        Me.StartToolStripMenuItem.Name = "StartToolStripMenuItem"
        Me.StartToolStripMenuItem.Size = New System.Drawing.Size(81, 20)
        Me.StartToolStripMenuItem.Text = "Load Media"
        '
        'AutoCoverToolStripMenuItem
        '
        Me.AutoCoverToolStripMenuItem.BackColor = System.Drawing.Color.White
        Me.AutoCoverToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CoverAndMetadataToolStripMenuItem, Me.CoverOnlyToolStripMenuItem})
        Me.AutoCoverToolStripMenuItem.ForeColor = System.Drawing.Color.Black
        Me.AutoCoverToolStripMenuItem.Name = "AutoCoverToolStripMenuItem"
        Me.AutoCoverToolStripMenuItem.Size = New System.Drawing.Size(76, 20)
        Me.AutoCoverToolStripMenuItem.Text = "AutoCover"
        '
        'CoverAndMetadataToolStripMenuItem
        '
        Me.CoverAndMetadataToolStripMenuItem.Name = "CoverAndMetadataToolStripMenuItem"
        Me.CoverAndMetadataToolStripMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.CoverAndMetadataToolStripMenuItem.Text = "Covers and Metadata"
        '
        'CoverOnlyToolStripMenuItem
        '
        Me.CoverOnlyToolStripMenuItem.Name = "CoverOnlyToolStripMenuItem"
        Me.CoverOnlyToolStripMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.CoverOnlyToolStripMenuItem.Text = "Covers Only"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.BackColor = System.Drawing.Color.White
        Me.ToolStripMenuItem2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripMenuItem2.Enabled = False
        Me.ToolStripMenuItem2.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ToolStripMenuItem2.ForeColor = System.Drawing.Color.Black
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(46, 20)
        Me.ToolStripMenuItem2.Text = " Save"
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Size = New System.Drawing.Size(12, 20)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(41, 20)
        Me.ToolStripMenuItem1.Text = "Skin"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripMenuItem4.ForeColor = System.Drawing.Color.Black
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(22, 20)
        Me.ToolStripMenuItem4.Text = " "
        '
        'RegisterToolStripMenuItem
        '
        Me.RegisterToolStripMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.RegisterToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SupportToolStripMenuItem, Me.RegisterToolStripMenuItem1, Me.AboutToolStripMenuItem})
        Me.RegisterToolStripMenuItem.ForeColor = System.Drawing.Color.Black
        Me.RegisterToolStripMenuItem.Name = "RegisterToolStripMenuItem"
        Me.RegisterToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.RegisterToolStripMenuItem.Text = "Help"
        '
        'SupportToolStripMenuItem
        '
        Me.SupportToolStripMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.SupportToolStripMenuItem.Name = "SupportToolStripMenuItem"
        Me.SupportToolStripMenuItem.Size = New System.Drawing.Size(116, 22)
        Me.SupportToolStripMenuItem.Text = "Support"
        '
        'RegisterToolStripMenuItem1
        '
        Me.RegisterToolStripMenuItem1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.RegisterToolStripMenuItem1.Name = "RegisterToolStripMenuItem1"
        Me.RegisterToolStripMenuItem1.Size = New System.Drawing.Size(116, 22)
        Me.RegisterToolStripMenuItem1.Text = "Register"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(116, 22)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.ForeColor = System.Drawing.Color.Black
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(22, 20)
        Me.ToolStripMenuItem5.Text = " "
        '
        'BackgroundWorker2
        '
        Me.BackgroundWorker2.WorkerReportsProgress = True
        Me.BackgroundWorker2.WorkerSupportsCancellation = True
        '
        'PTimer
        '
        Me.PTimer.Interval = 1000
        '
        'Tborder
        '
        Me.Tborder.Enabled = True
        Me.Tborder.Interval = 50
        '
        'TabControler
        '
        Me.TabControler.AllowDrop = True
        Me.TabControler.Controls.Add(Me.TabCover)
        Me.TabControler.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControler.Location = New System.Drawing.Point(0, 24)
        Me.TabControler.Name = "TabControler"
        Me.TabControler.SelectedIndex = 0
        Me.TabControler.Size = New System.Drawing.Size(1276, 726)
        Me.TabControler.TabIndex = 6
        '
        'TabCover
        '
        Me.TabCover.BackColor = System.Drawing.Color.White
        Me.TabCover.Controls.Add(Me.SC)
        Me.TabCover.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabCover.Location = New System.Drawing.Point(4, 22)
        Me.TabCover.Name = "TabCover"
        Me.TabCover.Padding = New System.Windows.Forms.Padding(3)
        Me.TabCover.Size = New System.Drawing.Size(1268, 700)
        Me.TabCover.TabIndex = 0
        Me.TabCover.UseVisualStyleBackColor = True
        '
        'SC
        '
        Me.SC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SC.Location = New System.Drawing.Point(3, 3)
        Me.SC.Name = "SC"
        '
        'SC.Panel1
        '
        Me.SC.Panel1.AllowDrop = True
        Me.SC.Panel1.AutoScroll = True
        Me.SC.Panel1.BackColor = System.Drawing.Color.White
        Me.SC.Panel1.Controls.Add(Me.FL)
        '
        'SC.Panel2
        '
        Me.SC.Panel2.BackColor = System.Drawing.Color.White
        Me.SC.Panel2.Controls.Add(Me.artwork)
        Me.SC.Panel2.Controls.Add(Me.SplitContainer1)
        Me.SC.Panel2.Tag = " "
        Me.SC.Size = New System.Drawing.Size(1262, 694)
        Me.SC.SplitterDistance = 144
        Me.SC.SplitterWidth = 1
        Me.SC.TabIndex = 1
        '
        'FL
        '
        Me.FL.AllowDrop = True
        Me.FL.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FL.AutoScroll = True
        Me.FL.BackColor = System.Drawing.Color.White
        Me.FL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FL.ContextMenuStrip = Me.refresh
        Me.FL.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.FL.Location = New System.Drawing.Point(0, 3)
        Me.FL.Name = "FL"
        Me.FL.Size = New System.Drawing.Size(145, 692)
        Me.FL.TabIndex = 0
        Me.FL.WrapContents = False
        '
        'artwork
        '
        Me.artwork.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.artwork.AutoScroll = True
        Me.artwork.BackColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(243, Byte), Integer))
        Me.artwork.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.artwork.ForeColor = System.Drawing.Color.White
        Me.artwork.Location = New System.Drawing.Point(6, 473)
        Me.artwork.Name = "artwork"
        Me.artwork.Size = New System.Drawing.Size(1102, 221)
        Me.artwork.TabIndex = 6
        Me.artwork.WrapContents = False
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer1.Location = New System.Drawing.Point(5, 3)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.BackColor = System.Drawing.Color.White
        Me.SplitContainer1.Panel2.Controls.Add(Me.markedon1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.GBINFO)
        Me.SplitContainer1.Panel2.Controls.Add(Me.foundmov)
        Me.SplitContainer1.Size = New System.Drawing.Size(1103, 469)
        Me.SplitContainer1.SplitterDistance = 540
        Me.SplitContainer1.SplitterWidth = 5
        Me.SplitContainer1.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.dvdart)
        Me.GroupBox1.Controls.Add(Me.txtsearch)
        Me.GroupBox1.Controls.Add(Me.search2)
        Me.GroupBox1.Controls.Add(Me.search1)
        Me.GroupBox1.Controls.Add(Me.Movieart)
        Me.GroupBox1.Controls.Add(Me.Albumart)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox1.ForeColor = System.Drawing.Color.Black
        Me.GroupBox1.Location = New System.Drawing.Point(0, 378)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(538, 89)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Media Type && Search"
        '
        'Button1
        '
        Me.Button1.ForeColor = System.Drawing.Color.Black
        Me.Button1.Location = New System.Drawing.Point(437, 53)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 6
        Me.Button1.Text = "Search"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'dvdart
        '
        Me.dvdart.AutoSize = True
        Me.dvdart.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.dvdart.ForeColor = System.Drawing.Color.Black
        Me.dvdart.Location = New System.Drawing.Point(129, 19)
        Me.dvdart.Name = "dvdart"
        Me.dvdart.Size = New System.Drawing.Size(84, 17)
        Me.dvdart.TabIndex = 2
        Me.dvdart.Text = "DVD Covers"
        Me.dvdart.UseVisualStyleBackColor = False
        '
        'txtsearch
        '
        Me.txtsearch.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.txtsearch.ForeColor = System.Drawing.Color.Black
        Me.txtsearch.Location = New System.Drawing.Point(235, 55)
        Me.txtsearch.Name = "txtsearch"
        Me.txtsearch.Size = New System.Drawing.Size(196, 20)
        Me.txtsearch.TabIndex = 5
        '
        'search2
        '
        Me.search2.AutoSize = True
        Me.search2.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.search2.ForeColor = System.Drawing.Color.Black
        Me.search2.Location = New System.Drawing.Point(129, 55)
        Me.search2.Name = "search2"
        Me.search2.Size = New System.Drawing.Size(99, 17)
        Me.search2.TabIndex = 4
        Me.search2.Text = "Search by entry"
        Me.search2.UseVisualStyleBackColor = False
        '
        'search1
        '
        Me.search1.AutoSize = True
        Me.search1.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.search1.Checked = True
        Me.search1.ForeColor = System.Drawing.Color.Black
        Me.search1.Location = New System.Drawing.Point(8, 55)
        Me.search1.Name = "search1"
        Me.search1.Size = New System.Drawing.Size(115, 17)
        Me.search1.TabIndex = 3
        Me.search1.TabStop = True
        Me.search1.Text = "Search by filename"
        Me.search1.UseVisualStyleBackColor = False
        '
        'Movieart
        '
        Me.Movieart.AutoSize = True
        Me.Movieart.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Movieart.Checked = True
        Me.Movieart.ForeColor = System.Drawing.Color.Black
        Me.Movieart.Location = New System.Drawing.Point(8, 19)
        Me.Movieart.Name = "Movieart"
        Me.Movieart.Size = New System.Drawing.Size(92, 17)
        Me.Movieart.TabIndex = 0
        Me.Movieart.TabStop = True
        Me.Movieart.Text = "Movie Posters"
        Me.Movieart.UseVisualStyleBackColor = False
        '
        'Albumart
        '
        Me.Albumart.AutoSize = True
        Me.Albumart.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Albumart.ForeColor = System.Drawing.Color.Black
        Me.Albumart.Location = New System.Drawing.Point(235, 19)
        Me.Albumart.Name = "Albumart"
        Me.Albumart.Size = New System.Drawing.Size(90, 17)
        Me.Albumart.TabIndex = 1
        Me.Albumart.Text = "Album Covers"
        Me.Albumart.UseVisualStyleBackColor = False
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer2.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainer2.Location = New System.Drawing.Point(0, -3)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.AutoScroll = True
        Me.SplitContainer2.Panel1.BackColor = System.Drawing.Color.Black
        Me.SplitContainer2.Panel1.Controls.Add(Me.wb1)
        Me.SplitContainer2.Panel1.Controls.Add(Me.GBVIDEO)
        Me.SplitContainer2.Panel1.Controls.Add(Me.livestatus)
        Me.SplitContainer2.Panel1.Controls.Add(Me.thumb_pic)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.BackColor = System.Drawing.Color.White
        Me.SplitContainer2.Panel2Collapsed = True
        Me.SplitContainer2.Size = New System.Drawing.Size(538, 378)
        Me.SplitContainer2.SplitterDistance = 110
        Me.SplitContainer2.SplitterWidth = 5
        Me.SplitContainer2.TabIndex = 1
        '
        'wb1
        '
        Me.wb1.Location = New System.Drawing.Point(331, 239)
        Me.wb1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wb1.Name = "wb1"
        Me.wb1.Size = New System.Drawing.Size(166, 110)
        Me.wb1.TabIndex = 2
        Me.wb1.Visible = False
        '
        'GBVIDEO
        '
        Me.GBVIDEO.Controls.Add(Me.BTN_MARK2)
        Me.GBVIDEO.Controls.Add(Me.M_EpisodeNum)
        Me.GBVIDEO.Controls.Add(Me.M_SeasonNum)
        Me.GBVIDEO.Controls.Add(Me.M_Description)
        Me.GBVIDEO.Controls.Add(Me.M_EpisodeID)
        Me.GBVIDEO.Controls.Add(Me.M_Show)
        Me.GBVIDEO.Controls.Add(Me.Label16)
        Me.GBVIDEO.Controls.Add(Me.Label15)
        Me.GBVIDEO.Controls.Add(Me.Label14)
        Me.GBVIDEO.Controls.Add(Me.Label13)
        Me.GBVIDEO.Controls.Add(Me.Label12)
        Me.GBVIDEO.Location = New System.Drawing.Point(22, 239)
        Me.GBVIDEO.Name = "GBVIDEO"
        Me.GBVIDEO.Size = New System.Drawing.Size(472, 242)
        Me.GBVIDEO.TabIndex = 31
        Me.GBVIDEO.TabStop = False
        Me.GBVIDEO.Visible = False
        '
        'BTN_MARK2
        '
        Me.BTN_MARK2.Location = New System.Drawing.Point(384, 211)
        Me.BTN_MARK2.Name = "BTN_MARK2"
        Me.BTN_MARK2.Size = New System.Drawing.Size(75, 23)
        Me.BTN_MARK2.TabIndex = 40
        Me.BTN_MARK2.Text = "Mark"
        Me.BTN_MARK2.UseVisualStyleBackColor = True
        '
        'M_EpisodeNum
        '
        Me.M_EpisodeNum.Location = New System.Drawing.Point(382, 45)
        Me.M_EpisodeNum.Name = "M_EpisodeNum"
        Me.M_EpisodeNum.Size = New System.Drawing.Size(77, 20)
        Me.M_EpisodeNum.TabIndex = 39
        '
        'M_SeasonNum
        '
        Me.M_SeasonNum.Location = New System.Drawing.Point(382, 13)
        Me.M_SeasonNum.Name = "M_SeasonNum"
        Me.M_SeasonNum.Size = New System.Drawing.Size(77, 20)
        Me.M_SeasonNum.TabIndex = 38
        '
        'M_Description
        '
        Me.M_Description.Location = New System.Drawing.Point(79, 80)
        Me.M_Description.Multiline = True
        Me.M_Description.Name = "M_Description"
        Me.M_Description.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.M_Description.Size = New System.Drawing.Size(380, 123)
        Me.M_Description.TabIndex = 37
        '
        'M_EpisodeID
        '
        Me.M_EpisodeID.Location = New System.Drawing.Point(79, 45)
        Me.M_EpisodeID.Name = "M_EpisodeID"
        Me.M_EpisodeID.Size = New System.Drawing.Size(194, 20)
        Me.M_EpisodeID.TabIndex = 36
        '
        'M_Show
        '
        Me.M_Show.Location = New System.Drawing.Point(79, 13)
        Me.M_Show.Name = "M_Show"
        Me.M_Show.Size = New System.Drawing.Size(194, 20)
        Me.M_Show.TabIndex = 35
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(8, 83)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(60, 13)
        Me.Label16.TabIndex = 34
        Me.Label16.Text = "Description"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(290, 48)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(85, 13)
        Me.Label15.TabIndex = 33
        Me.Label15.Text = "Episode Number"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(8, 48)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(59, 13)
        Me.Label14.TabIndex = 32
        Me.Label14.Text = "Episode ID"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(290, 16)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(83, 13)
        Me.Label13.TabIndex = 31
        Me.Label13.Text = "Season Number"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(8, 16)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(34, 13)
        Me.Label12.TabIndex = 30
        Me.Label12.Text = "Show"
        '
        'livestatus
        '
        Me.livestatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.livestatus.BackColor = System.Drawing.Color.White
        Me.livestatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.livestatus.Controls.Add(Me.plswait)
        Me.livestatus.Controls.Add(Me.lblpercent)
        Me.livestatus.Controls.Add(Me.ProgressBar)
        Me.livestatus.Controls.Add(Me.Label21)
        Me.livestatus.Controls.Add(Me.btncancel)
        Me.livestatus.Controls.Add(Me.upnext)
        Me.livestatus.Controls.Add(Me.Label22)
        Me.livestatus.Controls.Add(Me.currentpic)
        Me.livestatus.Controls.Add(Me.wartwork)
        Me.livestatus.Controls.Add(Me.Label23)
        Me.livestatus.Controls.Add(Me.wmetadata)
        Me.livestatus.Controls.Add(Me.Label20)
        Me.livestatus.Controls.Add(Me.mfilename)
        Me.livestatus.Controls.Add(Me.filenamemedia)
        Me.livestatus.Controls.Add(Me.countdown)
        Me.livestatus.Controls.Add(Me.Label17)
        Me.livestatus.ForeColor = System.Drawing.Color.Black
        Me.livestatus.Location = New System.Drawing.Point(2, 4)
        Me.livestatus.Name = "livestatus"
        Me.livestatus.Size = New System.Drawing.Size(393, 216)
        Me.livestatus.TabIndex = 1
        Me.livestatus.Visible = False
        '
        'plswait
        '
        Me.plswait.AutoSize = True
        Me.plswait.Location = New System.Drawing.Point(19, 196)
        Me.plswait.Name = "plswait"
        Me.plswait.Size = New System.Drawing.Size(122, 13)
        Me.plswait.TabIndex = 15
        Me.plswait.Text = "Processing...Please wait"
        Me.plswait.Visible = False
        '
        'lblpercent
        '
        Me.lblpercent.AutoSize = True
        Me.lblpercent.Location = New System.Drawing.Point(174, 177)
        Me.lblpercent.Name = "lblpercent"
        Me.lblpercent.Size = New System.Drawing.Size(0, 13)
        Me.lblpercent.TabIndex = 14
        '
        'ProgressBar
        '
        Me.ProgressBar.Location = New System.Drawing.Point(19, 175)
        Me.ProgressBar.Maximum = 0
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(148, 15)
        Me.ProgressBar.Step = 1
        Me.ProgressBar.TabIndex = 13
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.Red
        Me.Label21.Location = New System.Drawing.Point(226, 193)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(130, 13)
        Me.Label21.TabIndex = 12
        Me.Label21.Text = "Preparing to cancel..."
        Me.Label21.Visible = False
        '
        'btncancel
        '
        Me.btncancel.Location = New System.Drawing.Point(229, 167)
        Me.btncancel.Name = "btncancel"
        Me.btncancel.Size = New System.Drawing.Size(129, 23)
        Me.btncancel.TabIndex = 11
        Me.btncancel.Text = "Cancel"
        Me.btncancel.UseVisualStyleBackColor = True
        '
        'upnext
        '
        Me.upnext.AutoSize = True
        Me.upnext.Location = New System.Drawing.Point(70, 151)
        Me.upnext.Name = "upnext"
        Me.upnext.Size = New System.Drawing.Size(0, 13)
        Me.upnext.TabIndex = 10
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(16, 151)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(55, 13)
        Me.Label22.TabIndex = 9
        Me.Label22.Text = "Next Up : "
        '
        'currentpic
        '
        Me.currentpic.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.currentpic.ImageLocation = ""
        Me.currentpic.Location = New System.Drawing.Point(229, 33)
        Me.currentpic.Name = "currentpic"
        Me.currentpic.Size = New System.Drawing.Size(129, 114)
        Me.currentpic.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.currentpic.TabIndex = 8
        Me.currentpic.TabStop = False
        '
        'wartwork
        '
        Me.wartwork.AutoSize = True
        Me.wartwork.Location = New System.Drawing.Point(111, 117)
        Me.wartwork.Name = "wartwork"
        Me.wartwork.Size = New System.Drawing.Size(0, 13)
        Me.wartwork.TabIndex = 7
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(16, 117)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(91, 13)
        Me.Label23.TabIndex = 6
        Me.Label23.Text = "Writting Artwork : "
        '
        'wmetadata
        '
        Me.wmetadata.AutoSize = True
        Me.wmetadata.Location = New System.Drawing.Point(111, 82)
        Me.wmetadata.Name = "wmetadata"
        Me.wmetadata.Size = New System.Drawing.Size(0, 13)
        Me.wmetadata.TabIndex = 5
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(16, 82)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(100, 13)
        Me.Label20.TabIndex = 4
        Me.Label20.Text = "Writting Metadata : "
        '
        'mfilename
        '
        Me.mfilename.AutoSize = True
        Me.mfilename.Location = New System.Drawing.Point(70, 15)
        Me.mfilename.Name = "mfilename"
        Me.mfilename.Size = New System.Drawing.Size(0, 13)
        Me.mfilename.TabIndex = 3
        '
        'filenamemedia
        '
        Me.filenamemedia.AutoSize = True
        Me.filenamemedia.Location = New System.Drawing.Point(16, 15)
        Me.filenamemedia.Name = "filenamemedia"
        Me.filenamemedia.Size = New System.Drawing.Size(58, 13)
        Me.filenamemedia.TabIndex = 2
        Me.filenamemedia.Text = "Filename : "
        '
        'countdown
        '
        Me.countdown.AutoSize = True
        Me.countdown.Location = New System.Drawing.Point(134, 47)
        Me.countdown.Name = "countdown"
        Me.countdown.Size = New System.Drawing.Size(0, 13)
        Me.countdown.TabIndex = 1
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(16, 47)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(122, 13)
        Me.Label17.TabIndex = 0
        Me.Label17.Text = "Currently working on file "
        '
        'thumb_pic
        '
        Me.thumb_pic.BackColor = System.Drawing.Color.White
        Me.thumb_pic.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.thumb_pic.Dock = System.Windows.Forms.DockStyle.Fill
        Me.thumb_pic.Location = New System.Drawing.Point(0, 0)
        Me.thumb_pic.Name = "thumb_pic"
        Me.thumb_pic.Size = New System.Drawing.Size(521, 481)
        Me.thumb_pic.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.thumb_pic.TabIndex = 0
        Me.thumb_pic.TabStop = False
        '
        'markedon1
        '
        Me.markedon1.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.markedon1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.markedon1.Location = New System.Drawing.Point(474, 18)
        Me.markedon1.Name = "markedon1"
        Me.markedon1.Size = New System.Drawing.Size(30, 16)
        Me.markedon1.TabIndex = 31
        Me.markedon1.Text = "Edit"
        Me.markedon1.Visible = False
        '
        'GBINFO
        '
        Me.GBINFO.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GBINFO.Controls.Add(Me.BTN_MARK1)
        Me.GBINFO.Controls.Add(Me.reviews)
        Me.GBINFO.Controls.Add(Me.namelookup)
        Me.GBINFO.Controls.Add(Me.Label9)
        Me.GBINFO.Controls.Add(Me.M_Genre)
        Me.GBINFO.Controls.Add(Me.Label19)
        Me.GBINFO.Controls.Add(Me.M_BPM)
        Me.GBINFO.Controls.Add(Me.M_Disk1)
        Me.GBINFO.Controls.Add(Me.M_Track1)
        Me.GBINFO.Controls.Add(Me.M_Year)
        Me.GBINFO.Controls.Add(Me.M_Comments)
        Me.GBINFO.Controls.Add(Me.M_Composer)
        Me.GBINFO.Controls.Add(Me.M_Grouping)
        Me.GBINFO.Controls.Add(Me.M_Album)
        Me.GBINFO.Controls.Add(Me.M_Album_Artist)
        Me.GBINFO.Controls.Add(Me.M_Artist)
        Me.GBINFO.Controls.Add(Me.M_Name)
        Me.GBINFO.Controls.Add(Me.Label11)
        Me.GBINFO.Controls.Add(Me.Label10)
        Me.GBINFO.Controls.Add(Me.Label8)
        Me.GBINFO.Controls.Add(Me.Label7)
        Me.GBINFO.Controls.Add(Me.Label6)
        Me.GBINFO.Controls.Add(Me.Label5)
        Me.GBINFO.Controls.Add(Me.Label4)
        Me.GBINFO.Controls.Add(Me.Label3)
        Me.GBINFO.Controls.Add(Me.Label2)
        Me.GBINFO.Controls.Add(Me.Label1)
        Me.GBINFO.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GBINFO.Location = New System.Drawing.Point(5, 3)
        Me.GBINFO.Name = "GBINFO"
        Me.GBINFO.Size = New System.Drawing.Size(463, 368)
        Me.GBINFO.TabIndex = 30
        Me.GBINFO.TabStop = False
        '
        'BTN_MARK1
        '
        Me.BTN_MARK1.Location = New System.Drawing.Point(25, 341)
        Me.BTN_MARK1.Name = "BTN_MARK1"
        Me.BTN_MARK1.Size = New System.Drawing.Size(75, 23)
        Me.BTN_MARK1.TabIndex = 64
        Me.BTN_MARK1.Text = "Save to File"
        Me.BTN_MARK1.UseVisualStyleBackColor = True
        '
        'reviews
        '
        Me.reviews.Enabled = False
        Me.reviews.Location = New System.Drawing.Point(334, 10)
        Me.reviews.Name = "reviews"
        Me.reviews.Size = New System.Drawing.Size(75, 23)
        Me.reviews.TabIndex = 65
        Me.reviews.Text = "Reviews"
        Me.reviews.UseVisualStyleBackColor = True
        '
        'namelookup
        '
        Me.namelookup.Location = New System.Drawing.Point(270, 12)
        Me.namelookup.Name = "namelookup"
        Me.namelookup.Size = New System.Drawing.Size(49, 23)
        Me.namelookup.TabIndex = 64
        Me.namelookup.Text = "Search"
        Me.namelookup.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(293, 74)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(35, 13)
        Me.Label9.TabIndex = 37
        Me.Label9.Text = "Track"
        '
        'M_Genre
        '
        Me.M_Genre.Location = New System.Drawing.Point(95, 125)
        Me.M_Genre.Name = "M_Genre"
        Me.M_Genre.Size = New System.Drawing.Size(174, 20)
        Me.M_Genre.TabIndex = 58
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(22, 132)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(36, 13)
        Me.Label19.TabIndex = 55
        Me.Label19.Text = "Genre"
        '
        'M_BPM
        '
        Me.M_BPM.Location = New System.Drawing.Point(335, 165)
        Me.M_BPM.Name = "M_BPM"
        Me.M_BPM.Size = New System.Drawing.Size(76, 20)
        Me.M_BPM.TabIndex = 54
        Me.M_BPM.Visible = False
        '
        'M_Disk1
        '
        Me.M_Disk1.Location = New System.Drawing.Point(335, 141)
        Me.M_Disk1.Name = "M_Disk1"
        Me.M_Disk1.Size = New System.Drawing.Size(76, 20)
        Me.M_Disk1.TabIndex = 50
        Me.M_Disk1.Visible = False
        '
        'M_Track1
        '
        Me.M_Track1.Location = New System.Drawing.Point(334, 71)
        Me.M_Track1.Name = "M_Track1"
        Me.M_Track1.Size = New System.Drawing.Size(76, 20)
        Me.M_Track1.TabIndex = 48
        '
        'M_Year
        '
        Me.M_Year.Location = New System.Drawing.Point(334, 41)
        Me.M_Year.Name = "M_Year"
        Me.M_Year.Size = New System.Drawing.Size(76, 20)
        Me.M_Year.TabIndex = 47
        '
        'M_Comments
        '
        Me.M_Comments.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.M_Comments.Location = New System.Drawing.Point(25, 184)
        Me.M_Comments.Multiline = True
        Me.M_Comments.Name = "M_Comments"
        Me.M_Comments.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.M_Comments.Size = New System.Drawing.Size(384, 153)
        Me.M_Comments.TabIndex = 46
        '
        'M_Composer
        '
        Me.M_Composer.Location = New System.Drawing.Point(295, 167)
        Me.M_Composer.Name = "M_Composer"
        Me.M_Composer.Size = New System.Drawing.Size(174, 20)
        Me.M_Composer.TabIndex = 45
        Me.M_Composer.Visible = False
        '
        'M_Grouping
        '
        Me.M_Grouping.Location = New System.Drawing.Point(275, 132)
        Me.M_Grouping.Name = "M_Grouping"
        Me.M_Grouping.Size = New System.Drawing.Size(174, 20)
        Me.M_Grouping.TabIndex = 44
        Me.M_Grouping.Visible = False
        '
        'M_Album
        '
        Me.M_Album.Location = New System.Drawing.Point(95, 97)
        Me.M_Album.Name = "M_Album"
        Me.M_Album.Size = New System.Drawing.Size(174, 20)
        Me.M_Album.TabIndex = 43
        '
        'M_Album_Artist
        '
        Me.M_Album_Artist.Location = New System.Drawing.Point(95, 71)
        Me.M_Album_Artist.Name = "M_Album_Artist"
        Me.M_Album_Artist.Size = New System.Drawing.Size(174, 20)
        Me.M_Album_Artist.TabIndex = 42
        '
        'M_Artist
        '
        Me.M_Artist.Location = New System.Drawing.Point(95, 42)
        Me.M_Artist.Name = "M_Artist"
        Me.M_Artist.Size = New System.Drawing.Size(174, 20)
        Me.M_Artist.TabIndex = 41
        '
        'M_Name
        '
        Me.M_Name.Location = New System.Drawing.Point(95, 12)
        Me.M_Name.Name = "M_Name"
        Me.M_Name.Size = New System.Drawing.Size(174, 20)
        Me.M_Name.TabIndex = 40
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(299, 172)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(30, 13)
        Me.Label11.TabIndex = 39
        Me.Label11.Text = "BPM"
        Me.Label11.Visible = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(293, 144)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(28, 13)
        Me.Label10.TabIndex = 38
        Me.Label10.Text = "Disk"
        Me.Label10.Visible = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(293, 45)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(29, 13)
        Me.Label8.TabIndex = 36
        Me.Label8.Text = "Year"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(24, 165)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(60, 13)
        Me.Label7.TabIndex = 35
        Me.Label7.Text = "Description"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(332, 167)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(54, 13)
        Me.Label6.TabIndex = 34
        Me.Label6.Text = "Composer"
        Me.Label6.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(22, 104)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(36, 13)
        Me.Label5.TabIndex = 33
        Me.Label5.Text = "Album"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(22, 74)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(62, 13)
        Me.Label4.TabIndex = 32
        Me.Label4.Text = "Album Artist"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(92, 132)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(50, 13)
        Me.Label3.TabIndex = 31
        Me.Label3.Text = "Grouping"
        Me.Label3.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(22, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(44, 13)
        Me.Label2.TabIndex = 30
        Me.Label2.Text = "Director"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(22, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "Name"
        '
        'foundmov
        '
        Me.foundmov.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.foundmov.AutoScroll = True
        Me.foundmov.BackColor = System.Drawing.Color.White
        Me.foundmov.Location = New System.Drawing.Point(14, 377)
        Me.foundmov.Name = "foundmov"
        Me.foundmov.Size = New System.Drawing.Size(532, 86)
        Me.foundmov.TabIndex = 63
        '
        'PlayersCMS
        '
        Me.PlayersCMS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PlayersToolStripMenuItem})
        Me.PlayersCMS.Name = "PlayersCMS"
        Me.PlayersCMS.Size = New System.Drawing.Size(112, 26)
        '
        'PlayersToolStripMenuItem
        '
        Me.PlayersToolStripMenuItem.Name = "PlayersToolStripMenuItem"
        Me.PlayersToolStripMenuItem.Size = New System.Drawing.Size(111, 22)
        Me.PlayersToolStripMenuItem.Text = "Players"
        '
        'CMSClear
        '
        Me.CMSClear.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MNUCLEAR, Me.PlaySourceFileToolStripMenuItem1})
        Me.CMSClear.Name = "CMSClear"
        Me.CMSClear.ShowImageMargin = False
        Me.CMSClear.Size = New System.Drawing.Size(132, 48)
        '
        'MNUCLEAR
        '
        Me.MNUCLEAR.Name = "MNUCLEAR"
        Me.MNUCLEAR.Size = New System.Drawing.Size(131, 22)
        Me.MNUCLEAR.Text = "Clear"
        '
        'PlaySourceFileToolStripMenuItem1
        '
        Me.PlaySourceFileToolStripMenuItem1.Name = "PlaySourceFileToolStripMenuItem1"
        Me.PlaySourceFileToolStripMenuItem1.Size = New System.Drawing.Size(131, 22)
        Me.PlaySourceFileToolStripMenuItem1.Text = "Play Source File"
        '
        'CMSSearch
        '
        Me.CMSSearch.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem10, Me.ToolStripSeparator3, Me.ToolStripMenuItem6, Me.ToolStripSeparator4, Me.ToolStripMenuItem8, Me.ToolStripSeparator6, Me.ToolStripMenuItem9, Me.ToolStripSeparator5, Me.ToolStripMenuItem11, Me.ToolStripSeparator7, Me.ToolStripMenuItem7})
        Me.CMSSearch.Name = "CMSSearch"
        Me.CMSSearch.ShowImageMargin = False
        Me.CMSSearch.Size = New System.Drawing.Size(184, 166)
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(183, 22)
        Me.ToolStripMenuItem10.Text = "Show Checkboxes Only"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(180, 6)
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(183, 22)
        Me.ToolStripMenuItem6.Text = "Select All"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(180, 6)
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewSetToolStripMenuItem, Me.AppendSetToolStripMenuItem})
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(183, 22)
        Me.ToolStripMenuItem8.Text = "Copy Selected to Cover"
        '
        'NewSetToolStripMenuItem
        '
        Me.NewSetToolStripMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.NewSetToolStripMenuItem.Name = "NewSetToolStripMenuItem"
        Me.NewSetToolStripMenuItem.Size = New System.Drawing.Size(137, 22)
        Me.NewSetToolStripMenuItem.Text = "New List"
        '
        'AppendSetToolStripMenuItem
        '
        Me.AppendSetToolStripMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.AppendSetToolStripMenuItem.Name = "AppendSetToolStripMenuItem"
        Me.AppendSetToolStripMenuItem.Size = New System.Drawing.Size(137, 22)
        Me.AppendSetToolStripMenuItem.Text = "Append List"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(180, 6)
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewSetToolStripMenuItem1, Me.AppendSetToolStripMenuItem1})
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(183, 22)
        Me.ToolStripMenuItem9.Text = "Copy Selected to Convert"
        '
        'NewSetToolStripMenuItem1
        '
        Me.NewSetToolStripMenuItem1.Name = "NewSetToolStripMenuItem1"
        Me.NewSetToolStripMenuItem1.Size = New System.Drawing.Size(137, 22)
        Me.NewSetToolStripMenuItem1.Text = "New List"
        '
        'AppendSetToolStripMenuItem1
        '
        Me.AppendSetToolStripMenuItem1.Name = "AppendSetToolStripMenuItem1"
        Me.AppendSetToolStripMenuItem1.Size = New System.Drawing.Size(137, 22)
        Me.AppendSetToolStripMenuItem1.Text = "Append List"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(180, 6)
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(183, 22)
        Me.ToolStripMenuItem11.Text = "Remove Selected Files"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(180, 6)
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(183, 22)
        Me.ToolStripMenuItem7.Text = "Remove Checkboxes"
        '
        'ConvertMenu
        '
        Me.ConvertMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopySelectedToCoverToolStripMenuItem})
        Me.ConvertMenu.Name = "ConvertMenu"
        Me.ConvertMenu.ShowImageMargin = False
        Me.ConvertMenu.Size = New System.Drawing.Size(173, 26)
        '
        'CopySelectedToCoverToolStripMenuItem
        '
        Me.CopySelectedToCoverToolStripMenuItem.Name = "CopySelectedToCoverToolStripMenuItem"
        Me.CopySelectedToCoverToolStripMenuItem.Size = New System.Drawing.Size(172, 22)
        Me.CopySelectedToCoverToolStripMenuItem.Text = "Copy Selected to Cover"
        '
        'BackgroundWorker3
        '
        Me.BackgroundWorker3.WorkerReportsProgress = True
        Me.BackgroundWorker3.WorkerSupportsCancellation = True
        '
        'readoutput
        '
        Me.readoutput.Interval = 50
        '
        'BackgroundWorker4
        '
        Me.BackgroundWorker4.WorkerReportsProgress = True
        Me.BackgroundWorker4.WorkerSupportsCancellation = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1276, 750)
        Me.Controls.Add(Me.TabControler)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Smart Cover Art"
        Me.refresh.ResumeLayout(False)
        Me.save2.ResumeLayout(False)
        Me.editmedia.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.TabControler.ResumeLayout(False)
        Me.TabCover.ResumeLayout(False)
        Me.SC.Panel1.ResumeLayout(False)
        Me.SC.Panel2.ResumeLayout(False)
        Me.SC.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.PerformLayout()
        Me.SplitContainer2.ResumeLayout(False)
        Me.GBVIDEO.ResumeLayout(False)
        Me.GBVIDEO.PerformLayout()
        Me.livestatus.ResumeLayout(False)
        Me.livestatus.PerformLayout()
        CType(Me.currentpic, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.thumb_pic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GBINFO.ResumeLayout(False)
        Me.GBINFO.PerformLayout()
        Me.PlayersCMS.ResumeLayout(False)
        Me.CMSClear.ResumeLayout(False)
        Me.CMSSearch.ResumeLayout(False)
        Me.ConvertMenu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
