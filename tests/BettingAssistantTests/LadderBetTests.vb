Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports Betting_Assistant
Imports ExchangeStandIn
Imports Xunit

''' <summary>
''' Bets placed by a click on a runner's ladder in the tab's ladder interface, against the
''' exchange stand-in, in a main window of its own shown with its Load handler taken off.
''' </summary>
<Collection("Main window")>
Public Class LadderBetTests
    Implements IDisposable

    Private Const marketId As String = "1.170000001"
    Private ReadOnly exchange As New StandInExchange(1000)
    Private ReadOnly oldApiURL As String = exchAPI.apiURL
    Private ReadOnly oldAccountURL As String = exchAPI.accountURL
    Private Shared ReadOnly mainFormField As FieldInfo = GetType(Module1).GetField("mainFormInstance", BindingFlags.Static Or BindingFlags.NonPublic)
    Private ReadOnly previousMainForm As Object = mainFormField.GetValue(Nothing)
    Private ReadOnly main As Main
    Private ReadOnly tab As betfairTabPage

    Public Sub New()
        exchange.addMarket(marketId, "2m Hcap Chase", 7, "Horse Racing", 30000001, "Newbury", Date.UtcNow.AddHours(1))
        exchange.addRunner(marketId, 101, "Alpha")
        exchange.addRunner(marketId, 102, "Bravo")
        exchange.addOffer(marketId, 101, "BACK", 3.0, 100)
        exchange.addOffer(marketId, 101, "LAY", 3.2, 100)
        exchange.start()
        exchAPI.whichProxy = exchAPI.Proxies.betfair
        exchAPI.apiURL = exchange.baseAddress & "exchange/betting/rest/v1.0/"
        exchAPI.accountURL = exchange.baseAddress & "exchange/account/rest/v1.0/"
        exchAPI.exchSessionToken = exchange.newSession("tester")
        main = New Main
        RemoveHandler main.Load, CType([Delegate].CreateDelegate(GetType(EventHandler), main, "Main_Load", False), EventHandler)
        main.MyScale = GetScaleFactorFor1080p()
        main.Show()
        mainFormField.SetValue(Nothing, main)
        tab = New betfairTabPage(False, Nothing, 0, 0)
        main.TabControl1.TabPages.Add(tab)
        Dim node As New eventTreeNode(New BetfairEvent With {.eventId = 170000001, .eventName = "2m Hcap Chase"}, "Horse Racing\Newbury")
        Assert.Equal("", tab.goMarket(node, False, False, False, Nothing))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        tab.refreshBetsObj.dispose()
        main.Dispose()
        mainFormField.SetValue(Nothing, previousMainForm)
        exchange.stop()
        exchAPI.apiURL = oldApiURL
        exchAPI.accountURL = oldAccountURL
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

        Dim bets() As MUBet = Nothing
        For i As Integer = 1 To 50
            bets = New exchAPI().getCurrentBets("170000001", Nothing, Nothing, False, Nothing, 10000, "")
            If Not IsNothing(bets) AndAlso bets.Length >= 1 Then Exit For
            Thread.Sleep(100)
        Next
        Assert.Single(bets)
        Assert.Equal(101, bets(0).selectionId)
        Assert.Equal(BetTypeEnum.B, bets(0).betType)
        Assert.Equal(3.5, bets(0).price)
        Assert.Equal(7.0, bets(0).size)
    End Sub
End Class
