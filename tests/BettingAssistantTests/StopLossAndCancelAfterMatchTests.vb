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

End Class
