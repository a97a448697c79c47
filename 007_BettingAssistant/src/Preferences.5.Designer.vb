Partial Public Class Preferences
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart2()
        '
        'HiliteFavsCB
        '
        Me.HiliteFavsCB.UseVisualStyleBackColor = True
        '
        'fillMissingPricesCheckBox
        '
        Me.fillMissingPricesCheckBox.Location = New System.Drawing.Point(6, 20)
        Me.fillMissingPricesCheckBox.Name = "fillMissingPricesCheckBox"
        Me.fillMissingPricesCheckBox.Size = New System.Drawing.Size(143, 20)
        Me.fillMissingPricesCheckBox.TabIndex = 45
        Me.fillMissingPricesCheckBox.Text = "Fill missing prices"
        '
        'revBetsByDefault
        '
        Me.revBetsByDefault.Location = New System.Drawing.Point(6, 0)
        Me.revBetsByDefault.Name = "revBetsByDefault"
        Me.revBetsByDefault.Size = New System.Drawing.Size(143, 20)
        Me.revBetsByDefault.TabIndex = 43
        Me.revBetsByDefault.Text = "Reverse bets by default"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.QuickPickFontTB)
        Me.TabPage3.Controls.Add(Me.Label88)
        Me.TabPage3.Controls.Add(Me.Label65)
        Me.TabPage3.Controls.Add(Me.AutoCheckStartTimesCB)
        Me.TabPage3.Controls.Add(Me.Label57)
        Me.TabPage3.Controls.Add(Me.Label50)
        Me.TabPage3.Controls.Add(Me.QuickPickExcludeText)
        Me.TabPage3.Controls.Add(Me.StaggerStartTimes)
        Me.TabPage3.Controls.Add(Me.SortSoccerFixturesByTime)
        Me.TabPage3.Controls.Add(Me.ExcludeBelowTotal)
        Me.TabPage3.Controls.Add(Me.ExcludeBelowMatchedLabel)
        Me.TabPage3.Controls.Add(Me.ExcludeGreyhoundPlaceMarkets)
        Me.TabPage3.Controls.Add(Me.Label38)
        Me.TabPage3.Controls.Add(Me.RetainQuickPickList)
        Me.TabPage3.Controls.Add(Me.HiliteQuickPickOnMouseOver)
        Me.TabPage3.Controls.Add(Me.PlaceBeforeWin)
        Me.TabPage3.Controls.Add(Me.ExcludePlaceMarkets)
        Me.TabPage3.Controls.Add(Me.HideTreeTimes)
        Me.TabPage3.Controls.Add(Me.ShadedMarketTree)
        Me.TabPage3.Controls.Add(Me.AutoLoadOnNewPage)
        Me.TabPage3.Controls.Add(Me.WinAndPlaceCheckBox)
        Me.TabPage3.Controls.Add(Me.LoadTodaysPlusHours)
        Me.TabPage3.Controls.Add(Me.AutoLoadMarketsList)
        Me.TabPage3.Controls.Add(Me.OnlyToday)
        Me.TabPage3.Controls.Add(Me.quickPickAboveMarketsTreeCB)
        Me.TabPage3.Controls.Add(Me.LoadSepVenuesCB)
        Me.TabPage3.Controls.Add(Me.Label13)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(947, 540)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Quick pick list / markets"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'QuickPickFontTB
        '
        Me.QuickPickFontTB.Location = New System.Drawing.Point(69, 28)
        Me.QuickPickFontTB.Name = "QuickPickFontTB"
        Me.QuickPickFontTB.Size = New System.Drawing.Size(262, 20)
        Me.QuickPickFontTB.TabIndex = 93
        '
        'Label88
        '
        Me.Label88.AutoSize = True
        Me.Label88.Location = New System.Drawing.Point(12, 31)
        Me.Label88.Name = "Label88"
        Me.Label88.Size = New System.Drawing.Size(51, 13)
        Me.Label88.TabIndex = 92
        Me.Label88.Text = "Font:Size"
        '
        'Label65
        '
        Me.Label65.AutoSize = True
        Me.Label65.Location = New System.Drawing.Point(568, 95)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(33, 13)
        Me.Label65.TabIndex = 68
        Me.Label65.Text = "hours"
        '
        'AutoCheckStartTimesCB
        '
        Me.AutoCheckStartTimesCB.AutoSize = True
        Me.AutoCheckStartTimesCB.Location = New System.Drawing.Point(358, 445)
        Me.AutoCheckStartTimesCB.Name = "AutoCheckStartTimesCB"
        Me.AutoCheckStartTimesCB.Size = New System.Drawing.Size(255, 17)
        Me.AutoCheckStartTimesCB.TabIndex = 66
        Me.AutoCheckStartTimesCB.Text = "Periodically check start times (order can change)"
        Me.AutoCheckStartTimesCB.UseVisualStyleBackColor = True
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.Location = New System.Drawing.Point(661, 177)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(226, 13)
        Me.Label57.TabIndex = 65
        Me.Label57.Text = "(Applies to horse racing and greyhound racing)"
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(661, 158)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(263, 13)
        Me.Label50.TabIndex = 64
        Me.Label50.Text = "Exclude names including (each string on separate line)"
        '
        'QuickPickExcludeText
        '
        Me.QuickPickExcludeText.AcceptsReturn = True
        Me.QuickPickExcludeText.Location = New System.Drawing.Point(664, 193)
        Me.QuickPickExcludeText.Multiline = True
        Me.QuickPickExcludeText.Name = "QuickPickExcludeText"
        Me.QuickPickExcludeText.Size = New System.Drawing.Size(178, 109)
        Me.QuickPickExcludeText.TabIndex = 63
        Me.QuickPickExcludeText.WordWrap = False
        '
        'StaggerStartTimes
        '
        Me.StaggerStartTimes.AutoSize = True
        Me.StaggerStartTimes.Location = New System.Drawing.Point(358, 415)
        Me.StaggerStartTimes.Name = "StaggerStartTimes"
        Me.StaggerStartTimes.Size = New System.Drawing.Size(344, 17)
        Me.StaggerStartTimes.TabIndex = 62
        Me.StaggerStartTimes.Text = "Stagger conflicting event start times by 30 seconds in quick pick list"
        Me.StaggerStartTimes.UseVisualStyleBackColor = True
        '
        'SortSoccerFixturesByTime
        '
        Me.SortSoccerFixturesByTime.AutoSize = True
        Me.SortSoccerFixturesByTime.Location = New System.Drawing.Point(358, 285)
        Me.SortSoccerFixturesByTime.Name = "SortSoccerFixturesByTime"
        Me.SortSoccerFixturesByTime.Size = New System.Drawing.Size(162, 17)
        Me.SortSoccerFixturesByTime.TabIndex = 61
        Me.SortSoccerFixturesByTime.Text = "Sort Soccer Fixtures By Time"
        Me.SortSoccerFixturesByTime.UseVisualStyleBackColor = True
        '
        'ExcludeBelowTotal
        '
        Me.ExcludeBelowTotal.Location = New System.Drawing.Point(664, 114)
        Me.ExcludeBelowTotal.Name = "ExcludeBelowTotal"
        Me.ExcludeBelowTotal.Size = New System.Drawing.Size(100, 20)
        Me.ExcludeBelowTotal.TabIndex = 60
        '
        'ExcludeBelowMatchedLabel
        '
        Me.ExcludeBelowMatchedLabel.AutoSize = True
        Me.ExcludeBelowMatchedLabel.Location = New System.Drawing.Point(661, 98)
        Me.ExcludeBelowMatchedLabel.Name = "ExcludeBelowMatchedLabel"
        Me.ExcludeBelowMatchedLabel.Size = New System.Drawing.Size(217, 13)
        Me.ExcludeBelowMatchedLabel.TabIndex = 59
        Me.ExcludeBelowMatchedLabel.Text = "Exclude below total matched (0 = include all)"
        '
        'ExcludeGreyhoundPlaceMarkets
        '
        Me.ExcludeGreyhoundPlaceMarkets.AutoSize = True
        Me.ExcludeGreyhoundPlaceMarkets.Location = New System.Drawing.Point(584, 317)
        Me.ExcludeGreyhoundPlaceMarkets.Name = "ExcludeGreyhoundPlaceMarkets"
        Me.ExcludeGreyhoundPlaceMarkets.Size = New System.Drawing.Size(218, 17)
        Me.ExcludeGreyhoundPlaceMarkets.TabIndex = 58
        Me.ExcludeGreyhoundPlaceMarkets.Text = "Exclude greyhound racing place markets"
        Me.ExcludeGreyhoundPlaceMarkets.UseVisualStyleBackColor = True
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(661, 51)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(164, 13)
        Me.Label38.TabIndex = 57
        Me.Label38.Text = "(auto load options will be ignored)"
        '
        'RetainQuickPickList
        '
        Me.RetainQuickPickList.AutoSize = True
        Me.RetainQuickPickList.Location = New System.Drawing.Point(664, 31)
        Me.RetainQuickPickList.Name = "RetainQuickPickList"
        Me.RetainQuickPickList.Size = New System.Drawing.Size(124, 17)
        Me.RetainQuickPickList.TabIndex = 56
        Me.RetainQuickPickList.Text = "Retain quick pick list"
        Me.RetainQuickPickList.UseVisualStyleBackColor = True
        '
        'HiliteQuickPickOnMouseOver
        '
        Me.HiliteQuickPickOnMouseOver.AutoSize = True
        Me.HiliteQuickPickOnMouseOver.Location = New System.Drawing.Point(358, 381)
        Me.HiliteQuickPickOnMouseOver.Name = "HiliteQuickPickOnMouseOver"
        Me.HiliteQuickPickOnMouseOver.Size = New System.Drawing.Size(237, 17)
        Me.HiliteQuickPickOnMouseOver.TabIndex = 55
        Me.HiliteQuickPickOnMouseOver.Text = "Highlight quick pick selection on mouse over"
        Me.HiliteQuickPickOnMouseOver.UseVisualStyleBackColor = True
        '
        'PlaceBeforeWin
        '
        Me.PlaceBeforeWin.AutoSize = True
        Me.PlaceBeforeWin.Location = New System.Drawing.Point(358, 349)
        Me.PlaceBeforeWin.Name = "PlaceBeforeWin"
        Me.PlaceBeforeWin.Size = New System.Drawing.Size(292, 17)
        Me.PlaceBeforeWin.TabIndex = 54
        Me.PlaceBeforeWin.Text = "Show place markets before win markets in quick pick list"
        Me.PlaceBeforeWin.UseVisualStyleBackColor = True
        '
        'ExcludePlaceMarkets
        '
        Me.ExcludePlaceMarkets.AutoSize = True
        Me.ExcludePlaceMarkets.Location = New System.Drawing.Point(358, 317)
        Me.ExcludePlaceMarkets.Name = "ExcludePlaceMarkets"
        Me.ExcludePlaceMarkets.Size = New System.Drawing.Size(194, 17)
        Me.ExcludePlaceMarkets.TabIndex = 53
        Me.ExcludePlaceMarkets.Text = "Exclude horse racing place markets"
        Me.ExcludePlaceMarkets.UseVisualStyleBackColor = True
        '
        'HideTreeTimes
        '
        Me.HideTreeTimes.AutoSize = True
        Me.HideTreeTimes.Location = New System.Drawing.Point(358, 253)
        Me.HideTreeTimes.Name = "HideTreeTimes"
        Me.HideTreeTimes.Size = New System.Drawing.Size(291, 17)
        Me.HideTreeTimes.TabIndex = 52
        Me.HideTreeTimes.Text = "Hide times on tree (except Horse and Greyhound racing)"
        Me.HideTreeTimes.UseVisualStyleBackColor = True
        '
        'ShadedMarketTree
        '
        Me.ShadedMarketTree.AutoSize = True
        Me.ShadedMarketTree.Location = New System.Drawing.Point(358, 221)
        Me.ShadedMarketTree.Name = "ShadedMarketTree"
        Me.ShadedMarketTree.Size = New System.Drawing.Size(119, 17)
        Me.ShadedMarketTree.TabIndex = 51
        Me.ShadedMarketTree.Text = "Shaded market tree"
        Me.ShadedMarketTree.UseVisualStyleBackColor = True
        '
        'AutoLoadOnNewPage
        '
        Me.AutoLoadOnNewPage.AutoSize = True
        Me.AutoLoadOnNewPage.Location = New System.Drawing.Point(358, 158)
        Me.AutoLoadOnNewPage.Name = "AutoLoadOnNewPage"
        Me.AutoLoadOnNewPage.Size = New System.Drawing.Size(253, 17)
        Me.AutoLoadOnNewPage.TabIndex = 49
        Me.AutoLoadOnNewPage.Text = "Auto load quick pick when new tab page added"
        Me.AutoLoadOnNewPage.UseVisualStyleBackColor = True
        '
        'WinAndPlaceCheckBox
        '
        Me.WinAndPlaceCheckBox.AutoSize = True
        Me.WinAndPlaceCheckBox.Location = New System.Drawing.Point(358, 126)
        Me.WinAndPlaceCheckBox.Name = "WinAndPlaceCheckBox"
        Me.WinAndPlaceCheckBox.Size = New System.Drawing.Size(155, 17)
        Me.WinAndPlaceCheckBox.TabIndex = 48
        Me.WinAndPlaceCheckBox.Text = "Load win and place in pairs"
        Me.WinAndPlaceCheckBox.UseVisualStyleBackColor = True
        '
        'LoadTodaysPlusHours
        '
        Me.LoadTodaysPlusHours.Location = New System.Drawing.Point(520, 91)
        Me.LoadTodaysPlusHours.Maximum = New Decimal(New Integer() {120, 0, 0, 0})
        Me.LoadTodaysPlusHours.Name = "LoadTodaysPlusHours"
        Me.LoadTodaysPlusHours.Size = New System.Drawing.Size(42, 20)
        Me.LoadTodaysPlusHours.TabIndex = 67
        Me.LoadTodaysPlusHours.Value = New Decimal(New Integer() {8, 0, 0, 0})
        '
        'AutoLoadMarketsList
        '
        Me.AutoLoadMarketsList.CheckOnClick = True
        Me.AutoLoadMarketsList.FormattingEnabled = True
        Me.AutoLoadMarketsList.Items.AddRange(New Object() {"All UK Win (Horse Racing)", "All UK Place (Horse Racing)", "All IRE Win (Horse Racing)", "All IRE Place (Horse Racing)", "All US Win (Horse Racing)", "All US 3 TBP (Horse Racing)", "All US 2 TBP (Horse Racing)", "All AUS Win (Horse Racing)", "All AUS Place (Horse Racing)", "All AUS Win Gallops (Horse Racing)", "All AUS Win Harness (Horse Racing)", "All AUS Place Gallops (Horse Racing)", "All AUS Place Harness (Horse Racing)", "All NZL Win (Horse Racing)", "All NZL Place (Horse Racing)", "All NZL Win Gallops (Horse Racing)", "All NZL Win Harness (Horse Racing)", "All RSA Win (Horse Racing)", "All RSA Place (Horse Racing)", "All UAE Win (Horse Racing)", "All UAE Place (Horse Racing)", "All FRA Win (Horse Racing)", "All FRA Place (Horse Racing)", "All GER Win (Horse Racing)", "All GER Place (Horse Racing)", "All SWE Win (Horse Racing)", "All SWE Place (Horse Racing)", "All SIN Win (Horse Racing)", "All SIN Place (Horse Racing)", "All UK Win (Greyhounds)", "All UK Place (Greyhounds)", "All UK Win (Greyhounds Morning)", "All UK Win (Greyhounds Afternoon)", "All UK Win (Greyhounds BAGS)", "All UK Win (Greyhounds Evening)", "All UK Win (Greyhounds Televised)", "All AUS Win (Greyhounds)", "All AUS Place (Greyhounds)", "All NZ Win (Greyhounds)", "All NZ Place (Greyhounds)", "All UK Forecast (Greyhounds)", "All in play soccer match odds", "All in play soccer correct score", "All in play soccer over/under 2.5 goals", "All in play tennis match odds", "All in play tennis match odds (scores available)", "All in play MLB Baseball match odds"})
        Me.AutoLoadMarketsList.Location = New System.Drawing.Point(12, 72)
        Me.AutoLoadMarketsList.Name = "AutoLoadMarketsList"
        Me.AutoLoadMarketsList.Size = New System.Drawing.Size(245, 424)
        Me.AutoLoadMarketsList.TabIndex = 47
        '
        'OnlyToday
        '
        Me.OnlyToday.AutoSize = True
        Me.OnlyToday.Location = New System.Drawing.Point(358, 94)
        Me.OnlyToday.Name = "OnlyToday"
        Me.OnlyToday.Size = New System.Drawing.Size(163, 17)
        Me.OnlyToday.TabIndex = 46
        Me.OnlyToday.Text = "Only load today's events plus"
        Me.OnlyToday.UseVisualStyleBackColor = True
        '
        'quickPickAboveMarketsTreeCB
        '
        Me.quickPickAboveMarketsTreeCB.Location = New System.Drawing.Point(358, 54)
        Me.quickPickAboveMarketsTreeCB.Name = "quickPickAboveMarketsTreeCB"
        Me.quickPickAboveMarketsTreeCB.Size = New System.Drawing.Size(222, 34)
        Me.quickPickAboveMarketsTreeCB.TabIndex = 45
        Me.quickPickAboveMarketsTreeCB.Text = "Show quick pick list above markets tree"
        Me.quickPickAboveMarketsTreeCB.UseVisualStyleBackColor = True
        '
        'LoadSepVenuesCB
        '
        Me.LoadSepVenuesCB.AutoSize = True
        Me.LoadSepVenuesCB.Location = New System.Drawing.Point(358, 31)
        Me.LoadSepVenuesCB.Name = "LoadSepVenuesCB"
        Me.LoadSepVenuesCB.Size = New System.Drawing.Size(234, 17)
        Me.LoadSepVenuesCB.TabIndex = 44
        Me.LoadSepVenuesCB.Text = "Load different venues in separate tab pages"
        Me.LoadSepVenuesCB.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(12, 54)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(220, 13)
        Me.Label13.TabIndex = 42
        Me.Label13.Text = "Auto load quick pick on program start"
        '
        'COMTabPage
        '
        Me.COMTabPage.Controls.Add(Me.EnableAPICB)
        Me.COMTabPage.Controls.Add(Me.comPort)
        Me.COMTabPage.Controls.Add(Me.Label28)
        Me.COMTabPage.Controls.Add(Me.comIPAddressTB)
        Me.COMTabPage.Controls.Add(Me.Label12)
        Me.COMTabPage.Controls.Add(Me.COMServerEnabledCB)
        Me.COMTabPage.Location = New System.Drawing.Point(4, 22)
        Me.COMTabPage.Name = "COMTabPage"
        Me.COMTabPage.Size = New System.Drawing.Size(947, 540)
        Me.COMTabPage.TabIndex = 3
        Me.COMTabPage.Text = "COM server"
        Me.COMTabPage.UseVisualStyleBackColor = True
        '
        'EnableAPICB
        '
        Me.EnableAPICB.AutoSize = True
        Me.EnableAPICB.Location = New System.Drawing.Point(190, 16)
        Me.EnableAPICB.Name = "EnableAPICB"
        Me.EnableAPICB.Size = New System.Drawing.Size(273, 17)
        Me.EnableAPICB.TabIndex = 8
        Me.EnableAPICB.Text = "Enable API (alternative to COM, under development)"
        Me.EnableAPICB.UseVisualStyleBackColor = True
        Me.EnableAPICB.Visible = False
        '
        'comPort
        '
        Me.comPort.Location = New System.Drawing.Point(40, 55)
        Me.comPort.Name = "comPort"
        Me.comPort.Size = New System.Drawing.Size(60, 20)
        Me.comPort.TabIndex = 7
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(7, 58)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(26, 13)
        Me.Label28.TabIndex = 6
        Me.Label28.Text = "Port"
        '
        'comIPAddressTB
        '
        Me.comIPAddressTB.Location = New System.Drawing.Point(190, 103)
        Me.comIPAddressTB.Name = "comIPAddressTB"
        Me.comIPAddressTB.Size = New System.Drawing.Size(151, 20)
        Me.comIPAddressTB.TabIndex = 5
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(6, 106)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(178, 13)
        Me.Label12.TabIndex = 4
        Me.Label12.Text = "Accept connections from IP address"
        '
        'COMServerEnabledCB
        '
        Me.COMServerEnabledCB.AutoSize = True
        Me.COMServerEnabledCB.Location = New System.Drawing.Point(10, 16)
        Me.COMServerEnabledCB.Name = "COMServerEnabledCB"
        Me.COMServerEnabledCB.Size = New System.Drawing.Size(65, 17)
        Me.COMServerEnabledCB.TabIndex = 3
        Me.COMServerEnabledCB.Text = "Enabled"
        Me.COMServerEnabledCB.UseVisualStyleBackColor = True
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.SingleClickFeedBackLadderCB)
        Me.TabPage5.Controls.Add(Me.ShowSelecToolTipCB)
        Me.TabPage5.Controls.Add(Me.LadderHighlightAllOffersCB)
        Me.TabPage5.Controls.Add(Me.LadderWhiteBackgroundNoOffersCB)
        Me.TabPage5.Controls.Add(Me.DisplaySaddleClothLadder)
        Me.TabPage5.Controls.Add(Me.HiliteCrossover)
        Me.TabPage5.Controls.Add(Me.LadderDepth)
        Me.TabPage5.Controls.Add(Me.Label56)
        Me.TabPage5.Controls.Add(Me.LadderLastPriceMatchedChartWidth)
        Me.TabPage5.Controls.Add(Me.Label55)
        Me.TabPage5.Controls.Add(Me.Highlight60SecsTradedVolLabel)
        Me.TabPage5.Controls.Add(Me.Highlight60SecsTradedVolValue)
        Me.TabPage5.Controls.Add(Me.Highlight60SecsTradedVolCB)
        Me.TabPage5.Controls.Add(Me.TradedVolNextToLastPriceMatched)
        Me.TabPage5.Controls.Add(Me.LevelProfitChartInLevelProfitColumn)
        Me.TabPage5.Controls.Add(Me.TradedVolRatioOfLargestAmount)
        Me.TabPage5.Controls.Add(Me.DisplayStallDrawLadder)
        Me.TabPage5.Controls.Add(Me.LadderDisplayStakeChangingOdds)
        Me.TabPage5.Controls.Add(Me.LadderPopUpMinimiseWithMainWindow)
        Me.TabPage5.Controls.Add(Me.SingleClickRedCursorLadder)
        Me.TabPage5.Controls.Add(Me.LadderRightClickConditionalBet)
        Me.TabPage5.Controls.Add(Me.LadderDisplayJockey)
        Me.TabPage5.Controls.Add(Me.AutoCentre)
        Me.TabPage5.Controls.Add(Me.ThrottleLimitAdjust)
        Me.TabPage5.Controls.Add(Me.CancelBetsOnLevelProfitLadder)
        Me.TabPage5.Controls.Add(Me.NrLadders)
        Me.TabPage5.Controls.Add(Me.Label32)
        Me.TabPage5.Controls.Add(Me.PriceMoveChart)
        Me.TabPage5.Controls.Add(Me.ReverseLadder)
        Me.TabPage5.Controls.Add(Me.GroupBox1)
        Me.TabPage5.Controls.Add(Me.AutoSelectFirstPresetStake)
        Me.TabPage5.Controls.Add(Me.LadderFontSize)
        Me.TabPage5.Controls.Add(Me.Label27)
        Me.TabPage5.Controls.Add(Me.FontButton)
        Me.TabPage5.Controls.Add(Me.Label26)
        Me.TabPage5.Controls.Add(Me.LadderRowHeight)
        Me.TabPage5.Controls.Add(Me.Label25)
        Me.TabPage5.Controls.Add(Me.IncludeBelowMinInMarketDepth)
        Me.TabPage5.Controls.Add(Me.ShowGreyhoundInfo)
        Me.TabPage5.Controls.Add(Me.ShowBelowMin)
        Me.TabPage5.Controls.Add(Me.CentreLadderAtOddsByDefault)
        Me.TabPage5.Controls.Add(Me.CentreLadderAt)
        Me.TabPage5.Controls.Add(Me.Label23)
        Me.TabPage5.Controls.Add(Me.ShowSilksOnLadder)
        Me.TabPage5.Controls.Add(Me.DefaultLadderChart)
        Me.TabPage5.Controls.Add(Me.Label22)
        Me.TabPage5.Controls.Add(Me.displayLevelProfitColumn)
        Me.TabPage5.Controls.Add(Me.DisplayGraph)
        Me.TabPage5.Controls.Add(Me.CompressedLadder)
        Me.TabPage5.Controls.Add(Me.IncludeTradedVolumeCB)
        Me.TabPage5.Controls.Add(Me.IncludeMarketDepthCB)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(947, 540)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Ladder interface"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'SingleClickFeedBackLadderCB
        '
        Me.SingleClickFeedBackLadderCB.AutoSize = True
        Me.SingleClickFeedBackLadderCB.Location = New System.Drawing.Point(537, 412)
        Me.SingleClickFeedBackLadderCB.Name = "SingleClickFeedBackLadderCB"
        Me.SingleClickFeedBackLadderCB.Size = New System.Drawing.Size(158, 17)
        Me.SingleClickFeedBackLadderCB.TabIndex = 94
        Me.SingleClickFeedBackLadderCB.Text = "Single click visual feedback"
        Me.SingleClickFeedBackLadderCB.UseVisualStyleBackColor = True
        '
        'ShowSelecToolTipCB
        '
        Me.ShowSelecToolTipCB.AutoSize = True
        Me.ShowSelecToolTipCB.Location = New System.Drawing.Point(10, 343)
        Me.ShowSelecToolTipCB.Name = "ShowSelecToolTipCB"
        Me.ShowSelecToolTipCB.Size = New System.Drawing.Size(129, 17)
        Me.ShowSelecToolTipCB.TabIndex = 93
        Me.ShowSelecToolTipCB.Text = "Show selection tooltip"
        Me.ShowSelecToolTipCB.UseVisualStyleBackColor = True
        '
        'LadderHighlightAllOffersCB
        '
        Me.LadderHighlightAllOffersCB.AutoSize = True
        Me.LadderHighlightAllOffersCB.Location = New System.Drawing.Point(537, 389)
        Me.LadderHighlightAllOffersCB.Name = "LadderHighlightAllOffersCB"
        Me.LadderHighlightAllOffersCB.Size = New System.Drawing.Size(109, 17)
        Me.LadderHighlightAllOffersCB.TabIndex = 92
        Me.LadderHighlightAllOffersCB.Text = "Highlight all offers"
        Me.LadderHighlightAllOffersCB.UseVisualStyleBackColor = True
        '
        'LadderWhiteBackgroundNoOffersCB
        '
        Me.LadderWhiteBackgroundNoOffersCB.AutoSize = True
        Me.LadderWhiteBackgroundNoOffersCB.Location = New System.Drawing.Point(537, 366)
        Me.LadderWhiteBackgroundNoOffersCB.Name = "LadderWhiteBackgroundNoOffersCB"
        Me.LadderWhiteBackgroundNoOffersCB.Size = New System.Drawing.Size(190, 17)
        Me.LadderWhiteBackgroundNoOffersCB.TabIndex = 91
        Me.LadderWhiteBackgroundNoOffersCB.Text = "White background where no offers"
        Me.LadderWhiteBackgroundNoOffersCB.UseVisualStyleBackColor = True
        '
        'DisplaySaddleClothLadder
        '
        Me.DisplaySaddleClothLadder.AutoSize = True
        Me.DisplaySaddleClothLadder.Location = New System.Drawing.Point(130, 102)
        Me.DisplaySaddleClothLadder.Name = "DisplaySaddleClothLadder"
        Me.DisplaySaddleClothLadder.Size = New System.Drawing.Size(120, 17)
        Me.DisplaySaddleClothLadder.TabIndex = 90
        Me.DisplaySaddleClothLadder.Text = "Display saddle cloth"
        Me.DisplaySaddleClothLadder.UseVisualStyleBackColor = True
        '
        'HiliteCrossover
        '
        Me.HiliteCrossover.AutoSize = True
        Me.HiliteCrossover.Location = New System.Drawing.Point(10, 323)
        Me.HiliteCrossover.Name = "HiliteCrossover"
        Me.HiliteCrossover.Size = New System.Drawing.Size(150, 17)
        Me.HiliteCrossover.TabIndex = 89
        Me.HiliteCrossover.Text = "Highlight Cross Over Odds"
        Me.HiliteCrossover.UseVisualStyleBackColor = True
        '
        'LadderDepth
        '
        Me.LadderDepth.Location = New System.Drawing.Point(633, 44)
        Me.LadderDepth.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.LadderDepth.Minimum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.LadderDepth.Name = "LadderDepth"
        Me.LadderDepth.Size = New System.Drawing.Size(46, 20)
        Me.LadderDepth.TabIndex = 88
        Me.LadderDepth.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Location = New System.Drawing.Point(529, 51)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(66, 13)
        Me.Label56.TabIndex = 87
        Me.Label56.Text = "Prices depth"
        '
        'LadderLastPriceMatchedChartWidth
        '
        Me.LadderLastPriceMatchedChartWidth.Location = New System.Drawing.Point(230, 155)
        Me.LadderLastPriceMatchedChartWidth.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.LadderLastPriceMatchedChartWidth.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.LadderLastPriceMatchedChartWidth.Name = "LadderLastPriceMatchedChartWidth"
        Me.LadderLastPriceMatchedChartWidth.Size = New System.Drawing.Size(40, 20)
        Me.LadderLastPriceMatchedChartWidth.TabIndex = 86
        Me.LadderLastPriceMatchedChartWidth.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.Location = New System.Drawing.Point(192, 157)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(35, 13)
        Me.Label55.TabIndex = 85
        Me.Label55.Text = "Width"
        '
        'Highlight60SecsTradedVolLabel
        '
        Me.Highlight60SecsTradedVolLabel.AutoSize = True
        Me.Highlight60SecsTradedVolLabel.Location = New System.Drawing.Point(438, 301)
        Me.Highlight60SecsTradedVolLabel.Name = "Highlight60SecsTradedVolLabel"
        Me.Highlight60SecsTradedVolLabel.Size = New System.Drawing.Size(47, 13)
        Me.Highlight60SecsTradedVolLabel.TabIndex = 84
        Me.Highlight60SecsTradedVolLabel.Text = "seconds"
        '
        'Highlight60SecsTradedVolValue
        '
        Me.Highlight60SecsTradedVolValue.Location = New System.Drawing.Point(383, 299)
        Me.Highlight60SecsTradedVolValue.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.Highlight60SecsTradedVolValue.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Highlight60SecsTradedVolValue.Name = "Highlight60SecsTradedVolValue"
        Me.Highlight60SecsTradedVolValue.Size = New System.Drawing.Size(49, 20)
        Me.Highlight60SecsTradedVolValue.TabIndex = 83
        Me.Highlight60SecsTradedVolValue.Value = New Decimal(New Integer() {60, 0, 0, 0})
        '
        'Highlight60SecsTradedVolCB
        '
        Me.Highlight60SecsTradedVolCB.AutoSize = True
        Me.Highlight60SecsTradedVolCB.Location = New System.Drawing.Point(301, 300)
        Me.Highlight60SecsTradedVolCB.Name = "Highlight60SecsTradedVolCB"
        Me.Highlight60SecsTradedVolCB.Size = New System.Drawing.Size(86, 17)
        Me.Highlight60SecsTradedVolCB.TabIndex = 82
        Me.Highlight60SecsTradedVolCB.Text = "Highlight last"
        Me.Highlight60SecsTradedVolCB.UseVisualStyleBackColor = True
        '
        'TradedVolNextToLastPriceMatched
        '
        Me.TradedVolNextToLastPriceMatched.AutoSize = True
        Me.TradedVolNextToLastPriceMatched.Location = New System.Drawing.Point(170, 33)
        Me.TradedVolNextToLastPriceMatched.Name = "TradedVolNextToLastPriceMatched"
        Me.TradedVolNextToLastPriceMatched.Size = New System.Drawing.Size(174, 17)
        Me.TradedVolNextToLastPriceMatched.TabIndex = 81
        Me.TradedVolNextToLastPriceMatched.Text = "next to last price matched chart"
        Me.TradedVolNextToLastPriceMatched.UseVisualStyleBackColor = True
        '
        'LevelProfitChartInLevelProfitColumn
        '
        Me.LevelProfitChartInLevelProfitColumn.AutoSize = True
        Me.LevelProfitChartInLevelProfitColumn.Location = New System.Drawing.Point(281, 156)
        Me.LevelProfitChartInLevelProfitColumn.Name = "LevelProfitChartInLevelProfitColumn"
        Me.LevelProfitChartInLevelProfitColumn.Size = New System.Drawing.Size(159, 17)
        Me.LevelProfitChartInLevelProfitColumn.TabIndex = 80
        Me.LevelProfitChartInLevelProfitColumn.Text = "Display in level profit column"
        Me.LevelProfitChartInLevelProfitColumn.UseVisualStyleBackColor = True
        '
        'TradedVolRatioOfLargestAmount
        '
        Me.TradedVolRatioOfLargestAmount.AutoSize = True
        Me.TradedVolRatioOfLargestAmount.Location = New System.Drawing.Point(10, 300)
        Me.TradedVolRatioOfLargestAmount.Name = "TradedVolRatioOfLargestAmount"
        Me.TradedVolRatioOfLargestAmount.Size = New System.Drawing.Size(282, 17)
        Me.TradedVolRatioOfLargestAmount.TabIndex = 79
        Me.TradedVolRatioOfLargestAmount.Text = "Show Traded Volume as ratio of largest traded amount"
        Me.TradedVolRatioOfLargestAmount.UseVisualStyleBackColor = True
        '
        'DisplayStallDrawLadder
        '
        Me.DisplayStallDrawLadder.AutoSize = True
        Me.DisplayStallDrawLadder.Location = New System.Drawing.Point(281, 102)
        Me.DisplayStallDrawLadder.Name = "DisplayStallDrawLadder"
        Me.DisplayStallDrawLadder.Size = New System.Drawing.Size(107, 17)
        Me.DisplayStallDrawLadder.TabIndex = 78
        Me.DisplayStallDrawLadder.Text = "Display stall draw"
        Me.DisplayStallDrawLadder.UseVisualStyleBackColor = True
        '
        'LadderDisplayStakeChangingOdds
        '
        Me.LadderDisplayStakeChangingOdds.AutoSize = True
        Me.LadderDisplayStakeChangingOdds.Location = New System.Drawing.Point(10, 282)
        Me.LadderDisplayStakeChangingOdds.Name = "LadderDisplayStakeChangingOdds"
        Me.LadderDisplayStakeChangingOdds.Size = New System.Drawing.Size(239, 17)
        Me.LadderDisplayStakeChangingOdds.TabIndex = 77
        Me.LadderDisplayStakeChangingOdds.Text = "Display stake when dragging to change odds"
        Me.LadderDisplayStakeChangingOdds.UseVisualStyleBackColor = True
        '
        'LadderPopUpMinimiseWithMainWindow
        '
        Me.LadderPopUpMinimiseWithMainWindow.AutoSize = True
        Me.LadderPopUpMinimiseWithMainWindow.Location = New System.Drawing.Point(537, 304)
        Me.LadderPopUpMinimiseWithMainWindow.Name = "LadderPopUpMinimiseWithMainWindow"
        Me.LadderPopUpMinimiseWithMainWindow.Size = New System.Drawing.Size(222, 17)
        Me.LadderPopUpMinimiseWithMainWindow.TabIndex = 76
        Me.LadderPopUpMinimiseWithMainWindow.Text = "Popup ladder minimises with main window"
        Me.LadderPopUpMinimiseWithMainWindow.UseVisualStyleBackColor = True
        '
        'SingleClickRedCursorLadder
        '
        Me.SingleClickRedCursorLadder.AutoSize = True
        Me.SingleClickRedCursorLadder.Location = New System.Drawing.Point(10, 264)
        Me.SingleClickRedCursorLadder.Name = "SingleClickRedCursorLadder"
        Me.SingleClickRedCursorLadder.Size = New System.Drawing.Size(137, 17)
        Me.SingleClickRedCursorLadder.TabIndex = 75
        Me.SingleClickRedCursorLadder.Text = "Single Click Red Cursor"
        Me.SingleClickRedCursorLadder.UseVisualStyleBackColor = True
        '
        'LadderRightClickConditionalBet
        '
        Me.LadderRightClickConditionalBet.AutoSize = True
        Me.LadderRightClickConditionalBet.Location = New System.Drawing.Point(10, 246)
        Me.LadderRightClickConditionalBet.Name = "LadderRightClickConditionalBet"
        Me.LadderRightClickConditionalBet.Size = New System.Drawing.Size(179, 17)
        Me.LadderRightClickConditionalBet.TabIndex = 66
        Me.LadderRightClickConditionalBet.Text = "Enable right click conditional bet"
        Me.LadderRightClickConditionalBet.UseVisualStyleBackColor = True
        '
        'LadderDisplayJockey
        '
        Me.LadderDisplayJockey.AutoSize = True
        Me.LadderDisplayJockey.Location = New System.Drawing.Point(10, 119)
        Me.LadderDisplayJockey.Name = "LadderDisplayJockey"
        Me.LadderDisplayJockey.Size = New System.Drawing.Size(135, 17)
        Me.LadderDisplayJockey.TabIndex = 65
        Me.LadderDisplayJockey.Text = "Display jockey && trainer"
        Me.LadderDisplayJockey.UseVisualStyleBackColor = True
        '
        'AutoCentre
        '
        Me.AutoCentre.AutoSize = True
        Me.AutoCentre.Location = New System.Drawing.Point(10, 228)
        Me.AutoCentre.Name = "AutoCentre"
        Me.AutoCentre.Size = New System.Drawing.Size(81, 17)
        Me.AutoCentre.TabIndex = 64
        Me.AutoCentre.Text = "Auto centre"
        Me.AutoCentre.UseVisualStyleBackColor = True
        '
        'ThrottleLimitAdjust
        '
        Me.ThrottleLimitAdjust.AutoSize = True
        Me.ThrottleLimitAdjust.Location = New System.Drawing.Point(10, 210)
        Me.ThrottleLimitAdjust.Name = "ThrottleLimitAdjust"
        Me.ThrottleLimitAdjust.Size = New System.Drawing.Size(148, 17)
        Me.ThrottleLimitAdjust.TabIndex = 63
        Me.ThrottleLimitAdjust.Text = "Show throttle limit adjuster"
        Me.ThrottleLimitAdjust.UseVisualStyleBackColor = True
        '
        'CancelBetsOnLevelProfitLadder
        '
        Me.CancelBetsOnLevelProfitLadder.AutoSize = True
        Me.CancelBetsOnLevelProfitLadder.Location = New System.Drawing.Point(10, 192)
        Me.CancelBetsOnLevelProfitLadder.Name = "CancelBetsOnLevelProfitLadder"
        Me.CancelBetsOnLevelProfitLadder.Size = New System.Drawing.Size(148, 17)
        Me.CancelBetsOnLevelProfitLadder.TabIndex = 62
        Me.CancelBetsOnLevelProfitLadder.Text = "Cancel bets on level profit"
        Me.CancelBetsOnLevelProfitLadder.UseVisualStyleBackColor = True
        '
        'NrLadders
        '
        Me.NrLadders.Location = New System.Drawing.Point(633, 9)
        Me.NrLadders.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.NrLadders.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NrLadders.Name = "NrLadders"
        Me.NrLadders.Size = New System.Drawing.Size(46, 20)
        Me.NrLadders.TabIndex = 36
        Me.NrLadders.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(529, 16)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(67, 13)
        Me.Label32.TabIndex = 35
        Me.Label32.Text = "Nr of ladders"
        '
        'PriceMoveChart
        '
        Me.PriceMoveChart.AutoSize = True
        Me.PriceMoveChart.Location = New System.Drawing.Point(10, 156)
        Me.PriceMoveChart.Name = "PriceMoveChart"
        Me.PriceMoveChart.Size = New System.Drawing.Size(176, 17)
        Me.PriceMoveChart.TabIndex = 34
        Me.PriceMoveChart.Text = "Display last price matched chart"
        Me.PriceMoveChart.UseVisualStyleBackColor = True
        '
        'ReverseLadder
        '
        Me.ReverseLadder.AutoSize = True
        Me.ReverseLadder.Location = New System.Drawing.Point(10, 138)
        Me.ReverseLadder.Name = "ReverseLadder"
        Me.ReverseLadder.Size = New System.Drawing.Size(98, 17)
        Me.ReverseLadder.TabIndex = 33
        Me.ReverseLadder.Text = "Reverse ladder"
        Me.ReverseLadder.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.StopLossOffset)
        Me.GroupBox1.Controls.Add(Me.Label29)
        Me.GroupBox1.Location = New System.Drawing.Point(532, 144)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 53)
        Me.GroupBox1.TabIndex = 32
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Right click stop loss"
        '
        'StopLossOffset
        '
        Me.StopLossOffset.Location = New System.Drawing.Point(47, 22)
        Me.StopLossOffset.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.StopLossOffset.Name = "StopLossOffset"
        Me.StopLossOffset.Size = New System.Drawing.Size(58, 20)
        Me.StopLossOffset.TabIndex = 1
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(6, 24)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(35, 13)
        Me.Label29.TabIndex = 0
        Me.Label29.Text = "Offset"
        '
        'AutoSelectFirstPresetStake
        '
        Me.AutoSelectFirstPresetStake.AutoSize = True
        Me.AutoSelectFirstPresetStake.Location = New System.Drawing.Point(10, 174)
        Me.AutoSelectFirstPresetStake.Name = "AutoSelectFirstPresetStake"
        Me.AutoSelectFirstPresetStake.Size = New System.Drawing.Size(159, 17)
        Me.AutoSelectFirstPresetStake.TabIndex = 31
        Me.AutoSelectFirstPresetStake.Text = "Auto select first preset stake"
        Me.AutoSelectFirstPresetStake.UseVisualStyleBackColor = True
        '
        'LadderFontSize
        '
        Me.LadderFontSize.Location = New System.Drawing.Point(568, 271)
        Me.LadderFontSize.Name = "LadderFontSize"
        Me.LadderFontSize.Size = New System.Drawing.Size(62, 20)
        Me.LadderFontSize.TabIndex = 30
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(534, 274)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(27, 13)
        Me.Label27.TabIndex = 29
        Me.Label27.Text = "Size"
        '
        'FontButton
        '
        Me.FontButton.Location = New System.Drawing.Point(568, 247)
        Me.FontButton.Name = "FontButton"
        Me.FontButton.Size = New System.Drawing.Size(127, 23)
        Me.FontButton.TabIndex = 28
        Me.FontButton.Text = "Courier"
        Me.FontButton.UseVisualStyleBackColor = True
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(534, 251)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(28, 13)
        Me.Label26.TabIndex = 27
        Me.Label26.Text = "Font"
        '
        'LadderRowHeight
        '
        Me.LadderRowHeight.Location = New System.Drawing.Point(633, 215)
        Me.LadderRowHeight.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.LadderRowHeight.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.LadderRowHeight.Name = "LadderRowHeight"
        Me.LadderRowHeight.Size = New System.Drawing.Size(62, 20)
        Me.LadderRowHeight.TabIndex = 26
        Me.LadderRowHeight.Value = New Decimal(New Integer() {15, 0, 0, 0})
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(534, 220)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(96, 13)
        Me.Label25.TabIndex = 25
        Me.Label25.Text = "Row height (pixels)"
        '
        'IncludeBelowMinInMarketDepth
        '
        Me.IncludeBelowMinInMarketDepth.AutoSize = True
        Me.IncludeBelowMinInMarketDepth.Location = New System.Drawing.Point(10, 412)
        Me.IncludeBelowMinInMarketDepth.Name = "IncludeBelowMinInMarketDepth"
        Me.IncludeBelowMinInMarketDepth.Size = New System.Drawing.Size(240, 17)
        Me.IncludeBelowMinInMarketDepth.TabIndex = 24
        Me.IncludeBelowMinInMarketDepth.Text = "Include below minimum stake in market depth"
        Me.IncludeBelowMinInMarketDepth.UseVisualStyleBackColor = True
        Me.IncludeBelowMinInMarketDepth.Visible = False
        '
        'ShowGreyhoundInfo
        '
        Me.ShowGreyhoundInfo.AutoSize = True
        Me.ShowGreyhoundInfo.Location = New System.Drawing.Point(10, 389)
        Me.ShowGreyhoundInfo.Name = "ShowGreyhoundInfo"
        Me.ShowGreyhoundInfo.Size = New System.Drawing.Size(128, 17)
        Me.ShowGreyhoundInfo.TabIndex = 23
        Me.ShowGreyhoundInfo.Text = "Show Greyhound info"
        Me.ShowGreyhoundInfo.UseVisualStyleBackColor = True
        Me.ShowGreyhoundInfo.Visible = False
        '
        'ShowBelowMin
        '
        Me.ShowBelowMin.AutoSize = True
        Me.ShowBelowMin.Location = New System.Drawing.Point(10, 366)
        Me.ShowBelowMin.Name = "ShowBelowMin"
        Me.ShowBelowMin.Size = New System.Drawing.Size(161, 17)
        Me.ShowBelowMin.TabIndex = 22
        Me.ShowBelowMin.Text = "Show below minimum stakes"
        Me.ShowBelowMin.UseVisualStyleBackColor = True
        Me.ShowBelowMin.Visible = False
        '
        'CentreLadderAtOddsByDefault
        '
        Me.CentreLadderAtOddsByDefault.AutoSize = True
        Me.CentreLadderAtOddsByDefault.Location = New System.Drawing.Point(712, 85)
        Me.CentreLadderAtOddsByDefault.Name = "CentreLadderAtOddsByDefault"
        Me.CentreLadderAtOddsByDefault.Size = New System.Drawing.Size(73, 17)
        Me.CentreLadderAtOddsByDefault.TabIndex = 21
        Me.CentreLadderAtOddsByDefault.Text = "By default"
        Me.CentreLadderAtOddsByDefault.UseVisualStyleBackColor = True
        '
        'CentreLadderAt
        '
        Me.CentreLadderAt.Location = New System.Drawing.Point(645, 82)
        Me.CentreLadderAt.Name = "CentreLadderAt"
        Me.CentreLadderAt.Size = New System.Drawing.Size(61, 20)
        Me.CentreLadderAt.TabIndex = 20
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(529, 85)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(110, 13)
        Me.Label23.TabIndex = 19
        Me.Label23.Text = "Centre ladder @ odds"
        '
        'ShowSilksOnLadder
        '
        Me.ShowSilksOnLadder.AutoSize = True
        Me.ShowSilksOnLadder.Location = New System.Drawing.Point(10, 102)
        Me.ShowSilksOnLadder.Name = "ShowSilksOnLadder"
        Me.ShowSilksOnLadder.Size = New System.Drawing.Size(76, 17)
        Me.ShowSilksOnLadder.TabIndex = 18
        Me.ShowSilksOnLadder.Text = "Show silks"
        Me.ShowSilksOnLadder.UseVisualStyleBackColor = True
        '
        'DefaultLadderChart
        '
        Me.DefaultLadderChart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DefaultLadderChart.FormattingEnabled = True
        Me.DefaultLadderChart.Items.AddRange(New Object() {"Betfair Chart", "Last Price Matched", "Candlestick", "OHLC"})
        Me.DefaultLadderChart.Location = New System.Drawing.Point(623, 108)
        Me.DefaultLadderChart.Name = "DefaultLadderChart"
        Me.DefaultLadderChart.Size = New System.Drawing.Size(216, 21)
        Me.DefaultLadderChart.TabIndex = 17
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(529, 111)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(91, 13)
        Me.Label22.TabIndex = 16
        Me.Label22.Text = "Default chart type"
        '
        'displayLevelProfitColumn
        '
        Me.displayLevelProfitColumn.AutoSize = True
        Me.displayLevelProfitColumn.Location = New System.Drawing.Point(10, 85)
        Me.displayLevelProfitColumn.Name = "displayLevelProfitColumn"
        Me.displayLevelProfitColumn.Size = New System.Drawing.Size(130, 17)
        Me.displayLevelProfitColumn.TabIndex = 15
        Me.displayLevelProfitColumn.Text = "Display level profit col'"
        Me.displayLevelProfitColumn.UseVisualStyleBackColor = True
        '
        'DisplayGraph
        '
        Me.DisplayGraph.AutoSize = True
        Me.DisplayGraph.Location = New System.Drawing.Point(10, 68)
        Me.DisplayGraph.Name = "DisplayGraph"
        Me.DisplayGraph.Size = New System.Drawing.Size(87, 17)
        Me.DisplayGraph.TabIndex = 14
        Me.DisplayGraph.Text = "Display chart"
        Me.DisplayGraph.UseVisualStyleBackColor = True
        '
        'CompressedLadder
        '
        Me.CompressedLadder.AutoSize = True
        Me.CompressedLadder.Location = New System.Drawing.Point(10, 51)
        Me.CompressedLadder.Name = "CompressedLadder"
        Me.CompressedLadder.Size = New System.Drawing.Size(116, 17)
        Me.CompressedLadder.TabIndex = 13
        Me.CompressedLadder.Text = "Compressed ladder"
        Me.CompressedLadder.UseVisualStyleBackColor = True
        '
        'IncludeTradedVolumeCB
        '
        Me.IncludeTradedVolumeCB.AutoSize = True
        Me.IncludeTradedVolumeCB.Location = New System.Drawing.Point(10, 33)
        Me.IncludeTradedVolumeCB.Name = "IncludeTradedVolumeCB"
        Me.IncludeTradedVolumeCB.Size = New System.Drawing.Size(131, 17)
        Me.IncludeTradedVolumeCB.TabIndex = 9
        Me.IncludeTradedVolumeCB.Text = "Include traded volume"
        Me.IncludeTradedVolumeCB.UseVisualStyleBackColor = True
        '
        'IncludeMarketDepthCB
        '
        Me.IncludeMarketDepthCB.AutoSize = True
        Me.IncludeMarketDepthCB.Location = New System.Drawing.Point(10, 16)
        Me.IncludeMarketDepthCB.Name = "IncludeMarketDepthCB"
        Me.IncludeMarketDepthCB.Size = New System.Drawing.Size(142, 17)
        Me.IncludeMarketDepthCB.TabIndex = 8
        Me.IncludeMarketDepthCB.Text = "Include full market depth"
        Me.IncludeMarketDepthCB.UseVisualStyleBackColor = True
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.GroupBox10)
        Me.TabPage6.Controls.Add(Me.ThrottleWarningLabel)
        Me.TabPage6.Controls.Add(Me.SecondsBeforeRefreshChange)
        Me.TabPage6.Controls.Add(Me.Label48)
        Me.TabPage6.Controls.Add(Me.RefreshRateBeforeStart)
        Me.TabPage6.Controls.Add(Me.Label47)
        Me.TabPage6.Controls.Add(Me.SeparateRefreshBeforeStart)
        Me.TabPage6.Controls.Add(Me.Label15)
        Me.TabPage6.Controls.Add(Me.Label14)
        Me.TabPage6.Controls.Add(Me.ThrottleLimitUpDown)
        Me.TabPage6.Controls.Add(Me.ThrottleReqCB)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Size = New System.Drawing.Size(947, 540)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "Throttling"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.Label59)
        Me.GroupBox10.Controls.Add(Me.Label58)
        Me.GroupBox10.Controls.Add(Me.StreamConflationMs)
        Me.GroupBox10.Location = New System.Drawing.Point(9, 280)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(830, 148)
        Me.GroupBox10.TabIndex = 52
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Streaming API"
        '
        'Label59
        '
        Me.Label59.AutoSize = True
        Me.Label59.Location = New System.Drawing.Point(191, 62)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(276, 13)
        Me.Label59.TabIndex = 47
        Me.Label59.Text = "(Delays streamed data. Multiple updates are aggregated.)"
        '
        'Label58
        '
        Me.Label58.AutoSize = True
        Me.Label58.Location = New System.Drawing.Point(6, 62)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(70, 13)
        Me.Label58.TabIndex = 46
        Me.Label58.Text = "Conflation ms"
        '
        'StreamConflationMs
        '
        Me.StreamConflationMs.Location = New System.Drawing.Point(82, 60)
        Me.StreamConflationMs.Maximum = New Decimal(New Integer() {60000, 0, 0, 0})
        Me.StreamConflationMs.Name = "StreamConflationMs"
        Me.StreamConflationMs.Size = New System.Drawing.Size(103, 20)
        Me.StreamConflationMs.TabIndex = 45
        '
        'ThrottleWarningLabel
        '
        Me.ThrottleWarningLabel.AutoSize = True
        Me.ThrottleWarningLabel.Location = New System.Drawing.Point(235, 79)
        Me.ThrottleWarningLabel.Name = "ThrottleWarningLabel"
        Me.ThrottleWarningLabel.Size = New System.Drawing.Size(626, 13)
        Me.ThrottleWarningLabel.TabIndex = 51
        Me.ThrottleWarningLabel.Text = "It is not recommended that you increase this above 15 as you could experience poo" & _
            "r performance due to the API rejecting requests."
        Me.ThrottleWarningLabel.Visible = False
        '
        'SecondsBeforeRefreshChange
        '
        Me.SecondsBeforeRefreshChange.Location = New System.Drawing.Point(449, 139)
        Me.SecondsBeforeRefreshChange.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.SecondsBeforeRefreshChange.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.SecondsBeforeRefreshChange.Name = "SecondsBeforeRefreshChange"
        Me.SecondsBeforeRefreshChange.Size = New System.Drawing.Size(62, 20)
        Me.SecondsBeforeRefreshChange.TabIndex = 50
        Me.SecondsBeforeRefreshChange.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(313, 141)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(130, 13)
        Me.Label48.TabIndex = 49
        Me.Label48.Text = "requests per second up to"
        '
        'RefreshRateBeforeStart
        '
        Me.RefreshRateBeforeStart.DecimalPlaces = 1
        Me.RefreshRateBeforeStart.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.RefreshRateBeforeStart.Location = New System.Drawing.Point(238, 139)
        Me.RefreshRateBeforeStart.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.RefreshRateBeforeStart.Minimum = New Decimal(New Integer() {2, 0, 0, 65536})
        Me.RefreshRateBeforeStart.Name = "RefreshRateBeforeStart"
        Me.RefreshRateBeforeStart.Size = New System.Drawing.Size(69, 20)
        Me.RefreshRateBeforeStart.TabIndex = 48
        Me.RefreshRateBeforeStart.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(520, 141)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(103, 13)
        Me.Label47.TabIndex = 47
        Me.Label47.Text = "seconds before start"
        '
        'SeparateRefreshBeforeStart
        '
        Me.SeparateRefreshBeforeStart.AutoSize = True
        Me.SeparateRefreshBeforeStart.Location = New System.Drawing.Point(9, 140)
        Me.SeparateRefreshBeforeStart.Name = "SeparateRefreshBeforeStart"
        Me.SeparateRefreshBeforeStart.Size = New System.Drawing.Size(223, 17)
        Me.SeparateRefreshBeforeStart.TabIndex = 46
        Me.SeparateRefreshBeforeStart.Text = "Separate refresh rate before start of event"
        Me.SeparateRefreshBeforeStart.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(126, 79)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(103, 13)
        Me.Label15.TabIndex = 45
        Me.Label15.Text = "requests per second"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(6, 79)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(63, 13)
        Me.Label14.TabIndex = 44
        Me.Label14.Text = "Throttle limit"
        '
        'ThrottleLimitUpDown
        '
        Me.ThrottleLimitUpDown.Location = New System.Drawing.Point(71, 76)
        Me.ThrottleLimitUpDown.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.ThrottleLimitUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.ThrottleLimitUpDown.Name = "ThrottleLimitUpDown"
        Me.ThrottleLimitUpDown.Size = New System.Drawing.Size(49, 20)
        Me.ThrottleLimitUpDown.TabIndex = 43
        Me.ThrottleLimitUpDown.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'ThrottleReqCB
        '
        Me.ThrottleReqCB.AutoSize = True
        Me.ThrottleReqCB.Location = New System.Drawing.Point(9, 31)
        Me.ThrottleReqCB.Name = "ThrottleReqCB"
        Me.ThrottleReqCB.Size = New System.Drawing.Size(105, 17)
        Me.ThrottleReqCB.TabIndex = 42
        Me.ThrottleReqCB.Text = "Throttle requests"
        Me.ThrottleReqCB.UseVisualStyleBackColor = True
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.Label86)
        Me.TabPage7.Controls.Add(Me.ExcelFolderExpiryDays)
        Me.TabPage7.Controls.Add(Me.Label85)
        Me.TabPage7.Controls.Add(Me.Button10)
        Me.TabPage7.Controls.Add(Me.ExcelResultsFolderTB)
        Me.TabPage7.Controls.Add(Me.Label84)
        Me.TabPage7.Controls.Add(Me.Label62)
        Me.TabPage7.Controls.Add(Me.SelecToolTipFontButton)
        Me.TabPage7.Controls.Add(Me.NotesPopUpMaxWidth)
        Me.TabPage7.Controls.Add(Me.Label61)
        Me.TabPage7.Controls.Add(Me.Label52)
        Me.TabPage7.Controls.Add(Me.MaxDiagLogFileSize)
        Me.TabPage7.Controls.Add(Me.Label51)
        Me.TabPage7.Controls.Add(Me.SaveTransLogOnExit)
        Me.TabPage7.Controls.Add(Me.Button5)
        Me.TabPage7.Controls.Add(Me.HorseNotesFolder)
        Me.TabPage7.Controls.Add(Me.Label5)
        Me.TabPage7.Location = New System.Drawing.Point(4, 22)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Size = New System.Drawing.Size(947, 540)
        Me.TabPage7.TabIndex = 6
        Me.TabPage7.Text = "Files"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'Label86
        '
        Me.Label86.AutoSize = True
        Me.Label86.Location = New System.Drawing.Point(689, 111)
        Me.Label86.Name = "Label86"
        Me.Label86.Size = New System.Drawing.Size(106, 13)
        Me.Label86.TabIndex = 64
        Me.Label86.Text = "days (0 never delete)"
        '
        'ExcelFolderExpiryDays
        '
        Me.ExcelFolderExpiryDays.Location = New System.Drawing.Point(609, 109)
        Me.ExcelFolderExpiryDays.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.ExcelFolderExpiryDays.Name = "ExcelFolderExpiryDays"
        Me.ExcelFolderExpiryDays.Size = New System.Drawing.Size(74, 20)
        Me.ExcelFolderExpiryDays.TabIndex = 63
        '
        'Label85
        '
        Me.Label85.AutoSize = True
        Me.Label85.Location = New System.Drawing.Point(514, 112)
        Me.Label85.Name = "Label85"
        Me.Label85.Size = New System.Drawing.Size(88, 13)
        Me.Label85.TabIndex = 62
        Me.Label85.Text = "Delete older than"
        '
        'Button10
        '
        Me.Button10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button10.Location = New System.Drawing.Point(428, 107)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(64, 23)
        Me.Button10.TabIndex = 61
        Me.Button10.Text = "Browse"
        '
        'ExcelResultsFolderTB
        '
        Me.ExcelResultsFolderTB.Location = New System.Drawing.Point(79, 109)
        Me.ExcelResultsFolderTB.Name = "ExcelResultsFolderTB"
        Me.ExcelResultsFolderTB.Size = New System.Drawing.Size(341, 20)
        Me.ExcelResultsFolderTB.TabIndex = 60
        '
        'Label84
        '
        Me.Label84.AutoSize = True
        Me.Label84.Location = New System.Drawing.Point(7, 112)
        Me.Label84.Name = "Label84"
        Me.Label84.Size = New System.Drawing.Size(66, 13)
        Me.Label84.TabIndex = 59
        Me.Label84.Text = "Excel results"
        '
        'Label62
        '
        Me.Label62.AutoSize = True
        Me.Label62.Location = New System.Drawing.Point(271, 63)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(103, 13)
        Me.Label62.TabIndex = 58
        Me.Label62.Text = "Selection tooltip font"
        '
        'SelecToolTipFontButton
        '
        Me.SelecToolTipFontButton.Location = New System.Drawing.Point(395, 58)
        Me.SelecToolTipFontButton.Name = "SelecToolTipFontButton"
        Me.SelecToolTipFontButton.Size = New System.Drawing.Size(198, 23)
        Me.SelecToolTipFontButton.TabIndex = 57
        Me.SelecToolTipFontButton.Text = "Button10"
        Me.SelecToolTipFontButton.UseVisualStyleBackColor = True
        '
        'NotesPopUpMaxWidth
        '
        Me.NotesPopUpMaxWidth.Location = New System.Drawing.Point(169, 61)
        Me.NotesPopUpMaxWidth.Maximum = New Decimal(New Integer() {5000, 0, 0, 0})
        Me.NotesPopUpMaxWidth.Minimum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.NotesPopUpMaxWidth.Name = "NotesPopUpMaxWidth"
        Me.NotesPopUpMaxWidth.Size = New System.Drawing.Size(82, 20)
        Me.NotesPopUpMaxWidth.TabIndex = 56
        Me.NotesPopUpMaxWidth.Value = New Decimal(New Integer() {300, 0, 0, 0})
        '
        'Label61
        '
        Me.Label61.AutoSize = True
        Me.Label61.Location = New System.Drawing.Point(7, 63)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(132, 13)
        Me.Label61.TabIndex = 55
        Me.Label61.Text = "Selection tooltip max width"
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(308, 216)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(162, 13)
        Me.Label52.TabIndex = 54
        Me.Label52.Text = "(restart application to take effect)"
        '
        'MaxDiagLogFileSize
        '
        Me.MaxDiagLogFileSize.Location = New System.Drawing.Point(203, 214)
        Me.MaxDiagLogFileSize.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.MaxDiagLogFileSize.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.MaxDiagLogFileSize.Name = "MaxDiagLogFileSize"
        Me.MaxDiagLogFileSize.Size = New System.Drawing.Size(99, 20)
        Me.MaxDiagLogFileSize.TabIndex = 53
        Me.MaxDiagLogFileSize.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Location = New System.Drawing.Point(7, 216)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(181, 13)
        Me.Label51.TabIndex = 52
        Me.Label51.Text = "Maximum diagnostic log file size (MB)"
        '
        'SaveTransLogOnExit
        '
        Me.SaveTransLogOnExit.AutoSize = True
        Me.SaveTransLogOnExit.Location = New System.Drawing.Point(10, 169)
        Me.SaveTransLogOnExit.Name = "SaveTransLogOnExit"
        Me.SaveTransLogOnExit.Size = New System.Drawing.Size(223, 17)
        Me.SaveTransLogOnExit.TabIndex = 51
        Me.SaveTransLogOnExit.Text = "Save Transaction Log On Application Exit"
        Me.SaveTransLogOnExit.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button5.Location = New System.Drawing.Point(529, 18)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(64, 23)
        Me.Button5.TabIndex = 50
        Me.Button5.Text = "Browse"
        '
        'HorseNotesFolder
        '
        Me.HorseNotesFolder.Location = New System.Drawing.Point(169, 20)
        Me.HorseNotesFolder.Name = "HorseNotesFolder"
        Me.HorseNotesFolder.Size = New System.Drawing.Size(352, 20)
        Me.HorseNotesFolder.TabIndex = 49
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(7, 23)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(156, 13)
        Me.Label5.TabIndex = 48
        Me.Label5.Text = "Selection notes database folder"
        '
        'TabPage8
        '
        Me.TabPage8.Controls.Add(Me.MarketInPlayWAVEnabledCB)
        Me.TabPage8.Controls.Add(Me.MarketInPlayWAVPreviewButton)
        Me.TabPage8.Controls.Add(Me.MarketInPlayWAVBrowseButton)
        Me.TabPage8.Controls.Add(Me.MarketInPlayWAVTB)
        Me.TabPage8.Controls.Add(Me.Label76)
        Me.TabPage8.Controls.Add(Me.SecondsFromEventStartUD)
        Me.TabPage8.Controls.Add(Me.SoundAlertEnabledOnEachTabCB)
        Me.TabPage8.Controls.Add(Me.MatchedBetAlertEnabled)
        Me.TabPage8.Controls.Add(Me.Button8)
        Me.TabPage8.Controls.Add(Me.Button9)
        Me.TabPage8.Controls.Add(Me.MatchedBetAlertWAV)
        Me.TabPage8.Controls.Add(Me.Label49)
        Me.TabPage8.Controls.Add(Me.ThirtySecondSoundEnabled)
        Me.TabPage8.Controls.Add(Me.SuspendSoundEnabled)
        Me.TabPage8.Controls.Add(Me.Button6)
        Me.TabPage8.Controls.Add(Me.Button7)
        Me.TabPage8.Controls.Add(Me.eventStartWAV)
        Me.TabPage8.Controls.Add(Me.Label17)
        Me.TabPage8.Controls.Add(Me.Label6)
        Me.TabPage8.Controls.Add(Me.Button4)
        Me.TabPage8.Controls.Add(Me.Button1)
        Me.TabPage8.Controls.Add(Me.suspendWAVfileInput)
        Me.TabPage8.Controls.Add(Me.Label1)
        Me.TabPage8.Location = New System.Drawing.Point(4, 22)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Size = New System.Drawing.Size(947, 540)
        Me.TabPage8.TabIndex = 7
        Me.TabPage8.Text = "Sound alerts"
        Me.TabPage8.UseVisualStyleBackColor = True
        '
        'MarketInPlayWAVEnabledCB
        '
        Me.MarketInPlayWAVEnabledCB.AutoSize = True
        Me.MarketInPlayWAVEnabledCB.Location = New System.Drawing.Point(630, 94)
        Me.MarketInPlayWAVEnabledCB.Name = "MarketInPlayWAVEnabledCB"
        Me.MarketInPlayWAVEnabledCB.Size = New System.Drawing.Size(65, 17)
        Me.MarketInPlayWAVEnabledCB.TabIndex = 28
        Me.MarketInPlayWAVEnabledCB.Text = "Enabled"
        Me.MarketInPlayWAVEnabledCB.UseVisualStyleBackColor = True
        '
        'MarketInPlayWAVPreviewButton
        '
        Me.MarketInPlayWAVPreviewButton.Location = New System.Drawing.Point(549, 89)
        Me.MarketInPlayWAVPreviewButton.Name = "MarketInPlayWAVPreviewButton"
    End Sub

End Class
