Imports System.Reflection
Imports System.Windows.Forms
Imports Betting_Assistant
Imports Xunit

''' <summary>
''' A coupon row closed by its hot key, a tab closed while its grid holds the focus, and the status
''' bar after a tab switch, through the market tab of a main window of its own (Newbury) on the
''' exchange stand-in.
''' </summary>
Public Class TabsCloseAndStatusBarTests
    Implements IDisposable

    Private ReadOnly market As New MarketTabFixture
    Private ReadOnly main As Main = Module1.MainForm
    Private ReadOnly tb As betfairTabPage = market.tab

    Public Sub Dispose() Implements IDisposable.Dispose
        market.Dispose()
        Application.DoEvents()
    End Sub

    Private Sub key(ByVal k As Keys)
        Dim keys As IMessageFilter = CType(GetType(Main).GetField("_globalKeyEvents", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main), IMessageFilter)
        keys.PreFilterMessage(Message.Create(tb.Handle, &H100, New IntPtr(k), IntPtr.Zero))
    End Sub

    ' Opens markets 2 to 4 as the coupon's further rows and presses Delete on row deletedRow with
    ' the coupon hot keys on, then the keys that follow.
    Private Sub deleteCouponRow(ByVal deletedRow As Integer, ParamArray ByVal keysAfter As Keys())
        For m As Integer = 2 To 4
            market.exchange.addMarket("1.17000000" & m, "Match Odds " & m, 1, "Soccer", 30000002, "Reds v Blues", Date.UtcNow.AddHours(2))
            market.exchange.addRunner("1.17000000" & m, 200 + m, "Reds")
            main.addCouponMarket(New eventTreeNode(New BetfairEvent With {.eventId = 170000000 + m, .eventName = "Match Odds"}, "Soccer\Reds v Blues") With {.Text = "Match Odds"}, Nothing)
        Next
        Dim settings As Betting_Assistant.My.MySettings = Betting_Assistant.My.MySettings.Default
        settings.pageUpDownCouponKey = True
        settings.deleteKeyCloseCouponMarket = True
        ApplicationLevelKeyboardEvents.ignoreSpaceBar = True
        Try
            If deletedRow > 0 Then CType(tb.TabControl2.TabPages(deletedRow - 1), betfairTabPage).gridInterface.selectCouponMarket(False)
            key(Keys.Delete)
            For Each k As Keys In keysAfter
                key(k)
            Next
        Finally
            settings.pageUpDownCouponKey = False
            settings.deleteKeyCloseCouponMarket = False
            ApplicationLevelKeyboardEvents.ignoreSpaceBar = False
        End Try
    End Sub

    ' After Delete on row 2 of a coupon of four markets, Up and Down reach the rows left in order,
    ' and the selected row is the page the stake buttons set: the last market.
    <Fact>
    Public Sub after_delete_on_a_middle_coupon_row_up_and_down_reach_the_rows_left_in_order()
        deleteCouponRow(2, Keys.Up, Keys.Down)
        Assert.Equal("170000004", CType(tb.TabControl2.TabPages(tb.selectedLayoutRow - 1), betfairTabPage).currentMarketId)
    End Sub

    ' Delete on the top row closes only the tab's own market: the second row's market takes its
    ' place, selected, and the other two rows stay shown below it.
    <Fact>
    Public Sub delete_on_the_top_coupon_row_puts_the_next_market_in_its_place()
        deleteCouponRow(0)
        Assert.Same(tb, main.TabControl1.SelectedTab)
        Assert.Equal({"170000002", "0", "3"}, {tb.currentMarketId, tb.selectedLayoutRow.ToString, tb.pricesPanelTableLayoutPanel.rowCount.ToString})
        Assert.Equal({"170000003", "170000004"}, tb.TabControl2.TabPages.Cast(Of betfairTabPage).Select(Function(p) p.currentMarketId).ToArray)
    End Sub

    ' The only tab, its grid holding the focus, closes from its menu, and a new page then shows.
    <Fact>
    Public Sub the_only_tab_closes_from_its_menu_with_the_focus_in_its_grid()
        tb.gridInterface.grid.Focus()
        Assert.True(tb.ContainsFocus)
        ' The menu's window takes the focus from the page, which stays the window's active control.
        Using menuWindow As New Form
            menuWindow.Show()
            menuWindow.Focus()
            Application.DoEvents()
            tb.ContextMenu.MenuItems(0).PerformClick()
        End Using
        Application.DoEvents()
        Assert.Equal(-1, main.TabControl1.SelectedIndex)
        main.newTabPage(False)
        Assert.Equal(0, main.TabControl1.SelectedIndex)
        Assert.Same(main.TabControl1.TabPages(0), main.TabControl1.SelectedTab)
    End Sub

    ' Closing the selected first tab, then the selected middle one, shows the tab in its place,
    ' and its own tick offset in the status bar.
    <Fact>
    Public Sub closing_the_selected_tab_shows_its_neighbour()
        For i As Integer = 1 To 3
            main.newTabPage(False)
        Next
        CType(main.TabControl1.TabPages(1), betfairTabPage).tickOffset.Value = 3
        main.TabControl1.SelectedTab = tb
        tb.ContextMenu.MenuItems(0).PerformClick()
        Assert.True(main.TabControl1.SelectedTab.Visible)
        Assert.Equal("Tick offset: 3", main.StatusBarPanel4.Text)
        main.TabControl1.SelectedIndex = 1
        CType(main.TabControl1.SelectedTab, betfairTabPage).ContextMenu.MenuItems(0).PerformClick()
        Assert.Same(main.TabControl1.TabPages(0), main.TabControl1.SelectedTab)
        Assert.True(main.TabControl1.SelectedTab.Visible)
        Assert.Equal("Tick offset: 3", main.StatusBarPanel4.Text)
    End Sub

    ' Each tab's Ticks and Stop loss show in the status bar once it is selected.
    <Fact>
    Public Sub the_status_bar_shows_the_selected_tabs_tick_offset_and_stop_loss()
        tb.tickOffset.Value = 3
        tb.stopLossOptionsPanel.stopLoss = 2
        main.newTabPage(False)
        Assert.Equal({"Tick offset: off", "Stop loss: off"}, {main.StatusBarPanel4.Text, main.StatusBarPanel5.Text})
        main.TabControl1.SelectedTab = tb
        Assert.Equal({"Tick offset: 3", "Stop loss: 2"}, {main.StatusBarPanel4.Text, main.StatusBarPanel5.Text})
    End Sub

End Class
