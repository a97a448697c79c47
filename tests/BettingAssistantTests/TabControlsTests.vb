Imports System.IO
Imports System.Windows.Forms
Imports Betting_Assistant
Imports Xunit

''' <summary>
''' The market tab's own controls against the exchange stand-in (MarketTabFixture: Alpha offered
''' at 3.0 and 3.2, Bravo at 2.0 and 2.1): the controls the tab makes for its handlers (ladder
''' buttons, stop loss, alt close, favourites), the grid's dutch column, the ladders' bets and
''' profit, and the runner chart's price history.
''' </summary>
Public Class TabControlsTests
    Implements IDisposable

    Private ReadOnly fixture As New MarketTabFixture
    Private ReadOnly tb As betfairTabPage = fixture.tab
    Private ReadOnly settings As Betting_Assistant.My.MySettings = Betting_Assistant.My.MySettings.Default
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "settings-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly savedFolder As String = PortableSettingsProvider.settingsFolder
    Private ReadOnly savedColumns As Specialized.StringCollection = settings.gridCustomColumns

    Public Sub New()
        PortableSettingsProvider.settingsFolder = folder
        MarketTabTests.stopRefresh(tb)
        tb.refreshPricesObj.requestRefreshWait()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        settings.gridCustomColumns = savedColumns
        PortableSettingsProvider.settingsFolder = savedFolder
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        fixture.Dispose()
    End Sub

    Private Sub placeBet(ByVal selectionId As Long, ByVal betType As BetTypeEnum, ByVal price As Double, ByVal size As Double)
        Dim bet As New PlaceExchBets With {.selectionId = selectionId, .betType = betType, .betCategoryType = BetCategoryTypeEnum.E, .betPersistenceType = BetPersistenceTypeEnum.NONE, .price = price, .size = size}
        Dim api As New exchAPI
        api.placeOrders("170000001", False, {bet}, 10000, Nothing, Nothing, True, False)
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
        MarketTabTests.click(control(Of Button)("Add to favourites"))
        Assert.Equal(170000001, CType(tb.quickPickList.Items.Cast(Of eventTreeNode).Single, eventTreeNode).bfEvent.eventId)

        control(Of CheckBox)("Show alt close").Checked = True
        Assert.True(control(Of Button)("Close all positions (alt)").Visible)

        Dim submit As Button = control(Of Button)("Add stop loss")
        Dim runners As ComboBox = submit.Parent.Controls.OfType(Of ComboBox).Single
        Assert.Equal({"Alpha", "Bravo"}, runners.Items.Cast(Of String))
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

    ' The Close item of the menu that a right click on the tab opens closes the tab.
    <Fact>
    Public Sub the_tabs_context_menu_closes_it()
        tb.ContextMenu.MenuItems.Cast(Of MenuItem).Single(Function(m) m.Text = "Close").PerformClick()
        Assert.True(tb.IsDisposed)
        Assert.DoesNotContain(tb, MainForm.TabControl1.TabPages.Cast(Of TabPage))
    End Sub

    ' The Display columns list of the preferences asks for the dutch column. A back dutch of
    ' Alpha at 3.0 and Bravo at 2.0 for a profit of 10: the stakes return 10 / (1 - 1/3 - 1/2) = 60
    ' on either, 20 on Alpha and 30 on Bravo.
    <Fact>
    Public Sub two_runners_ticked_in_the_dutch_column_are_placed_as_a_dutch()
        Using prefs As New Preferences()
            prefs.Show()
            prefs.CheckedListBox1.SetItemChecked(prefs.CheckedListBox1.Items.IndexOf("Dutch"), True)
            prefs.Button2.PerformClick()
            If Not prefs.IsDisposed Then prefs.Close()
        End Using
        Dim grid As StandardGrid = tb.gridInterface.grid
        For r As Integer = 0 To 1
            Dim e As New DataGridViewCellMouseEventArgs(grid.Columns("dutch").Index, r, 5, 5, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
            GetType(DataGridView).GetMethod("OnCellMouseClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(grid, {e})
        Next
        MarketTabTests.typeBeside(tb, "Profit", "10")

        MarketTabTests.click(control(Of Button)("Place dutch bets"))

        Dim bets() As MUBet = Nothing
        MarketTabTests.waitFor(Function()
                                   bets = New exchAPI().getCurrentBets("170000001", Nothing, Nothing, False, Nothing, 10000, "")
                                   Return Not IsNothing(bets) AndAlso bets.Length = 2
                               End Function)
        Assert.Equal({"101 B 3 20", "102 B 2 30"}, bets.Select(Function(b) b.selectionId & " " & b.betType.ToString & " " & b.price & " " & b.size).OrderBy(Function(s) s))
    End Sub

    ' A matched back of 10 at 2.0 on Bravo makes 10 if it wins and loses 10 if not: closed at a
    ' price p it leaves -10 + 20 / p on both, 0 at 2.0 and -2 at 2.5.
    <Fact>
    Public Sub the_ladder_shows_the_unmatched_bets_at_their_prices_and_the_runners_profit()
        placeBet(102, BetTypeEnum.B, 2.0, 10)
        placeBet(102, BetTypeEnum.B, 2.5, 4)
        switchInterface()
        tb.refreshBetsObj.requestRefreshWait("test", "")
        tb.refreshPricesObj.requestRefreshWait()

        Dim bravo As LadderPanel = ladderOf(102)
        Assert.Equal(4D, MarketTabTests.money(bravo.lGrid, 2.5D, "backStake"))
        Assert.Equal(0D, MarketTabTests.money(bravo.lGrid, 2D, "backStake"))
        Dim levelAt As Func(Of Decimal, String) = Function(p) CType(bravo.lGrid.ladderData.Select("price = " & p.ToString(Globalization.CultureInfo.InvariantCulture))(0)("levelProfit"), LevelProfitCellValue).levelProfit
        Assert.Equal(FormatNumber(0, 2), levelAt(2D))
        Assert.Equal(FormatNumber(-2, 2), levelAt(2.5D))
        Assert.Equal(FormatNumber(10, 2), bravo.Controls.OfType(Of LadderRunnerProfitLabel).Single.Text)
        Assert.Equal(FormatNumber(-10, 2), ladderOf(101).Controls.OfType(Of LadderRunnerProfitLabel).Single.Text)
    End Sub

    ' Trades at 2.0 and then 2.1 on Bravo; a price recorded more than chartMaxHours ago drops out.
    <Fact>
    Public Sub the_runner_chart_records_the_prices_as_they_change_for_chartMaxHours()
        Dim chart As New SelectionChart(tb)
        Try
            chart.Show()
            Dim history As ChartArrayList = tb.priceHistory(1)
            history.Insert(0, New chartPrice With {.recordedTime = Now.AddHours(-settings.chartMaxHours - 1), .price = 5})
            placeBet(102, BetTypeEnum.B, 2.0, 5)
            tb.refreshPricesObj.requestRefreshWait()
            placeBet(102, BetTypeEnum.L, 2.1, 5)
            tb.refreshPricesObj.requestRefreshWait()
            tb.refreshPricesObj.requestRefreshWait()

            Assert.Equal({0D, 2D, 2.1D}, history.Cast(Of chartPrice).Select(Function(p) p.price))
        Finally
            chart.Close()
        End Try
    End Sub

End Class
