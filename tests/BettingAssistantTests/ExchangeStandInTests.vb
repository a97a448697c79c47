Imports Betting_Assistant
Imports Xunit

''' <summary>
''' The program's exchange layer (exchAPI) against the exchange stand-in of stubs/ExchangeStandIn,
''' started on a free loopback port; the test points exchAPI's base addresses at it.
''' </summary>
Public Class ExchangeStandInTests
    Implements IDisposable

    Private Const marketId As String = "1.170000001"
    Private ReadOnly exchange As New ExchangeFixture

    Public Sub New()
        exchange.addMarket(marketId, "2m Hcap Chase", 7, "Horse Racing", 30000001, "Newbury", Date.UtcNow.AddHours(1))
        exchange.addRunner(marketId, 101, "Alpha")
        exchange.addRunner(marketId, 102, "Bravo")
        exchange.addOffer(marketId, 101, "BACK", 3.1, 5)
        exchange.addOffer(marketId, 101, "BACK", 3.0, 20)
        exchange.addOffer(marketId, 101, "LAY", 3.2, 30)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        exchange.Dispose()
    End Sub

    Private Shared Function backBet(ByVal price As Double, ByVal size As Double) As PlaceExchBets
        Return New PlaceExchBets With {.selectionId = 101, .betType = BetTypeEnum.B, .betCategoryType = BetCategoryTypeEnum.E,
                                       .betPersistenceType = BetPersistenceTypeEnum.NONE, .price = price, .size = size}
    End Function

    ' A back of 10 at 3.0 takes the 5 offered at 3.1 and 5 of the 20 at 3.0; a back of 8 at 4.0
    ' finds nothing and waits. Cancelling it leaves the matched bet, and funds follow.
    <Fact>
    Public Sub placed_bets_are_matched_read_back_and_cancelled()
        Dim api As New exchAPI
        Dim placed As PlaceBetsResp = api.placeOrders("170000001", False, {backBet(3.0, 10), backBet(4.0, 8)}, 10000, Nothing, Nothing, True, False)
        Assert.Equal(PlaceBetsErrorEnum.OK, placed.errorCode)
        Assert.True(placed.betResults(0).success)
        Assert.Equal(10.0, placed.betResults(0).sizeMatched)
        Assert.Equal(3.05, placed.betResults(0).averagePriceMatched)
        Assert.Equal(0.0, placed.betResults(1).sizeMatched)
        Dim matchedId As String = CStr(placed.betResults(0).betId)
        Dim waitingId As String = CStr(placed.betResults(1).betId)

        Dim bets As GetBetResp() = api.getBets({matchedId, waitingId}, False)
        Assert.Equal(BetStatusEnum.M, bets(0).bet.betStatus)
        Assert.Equal(3.05, bets(0).bet.avgPrice)
        Assert.Equal(170000001, bets(0).bet.marketId)
        Assert.Equal(BetStatusEnum.U, bets(1).bet.betStatus)
        Assert.Equal(8.0, bets(1).bet.remainingSize)
        Assert.Equal(4.0, bets(1).bet.price)

        ' Matched back of 10: worst outcome -10; unmatched stake 8.
        Dim funds As GetAccountFundsResp = api.getAccountFunds(False, False)
        Assert.Equal(GetAccountFundsErrorEnum.OK, funds.errorCode)
        Assert.Equal(-18.0, funds.exposure)
        Assert.Equal(982.0, funds.availBalance)

        Dim cancelled As CancelBetsResp = api.cancelOrders("170000001", False, {New CancelBets With {.betId = CLng(waitingId)}}, 10000)
        Assert.Equal(CancelBetsResultEnum.REMAINING_CANCELLED, cancelled.betResults(0).resultCode)
        Assert.Equal(8.0, cancelled.betResults(0).sizeCancelled)

        bets = api.getBets({matchedId, waitingId}, False)
        Assert.Equal(BetStatusEnum.M, bets(0).bet.betStatus)
        Assert.Equal(BetStatusEnum.C, bets(1).bet.betStatus)
        Assert.Equal(990.0, api.getAccountFunds(False, False).availBalance)
    End Sub
End Class
