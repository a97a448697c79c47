Imports System.Collections.Specialized
Imports System.Windows.Forms
Imports Betting_Assistant
Imports Xunit

''' <summary>
''' The market tab's own controls against the exchange stand-in: the controls the tab makes for
''' its handlers (ladder buttons, stop loss, alt close, favourites), the grid's dutch column, the
''' ladders' bets and profit, and the runner chart's price history.
''' </summary>
<Collection("Main window")>
Public Class TabControlsTests
    Implements IDisposable

    Private Const marketId As String = "1.170000002"
    Private ReadOnly exchange As New ExchangeFixture
    Private ReadOnly main As Main
    Private ReadOnly tb As betfairTabPage
    Private ReadOnly settings As Betting_Assistant.My.MySettings = Betting_Assistant.My.MySettings.Default
    Private ReadOnly oldColumns As StringCollection = settings.gridCustomColumns

    Public Sub New(ByVal fixture As MainWindowFixture)
        main = fixture.main
        exchange.addMarket(marketId, "1m Maiden", 7, "Horse Racing", 30000002, "Kempton", Date.UtcNow.AddHours(1))
        For Each r As Object() In {New Object() {201, "Delta", 2.0, 2.1}, New Object() {202, "Echo", 3.0, 3.2}}
            exchange.addRunner(marketId, CLng(r(0)), CStr(r(1)))
            exchange.addOffer(marketId, CLng(r(0)), "BACK", CDbl(r(2)), 100)
            exchange.addOffer(marketId, CLng(r(0)), "LAY", CDbl(r(3)), 100)
        Next
        tb = New betfairTabPage(False, Nothing, 0, 0)
        main.TabControl1.TabPages.Add(tb)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        settings.gridCustomColumns = oldColumns
        MarketTabTests.stopRefresh(tb)
        main.TabControl1.TabPages.Remove(tb)
        exchange.Dispose()
    End Sub

    Private Sub openMarket()
        Dim nde As New eventTreeNode(New BetfairEvent With {.eventId = 170000002, .parentId = 30000002, .eventName = "1m Maiden", .startTime = Date.Now.AddHours(1)}, "\Horse Racing\GB\Kempton") With {.Text = "1m Maiden"}
        Assert.Equal("", tb.goMarket(nde, True, False, False, Nothing))
        MarketTabTests.stopRefresh(tb)
        tb.refreshPricesObj.requestRefreshWait()
    End Sub

    Private Sub placeBet(ByVal selectionId As Long, ByVal betType As BetTypeEnum, ByVal price As Double, ByVal size As Double)
        Dim bet As New PlaceExchBets With {.selectionId = selectionId, .betType = betType, .betCategoryType = BetCategoryTypeEnum.E, .betPersistenceType = BetPersistenceTypeEnum.NONE, .price = price, .size = size}
        Dim api As New exchAPI
        api.placeOrders("170000002", False, {bet}, 10000, Nothing, Nothing, True, False)
    End Sub

    Private Function control(Of T As Control)(ByVal caption As String) As T
        Return MarketTabTests.control(Of T)(tb, caption)
    End Function

    Private Function ladderOf(ByVal selectionId As Long) As LadderPanel
        Dim ladders As New List(Of LadderPanel)
        MarketTabTests.findLadders(tb, ladders)
        Return ladders.First(Function(l) l.lGrid.selecId = selectionId)
    End Function

    Private Sub switchInterface()
        Dim refreshed As Threading.ManualResetEvent = tb.refreshPricesObj.getPriceRefreshWaitEvent()
        tb.switchInterfaceClicked(False)
        MarketTabTests.waitFor(Function() refreshed.WaitOne(0))
        tb.refreshPricesObj.removePriceRefreshWaitEvent(refreshed)
    End Sub

    ''' <summary>Opens a form by a click and closes it again.</summary>
    Private Shared Function opensForm(Of T As Form)(ByVal button As Control) As Boolean
        MarketTabTests.click(button)
        Dim opened As T = Application.OpenForms.OfType(Of T).FirstOrDefault
        If IsNothing(opened) Then Return False
        opened.Close()
        Return True
    End Function

    <Fact>
    Public Sub the_tabs_own_controls_reach_their_handlers()
        openMarket()

        MarketTabTests.click(control(Of Button)("Add to favourites"))
        Assert.Equal(170000002, CType(tb.quickPickList.Items.Cast(Of eventTreeNode).Single, eventTreeNode).bfEvent.eventId)

        control(Of CheckBox)("Show alt close").Checked = True
        Assert.True(control(Of Button)("Close all positions (alt)").Visible)

        Dim submit As Button = control(Of Button)("Add stop loss")
        Dim runners As ComboBox = submit.Parent.Controls.OfType(Of ComboBox).Single
        Assert.Equal({"Delta", "Echo"}, runners.Items.Cast(Of String))
        runners.SelectedIndex = 1
        MarketTabTests.click(submit)
        Assert.True(tb.stopLBetsForm.Visible)
        tb.stopLBetsForm.Close()

        switchInterface()
        Assert.True(opensForm(Of HistoricalCharts)(control(Of Button)("Charts")))
        Assert.True(opensForm(Of BetfairLiveStream.LiveStreamForm)(control(Of Button)("Live stream")))
        MarketTabTests.click(control(Of Button)("Grid interface"))
        Assert.Equal(0, tb.betfairInterfaceType)
    End Sub

    ' A back dutch of Delta at 2.0 and Echo at 3.0 for a profit of 10: the stakes return
    ' 10 / (1 - 1/2 - 1/3) = 60 on either, 30 on Delta and 20 on Echo.
    <Fact>
    Public Sub two_runners_ticked_in_the_dutch_column_are_placed_as_a_dutch()
        settings.gridCustomColumns = New StringCollection From {"Dutch"}
        openMarket()
        Dim grid As StandardGrid = tb.gridInterface.grid
        For r As Integer = 0 To 1
            Dim e As New DataGridViewCellMouseEventArgs(grid.Columns("dutch").Index, r, 5, 5, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
            GetType(DataGridView).GetMethod("OnCellMouseClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(grid, {e})
        Next
        Dim profitLabel As Label = control(Of Label)("Profit")
        profitLabel.Parent.Controls(profitLabel.Parent.Controls.IndexOf(profitLabel) + 1).Text = "10"

        MarketTabTests.click(control(Of Button)("Place dutch bets"))

        Dim bets() As MUBet = Nothing
        MarketTabTests.waitFor(Function()
                                   bets = New exchAPI().getCurrentBets("170000002", Nothing, Nothing, False, Nothing, 10000, "")
                                   Return Not IsNothing(bets) AndAlso bets.Length = 2
                               End Function)
        Assert.Equal({"201 B 2 30", "202 B 3 20"}, bets.Select(Function(b) b.selectionId & " " & b.betType.ToString & " " & b.price & " " & b.size).OrderBy(Function(s) s))
    End Sub

    ' A matched back of 10 at 2.0 on Delta makes 10 if it wins and loses 10 if not: closed at a
    ' price p it leaves -10 + 20 / p on both, 0 at 2.0 and -2 at 2.5.
    <Fact>
    Public Sub the_ladder_shows_the_unmatched_bets_at_their_prices_and_the_runners_profit()
        openMarket()
        placeBet(201, BetTypeEnum.B, 2.0, 10)
        placeBet(201, BetTypeEnum.B, 2.5, 4)
        tb.refreshBetsObj.requestRefreshWait("test", "")
        switchInterface()

        Dim delta As LadderPanel = ladderOf(201)
        Assert.Equal(4D, MarketTabTests.money(delta.lGrid, 2.5D, "backStake"))
        Assert.Equal(0D, MarketTabTests.money(delta.lGrid, 2D, "backStake"))
        Dim levelAt As Func(Of Decimal, String) = Function(p) CType(delta.lGrid.ladderData.Select("price = " & p.ToString(Globalization.CultureInfo.InvariantCulture))(0)("levelProfit"), LevelProfitCellValue).levelProfit
        Assert.Equal(FormatNumber(0, 2), levelAt(2D))
        Assert.Equal(FormatNumber(-2, 2), levelAt(2.5D))
        Assert.Equal(FormatNumber(10, 2), delta.Controls.OfType(Of LadderRunnerProfitLabel).Single.Text)
        Assert.Equal(FormatNumber(-10, 2), ladderOf(202).Controls.OfType(Of LadderRunnerProfitLabel).Single.Text)
    End Sub

    ' Trades at 2.0 and then 2.1 on Delta; a price recorded more than chartMaxHours ago drops out.
    <Fact>
    Public Sub the_runner_chart_records_the_prices_as_they_change_for_chartMaxHours()
        openMarket()
        Dim chart As New SelectionChart(tb)
        Try
            chart.Show()
            Dim history As ChartArrayList = tb.priceHistory(0)
            history.Insert(0, New chartPrice With {.recordedTime = Now.AddHours(-settings.chartMaxHours - 1), .price = 5})
            placeBet(201, BetTypeEnum.B, 2.0, 5)
            tb.refreshPricesObj.requestRefreshWait()
            placeBet(201, BetTypeEnum.L, 2.1, 5)
            tb.refreshPricesObj.requestRefreshWait()
            tb.refreshPricesObj.requestRefreshWait()

            Assert.Equal({0D, 2D, 2.1D}, history.Cast(Of chartPrice).Select(Function(p) p.price))
        Finally
            chart.Close()
        End Try
    End Sub

End Class
