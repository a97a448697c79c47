Imports System.Windows.Forms
Imports Betting_Assistant
Imports Xunit

''' <summary>
''' The buttons above a tab's ladders (cancel all, hedge all, cross matching), the runners' profit
''' above the ladders and the Field bets page's lay field, clicked on a market tab against the
''' exchange stand-in (MarketTabFixture: Alpha offered at 3.0 and 3.2, Bravo at 2.0 and 2.1).
''' </summary>
Public Class LadderButtonsAndFieldTests
    Inherits StoppedMarketTabTests

    Private Function control(Of T As Control)(ByVal caption As String) As T
        Return MarketTabTests.control(Of T)(tb, caption)
    End Function

    ''' <summary>The market's bets on the stand-in, once done finds them as it waits for.</summary>
    Private Function betsOnStandIn(ByVal done As Func(Of MUBet(), Boolean)) As MUBet()
        Dim bets() As MUBet = Nothing
        MarketTabTests.waitFor(Function()
                                   bets = If(New exchAPI().getCurrentBets("170000001", Nothing, Nothing, False, Nothing, 10000, ""), New MUBet() {})
                                   Return done(bets)
                               End Function)
        Return bets
    End Function

    Private Sub showLadders()
        MarketTabTests.click(control(Of Button)("Ladder interface"))
        tb.refreshPricesObj.requestRefreshWait()
    End Sub

    <Fact>
    Public Sub the_ladders_cancel_all_cancels_the_markets_unmatched_bets()
        tb.backField(False, False, 50D, 2D)
        betsOnStandIn(Function(b) b.Length = 2)
        showLadders()

        MarketTabTests.click(control(Of Button)("Cancel all"))

        Assert.Empty(betsOnStandIn(Function(b) b.Length = 0))
    End Sub

    ' A back of 10 at 3.0 on Alpha makes 20 if it wins and loses 10 if Bravo wins; hedge all lays
    ' (20 + 10) / 3.2 = 9.38 on Alpha, which leaves about -0.6 on each.
    <Fact>
    Public Sub the_ladders_hedge_all_lays_off_a_back_and_their_headers_show_each_runners_profit()
        showLadders()
        tb.BetsData.Rows(0)("Back Stake") = "10"
        tb.ClickPrices("back odds 1", 0, False)
        betsOnStandIn(Function(b) b.Length = 1)
        tb.refreshBetsObj.requestRefreshWait("test", "")
        tb.refreshPricesObj.requestRefreshWait()
        Assert.Equal({20D, -10D}, tb.ladderRunnerProfit.Select(Function(l) getVal(l.Text)))

        MarketTabTests.click(control(Of Label)("Hedge all"))

        Dim bets() As MUBet = betsOnStandIn(Function(b) b.Length = 2)
        Assert.Contains(bets, Function(b) b.selectionId = 101 And b.betType = BetTypeEnum.L And b.price = 3.2 And b.size = 9.38)
        tb.refreshBetsObj.requestRefreshWait("test", "")
        tb.refreshPricesObj.requestRefreshWait()
        Assert.All(tb.ladderRunnerProfit, Sub(l) Assert.InRange(getVal(l.Text), -0.7D, -0.6D))
    End Sub

    <Fact>
    Public Sub the_ladders_cross_matching_button_switches_the_tabs_cross_matching()
        showLadders()
        Dim crossMatching As Button = control(Of Button)("Cross matching")

        MarketTabTests.click(crossMatching)
        Assert.True(tb.isCrossMatched)
        MarketTabTests.click(crossMatching)
        Assert.False(tb.isCrossMatched)
    End Sub

    ''' <summary>The odds box and Stake filled and the field's button clicked: the bets placed.</summary>
    Private Function fieldBets(ByVal oddsBox As String, ByVal odds As String, ByVal button As String) As IEnumerable(Of String)
        MarketTabTests.typeBeside(tb, "Stake", "2")
        MarketTabTests.typeBeside(tb, oddsBox, odds)
        MarketTabTests.click(control(Of Button)(button))
        Return betsOnStandIn(Function(b) b.Length = 2).Select(Function(b) b.selectionId & " " & b.betType.ToString & " " & b.price & " " & b.size).OrderBy(Function(s) s)
    End Function

    ' Shown as ladders, the tab backs each runner whose ladder has shown its prices.
    <Fact>
    Public Sub back_field_in_the_ladders_backs_each_runner()
        showLadders()
        Assert.Equal({"101 B 5 2", "102 B 5 2"}, fieldBets("Back odds", "5", "Back field"))
    End Sub

    <Fact>
    Public Sub lay_field_lays_each_runner_at_the_odds_and_stake_given()
        Assert.Equal({"101 L 1.5 2", "102 L 1.5 2"}, fieldBets("Lay odds", "1.5", "Lay field"))
        ' The placement ends by telling the user, before the tab's window may close.
        MarketTabTests.waitFor(Function() MainForm.LastAction.Panels(0).Text.Contains("Layed field"))
        Assert.Contains("Layed field @ odds 1.5 for ", MainForm.LastAction.Panels(0).Text)
    End Sub
End Class
