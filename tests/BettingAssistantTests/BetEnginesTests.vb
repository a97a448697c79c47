Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports Betting_Assistant
Imports Xunit

''' <summary>
''' What the tab's options do to the bets a price click places, through the tab's own code against
''' the exchange stand-in (MarketTabFixture): the tick offset and its auto green up, the stop loss,
''' the back offset, keep in play, trading mode, and the cash-out service of the market the tab
''' opens. The test's thread is the window's, so it pumps the window's messages while it waits.
''' </summary>
Public Class BetEnginesTests
    Implements IDisposable

    Private ReadOnly fixture As New MarketTabFixture
    Private ReadOnly tab As betfairTabPage = fixture.tab

    Public Sub New()
        tab.refreshPricesObj.requestRefreshWait()
        tab.stdPresetStakesClick(New MyButton With {.Name = "PresetBackStake0", .Text = "5"}, EventArgs.Empty)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        fixture.Dispose()
    End Sub

    ''' <summary>
    ''' Pumps the window's messages and refreshes the tab's prices and bets, as its timer does,
    ''' until done says so (at most 30 seconds), and once more after that, so the tab has seen what
    ''' done saw.
    ''' </summary>
    Private Sub pumpUntil(ByVal done As Func(Of Boolean))
        Dim waited As Stopwatch = Stopwatch.StartNew
        Dim seen As Boolean
        Do
            Application.DoEvents()
            seen = done()
            tab.refreshPricesObj.requestRefreshWait()
            tab.refreshBetsObj.requestRefreshWait("test", "")
            If Not seen Then Thread.Sleep(100)
        Loop Until seen Or waited.Elapsed.TotalSeconds > 30
    End Sub

    ''' <summary>The account's bets on the market, read back from the stand-in once count are there.</summary>
    Private Function betsOnStandIn(ByVal count As Integer) As MUBet()
        Dim bets() As MUBet = Nothing
        pumpUntil(Function()
                      bets = New exchAPI().getCurrentBets("170000001", Nothing, Nothing, False, Nothing, 10000, "")
                      Return Not IsNothing(bets) AndAlso bets.Length >= count
                  End Function)
        Return If(bets, New MUBet() {}).OrderBy(Function(b) b.betId).ToArray
    End Function

    Private Sub backAlpha()
        tab.ClickPrices("back odds 1", 0, False)
    End Sub

    ' The ticks are typed into the box, which takes them once the user moves on to the next box.
    <Fact>
    Public Sub a_matched_back_with_two_ticks_gets_its_lay_two_ticks_below()
        tab.tickOffset.Select()
        tab.tickOffset.Text = "2"
        tab.AutoGreenCB.Select()
        backAlpha()

        Dim bets() As MUBet = betsOnStandIn(2)
        Assert.Equal(2, bets.Length)
        Assert.Equal(BetTypeEnum.L, bets(1).betType)
        Assert.Equal(2.96, bets(1).price)
        Assert.Equal(5.0, bets(1).size)
    End Sub

    ' A back of 5 matched at 3.0 and its lay two ticks below at 2.96: with auto green up the lay's
    ' stake is 5 * 3.0 / 2.96 = 5.06, which makes the same on both outcomes.
    <Fact>
    Public Sub auto_green_up_stakes_the_offset_to_level_the_profit()
        tab.tickOffset.Value = 2
        tab.AutoGreenCB.Checked = True
        backAlpha()

        Dim bets() As MUBet = betsOnStandIn(2)
        Assert.Equal(2.96, bets(1).price)
        Assert.Equal(5.06, bets(1).size)
    End Sub

    ' A back matched at 3.0 with a stop loss of 2 ticks: once someone offers 3.1 to back, the
    ' position is closed by a lay a tick above, at 3.15.
    <Fact>
    Public Sub a_stop_loss_lays_when_the_back_price_moves_through_it()
        tab.stopLossOptionsPanel.stopLoss = 2
        backAlpha()
        betsOnStandIn(1)

        fixture.exchange.addOffer(MarketTabFixture.marketId, 101, "BACK", 3.1, 10)

        Dim bets() As MUBet = betsOnStandIn(2)
        Assert.Equal(BetTypeEnum.L, bets(1).betType)
        Assert.Equal(3.15, bets(1).price)
        Assert.Equal(5.0, bets(1).size)
    End Sub

    ' A back of 5 at 3.5 waits unmatched with two ticks offset and a stop loss; the stop loss is
    ' cancelled, and once a lay of 105 has taken the 100 offered at 3.2 and matched the back, the
    ' back's lay still goes two ticks below, at 3.4.
    <Fact>
    Public Sub cancelling_the_stop_loss_leaves_the_tick_offset_to_lay_once_the_back_matches()
        tab.tickOffset.Value = 2
        tab.stopLossOptionsPanel.stopLoss = 2
        tab.BetsData.Rows(0)("Back Odds 1") = "3.5"
        backAlpha()
        betsOnStandIn(1)
        tab.clearStopLoss("")

        Dim lay As New PlaceExchBets With {.selectionId = 101, .betType = BetTypeEnum.L, .betCategoryType = BetCategoryTypeEnum.E, .betPersistenceType = BetPersistenceTypeEnum.NONE, .price = 3.5, .size = 105}
        Call New exchAPI().placeOrders("170000001", False, {lay}, 10000, Nothing, Nothing, True, False)

        Dim bets() As MUBet = betsOnStandIn(3)
        Assert.Equal(3, bets.Length)
        Assert.Equal(BetTypeEnum.L, bets(2).betType)
        Assert.Equal(3.4, bets(2).price)
    End Sub

    <Fact>
    Public Sub a_negative_back_offset_backs_below_the_clicked_price()
        tab.backOffsetUpDown.Value = -2
        backAlpha()

        Assert.Equal(2.96, betsOnStandIn(1)(0).requestedPrice)
    End Sub

    <Fact>
    Public Sub keep_in_play_keeps_the_bet_on_a_market_that_turns_in_play()
        tab.keepInPlayCheckbox.Checked = True
        backAlpha()

        Assert.Equal(BetPersistenceTypeEnum.IP, betsOnStandIn(1)(0).betPersistenceType)
    End Sub

    ' In trading mode a back of 5 matched at 3.0 is closed by a lay of 5 * 3.0 / 3.2 = 4.69 at the
    ' best lay price.
    <Fact>
    Public Sub in_trading_mode_a_matched_trade_is_closed_by_take_level_profit()
        CType(GetType(betfairTabPage).GetProperty("tradingModeCheckBox", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(tab), CheckBox).Checked = True
        backAlpha()
        betsOnStandIn(1)
        Assert.Equal("3", tab.BetsData.Rows(0)("BetStatus"))

        tab.TakeLevelProfit(0, False)

        Dim bets() As MUBet = betsOnStandIn(2)
        Assert.Equal(BetTypeEnum.L, bets(1).betType)
        Assert.Equal(3.2, bets(1).price)
        Assert.Equal(4.69, bets(1).size)
        Assert.Equal("0", tab.BetsData.Rows(0)("BetStatus"))
    End Sub

    ' A back of 5 matched at 3.0 makes at most 10, the level under which an auto cash-out is set.
    <Fact>
    Public Sub the_market_the_tab_opens_takes_its_cash_out_from_the_cash_out_service()
        backAlpha()
        betsOnStandIn(1)
        pumpUntil(Function() tab.cashoutAvailable)

        Assert.True(tab.cashoutAvailable)
        Assert.Equal(10D, tab.highestProfit)
    End Sub
End Class
