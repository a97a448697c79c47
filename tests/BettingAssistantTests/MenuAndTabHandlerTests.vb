Imports System.Reflection
Imports Betting_Assistant
Imports Xunit

''' <summary>
''' Jobs that Main's menu items and the tab's buttons open, against the exchange stand-in: the
''' program's main window is shown without its start (the sign-in and the subscription check), and
''' a market tab is opened on the stand-in's market as the program opens one.
''' </summary>
<Collection("Main window")>
Public Class MenuAndTabHandlerTests
    Implements IDisposable

    Private Const marketId As String = "1.170000001"
    Private ReadOnly exchange As New ExchangeFixture
    Private ReadOnly main As Main
    ' The tabs a test opened, closed when it ends.
    Private ReadOnly tabs As New List(Of betfairTabPage)

    Public Sub New(ByVal fixture As MainWindowFixture)
        main = fixture.main
        exchange.addMarket(marketId, "2m Hcap Chase", 7, "Horse Racing", 30000001, "Newbury", Date.UtcNow.AddHours(1))
        exchange.addRunner(marketId, 101, "Alpha")
        exchange.addRunner(marketId, 102, "Bravo")
        exchange.addRunner(marketId, 103, "Charlie")
        exchange.addOffer(marketId, 101, "BACK", 3.1, 50)
        exchange.addOffer(marketId, 102, "BACK", 4.5, 50)
        exchange.addOffer(marketId, 103, "BACK", 6.0, 50)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        tabs.ForEach(AddressOf MarketTabTests.closeTab)
        exchange.Dispose()
    End Sub

    ''' <summary>
    ''' A tab of the main window showing the stand-in's market, with the best back prices in its
    ''' grid's rows as the price display shows them (odds, line feed, money available). In the
    ''' window, the bets refresh that the opening starts writes to the tab on the window's thread.
    ''' </summary>
    Private Function openMarketTab() As betfairTabPage
        Dim tb As New betfairTabPage(False, Nothing, 0, 0)
        tabs.Add(tb)
        main.TabControl1.TabPages.Add(tb)
        main.TabControl1.SelectedTab = tb
        Dim nde As New eventTreeNode(New BetfairEvent With {.eventId = 170000001, .eventName = "2m Hcap Chase", .startTime = Now.AddHours(1)}, "\Horse Racing\GB\Newbury")
        nde.Text = "2m Hcap Chase"
        Assert.Equal("", tb.goMarket(nde, True, False, False, Nothing))
        Dim prices() As String = {"3.1", "4.5", "6"}
        For r As Integer = 0 To 2
            tb.BetsData.Rows(r)("Back Odds 1") = prices(r) & vbLf & "50"
        Next
        Return tb
    End Function

    Private Function accountBets(ByVal settled As Boolean) As MUBet()
        Dim resultCode As String = ""
        Return New exchAPI().getCurrentBets("0", Nothing, Nothing, False, Nothing, 10000, resultCode, False, True, False, settled)
    End Function

    ' A back dutch of Alpha (3.1) and Bravo (4.5) for a profit of 10 stakes 7.09 and 4.88: either
    ' winning returns 21.98 on 11.97 staked. Charlie is not ticked and gets no bet.
    <Fact>
    Public Sub dutch_places_a_bet_on_each_ticked_runner_at_its_stake()
        Dim tb As betfairTabPage = openMarketTab()
        Dim page As TabPage = tb.masterTopRightPanel.TabPages.Cast(Of TabPage).First(Function(p) p.Text = "Dutching")
        page.Controls(0).Controls.OfType(Of MyTextBox).First.Text = "10"
        tb.BetsData.Rows(0)("Dutch") = "True"
        tb.BetsData.Rows(1)("Dutch") = "True"

        Dim res As MultiBetResults = tb.placeDutchBets(False)

        Assert.Equal(PlaceBetsErrorEnum.OK, res.errorCode)
        Assert.Equal(CDec(10.01), Math.Round(tb.dutchPL(0), 2))
        Assert.Equal(CDec(-11.97), tb.dutchPL(2))
        Dim bets() As MUBet = accountBets(False)
        Assert.Equal(2, bets.Length)
        Dim alpha As MUBet = bets.Single(Function(b) b.selectionId = 101)
        Dim bravo As MUBet = bets.Single(Function(b) b.selectionId = 102)
        Assert.Equal(BetTypeEnum.B, alpha.betType)
        Assert.Equal(7.09, alpha.size)
        Assert.Equal(3.1, alpha.price)
        Assert.Equal(4.88, bravo.size)
        Assert.Equal(4.5, bravo.price)
    End Sub

    ' Prices that add up to 100% or more leave no profit to back: nothing is sent.
    <Fact>
    Public Sub back_dutch_over_the_book_is_refused()
        Dim tb As betfairTabPage = openMarketTab()
        tb.masterTopRightPanel.TabPages.Cast(Of TabPage).First(Function(p) p.Text = "Dutching").Controls(0).Controls.OfType(Of MyTextBox).First.Text = "10"
        For Each row As DataRow In tb.BetsData.Rows
            row("Dutch") = "True"
            row("Back Odds 1") = "2"
        Next
        tb.calcDutch()
        Assert.False(tb.dutchOK)
    End Sub

    ' The P&L statement reads the stand-in's settled bets: a back of 10 at 3.1 on the winner wins
    ' 21, a back of 5 at 4.5 on a loser loses 5.
    <Fact>
    Public Sub pl_statement_lists_the_settled_bets_of_each_market_and_the_total()
        Dim api As New exchAPI
        api.placeOrders("170000001", False, {
            New PlaceExchBets With {.selectionId = 101, .betType = BetTypeEnum.B, .betCategoryType = BetCategoryTypeEnum.E, .betPersistenceType = BetPersistenceTypeEnum.NONE, .price = 3.1, .size = 10},
            New PlaceExchBets With {.selectionId = 102, .betType = BetTypeEnum.B, .betCategoryType = BetCategoryTypeEnum.E, .betPersistenceType = BetPersistenceTypeEnum.NONE, .price = 4.5, .size = 5}},
            10000, Nothing, Nothing, True, False)
        exchange.settleMarket(marketId, 101)

        Dim lines As ArrayList = main.profitAndLossStatement()

        Assert.Equal("1.170000001: 2 bets, profit and loss " & FormatNumber(16, 2), lines(0))
        Assert.Equal("Total: " & FormatNumber(16, 2), lines(lines.Count - 1))
        Assert.Contains(lines.Cast(Of String), Function(l) l.Contains(" Alpha B 10 @ 3.1 WON " & FormatNumber(21, 2)))
    End Sub

End Class

''' <summary>
''' The program's main window, shown once for the tests of the class without its start (the
''' sign-in and the subscription check).
''' </summary>
Public Class MainWindowFixture
    Implements IDisposable

    ' The program finds its main window once (Module1.MainForm), so the test classes share one;
    ' the scale is the one Main_Load sets. It is MainForm while they run, and the window before
    ' it is MainForm again once it is closed.
    Public ReadOnly main As New Main With {.MyScale = New SizeF(1, 1)}
    Private ReadOnly previousMainForm As Object = MarketTabFixture.mainFormField.GetValue(Nothing)

    Public Sub New()
        WindowErrors.writeOut()
        RemoveHandler main.Load, CType([Delegate].CreateDelegate(GetType(EventHandler), main, "Main_Load"), EventHandler)
        main.Show()
        MarketTabFixture.mainFormField.SetValue(Nothing, main)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        main.Dispose()
        MarketTabFixture.mainFormField.SetValue(Nothing, previousMainForm)
    End Sub

End Class

<CollectionDefinition("Main window")>
Public Class MainWindowCollection
    Implements ICollectionFixture(Of MainWindowFixture)
End Class
