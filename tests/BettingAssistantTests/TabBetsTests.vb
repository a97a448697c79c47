Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports Betting_Assistant
Imports Xunit

''' <summary>
''' Bets placed from a market tab (price and ladder clicks, the field, close all positions) and the tab's
''' bets and profit columns, through the tab's own code against the exchange stand-in
''' (MarketTabFixture).
''' </summary>
Public Class TabBetsTests
    Implements IDisposable

    Private ReadOnly fixture As New MarketTabFixture
    Private ReadOnly tab As betfairTabPage = fixture.tab

    Public Sub Dispose() Implements IDisposable.Dispose
        fixture.Dispose()
    End Sub

    ''' <summary>The prices the tab's table shows for a runner, as the price refresh writes them.</summary>
    Private Sub showPrices(ByVal row As Integer, ByVal back As String, ByVal lay As String)
        tab.BetsData.Rows(row)("Back Odds 1") = back
        tab.BetsData.Rows(row)("Lay Odds 1") = lay
    End Sub

    Private Sub clickPresetStake(ByVal side As String, ByVal stake As String)
        tab.stdPresetStakesClick(New MyButton With {.Name = "Preset" & side & "Stake0", .Text = stake}, EventArgs.Empty)
    End Sub

    ''' <summary>The account's bets on the market, read back from the stand-in, once count are there.</summary>
    Private Function betsOnStandIn(ByVal count As Integer) As MUBet()
        Dim bets() As MUBet = Nothing
        For i As Integer = 1 To 300
            bets = New exchAPI().getCurrentBets("170000001", Nothing, Nothing, False, Nothing, 10000, "")
            If If(bets, New MUBet() {}).Length >= count Then Exit For
            Thread.Sleep(100)
        Next
        Return If(bets, New MUBet() {})
    End Function

    <Fact>
    Public Sub a_click_on_a_back_price_places_a_back_bet_of_the_tabs_stake_at_that_price()
        showPrices(0, "3", "3.2")
        clickPresetStake("Back", "7")

        tab.ClickPrices("back odds 1", 0, False)

        Dim bets() As MUBet = betsOnStandIn(1)
        Assert.Single(bets)
        Assert.Equal(101, bets(0).selectionId)
        Assert.Equal(BetTypeEnum.B, bets(0).betType)
        Assert.Equal(3.0, bets(0).price)
        Assert.Equal(7.0, bets(0).size)
    End Sub

    ' A back of 0.5, below the exchange's minimum of 1: a placeholder of 1 at 1000 is cut to 0.5
    ' and moved to the clicked price, where it stands as the account's bet.
    <Fact>
    Public Sub a_back_below_the_minimum_stake_is_placed_at_the_clicked_price()
        setSessionCurrency("GBP", Nothing)
        Try
            showPrices(0, "3", "3.2")
            clickPresetStake("Back", "0.5")

            tab.ClickPrices("back odds 1", 0, False)

            MarketTabTests.waitFor(Function() betsOnStandIn(1).Any(Function(b) b.price = 3.0 And b.size = 0.5))
            Assert.Equal({"101 B 3 0.5"}, betsOnStandIn(1).Select(Function(b) b.selectionId & " " & b.betType.ToString & " " & b.price & " " & b.size))
        Finally
            sessMinStake = 0
            sessMinPayout = 0
        End Try
    End Sub

    ' Lays of 10 at 3.2 on Alpha and at 2.1 on Bravo: Alpha winning loses 22 and gains 10, Bravo
    ' winning loses 11 and gains 10. Closing lays Bravo (-1 + 12) / 2.1 = 5.23, which leaves
    ' about -6.76 on both.
    <Fact>
    Public Sub matched_bets_give_the_profit_columns_and_close_all_positions_levels_them()
        showPrices(0, "3", "3.2")
        showPrices(1, "2", "2.1")
        clickPresetStake("Lay", "10")
        tab.ClickPrices("lay odds 1", 0, False)
        tab.ClickPrices("lay odds 1", 1, False)
        betsOnStandIn(2)

        tab.refreshBetsObj.requestRefreshWait("test", "")
        Assert.Equal("-12.00", tab.BetsData.Rows(0)("Liability"))
        Assert.Equal("-1.00", tab.BetsData.Rows(1)("Liability"))
        Assert.Equal(2, tab.BetsManData.Select("Status = 'F'").Length)

        tab.placeMultiGreenUpBets(False)
        betsOnStandIn(3)
        tab.refreshBetsObj.requestRefreshWait("test", "")

        Dim alpha As Decimal = getVal(tab.BetsData.Rows(0)("Liability").ToString)
        Dim bravo As Decimal = getVal(tab.BetsData.Rows(1)("Liability").ToString)
        Assert.InRange(alpha, -6.8D, -6.7D)
        Assert.InRange(bravo - alpha, -0.05D, 0.05D)
    End Sub

    ' A back of 10 at 3.0 on Alpha makes 20 if it wins and loses 10 if not; the ladder's hedge all
    ' lays (20 + 10) / 3.2 = 9.38 at Alpha's best lay price, which leaves about -0.6 on both.
    <Fact>
    Public Sub the_ladders_hedge_all_greens_up_each_selection_at_its_price()
        showPrices(0, "3", "3.2")
        clickPresetStake("Back", "10")
        tab.ClickPrices("back odds 1", 0, False)
        betsOnStandIn(1)
        tab.refreshPricesObj.requestRefreshWait()
        tab.refreshBetsObj.requestRefreshWait("test", "")

        tab.placeLadderHedgeAllBets()
        betsOnStandIn(2)
        tab.refreshBetsObj.requestRefreshWait("test", "")

        Assert.Single(tab.BetsManData.Select("Status = 'F' And Type = 'L' And Odds = '3.2' And Stake = '9.38'"))
        Dim alpha As Decimal = getVal(tab.BetsData.Rows(0)("Liability").ToString)
        Dim bravo As Decimal = getVal(tab.BetsData.Rows(1)("Liability").ToString)
        Assert.InRange(alpha, -0.7D, -0.6D)
        Assert.InRange(bravo - alpha, -0.05D, 0.05D)
    End Sub

    <Fact>
    Public Sub backing_the_field_places_one_bet_a_runner()
        tab.backField(False, False, 50D, 2D)

        Dim bets() As MUBet = betsOnStandIn(2)
        Assert.Equal({101, 102}, bets.Select(Function(b) b.selectionId).OrderBy(Function(id) id).ToArray)
        Assert.All(bets, Sub(b)
                             Assert.Equal(BetTypeEnum.B, b.betType)
                             Assert.Equal(50.0, b.price)
                             Assert.Equal(2.0, b.size)
                         End Sub)
    End Sub

    ' Showing the place market beside the win market places the field's bets once, not once for
    ' each market.
    <Fact>
    Public Sub backing_the_field_with_the_place_market_shown_places_one_bet_a_runner()
        tab.showPlaceMarketSelected = True
        tab.backField(False, False, 50D, 2D)

        betsOnStandIn(2)
        MarketTabTests.waitFor(Function() MainForm.LastAction.Panels(0).Text.Contains("Backed field"))
        Assert.Equal(2, betsOnStandIn(2).Length)
    End Sub

    ' Lay to back of Alpha's back stake lays Bravo once, with the place market shown as without.
    <Fact>
    Public Sub lay_to_back_with_the_place_market_shown_lays_each_other_runner_once()
        tab.showPlaceMarketSelected = True
        showPrices(1, "4", "4.2")
        tab.BetsData.Rows(0)("Back Stake") = "10"

        tab.layToBackBetsClicked(0)

        betsOnStandIn(1)
        MarketTabTests.waitFor(Function() MainForm.LastAction.Panels(0).Text.Contains("Lay To Back"))
        Dim bets() As MUBet = betsOnStandIn(1)
        Assert.Single(bets)
        Assert.Equal(102, bets(0).selectionId)
    End Sub

    <Fact>
    Public Sub an_empty_stake_places_nothing()
        showPrices(0, "3", "3.2")
        clickPresetStake("Lay", "")

        tab.ClickPrices("lay odds 1", 0, False)

        Thread.Sleep(1000)
        Assert.Empty(betsOnStandIn(0))
    End Sub

    Private Shared Sub findLadders(ByVal parent As Control, ByVal found As List(Of LadderPanel))
        For Each c As Control In parent.Controls
            If TypeOf c Is LadderPanel Then found.Add(CType(c, LadderPanel)) Else findLadders(c, found)
        Next
    End Sub

    ''' <summary>A left click on the row of price in column, as the grid's mouse handling raises it.</summary>
    Private Shared Sub clickCell(ByVal ladder As myLadderGrid, ByVal column As String, ByVal price As Decimal)
        Dim row As Integer = ladder.ladderData.Rows.IndexOf(ladder.ladderData.Select("price = " & price.ToString(Globalization.CultureInfo.InvariantCulture))(0))
        Dim e As New DataGridViewCellMouseEventArgs(ladder.Columns(column).Index, row, 5, 5, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
        GetType(myLadderGrid).GetMethod("OnCellMouseClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(ladder, {e})
    End Sub

    <Fact>
    Public Sub a_click_on_a_ladders_back_column_places_a_back_bet_of_the_ladders_stake_at_that_price()
        tab.switchInterfaceClicked(False)
        Dim ladders As New List(Of LadderPanel)
        findLadders(tab, ladders)
        Dim alpha As LadderPanel = ladders.First(Function(l) l.lGrid.selecId = 101)
        alpha.backStake = 7D

        clickCell(alpha.lGrid, "backStake", 3.5D)

        Dim bets() As MUBet = betsOnStandIn(1)
        Assert.Single(bets)
        Assert.Equal(101, bets(0).selectionId)
        Assert.Equal(BetTypeEnum.B, bets(0).betType)
        Assert.Equal(3.5, bets(0).price)
        Assert.Equal(7.0, bets(0).size)
    End Sub
End Class
