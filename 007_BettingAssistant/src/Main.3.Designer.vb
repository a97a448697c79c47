Partial Class Main
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TabControl1 = New Betting_Assistant.MarketsTabControl()
        Me.LastAction = New System.Windows.Forms.StatusBar()
        Me.StatusBarPanel8 = New System.Windows.Forms.StatusBarPanel()
        Me.MenuPanel = New System.Windows.Forms.Panel()
        Me.statBar = New Betting_Assistant.MyStatusBar()
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel()
        Me.StatusBarPanel6 = New System.Windows.Forms.StatusBarPanel()
        Me.StatusBarPanel3 = New System.Windows.Forms.StatusBarPanel()
        Me.StatusBarPanel2 = New System.Windows.Forms.StatusBarPanel()
        Me.StatusBarPanel4 = New System.Windows.Forms.StatusBarPanel()
        Me.StatusBarPanel5 = New System.Windows.Forms.StatusBarPanel()
        Me.StatusBarPanel7 = New System.Windows.Forms.StatusBarPanel()
        Me.ReqCounterPanel = New System.Windows.Forms.StatusBarPanel()
        Me.TransCounterPanel = New System.Windows.Forms.StatusBarPanel()
        Me.PriceStreamingStatusBarPanel = New System.Windows.Forms.StatusBarPanel()
        Me.OrderStreamingStatusBarPanel = New System.Windows.Forms.StatusBarPanel()
        Me.SoundNotificationsStatusBarPanel = New System.Windows.Forms.StatusBarPanel()
        Me.MainMenu2 = New System.Windows.Forms.MenuStrip()
        Me.MenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem61 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem114 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem62 = New System.Windows.Forms.ToolStripMenuItem()
        Me.displayBettingOptionsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.displayBetsManagerMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem40 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem41 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem42 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem58 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem60 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem66 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ThrottleRequestsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem67 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem71 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem80 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem83 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem106 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem84 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem89 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem123 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem139 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.showPlaceMarketMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem13 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem152 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem130 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem19 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem46 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem20 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem45 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem23 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem115 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem116 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem117 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem64 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem65 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem131 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem21 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem22 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem82 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem118 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem119 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem120 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem121 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem122 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem132 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem24 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem26 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem133 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem92 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem93 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem134 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem107 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem108 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem135 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem112 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem113 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem162 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem163 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem164 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem158 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem159 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem160 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem136 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem153 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem25 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem56 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem91 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem105 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem17 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem103 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem18 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem154 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem77 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem137 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem155 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem79 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem143 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem87 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem125 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem126 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem129 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem144 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem145 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem146 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem156 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem111 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem86 = New System.Windows.Forms.ToolStripMenuItem()
        Me.HistoricalDataMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem128 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem15 = New System.Windows.Forms.ToolStripMenuItem()
        Me.autoSelectMarketMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem29 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem59 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem30 = New System.Windows.Forms.ToolStripMenuItem()
        Me.hideSelecMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem51 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem148 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem149 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem52 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem150 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem101 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem100 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem53 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem94 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem95 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem96 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem97 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem98 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CustomSoccerCouponMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem104 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem151 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem88 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem102 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem140 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem141 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem142 = New System.Windows.Forms.ToolStripMenuItem()
        Me.FilterCouponMarketsByTime = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem85 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CouponMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem99 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem127 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TurftraxMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem167 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem69 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem110 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem168 = New System.Windows.Forms.ToolStripMenuItem()
        Me.refreshBetsLogMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem124 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TennisScoresMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem57 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem157 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem161 = New System.Windows.Forms.ToolStripMenuItem()
        Me.HistoricalChartsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem49 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem138 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem50 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem68 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem72 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MirrorBetsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem76 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem81 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem165 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem166 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.excelLinkMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem78 = New System.Windows.Forms.ToolStripMenuItem()
        Me.excelLogMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.triggerBettingMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem47 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem73 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem109 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem14 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AutoBetMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AutoBetMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem63 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SWFRecordMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem48 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem27 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem28 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem43 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem31 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem32 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem33 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem34 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem35 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem36 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem37 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem38 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem39 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem54 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem55 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem70 = New System.Windows.Forms.ToolStripMenuItem()
        Me.LayFieldWhenLayMatchedMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LaySelectionWhenBackBetMatchedMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LayInRunningBot1MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem44 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem74 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem75 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem16 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MessageMenuItem = New Betting_Assistant.RaldadorMessage()
        Me.LogoutMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem90 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1.SuspendLayout()
        CType(Me.StatusBarPanel8, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuPanel.SuspendLayout()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ReqCounterPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TransCounterPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PriceStreamingStatusBarPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OrderStreamingStatusBarPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SoundNotificationsStatusBarPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainMenu2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.TabControl1)
        Me.Panel1.Controls.Add(Me.LastAction)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 51)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1014, 391)
        Me.Panel1.TabIndex = 5
        '
        'TabControl1
        '
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.TabControl1.ItemSize = New System.Drawing.Size(200, 26)
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1014, 369)
        Me.TabControl1.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.TabControl1.TabIndex = 6
        '
        'LastAction
        '
        Me.LastAction.Location = New System.Drawing.Point(0, 369)
        Me.LastAction.Name = "LastAction"
        Me.LastAction.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel8})
        Me.LastAction.ShowPanels = True
        Me.LastAction.Size = New System.Drawing.Size(1014, 22)
        Me.LastAction.TabIndex = 5
        '
        'StatusBarPanel8
        '
        Me.StatusBarPanel8.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.StatusBarPanel8.Name = "StatusBarPanel8"
        Me.StatusBarPanel8.Style = System.Windows.Forms.StatusBarPanelStyle.OwnerDraw
        Me.StatusBarPanel8.Width = 993
        '
        'MenuPanel
        '
        Me.MenuPanel.BackColor = System.Drawing.SystemColors.Control
        Me.MenuPanel.Controls.Add(Me.statBar)
        Me.MenuPanel.Controls.Add(Me.MainMenu2)
        Me.MenuPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.MenuPanel.Location = New System.Drawing.Point(0, 0)
        Me.MenuPanel.Name = "MenuPanel"
        Me.MenuPanel.Size = New System.Drawing.Size(1014, 51)
        Me.MenuPanel.TabIndex = 6
        '
        'statBar
        '
        Me.statBar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.statBar.Location = New System.Drawing.Point(0, 28)
        Me.statBar.Name = "statBar"
        Me.statBar.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1, Me.StatusBarPanel6, Me.StatusBarPanel3, Me.StatusBarPanel2, Me.StatusBarPanel4, Me.StatusBarPanel5, Me.StatusBarPanel7, Me.ReqCounterPanel, Me.TransCounterPanel, Me.PriceStreamingStatusBarPanel, Me.OrderStreamingStatusBarPanel, Me.SoundNotificationsStatusBarPanel})
        Me.statBar.ShowPanels = True
        Me.statBar.Size = New System.Drawing.Size(1014, 23)
        Me.statBar.TabIndex = 2
        '
        'StatusBarPanel1
        '
        Me.StatusBarPanel1.BorderStyle = System.Windows.Forms.StatusBarPanelBorderStyle.Raised
        Me.StatusBarPanel1.MinWidth = 0
        Me.StatusBarPanel1.Name = "StatusBarPanel1"
        Me.StatusBarPanel1.Style = System.Windows.Forms.StatusBarPanelStyle.OwnerDraw
        Me.StatusBarPanel1.Text = "Account balance: N/A"
        Me.StatusBarPanel1.Width = 170
        '
        'StatusBarPanel6
        '
        Me.StatusBarPanel6.MinWidth = 0
        Me.StatusBarPanel6.Name = "StatusBarPanel6"
        Me.StatusBarPanel6.Style = System.Windows.Forms.StatusBarPanelStyle.OwnerDraw
        Me.StatusBarPanel6.Text = "Exposure: N/A"
        Me.StatusBarPanel6.Width = 120
        '
        'StatusBarPanel3
        '
        Me.StatusBarPanel3.MinWidth = 0
        Me.StatusBarPanel3.Name = "StatusBarPanel3"
        Me.StatusBarPanel3.Style = System.Windows.Forms.StatusBarPanelStyle.OwnerDraw
        Me.StatusBarPanel3.Text = "Commission: N/A"
        '
        'StatusBarPanel2
        '
        Me.StatusBarPanel2.Name = "StatusBarPanel2"
        Me.StatusBarPanel2.Style = System.Windows.Forms.StatusBarPanelStyle.OwnerDraw
        Me.StatusBarPanel2.Text = "SM: Stake"
        Me.StatusBarPanel2.Width = 70
        '
        'StatusBarPanel4
        '
        Me.StatusBarPanel4.Name = "StatusBarPanel4"
        Me.StatusBarPanel4.Style = System.Windows.Forms.StatusBarPanelStyle.OwnerDraw
        Me.StatusBarPanel4.Text = "Tick offset: off"
        Me.StatusBarPanel4.Width = 70
        '
        'StatusBarPanel5
        '
        Me.StatusBarPanel5.Name = "StatusBarPanel5"
        Me.StatusBarPanel5.Style = System.Windows.Forms.StatusBarPanelStyle.OwnerDraw
        Me.StatusBarPanel5.Text = "Stop loss: off"
        Me.StatusBarPanel5.Width = 70
        '
        'StatusBarPanel7
        '
        Me.StatusBarPanel7.Name = "StatusBarPanel7"
        Me.StatusBarPanel7.Style = System.Windows.Forms.StatusBarPanelStyle.OwnerDraw
        '
        'ReqCounterPanel
        '
        Me.ReqCounterPanel.Name = "ReqCounterPanel"
        Me.ReqCounterPanel.Style = System.Windows.Forms.StatusBarPanelStyle.OwnerDraw
        Me.ReqCounterPanel.Text = "Req:0"
        '
        'TransCounterPanel
        '
        Me.TransCounterPanel.Name = "TransCounterPanel"
        Me.TransCounterPanel.Style = System.Windows.Forms.StatusBarPanelStyle.OwnerDraw
        Me.TransCounterPanel.Text = "Trans:0"
        '
        'PriceStreamingStatusBarPanel
        '
        Me.PriceStreamingStatusBarPanel.Name = "PriceStreamingStatusBarPanel"
        Me.PriceStreamingStatusBarPanel.Style = System.Windows.Forms.StatusBarPanelStyle.OwnerDraw
        Me.PriceStreamingStatusBarPanel.Text = "PS"
        Me.PriceStreamingStatusBarPanel.Width = 50
        '
        'OrderStreamingStatusBarPanel
        '
        Me.OrderStreamingStatusBarPanel.Name = "OrderStreamingStatusBarPanel"
        Me.OrderStreamingStatusBarPanel.Style = System.Windows.Forms.StatusBarPanelStyle.OwnerDraw
        Me.OrderStreamingStatusBarPanel.Text = "OS"
        Me.OrderStreamingStatusBarPanel.Width = 50
        '
        'SoundNotificationsStatusBarPanel
        '
        Me.SoundNotificationsStatusBarPanel.Icon = CType(resources.GetObject("SoundNotificationsStatusBarPanel.Icon"), System.Drawing.Icon)
        Me.SoundNotificationsStatusBarPanel.Name = "SoundNotificationsStatusBarPanel"
        Me.SoundNotificationsStatusBarPanel.Width = 22
        '
        'MainMenu2
        '
        Me.MainMenu2.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MainMenu2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem1, Me.MenuItem3, Me.MenuItem4, Me.MenuItem6, Me.MenuItem7, Me.MenuItem9, Me.MenuItem11, Me.AutoBetMenuItem, Me.MenuItem63, Me.MenuItem48, Me.MenuItem27, Me.MenuItem31, Me.MenuItem44, Me.MenuItem2, Me.MessageMenuItem, Me.LogoutMenuItem})
        Me.MainMenu2.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu2.Name = "MainMenu2"
        Me.MainMenu2.Size = New System.Drawing.Size(1014, 28)
        Me.MainMenu2.TabIndex = 1
        '
        'MenuItem1
        '
        Me.MenuItem1.MergeIndex = 0
        Me.MenuItem1.Name = "MenuItem1"
        Me.MenuItem1.Size = New System.Drawing.Size(64, 24)
        Me.MenuItem1.Text = "About"
        '
        'MenuItem3
        '
        Me.MenuItem3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem12, Me.MenuItem61, Me.MenuItem114, Me.MenuItem62, Me.displayBettingOptionsMenuItem, Me.displayBetsManagerMenuItem, Me.MenuItem40, Me.MenuItem58, Me.MenuItem60, Me.MenuItem66, Me.ThrottleRequestsMenuItem, Me.MenuItem67, Me.MenuItem71, Me.MenuItem80, Me.MenuItem83, Me.MenuItem106, Me.MenuItem84, Me.MenuItem89, Me.MenuItem123, Me.MenuItem139})
        Me.MenuItem3.MergeIndex = 1
        Me.MenuItem3.Name = "MenuItem3"
        Me.MenuItem3.Size = New System.Drawing.Size(75, 24)
        Me.MenuItem3.Text = "Options"
        '
        'MenuItem12
        '
        Me.MenuItem12.MergeIndex = 0
        Me.MenuItem12.Name = "MenuItem12"
        Me.MenuItem12.Size = New System.Drawing.Size(341, 26)
        Me.MenuItem12.Text = "Preferences"
        '
        'MenuItem61
        '
        Me.MenuItem61.MergeIndex = 1
        Me.MenuItem61.Name = "MenuItem61"
        Me.MenuItem61.Size = New System.Drawing.Size(341, 26)
        Me.MenuItem61.Text = "Colour Preferences"
        '
        'MenuItem114
        '
        Me.MenuItem114.MergeIndex = 2
        Me.MenuItem114.Name = "MenuItem114"
        Me.MenuItem114.Size = New System.Drawing.Size(341, 26)
        Me.MenuItem114.Text = "Chart Preferences"
        '
        'MenuItem62
        '
        Me.MenuItem62.MergeIndex = 3
        Me.MenuItem62.Name = "MenuItem62"
        Me.MenuItem62.Size = New System.Drawing.Size(341, 26)
        Me.MenuItem62.Text = "Performance Options"
        '
        'displayBettingOptionsMenuItem
        '
        Me.displayBettingOptionsMenuItem.Checked = True
        Me.displayBettingOptionsMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.displayBettingOptionsMenuItem.MergeIndex = 4
        Me.displayBettingOptionsMenuItem.Name = "displayBettingOptionsMenuItem"
        Me.displayBettingOptionsMenuItem.Size = New System.Drawing.Size(341, 26)
        Me.displayBettingOptionsMenuItem.Text = "Display Betting Options"
        '
        'displayBetsManagerMenuItem
        '
        Me.displayBetsManagerMenuItem.Checked = True
        Me.displayBetsManagerMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.displayBetsManagerMenuItem.MergeIndex = 5
        Me.displayBetsManagerMenuItem.Name = "displayBetsManagerMenuItem"
        Me.displayBetsManagerMenuItem.Size = New System.Drawing.Size(341, 26)
        Me.displayBetsManagerMenuItem.Text = "Display Bets Manager"
        '
        'MenuItem40
        '
        Me.MenuItem40.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem41, Me.MenuItem42})
        Me.MenuItem40.MergeIndex = 6
        Me.MenuItem40.Name = "MenuItem40"
        Me.MenuItem40.Size = New System.Drawing.Size(341, 26)
        Me.MenuItem40.Text = "Market Interface"
        '
        'MenuItem41
        '
        Me.MenuItem41.MergeIndex = 0
        Me.MenuItem41.Name = "MenuItem41"
        Me.MenuItem41.Size = New System.Drawing.Size(138, 26)
        Me.MenuItem41.Text = "Grid"
        '
        'MenuItem42
        '
        Me.MenuItem42.MergeIndex = 1
        Me.MenuItem42.Name = "MenuItem42"
        Me.MenuItem42.Size = New System.Drawing.Size(138, 26)
        Me.MenuItem42.Text = "Ladder"
        '
        'MenuItem58
        '
        Me.MenuItem58.MergeIndex = 7
        Me.MenuItem58.Name = "MenuItem58"
        Me.MenuItem58.Size = New System.Drawing.Size(341, 26)
        Me.MenuItem58.Text = "Verbose Diagnostic Data"
        '
        'MenuItem60
        '
        Me.MenuItem60.MergeIndex = 8
        Me.MenuItem60.Name = "MenuItem60"
        Me.MenuItem60.Size = New System.Drawing.Size(341, 26)
        Me.MenuItem60.Text = "Log Excel Diagnostic Data"
        '
        'MenuItem66
        '
        Me.MenuItem66.MergeIndex = 9
        Me.MenuItem66.Name = "MenuItem66"
        Me.MenuItem66.Size = New System.Drawing.Size(341, 26)
        Me.MenuItem66.Text = "Log Response Times"
        Me.MenuItem66.Visible = False
        '
        'ThrottleRequestsMenuItem
        '
        Me.ThrottleRequestsMenuItem.MergeIndex = 10
        Me.ThrottleRequestsMenuItem.Name = "ThrottleRequestsMenuItem"
        Me.ThrottleRequestsMenuItem.Size = New System.Drawing.Size(341, 26)
        Me.ThrottleRequestsMenuItem.Text = "Throttle Requests"
        Me.ThrottleRequestsMenuItem.Visible = False
        '
        'MenuItem67
        '
        Me.MenuItem67.MergeIndex = 11
        Me.MenuItem67.Name = "MenuItem67"
        Me.MenuItem67.Size = New System.Drawing.Size(341, 26)
        Me.MenuItem67.Text = "Restore Standard Grid Column Layout"
        '
        'MenuItem71
        '
        Me.MenuItem71.MergeIndex = 12
        Me.MenuItem71.Name = "MenuItem71"
        Me.MenuItem71.Size = New System.Drawing.Size(341, 26)
        Me.MenuItem71.Text = "Profiles"
        '
        'MenuItem80
        '
        Me.MenuItem80.MergeIndex = 13
        Me.MenuItem80.Name = "MenuItem80"
        Me.MenuItem80.Size = New System.Drawing.Size(341, 26)
        Me.MenuItem80.Text = "Custom Columns"
        '
        'MenuItem83
        '
        Me.MenuItem83.MergeIndex = 14
        Me.MenuItem83.Name = "MenuItem83"
        Me.MenuItem83.Size = New System.Drawing.Size(341, 26)
        Me.MenuItem83.Text = "Reset Place Bet Popup Position"
        Me.MenuItem83.Visible = False
        '
        'MenuItem106
        '
        Me.MenuItem106.MergeIndex = 15
        Me.MenuItem106.Name = "MenuItem106"
        Me.MenuItem106.Size = New System.Drawing.Size(341, 26)
        Me.MenuItem106.Text = "Reset Ladder Popup Position"
        Me.MenuItem106.Visible = False
        '
        'MenuItem84
        '
        Me.MenuItem84.MergeIndex = 16
        Me.MenuItem84.Name = "MenuItem84"
        Me.MenuItem84.Size = New System.Drawing.Size(341, 26)
        Me.MenuItem84.Text = "Restore Default Chart Position"
        Me.MenuItem84.Visible = False
        '
        'MenuItem89
        '
        Me.MenuItem89.MergeIndex = 17
        Me.MenuItem89.Name = "MenuItem89"
        Me.MenuItem89.Size = New System.Drawing.Size(341, 26)
        Me.MenuItem89.Text = "Save Market Tree Diagnostic Data"
        '
        'MenuItem123
        '
        Me.MenuItem123.MergeIndex = 18
        Me.MenuItem123.Name = "MenuItem123"
        Me.MenuItem123.Size = New System.Drawing.Size(341, 26)
        Me.MenuItem123.Text = "Open Settings Folder"
        '
        'MenuItem139
        '
        Me.MenuItem139.MergeIndex = 19
        Me.MenuItem139.Name = "MenuItem139"
        Me.MenuItem139.Size = New System.Drawing.Size(341, 26)
        Me.MenuItem139.Text = "Log Current Bets"
        Me.MenuItem139.Visible = False
        '
        'MenuItem4
        '
        Me.MenuItem4.MergeIndex = 2
        Me.MenuItem4.Name = "MenuItem4"
        Me.MenuItem4.Size = New System.Drawing.Size(91, 24)
        Me.MenuItem4.Text = "New page"
        '
        'MenuItem6
        '
        Me.MenuItem6.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.showPlaceMarketMenu, Me.MenuItem13, Me.MenuItem15, Me.autoSelectMarketMenu, Me.hideSelecMenuItem, Me.MenuItem51, Me.TurftraxMenuItem, Me.MenuItem167, Me.refreshBetsLogMenu, Me.MenuItem124, Me.TennisScoresMenuItem, Me.MenuItem57, Me.MenuItem157, Me.MenuItem161, Me.HistoricalChartsToolStripMenuItem})
        Me.MenuItem6.MergeIndex = 3
        Me.MenuItem6.Name = "MenuItem6"
        Me.MenuItem6.Size = New System.Drawing.Size(69, 24)
        Me.MenuItem6.Text = "Market"
        '
        'showPlaceMarketMenu
        '
        Me.showPlaceMarketMenu.Enabled = False
        Me.showPlaceMarketMenu.MergeIndex = 0
        Me.showPlaceMarketMenu.Name = "showPlaceMarketMenu"
        Me.showPlaceMarketMenu.Size = New System.Drawing.Size(319, 26)
        Me.showPlaceMarketMenu.Text = "Show Place Market"
        Me.showPlaceMarketMenu.Visible = False
        '
        'MenuItem13
        '
        Me.MenuItem13.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem5, Me.MenuItem152, Me.MenuItem136, Me.MenuItem87, Me.MenuItem144, Me.MenuItem156, Me.MenuItem86, Me.HistoricalDataMenuItem, Me.MenuItem128})
        Me.MenuItem13.MergeIndex = 1
        Me.MenuItem13.Name = "MenuItem13"
        Me.MenuItem13.Size = New System.Drawing.Size(319, 26)
        Me.MenuItem13.Text = "Add To Quick Pick List"
        '
        'MenuItem5
        '
        Me.MenuItem5.MergeIndex = 0
        Me.MenuItem5.Name = "MenuItem5"
        Me.MenuItem5.Size = New System.Drawing.Size(275, 26)
        Me.MenuItem5.Text = "This market"
        '
        'MenuItem152
        '
        Me.MenuItem152.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem130, Me.MenuItem23, Me.MenuItem131, Me.MenuItem118, Me.MenuItem132, Me.MenuItem133, Me.MenuItem134, Me.MenuItem135, Me.MenuItem162, Me.MenuItem158})
        Me.MenuItem152.MergeIndex = 1
        Me.MenuItem152.Name = "MenuItem152"
        Me.MenuItem152.Size = New System.Drawing.Size(275, 26)
        Me.MenuItem152.Text = "Horse Racing"
        '
        'MenuItem130
        '
        Me.MenuItem130.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem19, Me.MenuItem46, Me.MenuItem20, Me.MenuItem45})
        Me.MenuItem130.MergeIndex = 0
        Me.MenuItem130.Name = "MenuItem130"
        Me.MenuItem130.Size = New System.Drawing.Size(233, 26)
        Me.MenuItem130.Text = "UK/Ireland"
        '
        'MenuItem19
        '
        Me.MenuItem19.MergeIndex = 0
        Me.MenuItem19.Name = "MenuItem19"
        Me.MenuItem19.Size = New System.Drawing.Size(174, 26)
        Me.MenuItem19.Text = "All UK Win"
        '
        'MenuItem46
        '
        Me.MenuItem46.MergeIndex = 1
        Me.MenuItem46.Name = "MenuItem46"
        Me.MenuItem46.Size = New System.Drawing.Size(174, 26)
        Me.MenuItem46.Text = "All IRE Win"
        '
        'MenuItem20
        '
        Me.MenuItem20.MergeIndex = 2
        Me.MenuItem20.Name = "MenuItem20"
        Me.MenuItem20.Size = New System.Drawing.Size(174, 26)
        Me.MenuItem20.Text = "All UK Place"
        '
        'MenuItem45
        '
        Me.MenuItem45.MergeIndex = 3
        Me.MenuItem45.Name = "MenuItem45"
        Me.MenuItem45.Size = New System.Drawing.Size(174, 26)
        Me.MenuItem45.Text = "All IRE Place"
        '
        'MenuItem23
        '
        Me.MenuItem23.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem115, Me.MenuItem116, Me.MenuItem10, Me.MenuItem117, Me.MenuItem64, Me.MenuItem65})
        Me.MenuItem23.MergeIndex = 1
        Me.MenuItem23.Name = "MenuItem23"
        Me.MenuItem23.Size = New System.Drawing.Size(233, 26)
        Me.MenuItem23.Text = "Australia"
        '
        'MenuItem115
        '
        Me.MenuItem115.MergeIndex = 0
        Me.MenuItem115.Name = "MenuItem115"
        Me.MenuItem115.Size = New System.Drawing.Size(215, 26)
        Me.MenuItem115.Text = "All Win"
        '
        'MenuItem116
        '
        Me.MenuItem116.MergeIndex = 1
        Me.MenuItem116.Name = "MenuItem116"
        Me.MenuItem116.Size = New System.Drawing.Size(215, 26)
        Me.MenuItem116.Text = "All Place"
        '
        'MenuItem10
        '
        Me.MenuItem10.MergeIndex = 2
        Me.MenuItem10.Name = "MenuItem10"
        Me.MenuItem10.Size = New System.Drawing.Size(215, 26)
        Me.MenuItem10.Text = "All Win (Gallops)"
        '
        'MenuItem117
        '
        Me.MenuItem117.MergeIndex = 3
        Me.MenuItem117.Name = "MenuItem117"
        Me.MenuItem117.Size = New System.Drawing.Size(215, 26)
        Me.MenuItem117.Text = "All Win (Harness)"
        '
        'MenuItem64
        '
        Me.MenuItem64.MergeIndex = 4
        Me.MenuItem64.Name = "MenuItem64"
        Me.MenuItem64.Size = New System.Drawing.Size(215, 26)
        Me.MenuItem64.Text = "All Place (Gallops)"
        '
        'MenuItem65
        '
        Me.MenuItem65.MergeIndex = 5
        Me.MenuItem65.Name = "MenuItem65"
        Me.MenuItem65.Size = New System.Drawing.Size(215, 26)
        Me.MenuItem65.Text = "All Place (Harness)"
        '
        'MenuItem131
        '
        Me.MenuItem131.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem21, Me.MenuItem22, Me.MenuItem82})
        Me.MenuItem131.MergeIndex = 2
        Me.MenuItem131.Name = "MenuItem131"
        Me.MenuItem131.Size = New System.Drawing.Size(233, 26)
        Me.MenuItem131.Text = "USA"
        '
        'MenuItem21
        '
        Me.MenuItem21.MergeIndex = 0
        Me.MenuItem21.Name = "MenuItem21"
        Me.MenuItem21.Size = New System.Drawing.Size(140, 26)
        Me.MenuItem21.Text = "All Win"
        '
        'MenuItem22
        '
        Me.MenuItem22.MergeIndex = 1
        Me.MenuItem22.Name = "MenuItem22"
        Me.MenuItem22.Size = New System.Drawing.Size(140, 26)
        Me.MenuItem22.Text = "3 TBP"
        '
        'MenuItem82
        '
        Me.MenuItem82.MergeIndex = 2
        Me.MenuItem82.Name = "MenuItem82"
        Me.MenuItem82.Size = New System.Drawing.Size(140, 26)
        Me.MenuItem82.Text = "2 TBP"
        '
        'MenuItem118
        '
        Me.MenuItem118.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem119, Me.MenuItem120, Me.MenuItem121, Me.MenuItem122})
        Me.MenuItem118.MergeIndex = 3
        Me.MenuItem118.Name = "MenuItem118"
        Me.MenuItem118.Size = New System.Drawing.Size(233, 26)
        Me.MenuItem118.Text = "New Zealand"
        '
        'MenuItem119
        '
        Me.MenuItem119.MergeIndex = 0
        Me.MenuItem119.Name = "MenuItem119"
        Me.MenuItem119.Size = New System.Drawing.Size(206, 26)
        Me.MenuItem119.Text = "All Win"
        '
        'MenuItem120
        '
        Me.MenuItem120.MergeIndex = 1
        Me.MenuItem120.Name = "MenuItem120"
        Me.MenuItem120.Size = New System.Drawing.Size(206, 26)
        Me.MenuItem120.Text = "All Place"
        '
        'MenuItem121
        '
        Me.MenuItem121.MergeIndex = 2
        Me.MenuItem121.Name = "MenuItem121"
        Me.MenuItem121.Size = New System.Drawing.Size(206, 26)
        Me.MenuItem121.Text = "All Win (Gallops)"
        '
        'MenuItem122
        '
        Me.MenuItem122.MergeIndex = 3
        Me.MenuItem122.Name = "MenuItem122"
        Me.MenuItem122.Size = New System.Drawing.Size(206, 26)
        Me.MenuItem122.Text = "All Win (Harness)"
        '
        'MenuItem132
        '
        Me.MenuItem132.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem24, Me.MenuItem26})
        Me.MenuItem132.MergeIndex = 4
        Me.MenuItem132.Name = "MenuItem132"
        Me.MenuItem132.Size = New System.Drawing.Size(233, 26)
        Me.MenuItem132.Text = "South Africa"
        '
        'MenuItem24
        '
        Me.MenuItem24.MergeIndex = 0
        Me.MenuItem24.Name = "MenuItem24"
        Me.MenuItem24.Size = New System.Drawing.Size(149, 26)
        Me.MenuItem24.Text = "All Win"
        '
        'MenuItem26
        '
        Me.MenuItem26.MergeIndex = 1
        Me.MenuItem26.Name = "MenuItem26"
        Me.MenuItem26.Size = New System.Drawing.Size(149, 26)
        Me.MenuItem26.Text = "All Place"
        '
        'MenuItem133
        '
        Me.MenuItem133.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem92, Me.MenuItem93})
        Me.MenuItem133.MergeIndex = 5
        Me.MenuItem133.Name = "MenuItem133"
        Me.MenuItem133.Size = New System.Drawing.Size(233, 26)
        Me.MenuItem133.Text = "United Arab Emirates"
        '
        'MenuItem92
        '
        Me.MenuItem92.MergeIndex = 0
        Me.MenuItem92.Name = "MenuItem92"
        Me.MenuItem92.Size = New System.Drawing.Size(149, 26)
        Me.MenuItem92.Text = "All Win"
        '
        'MenuItem93
        '
        Me.MenuItem93.MergeIndex = 1
        Me.MenuItem93.Name = "MenuItem93"
        Me.MenuItem93.Size = New System.Drawing.Size(149, 26)
        Me.MenuItem93.Text = "All Place"
        '
        'MenuItem134
        '
        Me.MenuItem134.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem107, Me.MenuItem108})
        Me.MenuItem134.MergeIndex = 6
        Me.MenuItem134.Name = "MenuItem134"
        Me.MenuItem134.Size = New System.Drawing.Size(233, 26)
        Me.MenuItem134.Text = "France"
        '
        'MenuItem107
        '
        Me.MenuItem107.MergeIndex = 0
        Me.MenuItem107.Name = "MenuItem107"
        Me.MenuItem107.Size = New System.Drawing.Size(149, 26)
        Me.MenuItem107.Text = "All Win"
        '
        'MenuItem108
        '
        Me.MenuItem108.MergeIndex = 1
        Me.MenuItem108.Name = "MenuItem108"
        Me.MenuItem108.Size = New System.Drawing.Size(149, 26)
        Me.MenuItem108.Text = "All Place"
        '
        'MenuItem135
        '
        Me.MenuItem135.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem112, Me.MenuItem113})
        Me.MenuItem135.MergeIndex = 7
        Me.MenuItem135.Name = "MenuItem135"
        Me.MenuItem135.Size = New System.Drawing.Size(233, 26)
        Me.MenuItem135.Text = "Germany"
        '
        'MenuItem112
        '
        Me.MenuItem112.MergeIndex = 0
        Me.MenuItem112.Name = "MenuItem112"
        Me.MenuItem112.Size = New System.Drawing.Size(149, 26)
        Me.MenuItem112.Text = "All Win"
        '
        'MenuItem113
        '
        Me.MenuItem113.MergeIndex = 1
        Me.MenuItem113.Name = "MenuItem113"
        Me.MenuItem113.Size = New System.Drawing.Size(149, 26)
        Me.MenuItem113.Text = "All Place"
        '
        'MenuItem162
        '
        Me.MenuItem162.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem163, Me.MenuItem164})
        Me.MenuItem162.MergeIndex = 8
        Me.MenuItem162.Name = "MenuItem162"
        Me.MenuItem162.Size = New System.Drawing.Size(233, 26)
        Me.MenuItem162.Text = "Sweden"
        '
        'MenuItem163
        '
        Me.MenuItem163.MergeIndex = 0
        Me.MenuItem163.Name = "MenuItem163"
        Me.MenuItem163.Size = New System.Drawing.Size(149, 26)
        Me.MenuItem163.Text = "All Win"
        '
        'MenuItem164
        '
        Me.MenuItem164.MergeIndex = 1
        Me.MenuItem164.Name = "MenuItem164"
        Me.MenuItem164.Size = New System.Drawing.Size(149, 26)
        Me.MenuItem164.Text = "All Place"
        '
        'MenuItem158
        '
        Me.MenuItem158.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem159, Me.MenuItem160})
        Me.MenuItem158.MergeIndex = 9
        Me.MenuItem158.Name = "MenuItem158"
        Me.MenuItem158.Size = New System.Drawing.Size(233, 26)
        Me.MenuItem158.Text = "Singapore"
        '
        'MenuItem159
        '
        Me.MenuItem159.MergeIndex = 0
        Me.MenuItem159.Name = "MenuItem159"
        Me.MenuItem159.Size = New System.Drawing.Size(149, 26)
        Me.MenuItem159.Text = "All Win"
        '
        'MenuItem160
        '
        Me.MenuItem160.MergeIndex = 1
        Me.MenuItem160.Name = "MenuItem160"
        Me.MenuItem160.Size = New System.Drawing.Size(149, 26)
        Me.MenuItem160.Text = "All Place"
        '
        'MenuItem136
        '
        Me.MenuItem136.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem153, Me.MenuItem154, Me.MenuItem155})
        Me.MenuItem136.MergeIndex = 2
        Me.MenuItem136.Name = "MenuItem136"
        Me.MenuItem136.Size = New System.Drawing.Size(275, 26)
        Me.MenuItem136.Text = "Greyhounds"
        '
        'MenuItem153
        '
        Me.MenuItem153.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem25, Me.MenuItem56, Me.ToolStripMenuItem1, Me.ToolStripMenuItem2, Me.MenuItem90, Me.MenuItem91, Me.MenuItem105, Me.MenuItem17, Me.MenuItem103, Me.MenuItem18})
        Me.MenuItem153.MergeIndex = 0
        Me.MenuItem153.Name = "MenuItem153"
        Me.MenuItem153.Size = New System.Drawing.Size(224, 26)
        Me.MenuItem153.Text = "UK/Ireland"
        '
        'MenuItem25
        '
        Me.MenuItem25.MergeIndex = 0
        Me.MenuItem25.Name = "MenuItem25"
        Me.MenuItem25.Size = New System.Drawing.Size(253, 26)
        Me.MenuItem25.Text = "All Win"
        '
        'MenuItem56
        '
        Me.MenuItem56.MergeIndex = 1
        Me.MenuItem56.Name = "MenuItem56"
        Me.MenuItem56.Size = New System.Drawing.Size(253, 26)
        Me.MenuItem56.Text = "All Place"
        '
        'MenuItem91
        '
        Me.MenuItem91.MergeIndex = 3
        Me.MenuItem91.Name = "MenuItem91"
        Me.MenuItem91.Size = New System.Drawing.Size(253, 26)
        Me.MenuItem91.Text = "All Win (BAGS only)"
        '
        'MenuItem105
        '
        Me.MenuItem105.MergeIndex = 4
        Me.MenuItem105.Name = "MenuItem105"
        Me.MenuItem105.Size = New System.Drawing.Size(253, 26)
        Me.MenuItem105.Text = "All Win (Televised Only)"
        '
        'MenuItem17
        '
        Me.MenuItem17.MergeIndex = 5
        Me.MenuItem17.Name = "MenuItem17"
        Me.MenuItem17.Size = New System.Drawing.Size(253, 26)
        Me.MenuItem17.Text = "All Win (Morning only)"
        Me.MenuItem17.Visible = False
        '
        'MenuItem103
        '
        Me.MenuItem103.MergeIndex = 6
        Me.MenuItem103.Name = "MenuItem103"
        Me.MenuItem103.Size = New System.Drawing.Size(253, 26)
        Me.MenuItem103.Text = "All Win (Evening only)"
        Me.MenuItem103.Visible = False
        '
        'MenuItem18
        '
        Me.MenuItem18.MergeIndex = 7
        Me.MenuItem18.Name = "MenuItem18"
        Me.MenuItem18.Size = New System.Drawing.Size(253, 26)
        Me.MenuItem18.Text = "All Win (Afternoon only)"
        Me.MenuItem18.Visible = False
        '
        'MenuItem154
        '
        Me.MenuItem154.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem77, Me.MenuItem137})
        Me.MenuItem154.MergeIndex = 1
        Me.MenuItem154.Name = "MenuItem154"
        Me.MenuItem154.Size = New System.Drawing.Size(224, 26)
        Me.MenuItem154.Text = "Australia"
        '
        'MenuItem77
        '
        Me.MenuItem77.MergeIndex = 0
        Me.MenuItem77.Name = "MenuItem77"
        Me.MenuItem77.Size = New System.Drawing.Size(149, 26)
        Me.MenuItem77.Text = "All Win"
        '
        'MenuItem137
        '
        Me.MenuItem137.MergeIndex = 1
        Me.MenuItem137.Name = "MenuItem137"
        Me.MenuItem137.Size = New System.Drawing.Size(149, 26)
        Me.MenuItem137.Text = "All Place"
        '
        'MenuItem155
        '
        Me.MenuItem155.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem79, Me.MenuItem143})
        Me.MenuItem155.MergeIndex = 2
        Me.MenuItem155.Name = "MenuItem155"
        Me.MenuItem155.Size = New System.Drawing.Size(224, 26)
        Me.MenuItem155.Text = "New Zealand"
        '
        'MenuItem79
        '
        Me.MenuItem79.MergeIndex = 0
        Me.MenuItem79.Name = "MenuItem79"
        Me.MenuItem79.Size = New System.Drawing.Size(149, 26)
        Me.MenuItem79.Text = "All Win"
        '
        'MenuItem143
        '
        Me.MenuItem143.MergeIndex = 1
        Me.MenuItem143.Name = "MenuItem143"
        Me.MenuItem143.Size = New System.Drawing.Size(149, 26)
        Me.MenuItem143.Text = "All Place"
        '
        'MenuItem87
        '
        Me.MenuItem87.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem125, Me.MenuItem126, Me.MenuItem129})
        Me.MenuItem87.MergeIndex = 3
        Me.MenuItem87.Name = "MenuItem87"
        Me.MenuItem87.Size = New System.Drawing.Size(275, 26)
        Me.MenuItem87.Text = "Soccer"
        '
        'MenuItem125
        '
        Me.MenuItem125.MergeIndex = 0
        Me.MenuItem125.Name = "MenuItem125"
        Me.MenuItem125.Size = New System.Drawing.Size(298, 26)
        Me.MenuItem125.Text = "All in play match odds"
        '
        'MenuItem126
        '
        Me.MenuItem126.MergeIndex = 1
        Me.MenuItem126.Name = "MenuItem126"
        Me.MenuItem126.Size = New System.Drawing.Size(298, 26)
        Me.MenuItem126.Text = "All in play correct scores"
        '
        'MenuItem129
        '
        Me.MenuItem129.MergeIndex = 2
        Me.MenuItem129.Name = "MenuItem129"
        Me.MenuItem129.Size = New System.Drawing.Size(298, 26)
        Me.MenuItem129.Text = "All in play over/under 2.5 goals"
        '
        'MenuItem144
        '
        Me.MenuItem144.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem145, Me.MenuItem146})
        Me.MenuItem144.MergeIndex = 4
        Me.MenuItem144.Name = "MenuItem144"
        Me.MenuItem144.Size = New System.Drawing.Size(275, 26)
        Me.MenuItem144.Text = "Tennis"
        '
        'MenuItem145
        '
        Me.MenuItem145.MergeIndex = 0
        Me.MenuItem145.Name = "MenuItem145"
        Me.MenuItem145.Size = New System.Drawing.Size(342, 26)
        Me.MenuItem145.Text = "In Play Match Odds"
        '
        'MenuItem146
        '
        Me.MenuItem146.MergeIndex = 1
        Me.MenuItem146.Name = "MenuItem146"
        Me.MenuItem146.Size = New System.Drawing.Size(342, 26)
        Me.MenuItem146.Text = "In Play Match Odds (Scores Available)"
        '
        'MenuItem156
        '
        Me.MenuItem156.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem111})
        Me.MenuItem156.MergeIndex = 5
        Me.MenuItem156.Name = "MenuItem156"
        Me.MenuItem156.Size = New System.Drawing.Size(275, 26)
        Me.MenuItem156.Text = "MLB Baseball"
        '
        'MenuItem111
        '
        Me.MenuItem111.MergeIndex = 0
        Me.MenuItem111.Name = "MenuItem111"
        Me.MenuItem111.Size = New System.Drawing.Size(240, 26)
        Me.MenuItem111.Text = "All in play match odds"
        '
        'MenuItem86
        '
        Me.MenuItem86.MergeIndex = 6
        Me.MenuItem86.Name = "MenuItem86"
        Me.MenuItem86.Size = New System.Drawing.Size(275, 26)
        Me.MenuItem86.Text = "All markets currently in play"
        '
        'HistoricalDataMenuItem
        '
        Me.HistoricalDataMenuItem.MergeIndex = 7
        Me.HistoricalDataMenuItem.Name = "HistoricalDataMenuItem"
        Me.HistoricalDataMenuItem.Size = New System.Drawing.Size(275, 26)
        Me.HistoricalDataMenuItem.Text = "Historical Events"
        '
        'MenuItem128
        '
        Me.MenuItem128.MergeIndex = 8
        Me.MenuItem128.Name = "MenuItem128"
        Me.MenuItem128.Size = New System.Drawing.Size(275, 26)
        Me.MenuItem128.Text = "Search"
        '
        'MenuItem15
        '
        Me.MenuItem15.MergeIndex = 2
        Me.MenuItem15.Name = "MenuItem15"
        Me.MenuItem15.Size = New System.Drawing.Size(319, 26)
        Me.MenuItem15.Text = "Clear Quick Pick List"
        '
        'autoSelectMarketMenu
        '
        Me.autoSelectMarketMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem29, Me.MenuItem59, Me.MenuItem30})
        Me.autoSelectMarketMenu.MergeIndex = 3
        Me.autoSelectMarketMenu.Name = "autoSelectMarketMenu"
        Me.autoSelectMarketMenu.Size = New System.Drawing.Size(319, 26)
        Me.autoSelectMarketMenu.Text = "Auto Select Markets"
        '
        'MenuItem29
        '
        Me.MenuItem29.MergeIndex = 0
        Me.MenuItem29.Name = "MenuItem29"
        Me.MenuItem29.Size = New System.Drawing.Size(381, 26)
        Me.MenuItem29.Text = "Wait Until Scheduled Off Of Preceding Race"
        '
        'MenuItem59
        '
        Me.MenuItem59.MergeIndex = 1
        Me.MenuItem59.Name = "MenuItem59"
        Me.MenuItem59.Size = New System.Drawing.Size(381, 26)
        Me.MenuItem59.Text = "Wait Until Actual Off Of Preceding Race"
        '
        'MenuItem30
        '
        Me.MenuItem30.MergeIndex = 2
        Me.MenuItem30.Name = "MenuItem30"
        Me.MenuItem30.Size = New System.Drawing.Size(381, 26)
        Me.MenuItem30.Text = "At Specific Time Before Off"
        '
        'hideSelecMenuItem
        '
        Me.hideSelecMenuItem.MergeIndex = 4
        Me.hideSelecMenuItem.Name = "hideSelecMenuItem"
        Me.hideSelecMenuItem.Size = New System.Drawing.Size(319, 26)
        Me.hideSelecMenuItem.Text = "Hide Selections Over a Given Price"
        '
        'MenuItem51
        '
        Me.MenuItem51.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem148, Me.MenuItem140, Me.FilterCouponMarketsByTime, Me.MenuItem85, Me.CouponMenu, Me.MenuItem99, Me.MenuItem127})
        Me.MenuItem51.MergeIndex = 5
        Me.MenuItem51.Name = "MenuItem51"
        Me.MenuItem51.Size = New System.Drawing.Size(319, 26)
        Me.MenuItem51.Text = "Coupon Markets"
        '
        'MenuItem148
        '
        Me.MenuItem148.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem149, Me.MenuItem151})
        Me.MenuItem148.MergeIndex = 0
        Me.MenuItem148.Name = "MenuItem148"
        Me.MenuItem148.Size = New System.Drawing.Size(301, 26)
        Me.MenuItem148.Text = "Soccer"
        '
        'MenuItem149
        '
        Me.MenuItem149.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem52, Me.MenuItem150, Me.MenuItem101, Me.MenuItem100, Me.MenuItem53, Me.MenuItem94, Me.CustomSoccerCouponMenuItem, Me.MenuItem104})
        Me.MenuItem149.MergeIndex = 0
        Me.MenuItem149.Name = "MenuItem149"
        Me.MenuItem149.Size = New System.Drawing.Size(137, 26)
        Me.MenuItem149.Text = "In-Play"
        '
        'MenuItem52
        '
        Me.MenuItem52.MergeIndex = 0
        Me.MenuItem52.Name = "MenuItem52"
        Me.MenuItem52.Size = New System.Drawing.Size(504, 26)
        Me.MenuItem52.Text = "Match Odds"
        '
        'MenuItem150
        '
        Me.MenuItem150.MergeIndex = 1
        Me.MenuItem150.Name = "MenuItem150"
        Me.MenuItem150.Size = New System.Drawing.Size(504, 26)
        Me.MenuItem150.Text = "Match Odds (Sorted by Time, Country, Competition and Team)"
        '
        'MenuItem101
        '
        Me.MenuItem101.MergeIndex = 2
        Me.MenuItem101.Name = "MenuItem101"
        Me.MenuItem101.Size = New System.Drawing.Size(504, 26)
        Me.MenuItem101.Text = "Match Odds Including Unmanaged"
        '
        'MenuItem100
        '
        Me.MenuItem100.MergeIndex = 3
        Me.MenuItem100.Name = "MenuItem100"
        Me.MenuItem100.Size = New System.Drawing.Size(504, 26)
        Me.MenuItem100.Text = "Unmanaged Match Odds"
        '
        'MenuItem53
        '
        Me.MenuItem53.MergeIndex = 4
        Me.MenuItem53.Name = "MenuItem53"
        Me.MenuItem53.Size = New System.Drawing.Size(504, 26)
        Me.MenuItem53.Text = "Match and Half Time Odds"
        '
        'MenuItem94
        '
        Me.MenuItem94.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem95, Me.MenuItem96, Me.MenuItem97, Me.MenuItem98})
        Me.MenuItem94.MergeIndex = 5
        Me.MenuItem94.Name = "MenuItem94"
        Me.MenuItem94.Size = New System.Drawing.Size(504, 26)
        Me.MenuItem94.Text = "Over/Under"
        '
        'MenuItem95
        '
        Me.MenuItem95.MergeIndex = 0
        Me.MenuItem95.Name = "MenuItem95"
        Me.MenuItem95.Size = New System.Drawing.Size(152, 26)
        Me.MenuItem95.Text = "1.5 Goals"
        '
        'MenuItem96
        '
        Me.MenuItem96.MergeIndex = 1
        Me.MenuItem96.Name = "MenuItem96"
        Me.MenuItem96.Size = New System.Drawing.Size(152, 26)
        Me.MenuItem96.Text = "2.5 Goals"
        '
        'MenuItem97
        '
        Me.MenuItem97.MergeIndex = 2
        Me.MenuItem97.Name = "MenuItem97"
        Me.MenuItem97.Size = New System.Drawing.Size(152, 26)
        Me.MenuItem97.Text = "3.5 Goals"
        '
        'MenuItem98
        '
        Me.MenuItem98.MergeIndex = 3
        Me.MenuItem98.Name = "MenuItem98"
        Me.MenuItem98.Size = New System.Drawing.Size(152, 26)
        Me.MenuItem98.Text = "4.5 Goals"
        '
        'CustomSoccerCouponMenuItem
        '
        Me.CustomSoccerCouponMenuItem.MergeIndex = 6
        Me.CustomSoccerCouponMenuItem.Name = "CustomSoccerCouponMenuItem"
        Me.CustomSoccerCouponMenuItem.Size = New System.Drawing.Size(504, 26)
        Me.CustomSoccerCouponMenuItem.Text = "Match, Half Time and Over/Under"
        Me.CustomSoccerCouponMenuItem.Visible = False
        '
        'MenuItem104
        '
        Me.MenuItem104.MergeIndex = 7
        Me.MenuItem104.Name = "MenuItem104"
        Me.MenuItem104.Size = New System.Drawing.Size(504, 26)
        Me.MenuItem104.Text = "Correct Score"
        '
        'MenuItem151
        '
        Me.MenuItem151.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem88, Me.MenuItem102})
        Me.MenuItem151.MergeIndex = 1
        Me.MenuItem151.Name = "MenuItem151"
        Me.MenuItem151.Size = New System.Drawing.Size(137, 26)
        Me.MenuItem151.Text = "All"
        '
        'MenuItem88
        '
        Me.MenuItem88.MergeIndex = 0
        Me.MenuItem88.Name = "MenuItem88"
        Me.MenuItem88.Size = New System.Drawing.Size(322, 26)
        Me.MenuItem88.Text = "Match Odds"
        '
        'MenuItem102
        '
        Me.MenuItem102.MergeIndex = 1
        Me.MenuItem102.Name = "MenuItem102"
        Me.MenuItem102.Size = New System.Drawing.Size(322, 26)
        Me.MenuItem102.Text = "Match Odds Including Unmanaged"
        '
        'MenuItem140
        '
        Me.MenuItem140.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem141, Me.MenuItem142})
        Me.MenuItem140.MergeIndex = 1
        Me.MenuItem140.Name = "MenuItem140"
        Me.MenuItem140.Size = New System.Drawing.Size(301, 26)
        Me.MenuItem140.Text = "Tennis"
        '
        'MenuItem141
        '
        Me.MenuItem141.MergeIndex = 0
        Me.MenuItem141.Name = "MenuItem141"
        Me.MenuItem141.Size = New System.Drawing.Size(342, 26)
        Me.MenuItem141.Text = "In Play Match Odds"
        '
        'MenuItem142
        '
        Me.MenuItem142.MergeIndex = 1
        Me.MenuItem142.Name = "MenuItem142"
        Me.MenuItem142.Size = New System.Drawing.Size(342, 26)
        Me.MenuItem142.Text = "In Play Match Odds (Scores Available)"
        '
        'FilterCouponMarketsByTime
        '
        Me.FilterCouponMarketsByTime.MergeIndex = 2
        Me.FilterCouponMarketsByTime.Name = "FilterCouponMarketsByTime"
        Me.FilterCouponMarketsByTime.Size = New System.Drawing.Size(301, 26)
        Me.FilterCouponMarketsByTime.Text = "Filter Markets by Time"
        '
        'MenuItem85
        '
        Me.MenuItem85.MergeIndex = 3
        Me.MenuItem85.Name = "MenuItem85"
        Me.MenuItem85.Size = New System.Drawing.Size(301, 26)
        Me.MenuItem85.Text = "All currently in play markets"
        Me.MenuItem85.Visible = False
        '
        'CouponMenu
        '
        Me.CouponMenu.MergeIndex = 4
        Me.CouponMenu.Name = "CouponMenu"
        Me.CouponMenu.Size = New System.Drawing.Size(301, 26)
        Me.CouponMenu.Text = "Betfair website coupon markets"
        Me.CouponMenu.Visible = False
        '
        'MenuItem99
        '
        Me.MenuItem99.MergeIndex = 5
        Me.MenuItem99.Name = "MenuItem99"
        Me.MenuItem99.Size = New System.Drawing.Size(301, 26)
        Me.MenuItem99.Text = "My Active Markets"
        '
        'MenuItem127
        '
        Me.MenuItem127.MergeIndex = 6
        Me.MenuItem127.Name = "MenuItem127"
        Me.MenuItem127.Size = New System.Drawing.Size(301, 26)
        Me.MenuItem127.Text = "Search"
        '
        'TurftraxMenuItem
        '
        Me.TurftraxMenuItem.MergeIndex = 6
        Me.TurftraxMenuItem.Name = "TurftraxMenuItem"
        Me.TurftraxMenuItem.Size = New System.Drawing.Size(319, 26)
        Me.TurftraxMenuItem.Text = "Turftrax Betting"
        Me.TurftraxMenuItem.Visible = False
        '
        'MenuItem167
        '
        Me.MenuItem167.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem69, Me.MenuItem110, Me.MenuItem168})
        Me.MenuItem167.MergeIndex = 7
        Me.MenuItem167.Name = "MenuItem167"
        Me.MenuItem167.Size = New System.Drawing.Size(319, 26)
        Me.MenuItem167.Text = "Notes"
        '
        'MenuItem69
        '
        Me.MenuItem69.MergeIndex = 0
        Me.MenuItem69.Name = "MenuItem69"
        Me.MenuItem69.Size = New System.Drawing.Size(207, 26)
        Me.MenuItem69.Text = "Horse Notes"
        '
        'MenuItem110
        '
        Me.MenuItem110.MergeIndex = 1
        Me.MenuItem110.Name = "MenuItem110"
        Me.MenuItem110.Size = New System.Drawing.Size(207, 26)
        Me.MenuItem110.Text = "Greyhound Notes"
        '
        'MenuItem168
        '
        Me.MenuItem168.MergeIndex = 2
        Me.MenuItem168.Name = "MenuItem168"
        Me.MenuItem168.Size = New System.Drawing.Size(207, 26)
        Me.MenuItem168.Text = "Golf Notes"
        '
        'refreshBetsLogMenu
        '
        Me.refreshBetsLogMenu.MergeIndex = 8
        Me.refreshBetsLogMenu.Name = "refreshBetsLogMenu"
        Me.refreshBetsLogMenu.Size = New System.Drawing.Size(319, 26)
        Me.refreshBetsLogMenu.Text = "View Refresh Log"
        '
        'MenuItem124
        '
        Me.MenuItem124.MergeIndex = 9
        Me.MenuItem124.Name = "MenuItem124"
        Me.MenuItem124.Size = New System.Drawing.Size(319, 26)
        Me.MenuItem124.Text = "Market Overview Chart"
        '
        'TennisScoresMenuItem
        '
        Me.TennisScoresMenuItem.MergeIndex = 10
        Me.TennisScoresMenuItem.Name = "TennisScoresMenuItem"
        Me.TennisScoresMenuItem.Size = New System.Drawing.Size(319, 26)
        Me.TennisScoresMenuItem.Text = "Tennis Scores"
        '
        'MenuItem57
        '
        Me.MenuItem57.MergeIndex = 11
        Me.MenuItem57.Name = "MenuItem57"
        Me.MenuItem57.Size = New System.Drawing.Size(319, 26)
        Me.MenuItem57.Text = "Latest Horse Racing Results"
        '
        'MenuItem157
        '
        Me.MenuItem157.MergeIndex = 12
        Me.MenuItem157.Name = "MenuItem157"
        Me.MenuItem157.Size = New System.Drawing.Size(319, 26)
        Me.MenuItem157.Text = "Open Market By Id"
        '
        'MenuItem161
        '
        Me.MenuItem161.MergeIndex = 13
        Me.MenuItem161.Name = "MenuItem161"
        Me.MenuItem161.Size = New System.Drawing.Size(319, 26)
        Me.MenuItem161.Text = "Export Polled API Orders To File"
        '
        'HistoricalChartsToolStripMenuItem
        '
        Me.HistoricalChartsToolStripMenuItem.Name = "HistoricalChartsToolStripMenuItem"
        Me.HistoricalChartsToolStripMenuItem.Size = New System.Drawing.Size(319, 26)
        Me.HistoricalChartsToolStripMenuItem.Text = "Historical Charts"
        '
        'MenuItem7
        '
        Me.MenuItem7.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem8, Me.MenuItem49, Me.MenuItem138, Me.MenuItem50, Me.MenuItem68, Me.MenuItem72, Me.MirrorBetsMenuItem, Me.MenuItem76, Me.MenuItem81, Me.MenuItem165, Me.MenuItem166})
        Me.MenuItem7.MergeIndex = 4
        Me.MenuItem7.Name = "MenuItem7"
        Me.MenuItem7.Size = New System.Drawing.Size(77, 24)
        Me.MenuItem7.Text = "Account"
        '
        'MenuItem8
        '
        Me.MenuItem8.MergeIndex = 0
        Me.MenuItem8.Name = "MenuItem8"
        Me.MenuItem8.Size = New System.Drawing.Size(360, 26)
        Me.MenuItem8.Text = "Show Balance"
        '
        'MenuItem49
        '
        Me.MenuItem49.Checked = True
        Me.MenuItem49.CheckState = System.Windows.Forms.CheckState.Checked
        Me.MenuItem49.MergeIndex = 1
        Me.MenuItem49.Name = "MenuItem49"
        Me.MenuItem49.Size = New System.Drawing.Size(360, 26)
        Me.MenuItem49.Text = "Balance Visible"
        '
        'MenuItem138
        '
        Me.MenuItem138.Checked = True
        Me.MenuItem138.CheckState = System.Windows.Forms.CheckState.Checked
        Me.MenuItem138.MergeIndex = 2
        Me.MenuItem138.Name = "MenuItem138"
        Me.MenuItem138.Size = New System.Drawing.Size(360, 26)
        Me.MenuItem138.Text = "Commission Visible"
        '
        'MenuItem50
        '
        Me.MenuItem50.MergeIndex = 3
        Me.MenuItem50.Name = "MenuItem50"
        Me.MenuItem50.Size = New System.Drawing.Size(360, 26)
        Me.MenuItem50.Text = "View All Unmatched Bets"
        Me.MenuItem50.Visible = False
        '
        'MenuItem68
        '
        Me.MenuItem68.MergeIndex = 4
        Me.MenuItem68.Name = "MenuItem68"
        Me.MenuItem68.Size = New System.Drawing.Size(360, 26)
        Me.MenuItem68.Text = "Calculate Data Requests Allowed"
        Me.MenuItem68.Visible = False
        '
        'MenuItem72
        '
        Me.MenuItem72.MergeIndex = 5
        Me.MenuItem72.Name = "MenuItem72"
        Me.MenuItem72.Size = New System.Drawing.Size(360, 26)
        Me.MenuItem72.Text = "View Transaction Log"
        '
        'MirrorBetsMenuItem
        '
        Me.MirrorBetsMenuItem.MergeIndex = 6
        Me.MirrorBetsMenuItem.Name = "MirrorBetsMenuItem"
        Me.MirrorBetsMenuItem.Size = New System.Drawing.Size(360, 26)
        Me.MirrorBetsMenuItem.Text = "Mirror Bets"
        Me.MirrorBetsMenuItem.Visible = False
        '
        'MenuItem76
        '
        Me.MenuItem76.MergeIndex = 7
        Me.MenuItem76.Name = "MenuItem76"
        Me.MenuItem76.Size = New System.Drawing.Size(360, 26)
        Me.MenuItem76.Text = "Check Result Of Individual Bet Reference"
        Me.MenuItem76.Visible = False
        '
        'MenuItem81
        '
        Me.MenuItem81.MergeIndex = 8
        Me.MenuItem81.Name = "MenuItem81"
        Me.MenuItem81.Size = New System.Drawing.Size(360, 26)
        Me.MenuItem81.Text = "Dashboard"
        '
        'MenuItem165
        '
        Me.MenuItem165.MergeIndex = 9
        Me.MenuItem165.Name = "MenuItem165"
        Me.MenuItem165.Size = New System.Drawing.Size(360, 26)
        Me.MenuItem165.Text = "Test below minimum stakes"
        '
        'MenuItem166
        '
        Me.MenuItem166.MergeIndex = 10
        Me.MenuItem166.Name = "MenuItem166"
        Me.MenuItem166.Size = New System.Drawing.Size(360, 26)
        Me.MenuItem166.Text = "P&&L Statement"
        '
        'MenuItem9
        '
        Me.MenuItem9.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.excelLinkMenuItem, Me.MenuItem78, Me.excelLogMenuItem, Me.triggerBettingMenuItem, Me.MenuItem47, Me.MenuItem73, Me.MenuItem109})
        Me.MenuItem9.MergeIndex = 5
        Me.MenuItem9.Name = "MenuItem9"
        Me.MenuItem9.Size = New System.Drawing.Size(57, 24)
        Me.MenuItem9.Text = "Excel"
        '
        'excelLinkMenuItem
        '
        Me.excelLinkMenuItem.MergeIndex = 0
        Me.excelLinkMenuItem.Name = "excelLinkMenuItem"
        Me.excelLinkMenuItem.Size = New System.Drawing.Size(334, 26)
        Me.excelLinkMenuItem.Text = "Log Current Prices"
        '
        'MenuItem78
        '
        Me.MenuItem78.MergeIndex = 1
        Me.MenuItem78.Name = "MenuItem78"
        Me.MenuItem78.Size = New System.Drawing.Size(334, 26)
        Me.MenuItem78.Text = "Log Multiple Sheets Quick Link"
        '
        'excelLogMenuItem
        '
        Me.excelLogMenuItem.MergeIndex = 2
        Me.excelLogMenuItem.Name = "excelLogMenuItem"
        Me.excelLogMenuItem.Size = New System.Drawing.Size(334, 26)
        Me.excelLogMenuItem.Text = "Log Individual Price"
        Me.excelLogMenuItem.Visible = False
        '
        'triggerBettingMenuItem
        '
        Me.triggerBettingMenuItem.MergeIndex = 3
        Me.triggerBettingMenuItem.Name = "triggerBettingMenuItem"
        Me.triggerBettingMenuItem.Size = New System.Drawing.Size(334, 26)
        Me.triggerBettingMenuItem.Text = "Trigger Betting Enabled"
        Me.triggerBettingMenuItem.Visible = False
        '
        'MenuItem47
        '
        Me.MenuItem47.MergeIndex = 4
        Me.MenuItem47.Name = "MenuItem47"
        Me.MenuItem47.Size = New System.Drawing.Size(334, 26)
        Me.MenuItem47.Text = "Excel Connection Problem Diagnosis"
        Me.MenuItem47.Visible = False
        '
        'MenuItem73
        '
        Me.MenuItem73.MergeIndex = 5
        Me.MenuItem73.Name = "MenuItem73"
        Me.MenuItem73.Size = New System.Drawing.Size(334, 26)
        Me.MenuItem73.Text = "View Excel Error Log"
        '
        'MenuItem109
        '
        Me.MenuItem109.MergeIndex = 6
        Me.MenuItem109.Name = "MenuItem109"
        Me.MenuItem109.Size = New System.Drawing.Size(334, 26)
        Me.MenuItem109.Text = "Display Excel Link Activity"
        '
        'MenuItem11
        '
        Me.MenuItem11.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem14})
        Me.MenuItem11.MergeIndex = 6
        Me.MenuItem11.Name = "MenuItem11"
        Me.MenuItem11.Size = New System.Drawing.Size(107, 24)
        Me.MenuItem11.Text = "Auto Betting"
        Me.MenuItem11.Visible = False
        '
        'MenuItem14
        '
        Me.MenuItem14.MergeIndex = 0
        Me.MenuItem14.Name = "MenuItem14"
        Me.MenuItem14.Size = New System.Drawing.Size(314, 26)
        Me.MenuItem14.Text = "Lay 3 horses - stop loss in running"
        '
        'AutoBetMenuItem
        '
        Me.AutoBetMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AutoBetMenuItem1})
        Me.AutoBetMenuItem.MergeIndex = 7
        Me.AutoBetMenuItem.Name = "AutoBetMenuItem"
        Me.AutoBetMenuItem.Size = New System.Drawing.Size(107, 24)
        Me.AutoBetMenuItem.Text = "Auto Betting"
        '
        'AutoBetMenuItem1
        '
        Me.AutoBetMenuItem1.MergeIndex = 0
        Me.AutoBetMenuItem1.Name = "AutoBetMenuItem1"
        Me.AutoBetMenuItem1.Size = New System.Drawing.Size(156, 26)
        Me.AutoBetMenuItem1.Text = "Auto Bets"
        '
        'MenuItem63
        '
        Me.MenuItem63.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SWFRecordMenuItem})
        Me.MenuItem63.MergeIndex = 8
        Me.MenuItem63.Name = "MenuItem63"
        Me.MenuItem63.Size = New System.Drawing.Size(123, 24)
        Me.MenuItem63.Text = "Screen Capture"
        Me.MenuItem63.Visible = False
        '
        'SWFRecordMenuItem
        '
        Me.SWFRecordMenuItem.MergeIndex = 0
        Me.SWFRecordMenuItem.Name = "SWFRecordMenuItem"
        Me.SWFRecordMenuItem.Size = New System.Drawing.Size(266, 26)
        Me.SWFRecordMenuItem.Text = "Record activity in flash file"
        '
        'MenuItem48
        '
        Me.MenuItem48.MergeIndex = 9
        Me.MenuItem48.Name = "MenuItem48"
        Me.MenuItem48.Size = New System.Drawing.Size(106, 24)
        Me.MenuItem48.Text = "Bookmaking"
        Me.MenuItem48.Visible = False
        '
        'MenuItem27
        '
        Me.MenuItem27.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem28, Me.MenuItem43})
        Me.MenuItem27.MergeIndex = 10
        Me.MenuItem27.Name = "MenuItem27"
        Me.MenuItem27.Size = New System.Drawing.Size(98, 24)
        Me.MenuItem27.Text = "Debugging"
        Me.MenuItem27.Visible = False
        '
        'MenuItem28
        '
        Me.MenuItem28.MergeIndex = 0
        Me.MenuItem28.Name = "MenuItem28"
        Me.MenuItem28.Size = New System.Drawing.Size(245, 26)
        Me.MenuItem28.Text = "Display error messages"
        '
        'MenuItem43
        '
        Me.MenuItem43.MergeIndex = 1
        Me.MenuItem43.Name = "MenuItem43"
        Me.MenuItem43.Size = New System.Drawing.Size(245, 26)
        Me.MenuItem43.Text = "Save activity log"
        '
        'MenuItem31
        '
        Me.MenuItem31.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem32, Me.MenuItem33, Me.MenuItem54, Me.MenuItem55, Me.MenuItem70, Me.LayFieldWhenLayMatchedMenuItem, Me.LaySelectionWhenBackBetMatchedMenuItem, Me.LayInRunningBot1MenuItem})
        Me.MenuItem31.MergeIndex = 11
        Me.MenuItem31.Name = "MenuItem31"
        Me.MenuItem31.Size = New System.Drawing.Size(73, 24)
        Me.MenuItem31.Text = "Custom"
        Me.MenuItem31.Visible = False
        '
        'MenuItem32
        '
        Me.MenuItem32.MergeIndex = 0
        Me.MenuItem32.Name = "MenuItem32"
        Me.MenuItem32.Size = New System.Drawing.Size(401, 26)
        Me.MenuItem32.Text = "Cancel remaining lays and back when matched"
        Me.MenuItem32.Visible = False
        '
        'MenuItem33
        '
        Me.MenuItem33.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem34, Me.MenuItem35, Me.MenuItem36, Me.MenuItem37, Me.MenuItem38, Me.MenuItem39})
        Me.MenuItem33.MergeIndex = 1
        Me.MenuItem33.Name = "MenuItem33"
        Me.MenuItem33.Size = New System.Drawing.Size(401, 26)
        Me.MenuItem33.Text = "Record SP in Excel"
        Me.MenuItem33.Visible = False
        '
        'MenuItem34
        '
        Me.MenuItem34.MergeIndex = 0
        Me.MenuItem34.Name = "MenuItem34"
        Me.MenuItem34.Size = New System.Drawing.Size(320, 26)
        Me.MenuItem34.Text = "UK Horse Racing"
        '
        'MenuItem35
        '
        Me.MenuItem35.MergeIndex = 1
        Me.MenuItem35.Name = "MenuItem35"
        Me.MenuItem35.Size = New System.Drawing.Size(320, 26)
        Me.MenuItem35.Text = "Greyhounds"
        '
        'MenuItem36
        '
        Me.MenuItem36.MergeIndex = 2
        Me.MenuItem36.Name = "MenuItem36"
        Me.MenuItem36.Size = New System.Drawing.Size(320, 26)
        Me.MenuItem36.Text = "Get Results"
        '
        'MenuItem37
        '
        Me.MenuItem37.MergeIndex = 3
        Me.MenuItem37.Name = "MenuItem37"
        Me.MenuItem37.Size = New System.Drawing.Size(320, 26)
        Me.MenuItem37.Text = "Get Results (no Betfair)"
        '
        'MenuItem38
        '
        Me.MenuItem38.MergeIndex = 4
        Me.MenuItem38.Name = "MenuItem38"
        Me.MenuItem38.Size = New System.Drawing.Size(320, 26)
        Me.MenuItem38.Text = "Get Greyhound Results"
        '
        'MenuItem39
        '
        Me.MenuItem39.MergeIndex = 5
        Me.MenuItem39.Name = "MenuItem39"
        Me.MenuItem39.Size = New System.Drawing.Size(320, 26)
        Me.MenuItem39.Text = "Get Greyhound Results (no Betfair)"
        '
        'MenuItem54
        '
        Me.MenuItem54.MergeIndex = 2
        Me.MenuItem54.Name = "MenuItem54"
        Me.MenuItem54.Size = New System.Drawing.Size(401, 26)
        Me.MenuItem54.Text = "Lay favourite"
        Me.MenuItem54.Visible = False
        '
        'MenuItem55
        '
        Me.MenuItem55.MergeIndex = 3
        Me.MenuItem55.Name = "MenuItem55"
        Me.MenuItem55.Size = New System.Drawing.Size(401, 26)
        Me.MenuItem55.Text = "Auto Refresh Balance"
        Me.MenuItem55.Visible = False
        '
        'MenuItem70
        '
        Me.MenuItem70.MergeIndex = 4
        Me.MenuItem70.Name = "MenuItem70"
        Me.MenuItem70.Size = New System.Drawing.Size(401, 26)
        Me.MenuItem70.Text = "Greyhound system"
        Me.MenuItem70.Visible = False
        '
        'LayFieldWhenLayMatchedMenuItem
        '
        Me.LayFieldWhenLayMatchedMenuItem.MergeIndex = 5
        Me.LayFieldWhenLayMatchedMenuItem.Name = "LayFieldWhenLayMatchedMenuItem"
        Me.LayFieldWhenLayMatchedMenuItem.Size = New System.Drawing.Size(401, 26)
        Me.LayFieldWhenLayMatchedMenuItem.Text = "Lay field when lay matched"
        Me.LayFieldWhenLayMatchedMenuItem.Visible = False
        '
        'LaySelectionWhenBackBetMatchedMenuItem
        '
        Me.LaySelectionWhenBackBetMatchedMenuItem.MergeIndex = 6
        Me.LaySelectionWhenBackBetMatchedMenuItem.Name = "LaySelectionWhenBackBetMatchedMenuItem"
        Me.LaySelectionWhenBackBetMatchedMenuItem.Size = New System.Drawing.Size(401, 26)
        Me.LaySelectionWhenBackBetMatchedMenuItem.Text = "Lay selection when back bet matched"
        Me.LaySelectionWhenBackBetMatchedMenuItem.Visible = False
        '
        'LayInRunningBot1MenuItem
        '
        Me.LayInRunningBot1MenuItem.MergeIndex = 7
        Me.LayInRunningBot1MenuItem.Name = "LayInRunningBot1MenuItem"
        Me.LayInRunningBot1MenuItem.Size = New System.Drawing.Size(401, 26)
        Me.LayInRunningBot1MenuItem.Text = "Lay in running bot 1"
        Me.LayInRunningBot1MenuItem.Visible = False
        '
        'MenuItem44
        '
        Me.MenuItem44.MergeIndex = 12
        Me.MenuItem44.Name = "MenuItem44"
        Me.MenuItem44.Size = New System.Drawing.Size(105, 24)
        Me.MenuItem44.Text = "Subscription"
        '
        'MenuItem2
        '
        Me.MenuItem2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem74, Me.MenuItem75, Me.MenuItem16})
        Me.MenuItem2.MergeIndex = 13
        Me.MenuItem2.Name = "MenuItem2"
        Me.MenuItem2.Size = New System.Drawing.Size(55, 24)
        Me.MenuItem2.Text = "Help"
        '
        'MenuItem74
        '
        Me.MenuItem74.MergeIndex = 0
        Me.MenuItem74.Name = "MenuItem74"
        Me.MenuItem74.Size = New System.Drawing.Size(206, 26)
        Me.MenuItem74.Text = "User Forum"
        '
        'MenuItem75
        '
        Me.MenuItem75.MergeIndex = 1
        Me.MenuItem75.Name = "MenuItem75"
        Me.MenuItem75.Size = New System.Drawing.Size(206, 26)
        Me.MenuItem75.Text = "User Guide"
        '
        'MenuItem16
        '
        Me.MenuItem16.MergeIndex = 2
        Me.MenuItem16.Name = "MenuItem16"
        Me.MenuItem16.Size = New System.Drawing.Size(206, 26)
        Me.MenuItem16.Text = "Betfair API Status"
        '
        'MessageMenuItem
        '
        Me.MessageMenuItem.MergeIndex = 14
        Me.MessageMenuItem.Name = "MessageMenuItem"
        Me.MessageMenuItem.Size = New System.Drawing.Size(205, 24)
        Me.MessageMenuItem.Text = "Urgent message from Raldador"
        Me.MessageMenuItem.Visible = False
        '
        'LogoutMenuItem
        '
        Me.LogoutMenuItem.MergeIndex = 15
        Me.LogoutMenuItem.Name = "LogoutMenuItem"
        Me.LogoutMenuItem.Size = New System.Drawing.Size(70, 24)
        Me.LogoutMenuItem.Text = "Logout"
        '
        'MenuItem90
        '
        Me.MenuItem90.MergeIndex = 2
        Me.MenuItem90.Name = "MenuItem90"
        Me.MenuItem90.Size = New System.Drawing.Size(253, 26)
        Me.MenuItem90.Text = "All Forecast"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(253, 26)
        Me.ToolStripMenuItem1.Text = "All IRE Win"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(253, 26)
        Me.ToolStripMenuItem2.Text = "All IRE Place"
        '
        'Main
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(1014, 442)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.MenuPanel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "Main"
        Me.Text = "Betting Assistant"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Panel1.ResumeLayout(False)
        CType(Me.StatusBarPanel8, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuPanel.ResumeLayout(False)
        Me.MenuPanel.PerformLayout()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ReqCounterPanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TransCounterPanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PriceStreamingStatusBarPanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OrderStreamingStatusBarPanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SoundNotificationsStatusBarPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainMenu2.ResumeLayout(False)
        Me.MainMenu2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
