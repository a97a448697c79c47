Imports Betting_Assistant
Imports ExchangeStandIn
Imports Xunit

''' <summary>
''' The markets that the program finds by country, in-play state and scores, against the exchange
''' stand-in: the market tree files the races under their countries and marks the markets in
''' play, the Market menu's quick picks and coupons take their markets from it, and with Tennis
''' Scores ticked the in-play tennis coupon with scores keeps the matches that have a score.
''' </summary>
<Collection("Main window")>
Public Class MarketFiltersTests
    Implements IDisposable

    Private ReadOnly exchange As New ExchangeFixture
    Private ReadOnly oldRpcURL As String = exchAPI.apiRPCURL
    Private ReadOnly main As Main
    Private ReadOnly oldTreeForm As SelectMarketTreeForm
    Private ReadOnly tb As New betfairTabPage(False, Nothing, 0, 0)
    Private ReadOnly tree As MyTreeView

    Public Sub New(ByVal fixture As MainWindowFixture)
        main = fixture.main
        oldTreeForm = main.selectMarketTreeFrm
        addMarket(170000005, "2m Nov Hrd", 7, "Horse Racing", 30000005, "Ascot", "GB", False)
        addMarket(170000006, "2m4f Hcap Hrd", 7, "Horse Racing", 30000006, "Leopardstown", "IE", False)
        addMarket(170000002, "Match Odds", 1, "Soccer", 30000002, "Reds v Blues", "GB", False)
        addMarket(170000007, "Match Odds", 1, "Soccer", 30000007, "Greens v Whites", "GB", True)
        addMarket(170000008, "Match Odds", 2, "Tennis", 30000008, "Able v Baker", "", True)
        addMarket(170000009, "Match Odds", 2, "Tennis", 30000009, "Cole v Dunn", "", True)
        exchange.setScore(30000008, "Able", "Baker", "1-0", "3-2", "15-30")
        exchAPI.apiRPCURL = exchange.baseAddress & "exchange/betting/json-rpc/v1"
        main.TabControl1.TabPages.Add(tb)
        main.TabControl1.SelectedTab = tb
        main.selectMarketTreeFrm = New SelectMarketTreeForm With {.Owner = main}
        main.selectMarketTreeFrm.Show()
        tree = main.selectMarketTreeFrm.selectMarketTree
        tree.listMarkets(True)
        MarketTabTests.waitFor(Function() tree.updateComplete And tree.allNodes.Count = 6)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If main.TennisScoresMenuItem.Checked Then main.TennisScoresMenuItem.PerformClick()
        MarketTabTests.closeTab(tb)
        main.selectMarketTreeFrm.Close()
        main.selectMarketTreeFrm = oldTreeForm
        exchange.Dispose()
        exchAPI.apiRPCURL = oldRpcURL
    End Sub

    ''' <summary>A market of two runners, with its event's country and in-play state.</summary>
    Private Sub addMarket(ByVal id As Integer, ByVal name As String, ByVal sportId As Integer, ByVal sport As String, ByVal eventId As Integer, ByVal eventName As String, ByVal country As String, ByVal inPlay As Boolean)
        Dim m As StandInMarket = exchange.addMarket("1." & id, name, sportId, sport, eventId, eventName, Date.UtcNow.AddMinutes(If(inPlay, -30, 60)))
        m.countryCode = country
        m.inPlay = inPlay
        exchange.addRunner(m.marketId, 1, "Home")
        exchange.addRunner(m.marketId, 2, "Away")
    End Sub

    <Fact>
    Public Sub the_tree_files_each_race_under_its_country()
        Assert.Equal("\Horse Racing\GB\Ascot", tree.getNodeByMarketId(170000005, True).path)
        Assert.Equal("\Horse Racing\IRE\Leopardstown", tree.getNodeByMarketId(170000006, True).path)
    End Sub

    <Fact>
    Public Sub the_uk_win_quick_pick_picks_the_uk_race_only()
        main.MenuItem19.PerformClick()
        Assert.Equal({170000005}, tb.quickPickList.itemsList.Select(Function(d) d.marketId))
    End Sub

    <Fact>
    Public Sub the_in_play_soccer_coupon_opens_the_match_in_play()
        ' Checked first: with no market in play the coupon stops at its "No markets found." box.
        Assert.True(tree.getNodeByMarketId(170000007, True).bfEvent.inPlay)
        main.MenuItem52.PerformClick()
        Assert.Equal("170000007", tb.currentMarketId)
    End Sub

    <Fact>
    Public Sub with_tennis_scores_the_in_play_tennis_coupon_with_scores_keeps_the_match_with_a_score()
        main.TennisScoresMenuItem.PerformClick()
        MarketTabTests.waitFor(Function() exchAPI.betfairTennisScores.availableEvents.Count > 0)
        Dim coupon() As eventTreeNode = tree.getAllInPlayTennis(True, False, Now, Now)
        Assert.Equal({170000008}, coupon.Select(Function(n) n.bfEvent.eventId))
        Assert.Equal(2, tree.getAllInPlayTennis(False, False, Now, Now).Length)
    End Sub

End Class
