Imports System.Reflection
Imports System.Threading
Imports Betting_Assistant
Imports Xunit

''' <summary>
''' The program's price and order streams against the stream service of the exchange stand-in,
''' which shares the state of its REST side. Once a stream has delivered, the REST address is
''' pointed at a closed port, so that only the stream can have brought what the program reads.
''' </summary>
Public Class ExchangeStreamTests
    Implements IDisposable

    Private Const marketId As String = "1.170000001"
    Private ReadOnly exchange As New ExchangeFixture
    Private ReadOnly settings As Betting_Assistant.My.MySettings = Betting_Assistant.My.MySettings.Default
    Private ReadOnly oldAddress As String = settings.streamServiceAddress
    Private ReadOnly oldStreamPrices As Boolean = settings.streamPrices
    Private ReadOnly oldStreamOrders As Boolean = settings.streamOrders
    Private ReadOnly oldStream As PricesStream = exchAPI.bfStream
    Private ReadOnly oldOrderStream As BetfairOrderStream = exchAPI.bfOrderStream
    Private ReadOnly updated As New AutoResetEvent(False)

    Public Sub New()
        exchange.addMarket(marketId, "2m Hcap Chase", 7, "Horse Racing", 30000001, "Newbury", Date.UtcNow.AddHours(1))
        exchange.addRunner(marketId, 101, "Alpha")
        exchange.addRunner(marketId, 102, "Bravo")
        exchange.addOffer(marketId, 101, "BACK", 3.1, 5)
        exchange.addOffer(marketId, 101, "BACK", 3.0, 20)
        exchange.addOffer(marketId, 101, "LAY", 3.2, 30)
        settings("streamServiceAddress") = exchange.streamAddress
        settings.streamPrices = True
        settings.streamOrders = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not IsNothing(exchAPI.bfStream) Then exchAPI.bfStream.stop()
        If Not IsNothing(exchAPI.bfOrderStream) Then exchAPI.bfOrderStream.stop()
        exchAPI.bfStream = oldStream
        exchAPI.bfOrderStream = oldOrderStream
        exchange.Dispose()
        settings("streamServiceAddress") = oldAddress
        settings.streamPrices = oldStreamPrices
        settings.streamOrders = oldStreamOrders
    End Sub

    Private Shared Sub waitFor(ByVal condition As Func(Of Boolean))
        Dim until As Date = Now.AddSeconds(30)
        Do Until condition()
            Assert.True(Now < until, "timed out")
            Thread.Sleep(50)
        Loop
    End Sub

    Private Sub deadRest()
        exchAPI.apiURL = "http://127.0.0.1:1/exchange/betting/rest/v1.0/"
    End Sub

    ' A back of 10 at 3.0 is matched at 3.05 and a back of 8 at 4.0 waits; both reach the order
    ' stream, and the cancel of the second takes it out of the current bets.
    <Fact>
    Public Sub bets_placed_and_cancelled_on_the_exchange_reach_getCurrentBets_through_the_order_stream()
        exchAPI.bfOrderStream = New BetfairOrderStream
        exchAPI.bfOrderStream.start()
        waitFor(Function() orderStreamConnected)

        Dim api As New exchAPI
        Dim bet = Function(price As Double, size As Double) New PlaceExchBets With {.selectionId = 101, .betType = BetTypeEnum.B, .betCategoryType = BetCategoryTypeEnum.E,
                                                                                   .betPersistenceType = BetPersistenceTypeEnum.NONE, .price = price, .size = size}
        Dim placed As PlaceBetsResp = api.placeOrders("170000001", False, {bet(3.0, 10), bet(4.0, 8)}, 10000, Nothing, Nothing, True, False)
        Dim waitingId As Long = placed.betResults(1).betId
        Dim rest As String = exchAPI.apiURL
        deadRest()
        Dim bets As MUBet() = Nothing
        waitFor(Function()
                    bets = api.getCurrentBets("170000001", Nothing, Nothing, False, Nothing, 10000, "")
                    Return Not IsNothing(bets) AndAlso bets.Length = 2
                End Function)
        Dim matched As MUBet = bets.Single(Function(b) b.betStatus = BetStatusEnum.M)
        Assert.Equal(3.05, CDbl(matched.price))
        Assert.Equal(10.0, CDbl(matched.size))
        Dim waiting As MUBet = bets.Single(Function(b) b.betStatus = BetStatusEnum.U)
        Assert.Equal(waitingId, waiting.betId)
        Assert.Equal(4.0, CDbl(waiting.price))
        Assert.Equal(8.0, CDbl(waiting.size))

        exchAPI.apiURL = rest
        api.cancelOrders("170000001", False, {New CancelBets With {.betId = waitingId}}, 10000)
        deadRest()
        waitFor(Function() api.getCurrentBets("170000001", Nothing, Nothing, False, Nothing, 10000, "").Length = 1)
    End Sub

    ' The tab's prices show the ladder streamed at subscription; a new best back offer added on the
    ' exchange then reaches them through the stream's update.
    <Fact>
    Public Sub an_offer_changed_on_the_exchange_reaches_the_tabs_prices_through_the_prices_stream()
        exchAPI.bfStream = New PricesStream
        exchAPI.bfStream.start()
        waitFor(Function() pricesStreamConnected)
        AddHandler PricesStream.pricesUpdated, AddressOf pricesUpdated
        ' The tab's grid reads the main window, which the program's start makes.
        Dim mainForm As FieldInfo = GetType(Module1).GetField("mainFormInstance", BindingFlags.NonPublic Or BindingFlags.Static)
        mainForm.SetValue(Nothing, New Main)
        Using tb As New betfairTabPage(False, Nothing, 0, 0)
            Try
                tb.currentMarketId = "170000001"
                Dim backOdds = Function() As Decimal
                                   tb.refreshPricesObj.requestRefreshWait()
                                   If IsNothing(tb.marketPricesDecomp) Then Return 0
                                   Dim runner As Object = tb.marketPricesDecomp.runnerTable("101_0")
                                   Return If(IsNothing(runner), 0, runner.backOdds(0))
                               End Function
                backOdds()
                Assert.True(updated.WaitOne(30000))
                deadRest()
                Assert.Equal(3.1D, backOdds())

                exchange.addOffer(marketId, 101, "BACK", 3.15, 7)
                Assert.True(updated.WaitOne(30000))
                Assert.Equal(3.15D, backOdds())
                Assert.Equal(7D, CDec(tb.marketPricesDecomp.runnerTable("101_0").backAmounts(0)))
            Finally
                RemoveHandler PricesStream.pricesUpdated, AddressOf pricesUpdated
                CType(mainForm.GetValue(Nothing), Main).Dispose()
                mainForm.SetValue(Nothing, Nothing)
            End Try
        End Using
    End Sub

    ' With a ladder popup open on a tab the stream subscribes to the full depth, so the market's
    ' depth holds every level, beyond the best three that it holds otherwise.
    <Fact>
    Public Sub a_ladder_popup_makes_the_price_stream_carry_the_full_depth()
        exchange.addOffer(marketId, 101, "BACK", 2.9, 4)
        exchange.addOffer(marketId, 101, "BACK", 2.8, 6)
        exchAPI.bfStream = New PricesStream
        exchAPI.bfStream.start()
        waitFor(Function() pricesStreamConnected)
        Dim mainForm As FieldInfo = GetType(Module1).GetField("mainFormInstance", BindingFlags.NonPublic Or BindingFlags.Static)
        Dim previousMain As Object = mainForm.GetValue(Nothing)
        Dim main As New Main
        mainForm.SetValue(Nothing, main)
        Try
            Dim tb As New betfairTabPage(False, Nothing, 0, 0)
            main.TabControl1.TabPages.Add(tb)
            tb.currentMarketId = "170000001"
            exchAPI.bfStream.checkResubRequired()
            waitFor(Function() exchAPI.bfStream.getMarketDepthString("170000001").Contains("2.9~4~"))
            Assert.DoesNotContain("2.8~", exchAPI.bfStream.getMarketDepthString("170000001"))

            tb.ladderPopUpInstances = 1
            waitFor(Function() exchAPI.bfStream.getMarketDepthString("170000001").Contains("2.8~6~"))
        Finally
            main.Dispose()
            mainForm.SetValue(Nothing, previousMain)
        End Try
    End Sub

    ' When the service goes away the stream shows disconnected, connects again (to the address
    ' the setting then gives), subscribes again and takes the new image, with the offer added
    ' while it was away.
    <Fact>
    Public Sub the_price_stream_connects_again_and_takes_what_changed_while_it_was_away()
        exchAPI.bfStream = New PricesStream
        exchAPI.bfStream.start()
        waitFor(Function() pricesStreamConnected)
        Dim tradedVol As String = ""
        waitFor(Function() exchAPI.bfStream.getPricesString("170000001", tradedVol) <> "")

        Dim port As Integer = New Uri(exchange.baseAddress).Port
        exchange.stop()
        waitFor(Function() Not pricesStreamConnected)
        exchange.addOffer(marketId, 101, "LAY", 3.15, 9)
        exchange.start(port)
        settings("streamServiceAddress") = exchange.streamAddress
        waitFor(Function() exchAPI.bfStream.getPricesString("170000001", tradedVol).Contains("|3.15~9~B~1~"))
        Assert.True(pricesStreamConnected)
    End Sub

    Private Sub pricesUpdated(ByVal id As Integer)
        If id = 170000001 Then updated.Set()
    End Sub
End Class
