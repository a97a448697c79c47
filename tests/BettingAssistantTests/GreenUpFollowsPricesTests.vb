Imports System.Windows.Forms
Imports Betting_Assistant
Imports Xunit

''' <summary>
''' The hedge bets, the stop loss's closing bet and the ladders' cross-matched prices after the
''' prices move while the account's bets stay as they are, on a market tab against the exchange
''' stand-in (MarketTabFixture: Alpha offered at 3.0 and 3.2, Bravo at 2.0 and 2.1).
''' </summary>
Public Class GreenUpFollowsPricesTests
    Inherits StoppedMarketTabTests

    ''' <summary>
    ''' Alpha backed for 10 at 3.0 and the bets refreshed once it is matched; then a lay of 3.1
    ''' offered and only the prices refreshed.
    ''' </summary>
    Private Sub backAlphaThenOfferLayAt31()
        tb.stdPresetStakesClick(New MyButton With {.Name = "PresetBackStake0", .Text = "10"}, EventArgs.Empty)
        tb.ClickPrices("back odds 1", 0, False)
        MarketTabTests.waitFor(Function()
                                   tb.refreshBetsObj.requestRefreshWait("test", "")
                                   Return tb.refreshBetsObj.matchedBets.Count = 1
                               End Function)
        fixture.exchange.addOffer(MarketTabFixture.marketId, 101, "LAY", 3.1, 100)
        tb.refreshPricesObj.requestRefreshWait()
    End Sub

    ''' <summary>The account's second bet on the stand-in, once placed, as "selection type price size".</summary>
    Private Function secondBet() As String
        Dim bets() As MUBet = {}
        MarketTabTests.waitFor(Function()
                                   bets = If(New exchAPI().getCurrentBets("170000001", Nothing, Nothing, False, Nothing, 10000, ""), bets)
                                   Return bets.Length = 2
                               End Function)
        Dim b As MUBet = bets.OrderBy(Function(x) x.betId).Last
        Return b.selectionId & " " & b.betType.ToString & " " & b.price & " " & b.size
    End Function

    ' Hedge all lays (20 + 10) / 3.1 = 9.68 at the new best lay price.
    <Fact>
    Public Sub hedge_all_lays_at_the_best_price_shown_since_the_bets_last_changed()
        MarketTabTests.click(MarketTabTests.control(Of Button)(tb, "Ladder interface"))
        backAlphaThenOfferLayAt31()

        MarketTabTests.click(MarketTabTests.control(Of Label)(tb, "Hedge all"))

        Assert.Equal("101 L 3.1 9.68", secondBet())
    End Sub

    ' A stop loss at Alpha's last traded price, 3.0, fires at the next prices shown and lays
    ' RoundDown(30 / 3.1) = 9.67 at the new best lay price.
    <Fact>
    Public Sub a_stop_losss_closing_bet_goes_at_the_best_price_when_it_fires()
        backAlphaThenOfferLayAt31()
        Dim add As Button = MarketTabTests.control(Of Button)(tb, "Add stop loss")
        add.Parent.Controls.OfType(Of ComboBox).Single.SelectedIndex = 0
        MarketTabTests.click(add)
        MarketTabTests.control(Of CheckBox)(tb.stopLBetsForm, "Active").Checked = True

        tb.refreshPricesObj.requestRefreshWait()

        Assert.Equal("101 L 3.1 9.67", secondBet())
    End Sub

    ' With the Preferences' cross matching on and the tab's switched on, Alpha's ladder holds the
    ' cross-matched back prices that the grid shows.
    <Fact>
    Public Sub the_ladders_show_the_cross_matched_prices_the_grid_shows()
        Betting_Assistant.My.MySettings.Default.crossMatching = True
        Try
            MarketTabTests.click(MarketTabTests.control(Of Button)(tb, "Ladder interface"))
            MarketTabTests.click(MarketTabTests.control(Of Button)(tb, "Cross matching"))
            tb.refreshPricesObj.requestRefreshWait()

            Dim ladders As New List(Of LadderPanel)
            MarketTabTests.findLadders(tb, ladders)
            Dim alpha As myLadderGrid = ladders.First(Function(l) l.lGrid.selecId = 101).lGrid
            Dim grid() As Decimal = {1, 2, 3}.Select(Function(i) getVal(tb.BetsData.Rows(0)("Back Odds " & i).ToString.Split(vbLf)(0))).ToArray
            Assert.NotEqual(0D, grid(1))
            Assert.Equal(grid, alpha.best3BackPrices)
        Finally
            Betting_Assistant.My.MySettings.Default.crossMatching = False
        End Try
    End Sub
End Class
