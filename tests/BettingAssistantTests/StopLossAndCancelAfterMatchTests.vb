Imports System.Reflection
Imports System.Windows.Forms
Imports Betting_Assistant
Imports Xunit

''' <summary>
''' The stop loss that the Stop loss page adds and the field bets of Cancel after match, through
''' the tab's own controls against the exchange stand-in (MarketTabFixture: Alpha offered at 3.0
''' and 3.2, Bravo at 2.0 and 2.1), with the tab's own refresh stopped.
''' </summary>
Public Class StopLossAndCancelAfterMatchTests
    Inherits StoppedMarketTabTests

    ''' <summary>The account's bets on the market, read back from the stand-in once there are count.</summary>
    Private Function betsOnStandIn(ByVal count As Integer) As MUBet()
        Dim bets() As MUBet = Nothing
        MarketTabTests.waitFor(Function()
                                   tb.refreshBetsObj.requestRefreshWait("test", "")
                                   bets = If(New exchAPI().getCurrentBets("170000001", Nothing, Nothing, False, Nothing, 10000, ""), New MUBet() {})
                                   Return bets.Length = count
                               End Function)
        Return bets.OrderBy(Function(b) b.betId).ToArray
    End Function

    Private Function textBox(ByVal name As String) As Control
        Return CType(GetType(betfairTabPage).GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(tb), Control)
    End Function

    ' Alpha backed for 10 at 3.0, then its stop loss added: it waits while its odds are set to 3.2
    ' and it is made active, and once Alpha trades at 3.2 it lays what levels the position at the
    ' best lay price, 3.2.
    <Fact>
    Public Sub an_added_stop_loss_waits_for_the_odds_set_and_lays_when_the_price_reaches_them()
        tb.stdPresetStakesClick(New MyButton With {.Name = "PresetBackStake0", .Text = "10"}, EventArgs.Empty)
        tb.ClickPrices("back odds 1", 0, False)
        betsOnStandIn(1)
        Dim add As Button = MarketTabTests.control(Of Button)(tb, "Add stop loss")
        add.Parent.Controls.OfType(Of ComboBox).Single.SelectedIndex = 0
        MarketTabTests.click(add)

        Dim active As CheckBox = MarketTabTests.control(Of CheckBox)(tb.stopLBetsForm, "Active")
        Assert.False(active.Checked)
        active.Parent.Controls.OfType(Of NumericUpDown).Single.Value = 3.2D
        active.Checked = True
        tb.refreshPricesObj.requestRefreshWait()
        Assert.True(active.Checked)

        Dim lay As New PlaceExchBets With {.selectionId = 101, .betType = BetTypeEnum.L, .betCategoryType = BetCategoryTypeEnum.E, .betPersistenceType = BetPersistenceTypeEnum.NONE, .price = 3.2, .size = 2}
        Call New exchAPI().placeOrders("170000001", False, {lay}, 10000, Nothing, Nothing, True, False)
        betsOnStandIn(2)
        tb.refreshPricesObj.requestRefreshWait()

        Dim bets() As MUBet = betsOnStandIn(3)
        Assert.False(active.Checked)
        Assert.Equal(BetTypeEnum.L, bets(2).betType)
        Assert.Equal(3.2, bets(2).price)
    End Sub

    ' The field backed at 2.5 with Cancel after match ticked: Alpha (offered at 3.0) is matched,
    ' and Bravo's bet (offered at 2.0) is cancelled by the bets refresh that sees it.
    <Fact>
    Public Sub cancel_after_match_cancels_the_rest_of_the_field_once_one_is_matched()
        MarketTabTests.control(Of CheckBox)(tb, "Cancel after match").Checked = True
        textBox("backOddsInput").Text = "2.5"
        textBox("stakeInput").Text = "2"
        MarketTabTests.click(MarketTabTests.control(Of Button)(tb, "Back field"))

        Dim left As MUBet = betsOnStandIn(1).Single
        Assert.Equal(101, left.selectionId)
        Assert.Equal(BetStatusEnum.M, left.betStatus)
    End Sub

    ' An active stop loss on Alpha at 1.01, then another market opened in the tab and its first
    ' runner, Foxtrot, backed for 10 at 5 (laid at 5.5): the old line closes nothing there, and
    ' Add stop loss for Foxtrot shows its line alone, not yet active, as in a new tab.
    <Fact>
    Public Sub another_market_opened_in_the_tab_takes_the_stop_losses_of_the_last_away()
        Dim add As Button = MarketTabTests.control(Of Button)(tb, "Add stop loss")
        Dim selection As ComboBox = add.Parent.Controls.OfType(Of ComboBox).Single
        selection.SelectedIndex = 0
        MarketTabTests.click(add)
        Dim alpha As CheckBox = MarketTabTests.control(Of CheckBox)(tb.stopLBetsForm, "Active")
        alpha.Parent.Controls.OfType(Of NumericUpDown).Single.Value = 1.01D
        alpha.Checked = True

        fixture.exchange.addMarket("1.170000005", "2m Nov Hrd", 7, "Horse Racing", 30000005, "Ascot", Date.UtcNow.AddHours(1))
        fixture.exchange.addRunner("1.170000005", 501, "Foxtrot")
        fixture.exchange.addRunner("1.170000005", 502, "Golf")
        fixture.exchange.addOffer("1.170000005", 501, "BACK", 5.0, 100)
        fixture.exchange.addOffer("1.170000005", 501, "LAY", 5.5, 100)
        Dim node As New eventTreeNode(New BetfairEvent With {.eventId = 170000005, .eventName = "2m Nov Hrd"}, "Horse Racing\Ascot")
        Assert.Equal("", tb.goMarket(node, True, False, False, Nothing))
        tb.refreshPricesObj.requestRefreshWait()
        tb.stdPresetStakesClick(New MyButton With {.Name = "PresetBackStake0", .Text = "10"}, EventArgs.Empty)
        tb.ClickPrices("back odds 1", 0, False)
        Dim bets() As MUBet = {}
        MarketTabTests.waitFor(Function()
                                   tb.refreshBetsObj.requestRefreshWait("test", "")
                                   tb.refreshPricesObj.requestRefreshWait()
                                   bets = If(New exchAPI().getCurrentBets("170000005", Nothing, Nothing, False, Nothing, 10000, ""), bets)
                                   Return bets.Length > 1
                               End Function, 3000)
        Assert.Single(bets)
        selection.SelectedIndex = 0
        MarketTabTests.click(add)

        Assert.False(MarketTabTests.control(Of CheckBox)(tb.stopLBetsForm, "Active").Checked)
        MarketTabTests.control(Of Label)(tb.stopLBetsForm, "Foxtrot")
    End Sub

End Class
