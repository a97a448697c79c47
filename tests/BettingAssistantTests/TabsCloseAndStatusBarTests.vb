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

    ' After Delete on row 2 of a coupon of four markets, Up and Down reach the rows left in order,
    ' and the selected row is the page the stake buttons set: the last market.
    <Fact>
    Public Sub after_delete_on_a_middle_coupon_row_up_and_down_reach_the_rows_left_in_order()
        For m As Integer = 2 To 4
            market.exchange.addMarket("1.17000000" & m, "Match Odds " & m, 1, "Soccer", 30000002, "Reds v Blues", Date.UtcNow.AddHours(2))
            market.exchange.addRunner("1.17000000" & m, 200 + m, "Reds")
            main.addCouponMarket(New eventTreeNode(New BetfairEvent With {.eventId = 170000000 + m, .eventName = "Match Odds"}, "Soccer\Reds v Blues") With {.Text = "Match Odds"}, Nothing)
        Next
        Dim last As TabPage = tb.TabControl2.TabPages(2)
        Dim settings As Betting_Assistant.My.MySettings = Betting_Assistant.My.MySettings.Default
        settings.pageUpDownCouponKey = True
        settings.deleteKeyCloseCouponMarket = True
        ApplicationLevelKeyboardEvents.ignoreSpaceBar = True
        Try
            CType(tb.TabControl2.TabPages(1), betfairTabPage).gridInterface.selectCouponMarket(False)
            key(Keys.Delete)
            key(Keys.Up)
            key(Keys.Down)
            Assert.Same(last, tb.TabControl2.TabPages(tb.selectedLayoutRow - 1))
        Finally
            settings.pageUpDownCouponKey = False
            settings.deleteKeyCloseCouponMarket = False
            ApplicationLevelKeyboardEvents.ignoreSpaceBar = False
        End Try
    End Sub

    ' The only tab, its grid holding the focus, closes from its menu, and a new page then shows.
    <Fact>
    Public Sub the_only_tab_closes_from_its_menu_with_the_focus_in_its_grid()
        tb.gridInterface.grid.Focus()
        Assert.True(tb.ContainsFocus)
        tb.ContextMenu.MenuItems(0).PerformClick()
        Application.DoEvents()
        main.newTabPage(False)
        Assert.Equal(0, main.TabControl1.SelectedIndex)
        Assert.Same(main.TabControl1.TabPages(0), main.TabControl1.SelectedTab)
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
