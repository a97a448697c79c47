Imports System.Windows.Forms
Imports Betting_Assistant
Imports Xunit

''' <summary>
''' A market in a tab, against the exchange stand-in: the tab opens it (goMarket), its refresh
''' reads the prices (RefreshPrices), and the grid and the ladders show them.
''' </summary>
<Collection("Main window")>
Public Class MarketTabTests
    Implements IDisposable

    Private Const marketId As String = "1.170000001"
    Private ReadOnly exchange As New ExchangeFixture
    Private ReadOnly main As Main
    Private ReadOnly tb As betfairTabPage

    ''' <summary>
    ''' The book is built so that every column differs. Alpha has two back prices with 3.1 above
    ''' 3.0. Charlie is offered on the lay side only, so its back cells stay empty. No market is
    ''' opened here; each test calls openMarket or loads one through the tree.
    ''' </summary>
    Public Sub New(ByVal fixture As MainWindowFixture)
        main = fixture.main
        exchange.addMarket(marketId, "2m Hcap Chase", 7, "Horse Racing", 30000001, "Newbury", Date.UtcNow.AddHours(1))
        exchange.addRunner(marketId, 101, "Alpha")
        exchange.addRunner(marketId, 102, "Bravo")
        exchange.addRunner(marketId, 103, "Charlie")
        exchange.addOffer(marketId, 101, "BACK", 3.1, 5)
        exchange.addOffer(marketId, 101, "BACK", 3.0, 20)
        exchange.addOffer(marketId, 101, "LAY", 3.2, 30)
        exchange.addOffer(marketId, 102, "BACK", 4.5, 40)
        exchange.addOffer(marketId, 102, "LAY", 4.7, 25)
        exchange.addOffer(marketId, 103, "LAY", 6.4, 8)
        tb = New betfairTabPage(False, Nothing, 0, 0)
        main.TabControl1.TabPages.Add(tb)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        closeTab(tb)
        exchange.Dispose()
    End Sub

    ''' <summary>
    ''' goMarket returns an empty string on success. The wait for one refresh means the grid already
    ''' holds the prices before any assertion reads it.
    ''' </summary>
    Private Sub openMarket()
        Dim nde As New eventTreeNode(New BetfairEvent With {.eventId = 170000001, .eventName = "2m Hcap Chase", .startTime = Date.Now.AddHours(1)}, "\Horse Racing\GB\Newbury") With {.Text = "2m Hcap Chase"}
        Assert.Equal("", tb.goMarket(nde, True, False, False, Nothing))
        tb.refreshPricesObj.requestRefreshWait()
    End Sub

    ''' <summary>
    ''' The filter compares SelectionId as quoted text. Taking element (0) throws when no row
    ''' matches, so a missing runner fails here rather than in the assertion.
    ''' </summary>
    Private Function row(ByVal selectionId As Long) As DataRow
        Return tb.BetsData.Select("SelectionId = '" & selectionId & "'")(0)
    End Function

    ''' <summary>
    ''' A single cell holds both the odds and the money available, and getOdds and getMoneyAvailable
    ''' each parse their part. For example, Alpha's "Back Odds 1" cell gives 3.1 and 5.
    ''' </summary>
    Private Sub assertCell(ByVal selectionId As Long, ByVal column As String, ByVal odds As Decimal, ByVal money As Decimal)
        Assert.Equal(odds, tb.getOdds(row(selectionId)(column).ToString))
        Assert.Equal(money, tb.getMoneyAvailable(row(selectionId)(column).ToString))
    End Sub

    <Fact>
    Public Sub an_opened_market_fills_one_grid_row_a_runner_with_the_best_prices()
        openMarket()
        Dim grid As StandardGrid = tb.gridInterface.grid
        Assert.Equal(3, grid.RowCount)
        Assert.True(tb.gridInterface.getWidth() > 500)
        assertCell(101, "Back Odds 1", 3.1D, 5D)
        assertCell(101, "Back Odds 2", 3D, 20D)
        assertCell(101, "Lay Odds 1", 3.2D, 30D)
        assertCell(102, "Back Odds 1", 4.5D, 40D)
        assertCell(102, "Lay Odds 1", 4.7D, 25D)
        Assert.Equal("", row(103)("Back Odds 1").ToString)
        assertCell(103, "Lay Odds 1", 6.4D, 8D)
    End Sub

    ''' <summary>
    ''' Adding 3.15 for 7 pushes 3.1 and 3.0 down one column. Adding 10 at the existing lay price
    ''' 3.2 takes its size from 30 to 40. The first assertCell shows the grid keeps the old prices
    ''' until a refresh reads the new ones.
    ''' </summary>
    <Fact>
    Public Sub a_changed_offer_shows_after_the_next_refresh()
        openMarket()
        exchange.addOffer(marketId, 101, "BACK", 3.15, 7)
        exchange.addOffer(marketId, 101, "LAY", 3.2, 10)
        assertCell(101, "Back Odds 1", 3.1D, 5D)
        tb.refreshPricesObj.requestRefreshWait()
        assertCell(101, "Back Odds 1", 3.15D, 7D)
        assertCell(101, "Back Odds 2", 3.1D, 5D)
        assertCell(101, "Back Odds 3", 3D, 20D)
        assertCell(101, "Lay Odds 1", 3.2D, 40D)
    End Sub

    <Fact>
    Public Sub the_ladder_of_a_runner_shows_the_offered_sizes_at_their_prices()
        openMarket()
        ' The switch also asks for a refresh on a worker, which shows its prices on this thread.
        Dim refreshed As Threading.ManualResetEvent = tb.refreshPricesObj.getPriceRefreshWaitEvent()
        tb.switchInterfaceClicked(False)
        waitFor(Function() refreshed.WaitOne(0))
        tb.refreshPricesObj.removePriceRefreshWaitEvent(refreshed)
        Dim ladders As New List(Of LadderPanel)
        findLadders(tb, ladders)
        Assert.Equal(3, ladders.Count)
        Dim alpha As myLadderGrid = ladders.First(Function(l) l.lGrid.selecId = 101).lGrid
        Assert.Equal(5D, money(alpha, 3.1D, "backMoneyAvail"))
        Assert.Equal(20D, money(alpha, 3D, "backMoneyAvail"))
        Assert.Equal(30D, money(alpha, 3.2D, "layMoneyAvail"))
        ' The ladder has a row at 3.15 even with nothing offered there, holding 0, so money can
        ' find it before the offer arrives.
        Assert.Equal(0D, money(alpha, 3.15D, "backMoneyAvail"))

        exchange.addOffer(marketId, 101, "BACK", 3.15, 7)
        tb.refreshPricesObj.requestRefreshWait()
        Assert.Equal(7D, money(alpha, 3.15D, "backMoneyAvail"))
    End Sub

    <Fact>
    Public Sub the_ladder_popup_button_opens_the_runners_ladders_with_their_prices()
        openMarket()
        click(control(Of Button)("Ladder popup"))
        ' Single fails if the button opened no popup or more than one; the Finally closes it so
        ' later tests do not find it.
        Dim popup As LadderPopup = Application.OpenForms.OfType(Of LadderPopup).Single
        Try
            Dim ladders As New List(Of LadderPanel)
            findLadders(popup, ladders)
            Dim alpha As myLadderGrid = ladders.First(Function(l) l.lGrid.selecId = 101).lGrid
            Assert.Equal(20D, money(alpha, 3D, "backMoneyAvail"))
            Assert.Equal(30D, money(alpha, 3.2D, "layMoneyAvail"))
        Finally
            popup.Close()
        End Try
    End Sub

    <Fact>
    Public Sub the_refresh_button_reads_the_prices_once()
        openMarket()
        control(Of CheckBox)("Auto refresh").Checked = False
        exchange.addOffer(marketId, 102, "BACK", 4.6, 9)
        ' Because this condition never holds, the call pumps messages for 1.5 seconds, giving a
        ' stopped auto refresh the time to show the 4.6 offer if it were still running.
        waitFor(Function() False, 1500)
        assertCell(102, "Back Odds 1", 4.5D, 40D)
        Dim refreshed As Threading.ManualResetEvent = tb.refreshPricesObj.getPriceRefreshWaitEvent()
        click(control(Of Button)("Refresh"))
        waitFor(Function() refreshed.WaitOne(0))
        tb.refreshPricesObj.removePriceRefreshWaitEvent(refreshed)
        assertCell(102, "Back Odds 1", 4.6D, 9D)
    End Sub

    ''' <summary>
    ''' The tab's control of type T with that caption, as a user finds it on screen.
    ''' </summary>
    Private Function control(Of T As Control)(ByVal caption As String) As T
        Return control(Of T)(tb, caption)
    End Function

    Friend Shared Function control(Of T As Control)(ByVal page As Control, ByVal caption As String) As T
        Dim found As New List(Of T)
        findControls(page, caption, found)
        ' Single throws when no control or more than one control of type T carries the caption, so
        ' each caption a test uses must be unique on the page.
        Return found.Single
    End Function

    ''' <summary>Types text into the box that follows the label caption on the page.</summary>
    Friend Shared Sub typeBeside(ByVal page As Control, ByVal caption As String, ByVal text As String)
        Dim label As Label = control(Of Label)(page, caption)
        ' The box must be the control right after the label in its parent's Controls collection;
        ' if the label is last, the index is out of range.
        label.Parent.Controls(label.Parent.Controls.IndexOf(label) + 1).Text = text
    End Sub

    Friend Shared Sub stopRefresh(ByVal page As betfairTabPage)
        control(Of CheckBox)(page, "Auto refresh").Checked = False
    End Sub

    ''' <summary>
    ''' Takes the tab out of its window and disposes it, as closing it does, so its refresh and its
    ''' handlers of the order and price streams end with the test; the window's messages still
    ''' queued for it are handled here.
    ''' </summary>
    Friend Shared Sub closeTab(ByVal page As betfairTabPage)
        page.Parent.Controls.Remove(page)
        page.Dispose()
        Application.DoEvents()
    End Sub

    Friend Shared Sub findControls(Of T As Control)(ByVal parent As Control, ByVal caption As String, ByVal found As List(Of T))
        For Each c As Control In parent.Controls
            ' The search is depth first. A matching control's children are not searched.
            If TypeOf c Is T AndAlso c.Text = caption Then found.Add(CType(c, T)) Else findControls(c, caption, found)
        Next
    End Sub

    ' The tree as the market tree window builds it from the stand-in's catalogue: a click on an
    ' event opens it, a click on a market loads the market into the selected tab.
    <Fact>
    Public Sub a_click_on_a_market_in_the_tree_opens_it_in_the_selected_tab()
        ' A click on a market loads it into the selected tab, so this tab is selected before the
        ' tree opens.
        main.TabControl1.SelectedTab = tb
        Dim form As SelectMarketTreeForm = openTree()
        Try
            Dim market As eventTreeNode = form.selectMarketTree.getNodeByMarketId(170000001, True)
            Dim ev As TreeNode = market.Parent
            ' Collapsing first lets the assertion show that it was the click that expanded the
            ' event.
            ev.Collapse()
            click(form.selectMarketTree, ev, MouseButtons.Left)
            Assert.True(ev.IsExpanded)
            click(form.selectMarketTree, market, MouseButtons.Left)
            waitFor(Function() tb.currentMarketId = "170000001")
            Assert.Equal(3, tb.gridInterface.grid.RowCount)
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub the_trees_menu_opens_a_market_in_a_new_tab()
        Dim form As SelectMarketTreeForm = openTree()
        Dim tabs As Integer = main.TabControl1.TabCount
        Try
            click(form.selectMarketTree, form.selectMarketTree.getNodeByMarketId(170000001, True), MouseButtons.Right)
            form.selectMarketTree.ContextMenu.MenuItems.Cast(Of MenuItem).First(Function(m) m.Text = "Open in new tab").PerformClick()
            Assert.Equal(tabs + 1, main.TabControl1.TabCount)
            Dim opened As betfairTabPage = CType(main.TabControl1.TabPages(tabs), betfairTabPage)
            Assert.Equal("170000001", opened.currentMarketId)
            Assert.Equal(3, opened.gridInterface.grid.RowCount)
            closeTab(opened)
        Finally
            form.Close()
        End Try
    End Sub

    Private Shared Function openTree() As SelectMarketTreeForm
        ' The fixed size and EnsureVisible give the market's node real on-screen Bounds, which the
        ' simulated mouse clicks use.
        Dim form As New SelectMarketTreeForm With {.Size = New Size(400, 600)}
        form.Show()
        form.selectMarketTree.listMarkets(True)
        waitFor(Function() form.selectMarketTree.updateComplete And form.selectMarketTree.allNodes.Count > 0)
        form.selectMarketTree.getNodeByMarketId(170000001, True).EnsureVisible()
        Return form
    End Function

    Friend Shared Sub click(ByVal c As Control)
        ' Calling the protected OnClick raises Click directly. This also works for labels such as
        ' "Hedge all", which have no PerformClick.
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(c, {EventArgs.Empty})
    End Sub

    Private Shared Sub click(ByVal tree As MyTreeView, ByVal nde As TreeNode, ByVal button As MouseButtons)
        ' The point is 5 pixels inside the node's left edge and at its vertical middle; for
        ' example, bounds with top 40 and height 16 give y = 48. Down and then up are sent, as a
        ' real click would.
        Dim at As New MouseEventArgs(button, 1, nde.Bounds.Left + 5, nde.Bounds.Top + nde.Bounds.Height \ 2, 0)
        For Each handler As String In {"OnMouseDown", "OnMouseUp"}
            GetType(Control).GetMethod(handler, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(tree, {at})
        Next
    End Sub

    ''' <summary>
    ''' Polls every 20 ms and pumps the window's messages between polls, so work posted to this UI
    ''' thread runs. On timeout it returns without failing, and the caller's next assertion reports
    ''' the failure.
    ''' </summary>
    Friend Shared Sub waitFor(ByVal done As Func(Of Boolean), Optional ByVal timeout As Integer = 30000)
        Dim sw As Stopwatch = Stopwatch.StartNew
        Do Until done() Or sw.ElapsedMilliseconds > timeout
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    Friend Shared Sub findLadders(ByVal parent As Control, ByVal found As List(Of LadderPanel))
        For Each c As Control In parent.Controls
            ' The search does not descend into a LadderPanel once found, so each runner's ladder
            ' is counted once.
            If TypeOf c Is LadderPanel Then found.Add(CType(c, LadderPanel)) Else findLadders(c, found)
        Next
    End Sub

    Friend Shared Function money(ByVal ladder As myLadderGrid, ByVal price As Decimal, ByVal column As String) As Decimal
        ' Formatting the price with the invariant culture keeps "." as the decimal point in the
        ' filter, as in "price = 3.15", whatever the machine's locale. Element (0) throws if the
        ' ladder has no row at that price.
        Return CDec(ladder.ladderData.Select("price = " & price.ToString(Globalization.CultureInfo.InvariantCulture))(0)(column))
    End Function
End Class
