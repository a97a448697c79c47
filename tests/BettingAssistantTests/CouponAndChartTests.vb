Imports System.Reflection
Imports System.Windows.Forms
Imports Betting_Assistant
Imports Xunit

''' <summary>
''' The markets of a tab's coupon and the runner chart of a tab whose market changes, through the
''' market tab of a main window of its own (Newbury) on the exchange stand-in, which also holds
''' Reds v Blues and Kempton.
''' </summary>
Public Class CouponAndChartTests
    Implements IDisposable

    Private ReadOnly market As MarketTabFixture
    Private ReadOnly main As Main
    Private ReadOnly tb As betfairTabPage

    Public Sub New()
        market = New MarketTabFixture
        main = Module1.MainForm
        tb = market.tab
        market.exchange.addMarket("1.170000002", "Match Odds", 1, "Soccer", 30000002, "Reds v Blues", Date.UtcNow.AddHours(2))
        market.exchange.addRunner("1.170000002", 201, "Reds")
        market.exchange.addOffer("1.170000002", 201, "BACK", 2.5, 100)
        market.exchange.addMarket("1.170000003", "1m Maiden Stakes", 7, "Horse Racing", 30000003, "Kempton", Date.UtcNow.AddHours(2))
        market.exchange.addRunner("1.170000003", 301, "Delta")
        market.exchange.addOffer("1.170000003", 301, "BACK", 1.8, 150)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        market.Dispose()
        Application.DoEvents()
    End Sub

    Private Shared Function node(ByVal id As Integer, ByVal name As String, ByVal path As String) As eventTreeNode
        Return New eventTreeNode(New BetfairEvent With {.eventId = id, .eventName = name}, path) With {.Text = name}
    End Function

    ' Two markets added to the tab's coupon (the tree's Add to coupon) join Newbury as rows 1 and 2
    ' of its grids, each with its own prices; Down over the grids, with the coupon keys on in
    ' Preferences, selects the next row.
    <Fact>
    Public Sub a_coupon_of_three_markets_shows_each_with_its_prices_and_down_selects_the_next()
        main.addCouponMarket(node(170000002, "Match Odds", "Soccer\Reds v Blues"), Nothing)
        main.addCouponMarket(node(170000003, "1m Maiden Stakes", "Horse Racing\Kempton"), Nothing)
        Assert.Equal(3, tb.pricesPanelTableLayoutPanel.rowCount)
        Dim prices As New List(Of String)
        For Each page As betfairTabPage In {tb}.Concat(tb.TabControl2.TabPages.Cast(Of betfairTabPage))
            page.refreshPricesObj.requestRefreshWait()
            Assert.Same(page.gridInterface, tb.pricesPanelTableLayoutPanel.getGridControl(page.layoutRow))
            prices.Add(page.BetsData.Rows(0)("Selection").ToString & " " & page.BetsData.Rows(0)("Back Odds 1").ToString.Replace(vbLf, "/"))
        Next
        Assert.Equal({"Alpha 3/100", "Reds 2.5/100", "Delta 1.8/150"}, prices)

        Dim settings As Betting_Assistant.My.MySettings = Betting_Assistant.My.MySettings.Default
        Dim saved As Boolean = settings.pageUpDownCouponKey
        settings.pageUpDownCouponKey = True
        ApplicationLevelKeyboardEvents.ignoreSpaceBar = True
        Try
            Dim keys As IMessageFilter = CType(GetType(Main).GetField("_globalKeyEvents", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main), IMessageFilter)
            keys.PreFilterMessage(Message.Create(tb.Handle, &H100, New IntPtr(Windows.Forms.Keys.Down), IntPtr.Zero))
            Assert.Equal(1, tb.selectedLayoutRow)
        Finally
            settings.pageUpDownCouponKey = saved
            ApplicationLevelKeyboardEvents.ignoreSpaceBar = False
        End Try
    End Sub

    ' Once the tab has gone from Newbury to Kempton (a click in the tree), Delta's chart, the
    ' first row's history, holds Delta's prices alone.
    <Fact>
    Public Sub the_runner_chart_of_a_new_market_in_the_tab_holds_its_own_prices_alone()
        tb.refreshPricesObj.requestRefreshWait()
        Assert.Equal("", tb.goMarket(node(170000003, "1m Maiden Stakes", "Horse Racing\Kempton"), True, False, False, Nothing))
        tb.refreshPricesObj.requestRefreshWait()
        Assert.Equal({301}, tb.priceHistory(0).Cast(Of chartPrice).Select(Function(p) p.selectionId).Distinct())
    End Sub

End Class
