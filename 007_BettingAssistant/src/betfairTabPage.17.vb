Imports System.Threading

Partial Public Class betfairTabPage
    Inherits TabPage

#Region "Construction"

    ''' <summary>
    ''' Source of uniqueId: each tab page created gets the next number.
    ''' </summary>
    Private Shared lastUniqueId As Integer

    ''' <summary>
    ''' A market tab page. historic marks a tab that replays a recorded (historic) market;
    ''' parent is the top-level tab of a coupon when this page is one of its sub-market pages
    ''' (Nothing for a top-level tab), and row is then its row in the parent's grid layout (0 for
    ''' a top-level tab); altMarket is the alternative market the tab was opened for (0 for none).
    ''' Builds the tab's controls, its data tables and the refreshers it owns.
    ''' </summary>
    Public Sub New(ByVal historic As Boolean, ByVal parent As betfairTabPage, ByVal row As Integer, ByVal altMarket As Integer)
        MyBase.New()
        beingCreated = True
        historicMarket = historic
        parentTabPage = parent
        layoutRow = row
        altMarket_ = altMarket
        lastUniqueId += 1
        uniqueId = lastUniqueId
        If IsNothing(parent) AndAlso Not IsNothing(MainForm) Then
            ' A top-level tab is added at the end of the main tab control right after it is made.
            thisTabIndex = MainForm.TabControl1.TabCount
            isFirstTab = (thisTabIndex = 0)
        End If
        Text = "New tab"
        uiContext = SynchronizationContext.Current
        soundNotificationsEnabled = My.Settings.soundAlertEnabledOnEachTabByDefault

        createDataTables()
        createOwnedObjects()
        createControls()

        AddHandler throttleLimitChanged, AddressOf throttleChanged
        AddHandler pricesPanelTableLayoutPanel.gridAddedOrRemoved, AddressOf gridAddedOrRemoved
        AddHandler quickPickList.contentChanged, AddressOf quickPickListContentChanged
        AddHandler quickPickList.itemsDeleted, AddressOf quickPickItemsDeleted
        AddHandler BetfairOrderStream.ordersUpdated, AddressOf requestBetsRefresh
        AddHandler PricesStream.pricesUpdated, AddressOf pricesStreamUpdated
        AddHandler tennisScoresRefresher.scoresUpdated, AddressOf tennisScoresUpdated
        AddHandler refreshRaceDetailsObj.raceDetailsUpdated, AddressOf raceDetailsUpdated
        AddHandler CashoutMonitor.cashoutStatusChanged, AddressOf cashOutStatusChanged
        AddHandler Preferences.preferencesChanged, AddressOf gridPreferencesChanged

        currentRefreshRate = refreshRate.Value
        refreshTimer.Interval = CInt(Math.Max(100D, refreshRate.Value * 1000D))
        refreshTimer.Enabled = True
        beingCreated = False
    End Sub

    ''' <summary>
    ''' BetsData holds one row per runner of the market shown: its prices, stakes and profit
    ''' columns, all read as text. "index" is the row's position in the table, so a row of the
    ''' sorted view leads back to it; "sortKey" is the number the view is sorted on (gridSortOrder).
    ''' BetsManData holds the tab's bets, one row per bet and state
    ''' ("U" unmatched, "F" matched), keyed on both.
    ''' </summary>
    Private Sub createDataTables()
        BetsData = New DataTable("BetsData")
        For Each col As String In {"MarketId", "MarketType", "SelectionId", "Selection", "SubMarket", "handicap", "raceCardNo",
                                   "Back Odds 1", "Back Odds 2", "Back Odds 3", "Lay Odds 1", "Lay Odds 2", "Lay Odds 3",
                                   "Back Stake", "Lay Stake", "BackPrices", "LayPrices", "backOddsOffset", "layOddsOffset",
                                   "LevelProfitStake", "LevelProfitBetType", "LevelProfitOdds", "LevelProfitClosed", "FutureLevelProfit",
                                   "AltLevelProfitStake", "AltLevelProfitBetType", "AltLevelProfitOdds", "AltLevelProfitClosed", "AltFutureLevelProfit",
                                   "TradingModeLevelProfitStake", "AltTradingModeLevelProfitStake", "Reverse bet", "Liability", "BetStatus",
                                   "lastMatched", "totalMatched", "RequestedStake", "virtualBet", "reductionFactor", "MatchedOdds", "Dutch",
                                   "BetRef", "projectedSP", "layToBackOdds", "POM", "POMDirection"}
            BetsData.Columns.Add(col, GetType(String))
        Next
        ' Two ticks a runner, read as Booleans: in no dutch and not reversed until the user ticks them.
        For Each col As String In {"Dutch", "Reverse bet"}
            BetsData.Columns(col).DataType = GetType(Boolean)
            BetsData.Columns(col).DefaultValue = False
        Next
        BetsData.Columns.Add("index", GetType(Integer))
        BetsData.Columns.Add("sortKey", GetType(Decimal))

        BetsManData = New DataTable("BetsManData")
        For Each col As String In {"BetRef", "Status", "MarketId", "SelectionId", "Selection", "SubMarket", "Type", "Odds", "Stake"}
            BetsManData.Columns.Add(col, GetType(String))
        Next
        BetsManData.PrimaryKey = {BetsManData.Columns("BetRef"), BetsManData.Columns("Status")}
    End Sub

    ''' <summary>
    ''' The refreshers, lists and flags the tab's code reads from its start.
    ''' </summary>
    Private Sub createOwnedObjects()
        refreshPricesObj = New RefreshPrices(Me)
        refreshBetsObj = New RefreshBets(Me)
        bf = New BetfairAPI(False)
        refreshRaceDetailsObj = New UpdateRaceDetails
        excelSync = New Object
        marketLoadedFlag = New AutoResetEvent(False)
        pricesUpdateComplete = New ManualResetEvent(False)
        priceMoves = New Collection
        recordedBetRefs = New Collection
        activityLog = New Collection
        selecIdNames = New Hashtable
        runnerSelecIdOrder = New Hashtable
        customColGreenUpBets = New Hashtable
        popUpCharts = New ArrayList
        sortedOdds = New ArrayList
        sortedDividends = New ArrayList
        sortedDividends2 = New ArrayList
        sortedDividendsPlace = New ArrayList
        sortedDividendsPlace2 = New ArrayList
        AutoBets = New ArrayList
        autoSelectQueue = New ArrayList
        refreshLog = New ArrayList
        excelActivityLog = New ArrayList
        actualRefreshStopWatch = New Stopwatch
        randomClass = New Random
        ReDim priceHistory(0)
        ReDim priceHistory1(0)
        ReDim stdPresetBackStake(5)
        ReDim stdPresetLayStake(5)
        leftArrow = arrowImage(True)
        rightArrow = arrowImage(False)
        notesIcon = noteImage()
        refreshTimer = New System.Windows.Forms.Timer
        refreshSilksTimer = New System.Windows.Forms.Timer With {.Interval = 5000}
        selectMarketTimer = New System.Windows.Forms.Timer With {.Interval = 1000, .Enabled = True}
        timeBeforeOffCheckTimer = New System.Threading.Timer(AddressOf timeBeforeOffCheck, Nothing, 1000, 1000)
        TabControl2 = New TabControl
    End Sub

    ''' <summary>
    ''' Callback of timeBeforeOffCheckTimer, once a second: on the UI thread, the time to the
    ''' market's start goes to secondsUntilStart and timeFromStart ("HH:mm:ss", with a leading "-"
    ''' once the start has passed), is shown in the count down label, and countDownUpdated is raised.
    ''' </summary>
    Private Sub timeBeforeOffCheck(ByVal state As Object)
        Try
            If closing Or Not IsHandleCreated Or currentMarketId = "" Then Exit Sub
            BeginInvoke(New MethodInvoker(Sub()
                                              secondsUntilStart = CLng(DateDiff(DateInterval.Second, Now, eventStart))
                                              Dim t As TimeSpan = TimeSpan.FromSeconds(Math.Abs(secondsUntilStart))
                                              timeFromStart = If(secondsUntilStart < 0, "-", "") & String.Format("{0:00}:{1:00}:{2:00}", Math.Floor(t.TotalHours), t.Minutes, t.Seconds)
                                              If Not IsNothing(countDownLabel) Then
                                                  countDownLabel.Text = timeFromStart
                                                  countDownLabel.ForeColor = If(secondsUntilStart < 0, Color.Red, Color.Blue)
                                              End If
                                              RaiseEvent countDownUpdated()
                                          End Sub))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The Full stream box shows while prices stream, and the grid of the market shown takes the
    ''' columns the preferences now ask for.
    ''' </summary>
    Private Sub gridPreferencesChanged()
        If closing Or IsDisposed Then Exit Sub
        fullStreamCheckBox.Visible = My.Settings.streamPrices
        If currentMarketId = "" Or betfairInterfaceType <> 0 Then Exit Sub
        gridInterface.initGrid()
        resizeTableLayout()
    End Sub

    ''' <summary>
    ''' A small triangle pointing left or right, drawn in the grid's scroll cells.
    ''' </summary>
    Private Shared Function arrowImage(ByVal left As Boolean) As Image
        Dim bmp As New Bitmap(9, 9)
        Using g As Graphics = Graphics.FromImage(bmp)
            Dim pts() As Point = If(left, {New Point(7, 0), New Point(7, 8), New Point(2, 4)}, {New Point(1, 0), New Point(1, 8), New Point(6, 4)})
            g.FillPolygon(Brushes.Black, pts)
        End Using
        Return bmp
    End Function

    ''' <summary>
    ''' The marker drawn beside a runner that has notes.
    ''' </summary>
    Private Shared Function noteImage() As Image
        Dim bmp As New Bitmap(10, 12)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.FillRectangle(Brushes.LightYellow, 0, 0, 9, 11)
            g.DrawRectangle(Pens.DarkGoldenrod, 0, 0, 9, 11)
            For y As Integer = 3 To 9 Step 3
                g.DrawLine(Pens.Gray, 2, y, 7, y)
            Next
        End Using
        Return bmp
    End Function

    ''' <summary>
    ''' Lays the tab out: the markets on the left (the market tree's place and the quick pick
    ''' list), the options strip on top of the rest, and the prices area (header with the action
    ''' buttons, grid panel, bets manager) filling what is left.
    ''' The header's contents are placed by createGridControls when a market opens.
    ''' </summary>
    Private Sub createControls()
        SuspendLayout()

        ' The tab's context menu, which a right click on its tab opens (MarketsTabControl).
        closeMenuItem = New MyMenuItem With {.Text = "Close"}
        ctxMenu = New ContextMenu({closeMenuItem})
        ContextMenu = ctxMenu

        ' Prices area
        mainFillPanel = New CollapsibleGroupBox With {.Dock = DockStyle.Fill, .Text = ""}
        pricesPanel = New ToolStripContainer With {.Dock = DockStyle.Fill}
        pricesHeaderPanel = New Panel With {.Dock = DockStyle.Top, .Height = 84}
        pricesHeaderRightPanel = New Panel With {.Dock = DockStyle.Fill, .BackColor = My.Settings.gridInterfaceBackColor}
        pricesHeaderPanel.Controls.Add(pricesHeaderRightPanel)
        pricesPanelTableLayoutPanel = New GridPanel(Me)
        gridInterface = New StandardGridPanel(Me)
        laddersContainer = New MySplitContainer With {.Dock = DockStyle.Fill, .Visible = False}
        betsManagerMasterPanel = New Panel
        betsManagerPanel = New BetsManager
        betsManGrid = New BetsManagerGrid
        toolStrp = New ToolStrip
        myBetsToolStripButton = New ToolStripButton("My bets")
        myBetsOptionsToolStripButton = New ToolStripButton("Options")
        toolStrp.Items.Add(myBetsToolStripButton)
        toolStrp.Items.Add(myBetsOptionsToolStripButton)
        mainFillPanel.Controls.Add(pricesPanel)
        mainFillPanel.Controls.Add(laddersContainer)
        mainFillPanel.Controls.Add(pricesHeaderPanel)

        ' Header controls, placed when a market opens
        closeAllButton = New MyButton
        altCloseAllButton = New MyButton
        autoCashoutButton = New MyButton
        autoCloseCountDown = New Label
        autoCloseCancelButton = New PictureBox
        closeAllToolTip = New ToolTip
        totalMatchedLabel = New Label
        sortOrderLabel = New Label
        gridSortOrder = New MyComboBox
        ladderRaceStatusLabel = New Label With {.AutoSize = True}

        ' Markets on the left, the whole height of the tab: under the buttons of its top panel the
        ' market tree window stands over selectMarketBottomPanel1, and the quick pick list fills
        ' the rest, past marketsSplitter
        leftPanel = New CollapsibleGroupBox With {.Dock = DockStyle.Left, .Width = My.Settings.marketTreeWidth, .Text = "Markets"}
        quickPickPanel = New MyGroupBox With {.Dock = DockStyle.Fill, .Text = "Quick Pick (0)"}
        quickPickList = New MyListBox(Me) With {.Dock = DockStyle.Fill}
        quickPickPanel.Controls.Add(quickPickList)
        marketFavsButton = New MyButton With {.Text = "Add to favourites", .Dock = DockStyle.Top, .Height = 22}
        quickPickPanel.Controls.Add(marketFavsButton)
        leftPanel.Controls.Add(quickPickPanel)
        selectMarketTopPanel = New Panel With {.Dock = DockStyle.Top, .Height = 26}
        marketsRefreshButton = New MyButton With {.Dock = DockStyle.Left, .Width = 90, .Text = "Refresh tree"}
        marketSearchButton = New MyButton With {.Dock = DockStyle.Left, .Width = 70, .Text = "Search"}
        selectMarketClose = New Label With {.Dock = DockStyle.Right, .Width = 20, .Text = "X", .TextAlign = ContentAlignment.MiddleCenter}
        selectMarketTopPanel.Controls.AddRange({selectMarketClose, marketSearchButton, marketsRefreshButton})
        selectMarketBottomPanel1 = New Panel With {.Dock = DockStyle.Top}
        marketsSplitter = New Splitter With {.Dock = DockStyle.Top}
        leftPanel.Controls.AddRange({marketsSplitter, selectMarketBottomPanel1, selectMarketTopPanel})
        AddHandler leftPanel.Resize, Sub() selectMarketBottomPanel1.Height = (leftPanel.DisplayRectangle.Height - selectMarketTopPanel.Height) \ 2
        quickPickSplitter = New Splitter With {.Dock = DockStyle.Left}

        ' Options on top
        mainTopPanel = New Panel With {.Dock = DockStyle.Top, .Height = 120}
        masterTopRightPanel = New BettingOptionsTabControl With {.Dock = DockStyle.Fill}
        mainTopPanel.Controls.Add(masterTopRightPanel)
        createOptionControls()

        Controls.Add(mainFillPanel)
        Controls.Add(mainTopPanel)
        Controls.Add(quickPickSplitter)
        Controls.Add(leftPanel)
        ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' The betting options other code reads, one page of the options tab control per group.
    ''' </summary>
    Private Sub createOptionControls()
        refreshRate = New CustomNumericUpDown With {.DecimalPlaces = 2, .Minimum = 0.05D, .Maximum = 600D, .Increment = 0.5D, .Value = 1D}
        autoRefreshTickBox = New MyCheckBox With {.Text = "Auto refresh", .Checked = True}
        autoRefresh = autoRefreshTickBox.Checked
        fullStreamCheckBox = New MyCheckBox With {.Text = "Full stream", .Checked = My.Settings.fullStreamByDefault, .Visible = My.Settings.streamPrices}
        fullStreamingEnabled = fullStreamCheckBox.Checked
        throttleUpDown = New CustomNumericUpDown With {.Minimum = 0, .Maximum = 1000}
        throttleChanged()
        verifyBetsCheckBox = New MyCheckBox With {.Text = "Verify bets"}
        tradingModeCheckBox = New CheckBox With {.Text = "Trading mode"}
        AutoGreenCB = New MyCheckBox With {.Text = "Auto green up"}
        keepInPlayCheckbox = New MyCheckBox With {.Text = "Keep in play"}
        spInPlayCheckBox = New MyCheckBox With {.Text = "SP in play"}
        cancelAfterMatchCheckBox = New MyCheckBox With {.Text = "Cancel after match"}
        backOddsInput = New MyTextBox
        addOptionsPage("General", optionLabel("Refresh (s)"), refreshRate, autoRefreshTickBox, fullStreamCheckBox, optionLabel("Throttle"), throttleUpDown,
                       verifyBetsCheckBox, tradingModeCheckBox, AutoGreenCB, keepInPlayCheckbox, spInPlayCheckBox, cancelAfterMatchCheckBox,
                       optionLabel("Back odds"), backOddsInput)

        tickOffset = New CustomNumericUpDown With {.Minimum = -350, .Maximum = 350}
        tickOffsetFillPerc = New CustomNumericUpDown With {.Minimum = 0, .Maximum = 100, .Value = 100}
        tickOffsetDelay = New CustomNumericUpDown With {.DecimalPlaces = 2, .Minimum = 0, .Maximum = 3600}
        calcTicksAsPercCB = New MyCheckBox With {.Text = "Ticks as %"}
        keepTickOffsetInPlayCB = New MyCheckBox With {.Text = "Keep in play"}
        keepTickOffsetSPCB = New MyCheckBox With {.Text = "Keep SP"}
        dontWaitOffsetMatchCB = New CheckBox With {.Text = "Don't wait for match"}
        addOptionsPage("Tick offset", optionLabel("Ticks"), tickOffset, optionLabel("Fill %"), tickOffsetFillPerc, optionLabel("Delay (s)"), tickOffsetDelay,
                       calcTicksAsPercCB, keepTickOffsetInPlayCB, keepTickOffsetSPCB, dontWaitOffsetMatchCB)

        fillKillCheckBox = New MyCheckBox With {.Text = "Fill or kill"}
        fillKillBfAPICheckBox = New MyCheckBox With {.Text = "Exchange fill or kill"}
        fillKillDelay = New CustomNumericUpDown With {.DecimalPlaces = 1, .Minimum = 0, .Maximum = 3600, .Value = 5}
        addOptionsPage("Fill or kill", fillKillCheckBox, fillKillBfAPICheckBox, optionLabel("Delay (s)"), fillKillDelay)

        backOffsetUpDown = New OffsetNumericUpDown With {.Minimum = -100}
        layOffsetUpDown = New OffsetNumericUpDown With {.Minimum = -100}
        offsetRequestRightClickCB = New MyCheckBox With {.Text = "Right click"}
        addOptionsPage("Offset", optionLabel("Back"), backOffsetUpDown, optionLabel("Lay"), layOffsetUpDown, offsetRequestRightClickCB)

        altLevelProfitTickOffset = New OffsetNumericUpDown With {.Minimum = -100, .Maximum = 100, .Value = Math.Max(-100, Math.Min(100, My.Settings.altLevelProfitTickOffset))}
        altLevelProfitOffsetOpposing = New MyCheckBox With {.Text = "Opposing", .Checked = My.Settings.altLevelProfitOffsetOpposing}
        altLevelProfitVisible = New MyCheckBox With {.Text = "Show alt close", .Checked = My.Settings.altLevelProfitEnabled}
        addOptionsPage("Alt level profit", optionLabel("Ticks"), altLevelProfitTickOffset, altLevelProfitOffsetOpposing, altLevelProfitVisible)

        overrideOddsCheckBox = New MyCheckBox With {.Text = "Override back odds"}
        overrideBackOddsTB = New MyTextBox
        overrideLayOddsCheckbox = New MyCheckBox With {.Text = "Override lay odds"}
        overrideLayOddsTB = New MyTextBox
        addOptionsPage("Override odds", overrideOddsCheckBox, overrideBackOddsTB, overrideLayOddsCheckbox, overrideLayOddsTB)
        ' The boxes that only count while their check box is ticked start as their check box is.
        fillKillCheckBox_CheckedChanged(Nothing, Nothing)
        overrideOddsCheckBox_CheckedChanged(Nothing, Nothing)
        overrideLayOddsCheckbox_CheckedChanged(Nothing, Nothing)

        fieldBetEnableTickOffset = New MyCheckBox With {.Text = "Tick offset"}
        fieldBetEnableStopLoss = New MyCheckBox With {.Text = "Stop loss"}
        fieldBetEnableFillOrKill = New MyCheckBox With {.Text = "Fill or kill"}
        stakeInput = New MyTextBox
        backFieldButton = New MyButton With {.Text = "Back field", .Width = 90, .BackColor = My.Settings.backOddsColor}
        oddsInput = New MyTextBox
        button1 = New MyButton With {.Text = "Lay field", .Width = 90, .BackColor = My.Settings.layOddsColor}
        addOptionsPage("Field bets", optionLabel("Stake"), stakeInput, backFieldButton, optionLabel("Lay odds"), oddsInput, button1,
                       fieldBetEnableTickOffset, fieldBetEnableStopLoss, fieldBetEnableFillOrKill)

        dutchBackRadio = New MyRadioButton With {.Text = "Back", .Checked = True, .AutoSize = True}
        dutchLayRadio = New MyRadioButton With {.Text = "Lay", .AutoSize = True}
        dutchProfit = True
        dutchLabel = New Label With {.Text = "Profit", .AutoSize = True, .Margin = New Padding(3, 6, 0, 0)}
        dutchProfitInput = New MyTextBox With {.Text = If(My.Settings.defaultDutchProfit <> 0, My.Settings.defaultDutchProfit.ToString, "")}
        PlaceDutchBetButton = New MyButton With {.Text = "Place dutch bets", .AutoSize = True}
        dutchWarningLabel = New Label With {.AutoSize = True, .ForeColor = Color.Red, .Margin = New Padding(3, 6, 0, 0)}
        addOptionsPage("Dutching", dutchBackRadio, dutchLayRadio, dutchLabel, dutchProfitInput, PlaceDutchBetButton, dutchWarningLabel)

        stopLossOptionsPanel = New StopLossOptionsPanel
        stopLossOptionsPanel.tb_ = Me
        ' The runners to pick from are those of the market loaded last.
        stopLossSelection = New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 160}
        AddHandler marketLoaded, Sub()
                                     stopLossSelection.Items.Clear()
                                     For Each row As DataRow In BetsData.Rows
                                         stopLossSelection.Items.Add(row("Selection").ToString)
                                     Next
                                 End Sub
        stopLossSubmitButton = New Button With {.Text = "Add stop loss", .AutoSize = True}
        addOptionsPage("Stop loss", stopLossOptionsPanel, stopLossSelection, stopLossSubmitButton)
    End Sub

    ''' <summary>
    ''' The buttons above the ladders: back to the grid, the runners' charts, the live video, cancel
    ''' all, hedge all and cross matching.
    ''' Made anew with each set of ladders, as the grid's header makes its own; returns the height
    ''' they take.
    ''' </summary>
    Private Function createLadderControls() As Integer
        ladderToGridButton = New MyButton With {.Text = "Grid interface", .Left = 2, .Top = 2, .Width = 100, .Height = 20, .BackColor = Color.LightGray}
        ladderChartsButton = New MyButton With {.Text = "Charts", .Left = 106, .Top = 2, .Width = 70, .Height = 20, .BackColor = Color.LightGray}
        ladderLiveStreamButton = New MyButton With {.Text = "Live stream", .Left = 180, .Top = 2, .Width = 90, .Height = 20, .BackColor = Color.LightGray}
        ladderCancelAllButton = New MyButton With {.Text = "Cancel all", .Left = 274, .Top = 2, .Width = 80, .Height = 20, .BackColor = Color.LightGray}
        ladderCloseAllLabel = New Label With {.Text = "Hedge all", .Left = 358, .Top = 2, .Width = 70, .Height = 20, .BackColor = Color.LightGray,
                                              .BorderStyle = BorderStyle.FixedSingle, .TextAlign = ContentAlignment.MiddleCenter}
        ladderXMButton = New MyButton With {.Text = "Cross matching", .Left = 432, .Top = 2, .Width = 110, .Height = 20, .BackColor = Color.LightGray}
        laddersContainer.Panel1.Controls.AddRange({ladderToGridButton, ladderChartsButton, ladderLiveStreamButton, ladderCancelAllButton, ladderCloseAllLabel, ladderXMButton})
        Return 24
    End Function

    Private Shared Function optionLabel(ByVal caption As String) As Label
        Return New Label With {.Text = caption, .AutoSize = True, .Margin = New Padding(3, 6, 0, 0)}
    End Function

    Private Sub addOptionsPage(ByVal title As String, ByVal ParamArray ctls() As Control)
        Dim page As New TabPage(title)
        Dim flow As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoScroll = True}
        For Each c As Control In ctls
            flow.Controls.Add(c)
        Next
        page.Controls.Add(flow)
        masterTopRightPanel.TabPages.Add(page)
    End Sub

