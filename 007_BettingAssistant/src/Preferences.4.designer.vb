Partial Class Preferences
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.IgnoreMinPayoutCB = New System.Windows.Forms.CheckBox()
        Me.MaxLiabPopupEnabled = New System.Windows.Forms.CheckBox()
        Me.UnmatchedBetsInLiab = New System.Windows.Forms.CheckBox()
        Me.altLayStakeTB = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.MaxLiabPerClickCB = New System.Windows.Forms.CheckBox()
        Me.layAt1000TB = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.altBackStakeTB = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.maxLiability = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.dutchProfit = New System.Windows.Forms.TextBox()
        Me.layStake = New System.Windows.Forms.TextBox()
        Me.backStake = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GridFontAndSizeTB = New System.Windows.Forms.TextBox()
        Me.Label87 = New System.Windows.Forms.Label()
        Me.IncludeNonRunnersOnGridCB = New System.Windows.Forms.CheckBox()
        Me.SingleClickFeedBackGridCB = New System.Windows.Forms.CheckBox()
        Me.ClickingProfitColumnUpdatesUnmatchedCB = New System.Windows.Forms.CheckBox()
        Me.ShowJockeyOnGrid = New System.Windows.Forms.CheckBox()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.GridAmountDecimals = New System.Windows.Forms.NumericUpDown()
        Me.GridStakeButtonsVisible = New System.Windows.Forms.CheckBox()
        Me.GridColumnHeadersVisible = New System.Windows.Forms.CheckBox()
        Me.SolidSelectionHilite = New System.Windows.Forms.CheckBox()
        Me.IgnoreRedLevelProfit = New System.Windows.Forms.CheckBox()
        Me.KeepSelectionNameVisibleWhenHiding = New System.Windows.Forms.CheckBox()
        Me.RightClickReverseBetsIncludeCustomCols = New System.Windows.Forms.CheckBox()
        Me.DisplayMarketPathInHeader = New System.Windows.Forms.CheckBox()
        Me.SingleClickRedCursor = New System.Windows.Forms.CheckBox()
        Me.FlashLastTraded = New System.Windows.Forms.CheckBox()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.ToolTipInitialDelay = New System.Windows.Forms.NumericUpDown()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.StretchSilksImage = New System.Windows.Forms.CheckBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.SelecToolTipDelay = New System.Windows.Forms.NumericUpDown()
        Me.MouseWheelScrollsGrid = New System.Windows.Forms.CheckBox()
        Me.HiliteCrossMatching = New System.Windows.Forms.CheckBox()
        Me.GridRowHeight = New System.Windows.Forms.NumericUpDown()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.CancelBetsOnLevelProfitGrid = New System.Windows.Forms.CheckBox()
        Me.RightClickReversesBets = New System.Windows.Forms.CheckBox()
        Me.BackLayPricesShaded = New System.Windows.Forms.CheckBox()
        Me.SingleLevelProfit = New System.Windows.Forms.CheckBox()
        Me.MouseOverHighlightsSelection = New System.Windows.Forms.CheckBox()
        Me.Prices3DEffect = New System.Windows.Forms.CheckBox()
        Me.HighlightUnmatchedOdds = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.CheckedListBox1 = New System.Windows.Forms.CheckedListBox()
        Me.UseBetsManagerCB = New System.Windows.Forms.CheckBox()
        Me.HiliteFavsCB = New System.Windows.Forms.CheckBox()
        Me.fillMissingPricesCheckBox = New System.Windows.Forms.CheckBox()
        Me.revBetsByDefault = New System.Windows.Forms.CheckBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.QuickPickFontTB = New System.Windows.Forms.TextBox()
        Me.Label88 = New System.Windows.Forms.Label()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.AutoCheckStartTimesCB = New System.Windows.Forms.CheckBox()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.QuickPickExcludeText = New System.Windows.Forms.TextBox()
        Me.StaggerStartTimes = New System.Windows.Forms.CheckBox()
        Me.SortSoccerFixturesByTime = New System.Windows.Forms.CheckBox()
        Me.ExcludeBelowTotal = New System.Windows.Forms.TextBox()
        Me.ExcludeBelowMatchedLabel = New System.Windows.Forms.Label()
        Me.ExcludeGreyhoundPlaceMarkets = New System.Windows.Forms.CheckBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.RetainQuickPickList = New System.Windows.Forms.CheckBox()
        Me.HiliteQuickPickOnMouseOver = New System.Windows.Forms.CheckBox()
        Me.PlaceBeforeWin = New System.Windows.Forms.CheckBox()
        Me.ExcludePlaceMarkets = New System.Windows.Forms.CheckBox()
        Me.HideTreeTimes = New System.Windows.Forms.CheckBox()
        Me.ShadedMarketTree = New System.Windows.Forms.CheckBox()
        Me.AutoLoadOnNewPage = New System.Windows.Forms.CheckBox()
        Me.WinAndPlaceCheckBox = New System.Windows.Forms.CheckBox()
        Me.LoadTodaysPlusHours = New NumericUpDownNoMouseWheel()
        Me.AutoLoadMarketsList = New System.Windows.Forms.CheckedListBox()
        Me.OnlyToday = New System.Windows.Forms.CheckBox()
        Me.quickPickAboveMarketsTreeCB = New System.Windows.Forms.CheckBox()
        Me.LoadSepVenuesCB = New System.Windows.Forms.CheckBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.COMTabPage = New System.Windows.Forms.TabPage()
        Me.EnableAPICB = New System.Windows.Forms.CheckBox()
        Me.comPort = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.comIPAddressTB = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.COMServerEnabledCB = New System.Windows.Forms.CheckBox()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.SingleClickFeedBackLadderCB = New System.Windows.Forms.CheckBox()
        Me.ShowSelecToolTipCB = New System.Windows.Forms.CheckBox()
        Me.LadderHighlightAllOffersCB = New System.Windows.Forms.CheckBox()
        Me.LadderWhiteBackgroundNoOffersCB = New System.Windows.Forms.CheckBox()
        Me.DisplaySaddleClothLadder = New System.Windows.Forms.CheckBox()
        Me.HiliteCrossover = New System.Windows.Forms.CheckBox()
        Me.LadderDepth = New System.Windows.Forms.NumericUpDown()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.LadderLastPriceMatchedChartWidth = New System.Windows.Forms.NumericUpDown()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.Highlight60SecsTradedVolLabel = New System.Windows.Forms.Label()
        Me.Highlight60SecsTradedVolValue = New System.Windows.Forms.NumericUpDown()
        Me.Highlight60SecsTradedVolCB = New System.Windows.Forms.CheckBox()
        Me.TradedVolNextToLastPriceMatched = New System.Windows.Forms.CheckBox()
        Me.LevelProfitChartInLevelProfitColumn = New System.Windows.Forms.CheckBox()
        Me.TradedVolRatioOfLargestAmount = New System.Windows.Forms.CheckBox()
        Me.DisplayStallDrawLadder = New System.Windows.Forms.CheckBox()
        Me.LadderDisplayStakeChangingOdds = New System.Windows.Forms.CheckBox()
        Me.LadderPopUpMinimiseWithMainWindow = New System.Windows.Forms.CheckBox()
        Me.SingleClickRedCursorLadder = New System.Windows.Forms.CheckBox()
        Me.LadderRightClickConditionalBet = New System.Windows.Forms.CheckBox()
        Me.LadderDisplayJockey = New System.Windows.Forms.CheckBox()
        Me.AutoCentre = New System.Windows.Forms.CheckBox()
        Me.ThrottleLimitAdjust = New System.Windows.Forms.CheckBox()
        Me.CancelBetsOnLevelProfitLadder = New System.Windows.Forms.CheckBox()
        Me.NrLadders = New System.Windows.Forms.NumericUpDown()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.PriceMoveChart = New System.Windows.Forms.CheckBox()
        Me.ReverseLadder = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.StopLossOffset = New System.Windows.Forms.NumericUpDown()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.AutoSelectFirstPresetStake = New System.Windows.Forms.CheckBox()
        Me.LadderFontSize = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.FontButton = New System.Windows.Forms.Button()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.LadderRowHeight = New System.Windows.Forms.NumericUpDown()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.IncludeBelowMinInMarketDepth = New System.Windows.Forms.CheckBox()
        Me.ShowGreyhoundInfo = New System.Windows.Forms.CheckBox()
        Me.ShowBelowMin = New System.Windows.Forms.CheckBox()
        Me.CentreLadderAtOddsByDefault = New System.Windows.Forms.CheckBox()
        Me.CentreLadderAt = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.ShowSilksOnLadder = New System.Windows.Forms.CheckBox()
        Me.DefaultLadderChart = New System.Windows.Forms.ComboBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.displayLevelProfitColumn = New System.Windows.Forms.CheckBox()
        Me.DisplayGraph = New System.Windows.Forms.CheckBox()
        Me.CompressedLadder = New System.Windows.Forms.CheckBox()
        Me.IncludeTradedVolumeCB = New System.Windows.Forms.CheckBox()
        Me.IncludeMarketDepthCB = New System.Windows.Forms.CheckBox()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.StreamConflationMs = New System.Windows.Forms.NumericUpDown()
        Me.ThrottleWarningLabel = New System.Windows.Forms.Label()
        Me.SecondsBeforeRefreshChange = New System.Windows.Forms.NumericUpDown()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.RefreshRateBeforeStart = New System.Windows.Forms.NumericUpDown()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.SeparateRefreshBeforeStart = New System.Windows.Forms.CheckBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.ThrottleLimitUpDown = New System.Windows.Forms.NumericUpDown()
        Me.ThrottleReqCB = New System.Windows.Forms.CheckBox()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.Label86 = New System.Windows.Forms.Label()
        Me.ExcelFolderExpiryDays = New System.Windows.Forms.NumericUpDown()
        Me.Label85 = New System.Windows.Forms.Label()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.ExcelResultsFolderTB = New System.Windows.Forms.TextBox()
        Me.Label84 = New System.Windows.Forms.Label()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.SelecToolTipFontButton = New System.Windows.Forms.Button()
        Me.NotesPopUpMaxWidth = New System.Windows.Forms.NumericUpDown()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.MaxDiagLogFileSize = New System.Windows.Forms.NumericUpDown()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.SaveTransLogOnExit = New System.Windows.Forms.CheckBox()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.HorseNotesFolder = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TabPage8 = New System.Windows.Forms.TabPage()
        Me.MarketInPlayWAVEnabledCB = New System.Windows.Forms.CheckBox()
        Me.MarketInPlayWAVPreviewButton = New System.Windows.Forms.Button()
        Me.MarketInPlayWAVBrowseButton = New System.Windows.Forms.Button()
        Me.MarketInPlayWAVTB = New System.Windows.Forms.TextBox()
        Me.Label76 = New System.Windows.Forms.Label()
        Me.SecondsFromEventStartUD = New System.Windows.Forms.NumericUpDown()
        Me.SoundAlertEnabledOnEachTabCB = New System.Windows.Forms.CheckBox()
        Me.MatchedBetAlertEnabled = New System.Windows.Forms.CheckBox()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.MatchedBetAlertWAV = New System.Windows.Forms.TextBox()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.ThirtySecondSoundEnabled = New System.Windows.Forms.CheckBox()
        Me.SuspendSoundEnabled = New System.Windows.Forms.CheckBox()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.eventStartWAV = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.suspendWAVfileInput = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage9 = New System.Windows.Forms.TabPage()
        Me.ButtonBordersBtn = New System.Windows.Forms.CheckBox()
        Me.DPIAwareCB = New System.Windows.Forms.CheckBox()
        Me.ScrollBarsWidth = New System.Windows.Forms.NumericUpDown()
        Me.Label90 = New System.Windows.Forms.Label()
        Me.MenuFontSizeTB = New System.Windows.Forms.TextBox()
        Me.Label89 = New System.Windows.Forms.Label()
        Me.HiliteUnselectedTabsWhenSuspendedCB = New System.Windows.Forms.CheckBox()
        Me.SingleInstanceCB = New System.Windows.Forms.CheckBox()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.TabsRightRB = New System.Windows.Forms.RadioButton()
        Me.TabsLeftRB = New System.Windows.Forms.RadioButton()
        Me.TabsBottomRB = New System.Windows.Forms.RadioButton()
        Me.TabsTopRB = New System.Windows.Forms.RadioButton()
        Me.AllowKeepBetsInPlayCB = New System.Windows.Forms.CheckBox()
        Me.AutoLevelStopLossDefault = New System.Windows.Forms.CheckBox()
        Me.AutoLevelTickOffsetDefault = New System.Windows.Forms.CheckBox()
        Me.AutoSelectLadderOnTabSelect = New System.Windows.Forms.CheckBox()
        Me.RecordCurrentOrdersCB = New System.Windows.Forms.CheckBox()
        Me.DisplayRaceStatusCB = New System.Windows.Forms.CheckBox()
        Me.NoRollUpCB = New System.Windows.Forms.CheckBox()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.FullPricesStreamByDefaultCheckBox = New System.Windows.Forms.CheckBox()
        Me.StreamOrdersCB = New System.Windows.Forms.CheckBox()
        Me.StreamPricesCB = New System.Windows.Forms.CheckBox()
        Me.PlaceOrderWaitMatch = New System.Windows.Forms.CheckBox()
        Me.AllowUnmatchedSPInPlay = New System.Windows.Forms.CheckBox()
        Me.WithdDrawalRepriceOptions = New System.Windows.Forms.GroupBox()
        Me.WithdrawalDontReprice = New System.Windows.Forms.RadioButton()
        Me.WithdrawalCancel = New System.Windows.Forms.RadioButton()
        Me.WithdrawalReprice = New System.Windows.Forms.RadioButton()
        Me.ShowCrossMatchedPrices = New System.Windows.Forms.CheckBox()
        Me.RollUpStakes = New System.Windows.Forms.NumericUpDown()
        Me.RememberPlaceBetPosition = New System.Windows.Forms.CheckBox()
        Me.hiliteUnselectedTabsOnBetMatch = New System.Windows.Forms.CheckBox()
        Me.MyBetsDisplayedByDefault = New System.Windows.Forms.CheckBox()
        Me.StakingMode = New System.Windows.Forms.ComboBox()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.TitleBarSubInfo = New System.Windows.Forms.CheckBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.BalanceRefreshRate = New System.Windows.Forms.NumericUpDown()
        Me.TickOffsetWaitMatch = New System.Windows.Forms.CheckBox()
        Me.CalcTickPercOnDecimal = New System.Windows.Forms.CheckBox()
        Me.CrossMatching = New System.Windows.Forms.CheckBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.TabWidth = New System.Windows.Forms.NumericUpDown()
        Me.TwoLineTabTitle = New System.Windows.Forms.CheckBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.RightClickCloseTab = New System.Windows.Forms.RadioButton()
        Me.CloseButtonOnTab = New System.Windows.Forms.RadioButton()
        Me.MarketInfoOnTab = New System.Windows.Forms.CheckBox()
        Me.MarketTreeVisible = New System.Windows.Forms.CheckBox()
        Me.MultiRowTabs = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.KeepOffsetAtSP = New System.Windows.Forms.RadioButton()
        Me.KeepOffsetInPlay = New System.Windows.Forms.RadioButton()
        Me.CancelInPlay = New System.Windows.Forms.RadioButton()
        Me.SPInPlay = New System.Windows.Forms.RadioButton()
        Me.KeepInPlay = New System.Windows.Forms.RadioButton()
        Me.BetsManagerVisible = New System.Windows.Forms.CheckBox()
        Me.BettingOptionsVisible = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.LadderIsDefault = New System.Windows.Forms.RadioButton()
        Me.GridIsDefault = New System.Windows.Forms.RadioButton()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.ChartMaxHours = New System.Windows.Forms.NumericUpDown()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.nettProfitLossCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.RefreshRate = New System.Windows.Forms.NumericUpDown()
        Me.verifyBetsByDefaultCheckBox = New System.Windows.Forms.CheckBox()
        Me.TabPage10 = New System.Windows.Forms.TabPage()
        Me.BetfairWebServer = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.PlaceBets_API = New System.Windows.Forms.CheckBox()
        Me.ListBets_API = New System.Windows.Forms.CheckBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Prices_API = New System.Windows.Forms.CheckBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.TabPage11 = New System.Windows.Forms.TabPage()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.CtrlKeyOverridesVerifyBetsCB = New System.Windows.Forms.CheckBox()
        Me.ScreenRecordMainAndLadder = New System.Windows.Forms.CheckBox()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.ScreenRecordingLimit = New System.Windows.Forms.NumericUpDown()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.StartStopRecordingCB = New System.Windows.Forms.CheckBox()
        Me.F4TogglesCrossMatching = New System.Windows.Forms.CheckBox()
        Me.F3CancelsUnmatched = New System.Windows.Forms.CheckBox()
        Me.ToggleStopLoss = New System.Windows.Forms.CheckBox()
        Me.ToggleTickOffset = New System.Windows.Forms.CheckBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.HideSelectionHotKeyCB = New System.Windows.Forms.CheckBox()
        Me.GridStakeHotKeysCB = New System.Windows.Forms.CheckBox()
        Me.GridAltKeyReversesOdds = New System.Windows.Forms.CheckBox()
        Me.GridDeleteKey = New System.Windows.Forms.CheckBox()
        Me.GridPageUpDownKeys = New System.Windows.Forms.CheckBox()
        Me.gridCancelLayBetsHotKeyEnabled = New System.Windows.Forms.CheckBox()
        Me.gridCancelBackBetsHotKeyEnabled = New System.Windows.Forms.CheckBox()
        Me.SpaceBarTogglesOverrideOdds = New System.Windows.Forms.CheckBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.SSortsLaddersCB = New System.Windows.Forms.CheckBox()
        Me.MCentresAllLaddersCheckBox = New System.Windows.Forms.CheckBox()
        Me.LadderStakeHotKeysEnabled = New System.Windows.Forms.CheckBox()
        Me.CClosesPosition = New System.Windows.Forms.CheckBox()
        Me.ZCancelsLayBets = New System.Windows.Forms.CheckBox()
        Me.XCancelsBackBets = New System.Windows.Forms.CheckBox()
        Me.TabPage12 = New System.Windows.Forms.TabPage()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.LayWomPerc3 = New System.Windows.Forms.NumericUpDown()
        Me.LayWomPerc2 = New System.Windows.Forms.NumericUpDown()
        Me.LayWomPerc1 = New System.Windows.Forms.NumericUpDown()
        Me.BackWomPerc3 = New System.Windows.Forms.NumericUpDown()
        Me.BackWomPerc2 = New System.Windows.Forms.NumericUpDown()
        Me.BackWomPerc1 = New System.Windows.Forms.NumericUpDown()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.TabPage13 = New System.Windows.Forms.TabPage()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.LiveVideoExternalChromeSize = New System.Windows.Forms.NumericUpDown()
        Me.Label67 = New System.Windows.Forms.Label()
        Me.LiveVideoScrollBarsCB = New System.Windows.Forms.CheckBox()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.ExternalBrowserOnTopCB = New System.Windows.Forms.CheckBox()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.BuiltInBrowserExternalRB = New System.Windows.Forms.RadioButton()
        Me.ExternalBrowserRB = New System.Windows.Forms.RadioButton()
        Me.BuiltInBrowserRB = New System.Windows.Forms.RadioButton()
        Me.TabPage14 = New System.Windows.Forms.TabPage()
        Me.HistoricStartTimeType = New System.Windows.Forms.ComboBox()
        Me.Label75 = New System.Windows.Forms.Label()
        Me.IndicateCloseTimeLabel = New System.Windows.Forms.Label()
        Me.IndicateInPlayTimeLabel = New System.Windows.Forms.Label()
        Me.IndicateStartTimeLabel = New System.Windows.Forms.Label()
        Me.IndicateHistoricCloseTimeCB = New System.Windows.Forms.CheckBox()
        Me.IndicateHistoricInPlayTimeCB = New System.Windows.Forms.CheckBox()
        Me.IndicateHistoricStartTimeCB = New System.Windows.Forms.CheckBox()
        Me.HistoricAutoAdvanceBefore = New System.Windows.Forms.NumericUpDown()
        Me.HistoricAutoAdvanceAfter = New System.Windows.Forms.NumericUpDown()
        Me.Label74 = New System.Windows.Forms.Label()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.HistoricAfterClosedMinutes = New System.Windows.Forms.NumericUpDown()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.HistoricUseMarketRefreshRateCB = New System.Windows.Forms.CheckBox()
        Me.IncludeHistoricTradedVolumeCB = New System.Windows.Forms.CheckBox()
        Me.CompressHistoricDataCB = New System.Windows.Forms.CheckBox()
        Me.HistoricAccountBalanceTB = New System.Windows.Forms.TextBox()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.HistoricDataAmountCB = New System.Windows.Forms.ComboBox()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.TabPage15 = New System.Windows.Forms.TabPage()
        Me.tpdMapTypeGB = New System.Windows.Forms.GroupBox()
        Me.TPDOutLineRB = New System.Windows.Forms.RadioButton()
        Me.TPDSatelliteRB = New System.Windows.Forms.RadioButton()
        Me.ParsDiffColoursCB = New System.Windows.Forms.CheckBox()
        Me.TPDHorseLength = New System.Windows.Forms.NumericUpDown()
        Me.Label83 = New System.Windows.Forms.Label()
        Me.KillExistingTPDCB = New System.Windows.Forms.CheckBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label82 = New System.Windows.Forms.Label()
        Me.TPDExcelList = New System.Windows.Forms.CheckedListBox()
        Me.TPDDisplayParLineCB = New System.Windows.Forms.CheckBox()
        Me.TPDParsChartLocation = New System.Windows.Forms.ComboBox()
        Me.TPDDisplayCourseParsChart = New System.Windows.Forms.CheckBox()
        Me.TPDDiffColorEachHorseOnGridCB = New System.Windows.Forms.CheckBox()
        Me.TPDIncludeParOnVelocityChartCB = New System.Windows.Forms.CheckBox()
        Me.TPDDisplayVelocityChartCB = New System.Windows.Forms.CheckBox()
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.TPDApplyColorCE = New System.Windows.Forms.CheckBox()
        Me.TPDApplyColorVE = New System.Windows.Forms.CheckBox()
        Me.TPDApplyColorVF = New System.Windows.Forms.CheckBox()
        Me.TPDColorGroupBox = New System.Windows.Forms.GroupBox()
        Me.TPDBadColor = New System.Windows.Forms.Label()
        Me.TPDNeutralColor = New System.Windows.Forms.Label()
        Me.TPDGoodColor = New System.Windows.Forms.Label()
        Me.TPDShowFurlongLinesCB = New System.Windows.Forms.CheckBox()
        Me.TPDShowFinishLineCB = New System.Windows.Forms.CheckBox()
        Me.TPDRotateHorsesCB = New System.Windows.Forms.CheckBox()
        Me.AcceptTPDTermsCB = New System.Windows.Forms.CheckBox()
        Me.TPDRightGapPX = New System.Windows.Forms.NumericUpDown()
        Me.Label81 = New System.Windows.Forms.Label()
        Me.TPDHorseLengthsOnGrid = New System.Windows.Forms.NumericUpDown()
        Me.Label80 = New System.Windows.Forms.Label()
        Me.TPDForcePriceUpdateCB = New System.Windows.Forms.CheckBox()
        Me.tpdLayButtonCC = New System.Windows.Forms.NumericUpDown()
        Me.tpdBackButtonCC = New System.Windows.Forms.NumericUpDown()
        Me.Label79 = New System.Windows.Forms.Label()
        Me.Label78 = New System.Windows.Forms.Label()
        Me.TPDDisplayFurlongsOnMapCB = New System.Windows.Forms.CheckBox()
        Me.TPDEstimatedCB = New System.Windows.Forms.CheckBox()
        Me.TPDMapTopMostCB = New System.Windows.Forms.CheckBox()
        Me.TPDProgressPosGroupBox = New System.Windows.Forms.GroupBox()
        Me.TPDGridRowRB = New System.Windows.Forms.RadioButton()
        Me.TPDGridColumnRB = New System.Windows.Forms.RadioButton()
        Me.TPDKeyTB = New System.Windows.Forms.TextBox()
        Me.Label77 = New System.Windows.Forms.Label()
        Me.FontDialog1 = New System.Windows.Forms.FontDialog()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.EnableHttp2CB = New System.Windows.Forms.CheckBox()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.GridAmountDecimals, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ToolTipInitialDelay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SelecToolTipDelay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridRowHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        CType(Me.LoadTodaysPlusHours, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.COMTabPage.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        CType(Me.LadderDepth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LadderLastPriceMatchedChartWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Highlight60SecsTradedVolValue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NrLadders, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.StopLossOffset, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LadderRowHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage6.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        CType(Me.StreamConflationMs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SecondsBeforeRefreshChange, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RefreshRateBeforeStart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ThrottleLimitUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage7.SuspendLayout()
        CType(Me.ExcelFolderExpiryDays, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NotesPopUpMaxWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MaxDiagLogFileSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage8.SuspendLayout()
        CType(Me.SecondsFromEventStartUD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage9.SuspendLayout()
        CType(Me.ScrollBarsWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox12.SuspendLayout()
        Me.WithdDrawalRepriceOptions.SuspendLayout()
        CType(Me.RollUpStakes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BalanceRefreshRate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TabWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.ChartMaxHours, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RefreshRate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage10.SuspendLayout()
        Me.TabPage11.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        CType(Me.ScreenRecordingLimit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.TabPage12.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        CType(Me.LayWomPerc3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayWomPerc2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayWomPerc1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BackWomPerc3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BackWomPerc2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BackWomPerc1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage13.SuspendLayout()
        CType(Me.LiveVideoExternalChromeSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox11.SuspendLayout()
        Me.TabPage14.SuspendLayout()
        CType(Me.HistoricAutoAdvanceBefore, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HistoricAutoAdvanceAfter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HistoricAfterClosedMinutes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage15.SuspendLayout()
        Me.tpdMapTypeGB.SuspendLayout()
        CType(Me.TPDHorseLength, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox14.SuspendLayout()
        Me.TPDColorGroupBox.SuspendLayout()
        CType(Me.TPDRightGapPX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TPDHorseLengthsOnGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tpdLayButtonCC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tpdBackButtonCC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TPDProgressPosGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.DefaultExt = "wav"
        Me.OpenFileDialog1.Filter = "wav files|*.wav"
        Me.OpenFileDialog1.Title = "Please choose WAV file to play when market is suspended"
        '
        'Button2
        '
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Button2.Location = New System.Drawing.Point(787, 604)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 3
        Me.Button2.Text = "OK"
        '
        'Button3
        '
        Me.Button3.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button3.Location = New System.Drawing.Point(901, 604)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(75, 23)
        Me.Button3.TabIndex = 4
        Me.Button3.Text = "Cancel"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.COMTabPage)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Controls.Add(Me.TabPage7)
        Me.TabControl1.Controls.Add(Me.TabPage8)
        Me.TabControl1.Controls.Add(Me.TabPage9)
        Me.TabControl1.Controls.Add(Me.TabPage10)
        Me.TabControl1.Controls.Add(Me.TabPage11)
        Me.TabControl1.Controls.Add(Me.TabPage12)
        Me.TabControl1.Controls.Add(Me.TabPage13)
        Me.TabControl1.Controls.Add(Me.TabPage14)
        Me.TabControl1.Controls.Add(Me.TabPage15)
        Me.TabControl1.Location = New System.Drawing.Point(21, 32)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(955, 566)
        Me.TabControl1.TabIndex = 48
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.IgnoreMinPayoutCB)
        Me.TabPage1.Controls.Add(Me.MaxLiabPopupEnabled)
        Me.TabPage1.Controls.Add(Me.UnmatchedBetsInLiab)
        Me.TabPage1.Controls.Add(Me.altLayStakeTB)
        Me.TabPage1.Controls.Add(Me.Label16)
        Me.TabPage1.Controls.Add(Me.MaxLiabPerClickCB)
        Me.TabPage1.Controls.Add(Me.layAt1000TB)
        Me.TabPage1.Controls.Add(Me.Label9)
        Me.TabPage1.Controls.Add(Me.altBackStakeTB)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.maxLiability)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.dutchProfit)
        Me.TabPage1.Controls.Add(Me.layStake)
        Me.TabPage1.Controls.Add(Me.backStake)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(947, 540)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Staking"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'IgnoreMinPayoutCB
        '
        Me.IgnoreMinPayoutCB.AutoSize = True
        Me.IgnoreMinPayoutCB.Location = New System.Drawing.Point(10, 217)
        Me.IgnoreMinPayoutCB.Name = "IgnoreMinPayoutCB"
        Me.IgnoreMinPayoutCB.Size = New System.Drawing.Size(579, 17)
        Me.IgnoreMinPayoutCB.TabIndex = 62
        Me.IgnoreMinPayoutCB.Text = "Ignore minimum payout when placing below minimum stakes (2 transactions will alway" &
    "s be used when below minimum)"
        Me.IgnoreMinPayoutCB.UseVisualStyleBackColor = True
        '
        'MaxLiabPopupEnabled
        '
        Me.MaxLiabPopupEnabled.AutoSize = True
        Me.MaxLiabPopupEnabled.Location = New System.Drawing.Point(246, 94)
        Me.MaxLiabPopupEnabled.Name = "MaxLiabPopupEnabled"
        Me.MaxLiabPopupEnabled.Size = New System.Drawing.Size(113, 17)
        Me.MaxLiabPopupEnabled.TabIndex = 61
        Me.MaxLiabPopupEnabled.Text = "Warning as popup"
        Me.MaxLiabPopupEnabled.UseVisualStyleBackColor = True
        '
        'UnmatchedBetsInLiab
        '
        Me.UnmatchedBetsInLiab.AutoSize = True
        Me.UnmatchedBetsInLiab.Location = New System.Drawing.Point(374, 94)
        Me.UnmatchedBetsInLiab.Name = "UnmatchedBetsInLiab"
        Me.UnmatchedBetsInLiab.Size = New System.Drawing.Size(184, 17)
        Me.UnmatchedBetsInLiab.TabIndex = 60
        Me.UnmatchedBetsInLiab.Text = "Include unmatched bets in liability"
        Me.UnmatchedBetsInLiab.UseVisualStyleBackColor = True
        '
        'altLayStakeTB
        '
        Me.altLayStakeTB.Location = New System.Drawing.Point(111, 150)
        Me.altLayStakeTB.Name = "altLayStakeTB"
        Me.altLayStakeTB.Size = New System.Drawing.Size(56, 20)
        Me.altLayStakeTB.TabIndex = 59
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(7, 147)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(88, 32)
        Me.Label16.TabIndex = 58
        Me.Label16.Text = "Alternative lay stake"
        '
        'MaxLiabPerClickCB
        '
        Me.MaxLiabPerClickCB.AutoSize = True
        Me.MaxLiabPerClickCB.Location = New System.Drawing.Point(173, 95)
        Me.MaxLiabPerClickCB.Name = "MaxLiabPerClickCB"
        Me.MaxLiabPerClickCB.Size = New System.Drawing.Size(67, 17)
        Me.MaxLiabPerClickCB.TabIndex = 57
        Me.MaxLiabPerClickCB.Text = "Per click"
        Me.MaxLiabPerClickCB.UseVisualStyleBackColor = True
        '
        'layAt1000TB
        '
        Me.layAt1000TB.Location = New System.Drawing.Point(111, 182)
        Me.layAt1000TB.Name = "layAt1000TB"
        Me.layAt1000TB.Size = New System.Drawing.Size(56, 20)
        Me.layAt1000TB.TabIndex = 56
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(7, 182)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(88, 32)
        Me.Label9.TabIndex = 55
        Me.Label9.Text = "Lay @ 1000 stake"
        '
        'altBackStakeTB
        '
        Me.altBackStakeTB.Location = New System.Drawing.Point(111, 118)
        Me.altBackStakeTB.Name = "altBackStakeTB"
        Me.altBackStakeTB.Size = New System.Drawing.Size(56, 20)
        Me.altBackStakeTB.TabIndex = 54
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(7, 115)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(88, 32)
        Me.Label8.TabIndex = 53
        Me.Label8.Text = "Alternative back stake"
        '
        'maxLiability
        '
        Me.maxLiability.Location = New System.Drawing.Point(111, 92)
        Me.maxLiability.Name = "maxLiability"
        Me.maxLiability.Size = New System.Drawing.Size(56, 20)
        Me.maxLiability.TabIndex = 52
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(7, 92)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(96, 23)
        Me.Label7.TabIndex = 51
        Me.Label7.Text = "Maximum liability"
        '
        'dutchProfit
        '
        Me.dutchProfit.Location = New System.Drawing.Point(111, 65)
        Me.dutchProfit.Name = "dutchProfit"
        Me.dutchProfit.Size = New System.Drawing.Size(56, 20)
        Me.dutchProfit.TabIndex = 50
        '
        'layStake
        '
        Me.layStake.Location = New System.Drawing.Point(111, 39)
        Me.layStake.Name = "layStake"
        Me.layStake.Size = New System.Drawing.Size(56, 20)
        Me.layStake.TabIndex = 49
        '
        'backStake
        '
        Me.backStake.Location = New System.Drawing.Point(111, 13)
        Me.backStake.Name = "backStake"
        Me.backStake.Size = New System.Drawing.Size(56, 20)
        Me.backStake.TabIndex = 48
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(7, 65)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 23)
        Me.Label4.TabIndex = 47
        Me.Label4.Text = "Default dutch profit"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(7, 39)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 23)
        Me.Label3.TabIndex = 46
        Me.Label3.Text = "Default lay stake"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(7, 13)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 23)
        Me.Label2.TabIndex = 45
        Me.Label2.Text = "Default back stake"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GridFontAndSizeTB)
        Me.TabPage2.Controls.Add(Me.Label87)
        Me.TabPage2.Controls.Add(Me.IncludeNonRunnersOnGridCB)
        Me.TabPage2.Controls.Add(Me.SingleClickFeedBackGridCB)
        Me.TabPage2.Controls.Add(Me.ClickingProfitColumnUpdatesUnmatchedCB)
        Me.TabPage2.Controls.Add(Me.ShowJockeyOnGrid)
        Me.TabPage2.Controls.Add(Me.Label54)
        Me.TabPage2.Controls.Add(Me.Label53)
        Me.TabPage2.Controls.Add(Me.GridAmountDecimals)
        Me.TabPage2.Controls.Add(Me.GridStakeButtonsVisible)
        Me.TabPage2.Controls.Add(Me.GridColumnHeadersVisible)
        Me.TabPage2.Controls.Add(Me.SolidSelectionHilite)
        Me.TabPage2.Controls.Add(Me.IgnoreRedLevelProfit)
        Me.TabPage2.Controls.Add(Me.KeepSelectionNameVisibleWhenHiding)
        Me.TabPage2.Controls.Add(Me.RightClickReverseBetsIncludeCustomCols)
        Me.TabPage2.Controls.Add(Me.DisplayMarketPathInHeader)
        Me.TabPage2.Controls.Add(Me.SingleClickRedCursor)
        Me.TabPage2.Controls.Add(Me.FlashLastTraded)
        Me.TabPage2.Controls.Add(Me.Label45)
        Me.TabPage2.Controls.Add(Me.ToolTipInitialDelay)
        Me.TabPage2.Controls.Add(Me.Label44)
        Me.TabPage2.Controls.Add(Me.StretchSilksImage)
        Me.TabPage2.Controls.Add(Me.Label37)
        Me.TabPage2.Controls.Add(Me.Label36)
        Me.TabPage2.Controls.Add(Me.SelecToolTipDelay)
        Me.TabPage2.Controls.Add(Me.MouseWheelScrollsGrid)
        Me.TabPage2.Controls.Add(Me.HiliteCrossMatching)
        Me.TabPage2.Controls.Add(Me.GridRowHeight)
        Me.TabPage2.Controls.Add(Me.Label33)
        Me.TabPage2.Controls.Add(Me.CancelBetsOnLevelProfitGrid)
        Me.TabPage2.Controls.Add(Me.RightClickReversesBets)
        Me.TabPage2.Controls.Add(Me.BackLayPricesShaded)
        Me.TabPage2.Controls.Add(Me.SingleLevelProfit)
        Me.TabPage2.Controls.Add(Me.MouseOverHighlightsSelection)
        Me.TabPage2.Controls.Add(Me.Prices3DEffect)
        Me.TabPage2.Controls.Add(Me.HighlightUnmatchedOdds)
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Controls.Add(Me.UseBetsManagerCB)
        Me.TabPage2.Controls.Add(Me.HiliteFavsCB)
        Me.TabPage2.Controls.Add(Me.fillMissingPricesCheckBox)
        Me.TabPage2.Controls.Add(Me.revBetsByDefault)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(947, 540)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Grid interface"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GridFontAndSizeTB
        '
        Me.GridFontAndSizeTB.Location = New System.Drawing.Point(579, 68)
        Me.GridFontAndSizeTB.Name = "GridFontAndSizeTB"
        Me.GridFontAndSizeTB.Size = New System.Drawing.Size(269, 20)
        Me.GridFontAndSizeTB.TabIndex = 91
        '
        'Label87
        '
        Me.Label87.AutoSize = True
        Me.Label87.Location = New System.Drawing.Point(512, 71)
        Me.Label87.Name = "Label87"
        Me.Label87.Size = New System.Drawing.Size(51, 13)
        Me.Label87.TabIndex = 90
        Me.Label87.Text = "Font:Size"
        '
        'IncludeNonRunnersOnGridCB
        '
        Me.IncludeNonRunnersOnGridCB.AutoSize = True
        Me.IncludeNonRunnersOnGridCB.Location = New System.Drawing.Point(512, 271)
        Me.IncludeNonRunnersOnGridCB.Name = "IncludeNonRunnersOnGridCB"
        Me.IncludeNonRunnersOnGridCB.Size = New System.Drawing.Size(197, 17)
        Me.IncludeNonRunnersOnGridCB.TabIndex = 89
        Me.IncludeNonRunnersOnGridCB.Text = "Include non runners on market open"
        Me.IncludeNonRunnersOnGridCB.UseVisualStyleBackColor = True
        '
        'SingleClickFeedBackGridCB
        '
        Me.SingleClickFeedBackGridCB.AutoSize = True
        Me.SingleClickFeedBackGridCB.Location = New System.Drawing.Point(7, 459)
        Me.SingleClickFeedBackGridCB.Name = "SingleClickFeedBackGridCB"
        Me.SingleClickFeedBackGridCB.Size = New System.Drawing.Size(158, 17)
        Me.SingleClickFeedBackGridCB.TabIndex = 88
        Me.SingleClickFeedBackGridCB.Text = "Single click visual feedback"
        Me.SingleClickFeedBackGridCB.UseVisualStyleBackColor = True
        '
        'ClickingProfitColumnUpdatesUnmatchedCB
        '
        Me.ClickingProfitColumnUpdatesUnmatchedCB.AutoSize = True
        Me.ClickingProfitColumnUpdatesUnmatchedCB.Location = New System.Drawing.Point(7, 436)
        Me.ClickingProfitColumnUpdatesUnmatchedCB.Name = "ClickingProfitColumnUpdatesUnmatchedCB"
        Me.ClickingProfitColumnUpdatesUnmatchedCB.Size = New System.Drawing.Size(223, 17)
        Me.ClickingProfitColumnUpdatesUnmatchedCB.TabIndex = 87
        Me.ClickingProfitColumnUpdatesUnmatchedCB.Text = "Clicking profit column updates unmatched"
        Me.ClickingProfitColumnUpdatesUnmatchedCB.UseVisualStyleBackColor = True
        '
        'ShowJockeyOnGrid
        '
        Me.ShowJockeyOnGrid.AutoSize = True
        Me.ShowJockeyOnGrid.Location = New System.Drawing.Point(512, 248)
        Me.ShowJockeyOnGrid.Name = "ShowJockeyOnGrid"
        Me.ShowJockeyOnGrid.Size = New System.Drawing.Size(203, 17)
        Me.ShowJockeyOnGrid.TabIndex = 86
        Me.ShowJockeyOnGrid.Text = "Display jockey/trainer beneath runner"
        Me.ShowJockeyOnGrid.UseVisualStyleBackColor = True
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Location = New System.Drawing.Point(693, 306)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(77, 13)
        Me.Label54.TabIndex = 84
        Me.Label54.Text = "decimal places"
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Location = New System.Drawing.Point(509, 306)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(132, 13)
        Me.Label53.TabIndex = 83
        Me.Label53.Text = "Display amounts offered to"
        '
        'GridAmountDecimals
        '
        Me.GridAmountDecimals.Location = New System.Drawing.Point(644, 304)
        Me.GridAmountDecimals.Maximum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.GridAmountDecimals.Name = "GridAmountDecimals"
        Me.GridAmountDecimals.Size = New System.Drawing.Size(43, 20)
        Me.GridAmountDecimals.TabIndex = 82
        '
        'GridStakeButtonsVisible
        '
        Me.GridStakeButtonsVisible.AutoSize = True
        Me.GridStakeButtonsVisible.Location = New System.Drawing.Point(7, 413)
        Me.GridStakeButtonsVisible.Name = "GridStakeButtonsVisible"
        Me.GridStakeButtonsVisible.Size = New System.Drawing.Size(173, 17)
        Me.GridStakeButtonsVisible.TabIndex = 81
        Me.GridStakeButtonsVisible.Text = "Stake buttons visible by default"
        Me.GridStakeButtonsVisible.UseVisualStyleBackColor = True
        '
        'GridColumnHeadersVisible
        '
        Me.GridColumnHeadersVisible.AutoSize = True
        Me.GridColumnHeadersVisible.Location = New System.Drawing.Point(7, 390)
        Me.GridColumnHeadersVisible.Name = "GridColumnHeadersVisible"
        Me.GridColumnHeadersVisible.Size = New System.Drawing.Size(183, 17)
        Me.GridColumnHeadersVisible.TabIndex = 80
        Me.GridColumnHeadersVisible.Text = "Column headers visible by default"
        Me.GridColumnHeadersVisible.UseVisualStyleBackColor = True
        '
        'SolidSelectionHilite
        '
        Me.SolidSelectionHilite.AutoSize = True
        Me.SolidSelectionHilite.Location = New System.Drawing.Point(187, 142)
        Me.SolidSelectionHilite.Name = "SolidSelectionHilite"
        Me.SolidSelectionHilite.Size = New System.Drawing.Size(75, 17)
        Me.SolidSelectionHilite.TabIndex = 79
        Me.SolidSelectionHilite.Text = "Solid Hilite"
        Me.SolidSelectionHilite.UseVisualStyleBackColor = True
        '
        'IgnoreRedLevelProfit
        '
        Me.IgnoreRedLevelProfit.Location = New System.Drawing.Point(6, 180)
        Me.IgnoreRedLevelProfit.Name = "IgnoreRedLevelProfit"
        Me.IgnoreRedLevelProfit.Size = New System.Drawing.Size(204, 32)
        Me.IgnoreRedLevelProfit.TabIndex = 78
        Me.IgnoreRedLevelProfit.Text = "Ignore level profit click unless green (right click overrides)"
        Me.IgnoreRedLevelProfit.UseVisualStyleBackColor = True
        '
        'KeepSelectionNameVisibleWhenHiding
        '
        Me.KeepSelectionNameVisibleWhenHiding.Location = New System.Drawing.Point(7, 352)
        Me.KeepSelectionNameVisibleWhenHiding.Name = "KeepSelectionNameVisibleWhenHiding"
        Me.KeepSelectionNameVisibleWhenHiding.Size = New System.Drawing.Size(268, 41)
        Me.KeepSelectionNameVisibleWhenHiding.TabIndex = 77
        Me.KeepSelectionNameVisibleWhenHiding.Text = "Keep selection name visible when hiding selections over specific price"
        Me.KeepSelectionNameVisibleWhenHiding.UseVisualStyleBackColor = True
        '
        'RightClickReverseBetsIncludeCustomCols
        '
        Me.RightClickReverseBetsIncludeCustomCols.AutoSize = True
        Me.RightClickReverseBetsIncludeCustomCols.Location = New System.Drawing.Point(155, 218)
        Me.RightClickReverseBetsIncludeCustomCols.Name = "RightClickReverseBetsIncludeCustomCols"
        Me.RightClickReverseBetsIncludeCustomCols.Size = New System.Drawing.Size(120, 17)
        Me.RightClickReverseBetsIncludeCustomCols.TabIndex = 76
        Me.RightClickReverseBetsIncludeCustomCols.Text = "Include custom cols"
        Me.RightClickReverseBetsIncludeCustomCols.UseVisualStyleBackColor = True
        '
        'DisplayMarketPathInHeader
        '
        Me.DisplayMarketPathInHeader.AutoSize = True
        Me.DisplayMarketPathInHeader.Location = New System.Drawing.Point(7, 338)
        Me.DisplayMarketPathInHeader.Name = "DisplayMarketPathInHeader"
        Me.DisplayMarketPathInHeader.Size = New System.Drawing.Size(166, 17)
        Me.DisplayMarketPathInHeader.TabIndex = 75
        Me.DisplayMarketPathInHeader.Text = "Display market path in header"
        Me.DisplayMarketPathInHeader.UseVisualStyleBackColor = True
        '
        'SingleClickRedCursor
        '
        Me.SingleClickRedCursor.AutoSize = True
        Me.SingleClickRedCursor.Location = New System.Drawing.Point(7, 318)
        Me.SingleClickRedCursor.Name = "SingleClickRedCursor"
        Me.SingleClickRedCursor.Size = New System.Drawing.Size(137, 17)
        Me.SingleClickRedCursor.TabIndex = 74
        Me.SingleClickRedCursor.Text = "Single Click Red Cursor"
        Me.SingleClickRedCursor.UseVisualStyleBackColor = True
        '
        'FlashLastTraded
        '
        Me.FlashLastTraded.AutoSize = True
        Me.FlashLastTraded.Location = New System.Drawing.Point(7, 298)
        Me.FlashLastTraded.Name = "FlashLastTraded"
        Me.FlashLastTraded.Size = New System.Drawing.Size(138, 17)
        Me.FlashLastTraded.TabIndex = 73
        Me.FlashLastTraded.Text = "Flash Last Traded Price"
        Me.FlashLastTraded.UseVisualStyleBackColor = True
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(615, 198)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(179, 13)
        Me.Label45.TabIndex = 72
        Me.Label45.Text = "milliseconds before displaying tool tip"
        '
        'ToolTipInitialDelay
        '
        Me.ToolTipInitialDelay.Location = New System.Drawing.Point(541, 195)
        Me.ToolTipInitialDelay.Maximum = New Decimal(New Integer() {60000, 0, 0, 0})
        Me.ToolTipInitialDelay.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.ToolTipInitialDelay.Name = "ToolTipInitialDelay"
        Me.ToolTipInitialDelay.Size = New System.Drawing.Size(68, 20)
        Me.ToolTipInitialDelay.TabIndex = 71
        Me.ToolTipInitialDelay.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(509, 198)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(26, 13)
        Me.Label44.TabIndex = 70
        Me.Label44.Text = "wait"
        '
        'StretchSilksImage
        '
        Me.StretchSilksImage.AutoSize = True
        Me.StretchSilksImage.Location = New System.Drawing.Point(512, 120)
        Me.StretchSilksImage.Name = "StretchSilksImage"
        Me.StretchSilksImage.Size = New System.Drawing.Size(185, 17)
        Me.StretchSilksImage.TabIndex = 69
        Me.StretchSilksImage.Text = "Stretch silks image to fill container"
        Me.StretchSilksImage.UseVisualStyleBackColor = True
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(702, 169)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(47, 13)
        Me.Label37.TabIndex = 68
        Me.Label37.Text = "seconds"
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(509, 169)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(135, 13)
        Me.Label36.TabIndex = 67
        Me.Label36.Text = "Display selection tool tip for"
        '
        'SelecToolTipDelay
        '
        Me.SelecToolTipDelay.Location = New System.Drawing.Point(647, 167)
        Me.SelecToolTipDelay.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.SelecToolTipDelay.Name = "SelecToolTipDelay"
        Me.SelecToolTipDelay.Size = New System.Drawing.Size(49, 20)
        Me.SelecToolTipDelay.TabIndex = 66
        Me.SelecToolTipDelay.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'MouseWheelScrollsGrid
        '
        Me.MouseWheelScrollsGrid.AutoSize = True
        Me.MouseWheelScrollsGrid.Location = New System.Drawing.Point(7, 278)
        Me.MouseWheelScrollsGrid.Name = "MouseWheelScrollsGrid"
        Me.MouseWheelScrollsGrid.Size = New System.Drawing.Size(141, 17)
        Me.MouseWheelScrollsGrid.TabIndex = 65
        Me.MouseWheelScrollsGrid.Text = "Mouse wheel scrolls grid"
        Me.MouseWheelScrollsGrid.UseVisualStyleBackColor = True
        '
        'HiliteCrossMatching
        '
        Me.HiliteCrossMatching.AutoSize = True
        Me.HiliteCrossMatching.Location = New System.Drawing.Point(7, 258)
        Me.HiliteCrossMatching.Name = "HiliteCrossMatching"
        Me.HiliteCrossMatching.Size = New System.Drawing.Size(231, 17)
        Me.HiliteCrossMatching.TabIndex = 64
        Me.HiliteCrossMatching.Text = "Highlight liquidity created by cross matching"
        Me.HiliteCrossMatching.UseVisualStyleBackColor = True
        '
        'GridRowHeight
        '
        Me.GridRowHeight.Location = New System.Drawing.Point(579, 23)
        Me.GridRowHeight.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.GridRowHeight.Minimum = New Decimal(New Integer() {28, 0, 0, 0})
        Me.GridRowHeight.Name = "GridRowHeight"
        Me.GridRowHeight.Size = New System.Drawing.Size(53, 20)
        Me.GridRowHeight.TabIndex = 63
        Me.GridRowHeight.Value = New Decimal(New Integer() {28, 0, 0, 0})
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(512, 25)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(61, 13)
        Me.Label33.TabIndex = 62
        Me.Label33.Text = "Row height"
        '
        'CancelBetsOnLevelProfitGrid
        '
        Me.CancelBetsOnLevelProfitGrid.AutoSize = True
        Me.CancelBetsOnLevelProfitGrid.Location = New System.Drawing.Point(7, 238)
        Me.CancelBetsOnLevelProfitGrid.Name = "CancelBetsOnLevelProfitGrid"
        Me.CancelBetsOnLevelProfitGrid.Size = New System.Drawing.Size(148, 17)
        Me.CancelBetsOnLevelProfitGrid.TabIndex = 61
        Me.CancelBetsOnLevelProfitGrid.Text = "Cancel bets on level profit"
        Me.CancelBetsOnLevelProfitGrid.UseVisualStyleBackColor = True
        '
        'RightClickReversesBets
        '
        Me.RightClickReversesBets.AutoSize = True
        Me.RightClickReversesBets.Location = New System.Drawing.Point(7, 218)
        Me.RightClickReversesBets.Name = "RightClickReversesBets"
        Me.RightClickReversesBets.Size = New System.Drawing.Size(142, 17)
        Me.RightClickReversesBets.TabIndex = 59
        Me.RightClickReversesBets.Text = "Right click reverses bets"
        Me.RightClickReversesBets.UseVisualStyleBackColor = True
        '
        'BackLayPricesShaded
        '
        Me.BackLayPricesShaded.Location = New System.Drawing.Point(6, 120)
        Me.BackLayPricesShaded.Name = "BackLayPricesShaded"
        Me.BackLayPricesShaded.Size = New System.Drawing.Size(164, 20)
        Me.BackLayPricesShaded.TabIndex = 58
        Me.BackLayPricesShaded.Text = "Back/lay prices shaded"
        Me.BackLayPricesShaded.UseVisualStyleBackColor = True
        '
        'SingleLevelProfit
        '
        Me.SingleLevelProfit.Location = New System.Drawing.Point(6, 160)
        Me.SingleLevelProfit.Name = "SingleLevelProfit"
        Me.SingleLevelProfit.Size = New System.Drawing.Size(223, 20)
        Me.SingleLevelProfit.TabIndex = 57
        Me.SingleLevelProfit.Text = "Level profit based on individual selection"
        Me.SingleLevelProfit.UseVisualStyleBackColor = True
        '
        'MouseOverHighlightsSelection
        '
        Me.MouseOverHighlightsSelection.Location = New System.Drawing.Point(6, 140)
        Me.MouseOverHighlightsSelection.Name = "MouseOverHighlightsSelection"
        Me.MouseOverHighlightsSelection.Size = New System.Drawing.Size(190, 20)
        Me.MouseOverHighlightsSelection.TabIndex = 56
        Me.MouseOverHighlightsSelection.Text = "Mouse over highlights selection"
        Me.MouseOverHighlightsSelection.UseVisualStyleBackColor = True
        '
        'Prices3DEffect
        '
        Me.Prices3DEffect.Location = New System.Drawing.Point(6, 100)
        Me.Prices3DEffect.Name = "Prices3DEffect"
        Me.Prices3DEffect.Size = New System.Drawing.Size(164, 20)
        Me.Prices3DEffect.TabIndex = 55
        Me.Prices3DEffect.Text = "Back/lay prices 3D effect"
        Me.Prices3DEffect.UseVisualStyleBackColor = True
        '
        'HighlightUnmatchedOdds
        '
        Me.HighlightUnmatchedOdds.Location = New System.Drawing.Point(6, 80)
        Me.HighlightUnmatchedOdds.Name = "HighlightUnmatchedOdds"
        Me.HighlightUnmatchedOdds.Size = New System.Drawing.Size(164, 20)
        Me.HighlightUnmatchedOdds.TabIndex = 54
        Me.HighlightUnmatchedOdds.Text = "Highlight unmatched odds"
        Me.HighlightUnmatchedOdds.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CheckedListBox1)
        Me.GroupBox2.Location = New System.Drawing.Point(294, 15)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(188, 351)
        Me.GroupBox2.TabIndex = 53
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Display columns"
        '
        'CheckedListBox1
        '
        Me.CheckedListBox1.CheckOnClick = True
        Me.CheckedListBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckedListBox1.FormattingEnabled = True
        Me.CheckedListBox1.Items.AddRange(New Object() {"Reverse", "Dutch", "Price History", "WOM", "Inc/Dec Back Odds", "Alt Back Stake", "Alt Lay Stake", "Back 3", "Back 2", "Projected SP", "Conditional Bets", "Lay 2", "Lay 3", "Lay @ 1000", "Inc/Dec Lay Odds", "Level Profit", "Reduction Factor", "Last Price Matched", "Total Matched", "Show Silks", "Back Stake", "Lay Stake", "Stall Draw", "Average Price Matched", "Horse Notes (First Line)"})
        Me.CheckedListBox1.Location = New System.Drawing.Point(3, 16)
        Me.CheckedListBox1.Name = "CheckedListBox1"
        Me.CheckedListBox1.Size = New System.Drawing.Size(182, 332)
        Me.CheckedListBox1.TabIndex = 0
        Me.CheckedListBox1.ThreeDCheckBoxes = True
        '
        'UseBetsManagerCB
        '
        Me.UseBetsManagerCB.Location = New System.Drawing.Point(6, 60)
        Me.UseBetsManagerCB.Name = "UseBetsManagerCB"
        Me.UseBetsManagerCB.Size = New System.Drawing.Size(236, 20)
        Me.UseBetsManagerCB.TabIndex = 48
        Me.UseBetsManagerCB.Text = "Use bets manager when placing new bets"
        Me.UseBetsManagerCB.UseVisualStyleBackColor = True
        '
        'HiliteFavsCB
        '
        Me.HiliteFavsCB.AutoSize = True
        Me.HiliteFavsCB.Location = New System.Drawing.Point(6, 40)
        Me.HiliteFavsCB.Name = "HiliteFavsCB"
        Me.HiliteFavsCB.Size = New System.Drawing.Size(143, 17)
        Me.HiliteFavsCB.TabIndex = 47
        Me.HiliteFavsCB.Text = "Highlight top 3 favourites"
        Me.InitializeComponentPart2()
        Me.InitializeComponentPart3()
        Me.InitializeComponentPart4()
    End Sub

End Class
