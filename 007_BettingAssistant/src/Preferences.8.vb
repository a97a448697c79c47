Imports System.Collections.Specialized

Partial Public Class Preferences

    ''' <summary>
    ''' The selection tooltip font chosen, kept until OK writes it to the settings.
    ''' </summary>
    Private selecToolTipFont As Font

    ''' <summary>
    ''' Set once OK has saved the settings, and once the dialog has closed.
    ''' </summary>
    Private okSaved, dialogClosed As Boolean

#Region "Load and save"

    ''' <summary>
    ''' Fills the controls from the settings and remembers the stream settings, so OK can tell
    ''' whether the streams have to be restarted.
    ''' </summary>
    Private Sub Preferences_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Each control is filled from the setting it stands for, grouped by tab. OK writes every
        ' control back, so whatever a control shows once loading ends is what gets saved, even for
        ' settings the user never touches.
        With My.Settings
            ' Stakes and liability
            maxLiability.Text = .maxLiability
            MaxLiabPerClickCB.Checked = .maxLiabilityPerClick
            MaxLiabPopupEnabled.Checked = .maxLiabPopupEnabled
            altBackStakeTB.Text = .altBackStake
            altLayStakeTB.Text = .altLayStake
            layAt1000TB.Text = .layAt1000Stake
            backStake.Text = .defaultBackStake
            layStake.Text = .defaultLayStake
            dutchProfit.Text = .defaultDutchProfit
            IgnoreMinPayoutCB.Checked = .ignoreMinPayout
            ' A stored index is applied only when it names an existing item. With three items, 0
            ' to 2 select one, while 3 or -1 leave the box at its designer selection, so a stale
            ' index cannot make SelectedIndex throw.
            If .stakingMode >= 0 And .stakingMode < StakingMode.Items.Count Then StakingMode.SelectedIndex = .stakingMode
            nettProfitLossCheckBox.Checked = .nettProfitAndLoss
            ' Grid
            GridFontAndSizeTB.Text = fontText(.gridFontName, .gridFontSize)
            HiliteFavsCB.Checked = .hiliteFavs
            ' Checks exactly the items whose text is in the saved collection and unchecks the
            ' rest, so the designer's own checks never survive loading.
            setChecked(CheckedListBox1, .gridCustomColumns)
            UseBetsManagerCB.Checked = .useNewBetsManager
            HighlightUnmatchedOdds.Checked = .hiliteGridUnmatchedOdds
            Prices3DEffect.Checked = .pricesGrid3DEffect
            MouseOverHighlightsSelection.Checked = .gridMouseOverHighlightsSelection
            SingleLevelProfit.Checked = .gridIndividualLevelProfit
            BackLayPricesShaded.Checked = .backLayPricesShaded
            HiliteCrossMatching.Checked = .hiliteCrossMatching
            MouseWheelScrollsGrid.Checked = .mouseWheelScrollsGrid
            StretchSilksImage.Checked = .stretchSilksImage
            FlashLastTraded.Checked = .gridFlashLastPriceMatched
            SolidSelectionHilite.Checked = .solidSelectionHilite
            ShowJockeyOnGrid.Checked = .showJockeyOnGrid
            ClickingProfitColumnUpdatesUnmatchedCB.Checked = .gridProfitColumnClickUpdatesUnmatched
            GridAltKeyReversesOdds.Checked = .gridAltReverseOdds
            GridDeleteKey.Checked = .deleteKeyCloseCouponMarket
            GridPageUpDownKeys.Checked = .pageUpDownCouponKey
            GridStakeHotKeysCB.Checked = .gridStakeHotKeysEnabled
            HideSelectionHotKeyCB.Checked = .hideSelectionHotKeyEnabled
            gridCancelBackBetsHotKeyEnabled.Checked = .gridCancelBackBetsHotKeyEnabled
            gridCancelLayBetsHotKeyEnabled.Checked = .gridCancelLayBetsHotKeyEnabled
            ' The interface setting picks one of two radios. 1 checks Ladder, and any other value,
            ' such as 0 or a stray 2, checks Grid, so exactly one of the pair is set.
            GridIsDefault.Checked = .defaultInterface <> 1
            LadderIsDefault.Checked = .defaultInterface = 1
            ' Quick pick and market tree
            QuickPickFontTB.Text = fontText(.QPFontName, .QPFontSize)
            LoadSepVenuesCB.Checked = .autoLoadMarketsVenuesSeparate
            OnlyToday.Checked = .quickPickOnlyToday
            WinAndPlaceCheckBox.Checked = .loadWinAndPlaceInPairs
            AutoLoadOnNewPage.Checked = .autoLoadQuickPickOnNewTab
            ShadedMarketTree.Checked = .ShadedMarketTree
            RetainQuickPickList.Checked = .retainQuickPickList
            ExcludeBelowTotal.Text = .excludeBelowTotalMatched
            QuickPickExcludeText.Text = .quickPickExcludeText
            AutoCheckStartTimesCB.Checked = .autoCheckStartTimes
            setChecked(AutoLoadMarketsList, .autoLoadMarketsList)
            ' Ladder
            ShowSilksOnLadder.Checked = .showSilksOnLadder
            AutoCentre.Checked = .ladderAutoCentre
            displayLevelProfitColumn.Checked = .ladderLevelProfitEnabled
            PriceMoveChart.Checked = .levelProfitChart
            LevelProfitChartInLevelProfitColumn.Checked = .levelProfitChartInLevelProfit
            ' Same range check as the staking mode: an index past the end of the chart list is
            ' ignored.
            If .defaultChart >= 0 And .defaultChart < DefaultLadderChart.Items.Count Then DefaultLadderChart.SelectedIndex = .defaultChart
            ' The ladder font is held as the button's caption text and comes back from OK
            ' unparsed.
            FontButton.Text = .ladderFont
            LadderHighlightAllOffersCB.Checked = .ladderHighlightAllOffers
            LadderWhiteBackgroundNoOffersCB.Checked = .ladderNoOffersWhiteBackground
            HiliteCrossover.Checked = .ladderHiliteCrossover
            Highlight60SecsTradedVolCB.Checked = .highlightLast60SecsTradedVolLadder
            ' Number settings go through setUD, which clamps them into the control's range before
            ' assigning.
            setUD(LadderLastPriceMatchedChartWidth, .ladderLastPriceChartLineWidth)
            DisplaySaddleClothLadder.Checked = .displaySaddleClothLadder
            LadderStakeHotKeysEnabled.Checked = .ladderStakeHotKeysEnabled
            ZCancelsLayBets.Checked = .ladderCancelLayBetsHotKeyEnabled
            XCancelsBackBets.Checked = .ladderCancelBackBetsHotKeyEnabled
            CClosesPosition.Checked = .ladderTakeLevelProfitHotKeyEnabled
            MCentresAllLaddersCheckBox.Checked = .mCentresAllLadders
            SSortsLaddersCB.Checked = .SSortsLadders
            ShowSelecToolTipCB.Checked = .ladderSelecToolTipEnabled
            ' Bets
            F3CancelsUnmatched.Checked = .F3CancelsUnmatched
            F4TogglesCrossMatching.Checked = .F4TogglesCrossMatching
            ToggleTickOffset.Checked = .F11TogglesTickOffset
            ToggleStopLoss.Checked = .F12TogglesStopLoss
            SpaceBarTogglesOverrideOdds.Checked = .spaceBarTogglesOverrideOdds
            CrossMatching.Checked = .crossMatching
            CalcTickPercOnDecimal.Checked = .calcTickPercAsDecimal
            TickOffsetWaitMatch.Checked = .tickOffsetWaitFullMatch
            PlaceOrderWaitMatch.Checked = .placeOrderWaitForMatch
            AllowUnmatchedSPInPlay.Checked = .allowUnmatchedSPInPlay
            AllowKeepBetsInPlayCB.Checked = .allowKeepBetsPlacedInPlay
            AutoLevelStopLossDefault.Checked = .autoLevelStopLossDefault
            AutoLevelTickOffsetDefault.Checked = .autoLevelTickOffsetDefault
            CtrlKeyOverridesVerifyBetsCB.Checked = .ctrlKeyOverridesVerifyBet
            RememberPlaceBetPosition.Checked = .rememberPlaceBetPosition
            setUD(StopLossOffset, .rightClickStopLossOffset)
            KeepInPlay.Checked = .keepInPlayByDefault
            ' Two flags become three radios with a fixed priority: keep beats SP, and Cancel is
            ' checked only when both are off. With keep and SP both True only KeepInPlay is
            ' checked; with keep False and SP True, SPInPlay; with both False, CancelInPlay.
            SPInPlay.Checked = .SPInPlayByDefault And Not .keepInPlayByDefault
            CancelInPlay.Checked = Not (.keepInPlayByDefault Or .SPInPlayByDefault)
            ' Values 0, 1 and 2 each check one radio. Any other stored value leaves all three
            ' unchecked, which OK then saves as 0.
            WithdrawalReprice.Checked = .withdrawRepriceOption = 0
            WithdrawalCancel.Checked = .withdrawRepriceOption = 1
            WithdrawalDontReprice.Checked = .withdrawRepriceOption = 2
            ' Window
            BetsManagerVisible.Checked = .displayBetsManagerDefault
            BettingOptionsVisible.Checked = .displayBettingOptionsDefault
            MyBetsDisplayedByDefault.Checked = .myBetsDisplayed
            AutoSelectLadderOnTabSelect.Checked = .autoSelectLadderOnTabSelect
            MenuFontSizeTB.Text = fontText(.menuFontName, .menuFontSize)
            setUD(ScrollBarsWidth, .scrollBarWidth)
            DPIAwareCB.Checked = .dpiAware
            ButtonBordersBtn.Checked = .drawButtonBorders
            SingleInstanceCB.Checked = .singleInstanceApplication
            DisplayRaceStatusCB.Checked = .displayRaceStatus
            ShowGreyhoundInfo.Checked = .showGreyhoundInfo
            ' Sounds
            suspendWAVfileInput.Text = .suspendWAV
            SuspendSoundEnabled.Checked = .suspendSoundEnabled
            eventStartWAV.Text = .eventStartWAV
            ThirtySecondSoundEnabled.Checked = .eventStartSoundEnabled
            setUD(SecondsFromEventStartUD, .secondsFromEventStartAlert)
            MatchedBetAlertWAV.Text = .matchedBetAlertWAV
            MatchedBetAlertEnabled.Checked = .matchedBetAlertEnabled
            MarketInPlayWAVTB.Text = .marketInPlayWAV
            MarketInPlayWAVEnabledCB.Checked = .marketInPlayWAVEnabled
            SoundAlertEnabledOnEachTabCB.Checked = .soundAlertEnabledOnEachTabByDefault
            ' Files, recording and diagnostics
            HorseNotesFolder.Text = .horseNotesFolder
            ExcelResultsFolderTB.Text = .excelResultsFolder
            setUD(ExcelFolderExpiryDays, .excelResultsExpiryDays)
            ' The tooltip font is held in selecToolTipFont, not in a text box. When no font is
            ' stored the button keeps its designer caption and OK leaves the setting as it was.
            selecToolTipFont = .selectionToolTipFont
            If selecToolTipFont IsNot Nothing Then SelecToolTipFontButton.Text = fontText(selecToolTipFont.Name, selecToolTipFont.SizeInPoints)
            setUD(NotesPopUpMaxWidth, .maxNotesPopUpWidth)
            setUD(MaxDiagLogFileSize, .maxDiagFileSize)
            RecordCurrentOrdersCB.Checked = .recordAPICurrentOrders
            StartStopRecordingCB.Checked = .recordHotKeyEnabled
            ScreenRecordMainAndLadder.Checked = .screenRecordMainAndLadder
            setUD(ScreenRecordingLimit, .screenRecordingLimit)
            setUD(ChartMaxHours, .chartMaxHours)
            IncludeHistoricTradedVolumeCB.Checked = .includeHistoricTradedVolume
            ' Connection
            comPort.Text = .comPort
            EnableHttp2CB.Checked = .http2Enabled
            StreamPricesCB.Checked = .streamPrices
            StreamOrdersCB.Checked = .streamOrders
            ' The interval is clamped into the up-down's range, and that clamped value is what the
            ' stream change check on OK compares against.
            setUD(StreamConflationMs, .conflateStreamMs)
            FullPricesStreamByDefaultCheckBox.Checked = .fullStreamByDefault
            NoRollUpCB.Checked = .disableRollUpStakes
            setUD(ThrottleLimitUpDown, .throttleLimit)
            ' Live video
            ExternalBrowserRB.Checked = .displayLiveVideoPopUpFromChromeBrowser
            ' Same priority scheme as the in-play radios: the external browser flag wins, the
            ' external-form flag counts only when it is off, and the built-in browser radio is
            ' checked when both are False.
            BuiltInBrowserExternalRB.Checked = .externalBetfairLiveStreamForm And Not .displayLiveVideoPopUpFromChromeBrowser
            BuiltInBrowserRB.Checked = Not (.displayLiveVideoPopUpFromChromeBrowser Or .externalBetfairLiveStreamForm)
            LiveVideoScrollBarsCB.Checked = .liveVideoScrollBars
            ' Tracking data
            AcceptTPDTermsCB.Checked = .tpdTermsAccepted
            TPDKeyTB.Text = .TPDKey
            TPDMapTopMostCB.Checked = .tpdMapTopMost
            TPDRotateHorsesCB.Checked = .tpdRotateHorses
            TPDShowFinishLineCB.Checked = .tpdShowFinishLine
            TPDDisplayFurlongsOnMapCB.Checked = .tpdDisplayFurlongGridOnMap
            TPDShowFurlongLinesCB.Checked = .tpdShowFurlongMarkersOnMap
            ' Map type 0 checks satellite and 1 checks outline. Other values check neither, and OK
            ' turns that back into 0.
            TPDSatelliteRB.Checked = .tpdMapType = 0
            TPDOutLineRB.Checked = .tpdMapType = 1
            TPDDisplayCourseParsChart.Checked = .tpdDisplayParsChart
            If .tpdParsChartLocation >= 0 And .tpdParsChartLocation < TPDParsChartLocation.Items.Count Then TPDParsChartLocation.SelectedIndex = .tpdParsChartLocation
            setUD(tpdBackButtonCC, .tpdBackButtonCC)
            setUD(tpdLayButtonCC, .tpdLayButtonCC)
            setChecked(TPDExcelList, .tpdExcelColumns)
            ' The three colours live only in the swatch labels' BackColor, which OK reads back.
            TPDGoodColor.BackColor = .tpdGoodColor
            TPDNeutralColor.BackColor = .tpdNeutralColor
            TPDBadColor.BackColor = .tpdBadColor
        End With
        ' These snapshots come from the controls, not the settings, so they hold values after
        ' clamping. For example, a stored conflation above the up-down's maximum snapshots as that
        ' maximum, and an untouched OK then reports no stream change.
        streamPricesInitial = StreamPricesCB.Checked
        streamOrdersInitial = StreamOrdersCB.Checked
        streamConflateMsInitial = StreamConflationMs.Value
        ' The dependent controls follow the boxes as loaded, even where loading changed nothing.
        MaxLiabPerClickCB_CheckedChanged(Nothing, Nothing)
        LoadSepVenuesCB_CheckedChanged(Nothing, Nothing)
        ' The two tracking chart handlers need no call here: this handler runs them after setting
        ' the tab's enabled state.
        AcceptTPDTermsCB_CheckedChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' OK: writes the controls back to the settings and the program's globals, saves the settings
    ''' and flags the stream settings that changed. If the dialog has already closed (Mono closes
    ''' it before OK's Click), it tells the open windows that the preferences changed.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' fontName and fontSize are shared by the three parseFont calls below. Each call fills
        ' them only when it succeeds, and its own If decides whether they are stored, so values
        ' left by an earlier box are never written to another font.
        Dim fontName As String = Nothing, fontSize As Single
        With My.Settings
            ' Number boxes are converted through getVal before being stored.
            .maxLiability = getVal(maxLiability.Text)
            .maxLiabilityPerClick = MaxLiabPerClickCB.Checked
            .maxLiabPopupEnabled = MaxLiabPopupEnabled.Checked
            .altBackStake = getVal(altBackStakeTB.Text)
            .altLayStake = getVal(altLayStakeTB.Text)
            .layAt1000Stake = getVal(layAt1000TB.Text)
            .defaultBackStake = getVal(backStake.Text)
            .defaultLayStake = getVal(layStake.Text)
            .defaultDutchProfit = getVal(dutchProfit.Text)
            .ignoreMinPayout = IgnoreMinPayoutCB.Checked
            ' With nothing selected (SelectedIndex -1) the stored index is kept, matching the
            ' range check on load.
            If StakingMode.SelectedIndex >= 0 Then .stakingMode = StakingMode.SelectedIndex
            .nettProfitAndLoss = nettProfitLossCheckBox.Checked
            ' In a single-line If, every statement after Then, including the one after the colon,
            ' is conditional. Name and size are therefore written together or not at all; text
            ' such as "Arial" with no colon leaves both settings unchanged.
            If parseFont(GridFontAndSizeTB.Text, fontName, fontSize) Then .gridFontName = fontName : .gridFontSize = fontSize
            .hiliteFavs = HiliteFavsCB.Checked
            ' Only items present in the list can be checked, so a saved name with no matching item
            ' is dropped on OK.
            .gridCustomColumns = checkedItems(CheckedListBox1)
            .useNewBetsManager = UseBetsManagerCB.Checked
            .hiliteGridUnmatchedOdds = HighlightUnmatchedOdds.Checked
            .pricesGrid3DEffect = Prices3DEffect.Checked
            .gridMouseOverHighlightsSelection = MouseOverHighlightsSelection.Checked
            .gridIndividualLevelProfit = SingleLevelProfit.Checked
            .backLayPricesShaded = BackLayPricesShaded.Checked
            .hiliteCrossMatching = HiliteCrossMatching.Checked
            .mouseWheelScrollsGrid = MouseWheelScrollsGrid.Checked
            .stretchSilksImage = StretchSilksImage.Checked
            .gridFlashLastPriceMatched = FlashLastTraded.Checked
            .solidSelectionHilite = SolidSelectionHilite.Checked
            .showJockeyOnGrid = ShowJockeyOnGrid.Checked
            .gridProfitColumnClickUpdatesUnmatched = ClickingProfitColumnUpdatesUnmatchedCB.Checked
            .gridAltReverseOdds = GridAltKeyReversesOdds.Checked
            .deleteKeyCloseCouponMarket = GridDeleteKey.Checked
            .pageUpDownCouponKey = GridPageUpDownKeys.Checked
            .gridStakeHotKeysEnabled = GridStakeHotKeysCB.Checked
            .hideSelectionHotKeyEnabled = HideSelectionHotKeyCB.Checked
            .gridCancelBackBetsHotKeyEnabled = gridCancelBackBetsHotKeyEnabled.Checked
            .gridCancelLayBetsHotKeyEnabled = gridCancelLayBetsHotKeyEnabled.Checked
            ' Any stored interface value other than 1 comes back as 0 here.
            .defaultInterface = If(LadderIsDefault.Checked, 1, 0)
            If parseFont(QuickPickFontTB.Text, fontName, fontSize) Then .QPFontName = fontName : .QPFontSize = fontSize
            .autoLoadMarketsVenuesSeparate = LoadSepVenuesCB.Checked
            .quickPickOnlyToday = OnlyToday.Checked
            .loadWinAndPlaceInPairs = WinAndPlaceCheckBox.Checked
            .autoLoadQuickPickOnNewTab = AutoLoadOnNewPage.Checked
            .ShadedMarketTree = ShadedMarketTree.Checked
            .retainQuickPickList = RetainQuickPickList.Checked
            .excludeBelowTotalMatched = getVal(ExcludeBelowTotal.Text)
            .quickPickExcludeText = QuickPickExcludeText.Text
            .autoCheckStartTimes = AutoCheckStartTimesCB.Checked
            .autoLoadMarketsList = checkedItems(AutoLoadMarketsList)
            .showSilksOnLadder = ShowSilksOnLadder.Checked
            .ladderAutoCentre = AutoCentre.Checked
            .ladderLevelProfitEnabled = displayLevelProfitColumn.Checked
            .levelProfitChart = PriceMoveChart.Checked
            .levelProfitChartInLevelProfit = LevelProfitChartInLevelProfitColumn.Checked
            If DefaultLadderChart.SelectedIndex >= 0 Then .defaultChart = DefaultLadderChart.SelectedIndex
            ' The caption is saved with no parsing, so the ladder font setting always equals what
            ' the button shows.
            .ladderFont = FontButton.Text
            .ladderHighlightAllOffers = LadderHighlightAllOffersCB.Checked
            .ladderNoOffersWhiteBackground = LadderWhiteBackgroundNoOffersCB.Checked
            .ladderHiliteCrossover = HiliteCrossover.Checked
            .highlightLast60SecsTradedVolLadder = Highlight60SecsTradedVolCB.Checked
            .ladderLastPriceChartLineWidth = LadderLastPriceMatchedChartWidth.Value
            .displaySaddleClothLadder = DisplaySaddleClothLadder.Checked
            .ladderStakeHotKeysEnabled = LadderStakeHotKeysEnabled.Checked
            .ladderCancelLayBetsHotKeyEnabled = ZCancelsLayBets.Checked
            .ladderCancelBackBetsHotKeyEnabled = XCancelsBackBets.Checked
            .ladderTakeLevelProfitHotKeyEnabled = CClosesPosition.Checked
            .mCentresAllLadders = MCentresAllLaddersCheckBox.Checked
            .SSortsLadders = SSortsLaddersCB.Checked
            .ladderSelecToolTipEnabled = ShowSelecToolTipCB.Checked
            .F3CancelsUnmatched = F3CancelsUnmatched.Checked
            .F4TogglesCrossMatching = F4TogglesCrossMatching.Checked
            .F11TogglesTickOffset = ToggleTickOffset.Checked
            .F12TogglesStopLoss = ToggleStopLoss.Checked
            .spaceBarTogglesOverrideOdds = SpaceBarTogglesOverrideOdds.Checked
            .crossMatching = CrossMatching.Checked
            .calcTickPercAsDecimal = CalcTickPercOnDecimal.Checked
            .tickOffsetWaitFullMatch = TickOffsetWaitMatch.Checked
            .placeOrderWaitForMatch = PlaceOrderWaitMatch.Checked
            .allowUnmatchedSPInPlay = AllowUnmatchedSPInPlay.Checked
            .allowKeepBetsPlacedInPlay = AllowKeepBetsInPlayCB.Checked
            .autoLevelStopLossDefault = AutoLevelStopLossDefault.Checked
            .autoLevelTickOffsetDefault = AutoLevelTickOffsetDefault.Checked
            .ctrlKeyOverridesVerifyBet = CtrlKeyOverridesVerifyBetsCB.Checked
            .rememberPlaceBetPosition = RememberPlaceBetPosition.Checked
            ' Up-down values were clamped on load, so an out-of-range setting is replaced by its
            ' clamped value even if the box was never touched.
            .rightClickStopLossOffset = StopLossOffset.Value
            .keepInPlayByDefault = KeepInPlay.Checked
            ' Cancel has no flag of its own: it is saved as keep and SP both False, which load
            ' maps back to CancelInPlay.
            .SPInPlayByDefault = SPInPlay.Checked
            ' Cancel gives 1 and Don't reprice gives 2; Reprice, or no radio checked, gives 0.
            .withdrawRepriceOption = If(WithdrawalCancel.Checked, 1, If(WithdrawalDontReprice.Checked, 2, 0))
            .displayBetsManagerDefault = BetsManagerVisible.Checked
            .displayBettingOptionsDefault = BettingOptionsVisible.Checked
            .myBetsDisplayed = MyBetsDisplayedByDefault.Checked
            .autoSelectLadderOnTabSelect = AutoSelectLadderOnTabSelect.Checked
            If parseFont(MenuFontSizeTB.Text, fontName, fontSize) Then .menuFontName = fontName : .menuFontSize = fontSize
            .scrollBarWidth = ScrollBarsWidth.Value
            .dpiAware = DPIAwareCB.Checked
            .drawButtonBorders = ButtonBordersBtn.Checked
            .singleInstanceApplication = SingleInstanceCB.Checked
            .displayRaceStatus = DisplayRaceStatusCB.Checked
            .showGreyhoundInfo = ShowGreyhoundInfo.Checked
            .suspendWAV = suspendWAVfileInput.Text
            .suspendSoundEnabled = SuspendSoundEnabled.Checked
            .eventStartWAV = eventStartWAV.Text
            .eventStartSoundEnabled = ThirtySecondSoundEnabled.Checked
            .secondsFromEventStartAlert = SecondsFromEventStartUD.Value
            .matchedBetAlertWAV = MatchedBetAlertWAV.Text
            .matchedBetAlertEnabled = MatchedBetAlertEnabled.Checked
            .marketInPlayWAV = MarketInPlayWAVTB.Text
            .marketInPlayWAVEnabled = MarketInPlayWAVEnabledCB.Checked
            .soundAlertEnabledOnEachTabByDefault = SoundAlertEnabledOnEachTabCB.Checked
            .horseNotesFolder = HorseNotesFolder.Text
            .excelResultsFolder = ExcelResultsFolderTB.Text
            .excelResultsExpiryDays = ExcelFolderExpiryDays.Value
            ' A Nothing font leaves the setting untouched rather than clearing it.
            If selecToolTipFont IsNot Nothing Then .selectionToolTipFont = selecToolTipFont
            .maxNotesPopUpWidth = NotesPopUpMaxWidth.Value
            .maxDiagFileSize = MaxDiagLogFileSize.Value
            .recordAPICurrentOrders = RecordCurrentOrdersCB.Checked
            .recordHotKeyEnabled = StartStopRecordingCB.Checked
            .screenRecordMainAndLadder = ScreenRecordMainAndLadder.Checked
            .screenRecordingLimit = ScreenRecordingLimit.Value
            .chartMaxHours = ChartMaxHours.Value
            .includeHistoricTradedVolume = IncludeHistoricTradedVolumeCB.Checked
            .comPort = comPort.Text
            .http2Enabled = EnableHttp2CB.Checked
            .streamPrices = StreamPricesCB.Checked
            .streamOrders = StreamOrdersCB.Checked
            .conflateStreamMs = StreamConflationMs.Value
            .fullStreamByDefault = FullPricesStreamByDefaultCheckBox.Checked
            .disableRollUpStakes = NoRollUpCB.Checked
            .throttleLimit = ThrottleLimitUpDown.Value
            .displayLiveVideoPopUpFromChromeBrowser = ExternalBrowserRB.Checked
            ' The plain built-in browser has no flag: picking it saves both booleans as False,
            ' which load maps back to that radio.
            .externalBetfairLiveStreamForm = BuiltInBrowserExternalRB.Checked
            .liveVideoScrollBars = LiveVideoScrollBarsCB.Checked
            .tpdTermsAccepted = AcceptTPDTermsCB.Checked
            .TPDKey = TPDKeyTB.Text
            .tpdMapTopMost = TPDMapTopMostCB.Checked
            .tpdRotateHorses = TPDRotateHorsesCB.Checked
            .tpdShowFinishLine = TPDShowFinishLineCB.Checked
            .tpdDisplayFurlongGridOnMap = TPDDisplayFurlongsOnMapCB.Checked
            .tpdShowFurlongMarkersOnMap = TPDShowFurlongLinesCB.Checked
            ' Outline gives 1; satellite, or neither radio checked, gives 0.
            .tpdMapType = If(TPDOutLineRB.Checked, 1, 0)
            .tpdDisplayParsChart = TPDDisplayCourseParsChart.Checked
            If TPDParsChartLocation.SelectedIndex >= 0 Then .tpdParsChartLocation = TPDParsChartLocation.SelectedIndex
            .tpdBackButtonCC = tpdBackButtonCC.Value
            .tpdLayButtonCC = tpdLayButtonCC.Value
            .tpdExcelColumns = checkedItems(TPDExcelList)
            .tpdGoodColor = TPDGoodColor.BackColor
            .tpdNeutralColor = TPDNeutralColor.BackColor
            .tpdBadColor = TPDBadColor.BackColor
            ' Save runs before the globals are applied and before preferencesChanged can be
            ' raised, so listeners always find the new values already saved.
            .Save()
        End With
        applyPreferenceValues()
        ' Prices count as changed when the streaming box or the conflation interval differs from
        ' its snapshot. With prices streaming both times but conflation moved from 0 to 50 ms,
        ' streamPricesChanged is True. Orders compare only their own box.
        streamPricesChanged = StreamPricesCB.Checked <> streamPricesInitial Or StreamConflationMs.Value <> streamConflateMsInitial
        streamOrdersChanged = StreamOrdersCB.Checked <> streamOrdersInitial
        ' Together with dialogClosed, this makes preferencesChanged fire once, from whichever of
        ' OK's Click and Closed runs second. Cancel never sets okSaved, so closing after Cancel
        ' raises nothing.
        okSaved = True
        If dialogClosed Then RaiseEvent preferencesChanged()
    End Sub

    ''' <summary>
    ''' Once the dialog has closed after OK has saved (.NET closes it after OK's Click), tells the
    ''' open windows that the preferences changed; Cancel changes nothing.
    ''' </summary>
    Private Sub Preferences_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Set before okSaved is tested, so a Click that comes after the close sees the dialog as
        ' closed and raises the event itself.
        dialogClosed = True
        If okSaved Then RaiseEvent preferencesChanged()
    End Sub

    Private Shared Sub setUD(ud As NumericUpDown, value As Decimal)
        ' NumericUpDown.Value throws ArgumentOutOfRangeException outside Minimum to Maximum, so
        ' the value is clamped first. With a range of 0 to 100, 250 becomes 100 and -5 becomes 0.
        ud.Value = Math.Max(ud.Minimum, Math.Min(ud.Maximum, value))
    End Sub

    Private Shared Sub setChecked(list As CheckedListBox, values As StringCollection)
        For i As Integer = 0 To list.Items.Count - 1
            ' Matching uses each item's ToString text and is case sensitive; a Nothing collection
            ' unchecks every item.
            list.SetItemChecked(i, values IsNot Nothing AndAlso values.Contains(list.Items(i).ToString))
        Next
    End Sub

    Private Shared Function checkedItems(list As CheckedListBox) As StringCollection
        ' A new collection is built on each call, in the list's item order. It is empty, not
        ' Nothing, when no item is checked.
        Dim values As New StringCollection
        For Each item As Object In list.CheckedItems
            values.Add(item.ToString)
        Next
        Return values
    End Function

    ''' <summary>
    ''' A font as the font boxes show it, "name:size" (their label reads Font:Size).
    ''' </summary>
    Private Shared Function fontText(name As String, size As Double) As String
        ' The size is formatted by string concatenation under the current culture, so "Arial" at
        ' 9.75 points gives "Arial:9.75".
        Return name & ":" & size
    End Function

    Private Shared Function parseFont(text As String, ByRef name As String, ByRef size As Single) As Boolean
        ' The last colon splits name from size, so a name that itself holds a colon still parses.
        ' "Arial:10" gives i = 5, name "Arial" and size 10.
        Dim i As Integer = text.LastIndexOf(":"c)
        ' i = -1 (no colon) and i = 0 (nothing before the colon) both fail, as does a size of zero
        ' or less. On failure, name and size are left as the caller passed them.
        If i <= 0 OrElse getVal(text.Substring(i + 1)) <= 0 Then Return False
        ' Trim drops spaces around the name, so "Arial : 10" gives "Arial".
        name = text.Substring(0, i).Trim
        size = getVal(text.Substring(i + 1))
        Return True
    End Function

#End Region

#Region "Files and sounds"

    Private Sub browseWAV(target As TextBox)
        ' OpenFileDialog1 serves every sound box; Cancel leaves the box's text unchanged.
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then target.Text = OpenFileDialog1.FileName
    End Sub

    Private Sub browseFolder(target As TextBox)
        ' The dialog opens at the box's current folder; Cancel keeps the old text.
        FolderBrowserDialog1.SelectedPath = target.Text
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then target.Text = FolderBrowserDialog1.SelectedPath
    End Sub

    ''' <summary>
    ''' Browse for the market suspended sound.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        browseWAV(suspendWAVfileInput)
    End Sub

    ''' <summary>
    ''' Browse for the selection notes database folder.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        browseFolder(HorseNotesFolder)
    End Sub

    ''' <summary>
    ''' Preview of the event start sound, or of the matched bet sound.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click, Button8.Click
        ' The sender picks the box: Button8 plays the matched bet sound and any other sender plays
        ' the event start sound. The path is played as typed, before OK saves it.
        PlayWav(If(sender Is Button8, MatchedBetAlertWAV, eventStartWAV).Text)
    End Sub

    ''' <summary>
    ''' Browse for the event start sound, or for the matched bet sound.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click, Button9.Click
        ' Button9 browses for the matched bet sound; any other sender browses for the event start
        ' sound.
        browseWAV(If(sender Is Button9, MatchedBetAlertWAV, eventStartWAV))
    End Sub

    ''' <summary>
    ''' Browse for the Excel results folder.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        browseFolder(ExcelResultsFolderTB)
    End Sub

    Private Sub MarketInPlayWAVBrowseButton_Click(sender As Object, e As EventArgs) Handles MarketInPlayWAVBrowseButton.Click
        browseWAV(MarketInPlayWAVTB)
    End Sub

    Private Sub MarketInPlayWAVPreviewButton_Click(sender As Object, e As EventArgs) Handles MarketInPlayWAVPreviewButton.Click
        ' Plays the path in the box, so a sound can be heard before OK saves it.
        PlayWav(MarketInPlayWAVTB.Text)
    End Sub

#End Region

#Region "Fonts and colours"

    ''' <summary>
    ''' A click in a font box picks its font and size.
    ''' </summary>
    Private Sub FontTB_MouseDown(sender As Object, e As MouseEventArgs) Handles GridFontAndSizeTB.MouseDown, MenuFontSizeTB.MouseDown, QuickPickFontTB.MouseDown
        ' The three font boxes share this handler. The sender is cast to TextBox, and a press of
        ' any mouse button opens the dialog.
        Dim box As TextBox = sender
        Dim name As String = Nothing, size As Single
        ' The dialog starts on the box's current font when its text parses. Otherwise it keeps
        ' whatever font FontDialog1 last held, since one dialog serves every font picker.
        If parseFont(box.Text, name, size) Then FontDialog1.Font = New Font(name, size)
        ' The pick is written back as name:size text, which OK parses again; Cancel leaves the box
        ' unchanged.
        If FontDialog1.ShowDialog() = DialogResult.OK Then box.Text = fontText(FontDialog1.Font.Name, FontDialog1.Font.SizeInPoints)
    End Sub

    Private Sub SelecToolTipFontButton_Click(sender As Object, e As EventArgs) Handles SelecToolTipFontButton.Click
        ' When no tooltip font exists yet, the shared dialog opens on whatever font it last held.
        If selecToolTipFont IsNot Nothing Then FontDialog1.Font = selecToolTipFont
        If FontDialog1.ShowDialog() = DialogResult.OK Then
            ' The whole Font object is kept, style included, whereas the text boxes keep only name
            ' and size.
            selecToolTipFont = FontDialog1.Font
            SelecToolTipFontButton.Text = fontText(selecToolTipFont.Name, selecToolTipFont.SizeInPoints)
        End If
    End Sub

    Private Sub TPDColor_Click(sender As Object, e As EventArgs) Handles TPDGoodColor.Click, TPDNeutralColor.Click, TPDBadColor.Click
        ' The three swatches share this handler. The sender is cast to Label, whose BackColor is
        ' the stored colour itself.
        Dim swatch As Label = sender
        ColorDialog1.Color = swatch.BackColor
        ' The dialog opens on the swatch's current colour; Cancel leaves it as it was.
        If ColorDialog1.ShowDialog() = DialogResult.OK Then swatch.BackColor = ColorDialog1.Color
    End Sub

    ''' <summary>
    ''' The swatch beside each "Indicate ... on timeline" box shows the timeline's mark: a line
    ''' down its middle in its fore colour.
    ''' </summary>
    Private Sub IndicateTimeLabel_Paint(sender As Object, e As PaintEventArgs) Handles IndicateStartTimeLabel.Paint, IndicateInPlayTimeLabel.Paint, IndicateCloseTimeLabel.Paint
        Dim swatch As Label = sender
        ' Integer division finds the middle: a label 15 pixels wide gives x = 7.
        Dim x As Integer = swatch.ClientSize.Width \ 2
        ' The 2-pixel pen takes the label's fore colour and is disposed by Using once the line is
        ' drawn from top to bottom of the client area.
        Using p As New Pen(swatch.ForeColor, 2)
            e.Graphics.DrawLine(p, x, 0, x, swatch.ClientSize.Height)
        End Using
    End Sub

#End Region

#Region "Dependent controls"

    ''' <summary>
    ''' A limit per click takes no account of the unmatched bets already in the market.
    ''' </summary>
    Private Sub MaxLiabPerClickCB_CheckedChanged(sender As Object, e As EventArgs) Handles MaxLiabPerClickCB.CheckedChanged
        ' Only Enabled changes, so the unmatched bets box keeps its check mark while greyed out.
        UnmatchedBetsInLiab.Enabled = Not MaxLiabPerClickCB.Checked
    End Sub

    ''' <summary>
    ''' Win and place markets are paired within the tab page of their venue.
    ''' </summary>
    Private Sub LoadSepVenuesCB_CheckedChanged(sender As Object, e As EventArgs) Handles LoadSepVenuesCB.CheckedChanged
        ' While disabled, WinAndPlaceCheckBox keeps its check, and OK still saves that check.
        WinAndPlaceCheckBox.Enabled = LoadSepVenuesCB.Checked
    End Sub

    ''' <summary>
    ''' The tracking data options can be set only once its use at the user's own risk is accepted.
    ''' </summary>
    Private Sub AcceptTPDTermsCB_CheckedChanged(sender As Object, e As EventArgs) Handles AcceptTPDTermsCB.CheckedChanged
        ' Only the tab page's direct children are walked. Controls inside a container on the page
        ' follow that container's Enabled state, since WinForms disables the children of a
        ' disabled parent.
        For Each c As Control In TabPage15.Controls
            If c IsNot AcceptTPDTermsCB Then c.Enabled = AcceptTPDTermsCB.Checked
        Next
        ' These calls must come after the loop, which sets every direct child to the terms state.
        ' Each handler then narrows its own options to the case where terms are accepted and its
        ' chart box is checked.
        TPDDisplayCourseParsChart_CheckedChanged(Nothing, Nothing)
        TPDDisplayVelocityChartCB_CheckedChanged(Nothing, Nothing)
    End Sub

    Private Sub TPDDisplayCourseParsChart_CheckedChanged(sender As Object, e As EventArgs) Handles TPDDisplayCourseParsChart.CheckedChanged
        ' For example, terms accepted with the pars chart off gives False, which disables all
        ' three pars options.
        Dim enable As Boolean = AcceptTPDTermsCB.Checked And TPDDisplayCourseParsChart.Checked
        TPDParsChartLocation.Enabled = enable
        TPDDisplayParLineCB.Enabled = enable
        ParsDiffColoursCB.Enabled = enable
    End Sub

    Private Sub TPDDisplayVelocityChartCB_CheckedChanged(sender As Object, e As EventArgs) Handles TPDDisplayVelocityChartCB.CheckedChanged
        ' Same rule for the velocity chart: the par option is enabled only when the terms are
        ' accepted and the velocity chart is checked.
        TPDIncludeParOnVelocityChartCB.Enabled = AcceptTPDTermsCB.Checked And TPDDisplayVelocityChartCB.Checked
    End Sub

#End Region

End Class