#End Region

#Region "Logs, notes and Excel calls"

    ''' <summary>
    ''' Adds a time-stamped line to the tab's Excel activity log, which keeps the latest 200
    ''' lines.
    ''' </summary>
    Public Sub excelActivityLogAdd(ByVal msg As String)
        Try
            If IsNothing(excelActivityLog) Then excelActivityLog = New ArrayList
            SyncLock excelActivityLog
                excelActivityLog.Add(Format(Now, "HH:mm:ss.fff") & " " & msg)
                If excelActivityLog.Count > 200 Then excelActivityLog.RemoveAt(0)
            End SyncLock
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reads the saved notes of each runner of the market (as the Notes form keeps them) into
    ''' horseNotesText, with horseNotesFlag set where there are any, and redraws the grid.
    ''' </summary>
    Public Sub lookupHorseNotes()
        Try
            Dim s As Notes.sportEnum = Notes.sportEnum.HorseRacing
            If greyhoundRacing Then s = Notes.sportEnum.Greyhounds
            If golf Then s = Notes.sportEnum.Golf
            Dim n As Integer = BetsData.Rows.Count
            Dim flags(Math.Max(n - 1, 0)) As Boolean
            Dim texts(Math.Max(n - 1, 0)) As String
            For i As Integer = 0 To n - 1
                Dim path As String = Notes.notesFile(s, BetsData.Rows(i)("Selection").ToString)
                texts(i) = If(IO.File.Exists(path), IO.File.ReadAllText(path), "")
                flags(i) = texts(i).Trim <> ""
            Next
            horseNotesText = texts
            horseNotesFlag = flags
            refreshGridCellsOnUiThread()
        Catch ex As Exception
            logDiagnostic(Me, "lookupHorseNotes:" & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Lays the field from an Excel trigger: keepBet is the in-play handling of the bets (as the
    ''' trigger's -IP/-SP options set it). Returns "OK" when every bet was placed, else the reason:
    ''' "ERROR_" and the failed request's or bet's error code.
    ''' </summary>
    Public Function layField(ByVal odds As String, ByVal stake As String, ByVal keepBet As Byte) As String
        Dim results As MultiBetResults = Nothing
        Dim desc As String = layField(odds, stake, False, keepBet, 0, -2D, False, results)
        If desc = "" Then Return "No runners to lay"
        If IsNothing(results) Then Return "ERROR_" & PlaceBetsErrorEnum.API_ERROR.ToString
        If results.errorCode <> PlaceBetsErrorEnum.OK Then Return "ERROR_" & results.errorCode.ToString
        For Each b As PlaceBetsResult In results.bets
            If IsNothing(b) Then Return "ERROR_" & PlaceBetsErrorEnum.API_ERROR.ToString
            If Not b.success Then Return "ERROR_" & b.resultCode.ToString
        Next
        Return "OK"
    End Function

#End Region

End Class
