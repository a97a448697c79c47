Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Betting_Assistant
Imports ExchangeStandIn
Imports Xunit

''' <summary>
''' The main window's tabs, its market tree and its tennis scores, against the exchange stand-in:
''' a tab's menu closes that tab alone, the tree comes back after its X and stands in its place
''' in a tab that New page opens, and the in-play tennis coupon with scores opens whether Tennis
''' Scores is ticked or not, while unticking it ends the score requests.
''' </summary>
<Collection("Main window")>
Public Class TabsTreeAndTennisTests
    Implements IDisposable

    Private ReadOnly exchange As New ExchangeFixture
    Private ReadOnly requests As New StringWriter
    Private ReadOnly oldRpcURL As String = exchAPI.apiRPCURL
    Private ReadOnly main As Main
    Private ReadOnly oldTreeForm As SelectMarketTreeForm

    Public Sub New(ByVal fixture As MainWindowFixture)
        main = fixture.main
        oldTreeForm = main.selectMarketTreeFrm
        Dim m As StandInMarket = exchange.addMarket("1.170000008", "Match Odds", 2, "Tennis", 30000008, "Able v Baker", Date.UtcNow.AddMinutes(-30))
        m.inPlay = True
        exchange.addRunner(m.marketId, 801, "Able")
        exchange.addRunner(m.marketId, 802, "Baker")
        exchange.setScore(30000008, "Able", "Baker", "1-0", "3-2", "15-30")
        exchange.logWriter = requests
        exchAPI.apiRPCURL = exchange.baseAddress & "exchange/betting/json-rpc/v1"
        main.selectMarketTreeFrm = New SelectMarketTreeForm With {.Owner = main}
        main.selectMarketTreeFrm.Show()
        main.selectMarketTreeFrm.selectMarketTree.listMarkets(True)
        MarketTabTests.waitFor(Function() main.selectMarketTreeFrm.selectMarketTree.allNodes.Count = 1)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each tb As betfairTabPage In main.TabControl1.TabPages.OfType(Of betfairTabPage).ToArray
            MarketTabTests.closeTab(tb)
        Next
        If main.TennisScoresMenuItem.Checked Then main.TennisScoresMenuItem.PerformClick()
        main.selectMarketTreeFrm.Close()
        main.selectMarketTreeFrm = oldTreeForm
        exchange.Dispose()
        exchAPI.apiRPCURL = oldRpcURL
    End Sub

    Private Function newPage() As betfairTabPage
        main.MenuItem4.PerformClick()
        Application.DoEvents()
        Return CType(main.TabControl1.SelectedTab, betfairTabPage)
    End Function

    ' The requests of the scores service (its path ends in v1) that the stand-in answered; it
    ' writes each request under a lock on its writer.
    Private Function scoreRequests() As Integer
        SyncLock requests
            Return requests.ToString.Split({vbLf}, StringSplitOptions.None).Count(Function(l) l.TrimEnd.EndsWith(" v1"))
        End SyncLock
    End Function

    Private Shared Sub raise(ByVal c As Control, ByVal name As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, {e})
    End Sub

    ' A right click on the first of two tabs and Close on its menu closes that tab; the other
    ' stays. Close is clicked as the menu pops up, and the menu, emptied, waits for no choice.
    <Fact>
    Public Sub the_menu_of_the_first_of_two_tabs_closes_it_alone()
        Dim first As betfairTabPage = newPage()
        Dim second As betfairTabPage = newPage()
        AddHandler first.ContextMenu.Popup, Sub()
                                                first.ContextMenu.MenuItems(0).PerformClick()
                                                first.ContextMenu.MenuItems.Clear()
                                            End Sub
        Dim r As Rectangle = main.TabControl1.GetTabRect(0)
        raise(main.TabControl1, "OnMouseUp", New MouseEventArgs(MouseButtons.Right, 1, r.X + 5, r.Y + 5, 0))
        Assert.True(first.IsDisposed)
        Assert.Equal({second}, main.TabControl1.TabPages.Cast(Of TabPage))
    End Sub

    ' The tree's X hides it and Refresh tree shows it again; after every tab is closed, the tree
    ' stands over the place that a tab from New page keeps for it, below its buttons.
    <Fact>
    Public Sub the_tree_comes_back_after_its_X_and_stands_in_its_place_in_a_new_page()
        Dim tb As betfairTabPage = newPage()
        raise(MarketTabTests.control(Of Label)(tb, "X"), "OnClick", EventArgs.Empty)
        Assert.False(main.selectMarketTreeFrm.Visible)
        raise(MarketTabTests.control(Of MyButton)(tb, "Refresh tree"), "OnClick", EventArgs.Empty)
        Assert.True(main.selectMarketTreeFrm.Visible)

        MarketTabTests.closeTab(tb)
        tb = newPage()
        Dim place As Panel = tb.selectMarketBottomPanel1
        Assert.Equal(place.RectangleToScreen(place.ClientRectangle), main.selectMarketTreeFrm.Bounds)
    End Sub

    ' With Tennis Scores off, the in-play tennis coupon with scores ticks it and opens the match
    ' that has a score; a new refresh rate of the tab polls the match's score, and unticking Tennis
    ' Scores ends the requests.
    <Fact>
    Public Sub the_tennis_coupon_with_scores_opens_and_unticking_tennis_scores_ends_the_requests()
        Dim tb As betfairTabPage = newPage()
        main.MenuItem142.PerformClick()
        Assert.Equal("170000008", tb.currentMarketId)
        Assert.True(main.TennisScoresMenuItem.Checked)
        tb.refreshRate.Value = 2
        Dim match As tennisScoresRefresher.matchScore = exchAPI.betfairTennisScores.matches(30000008)
        MarketTabTests.waitFor(Function() Not IsNothing(match.score))
        Assert.NotNull(match.score)

        main.TennisScoresMenuItem.PerformClick()
        Threading.Thread.Sleep(500)
        Dim sent As Integer = scoreRequests()
        Threading.Thread.Sleep(3000)
        Assert.Equal(sent, scoreRequests())
    End Sub

End Class
