Imports Betting_Assistant
Imports Xunit

''' <summary>
''' The program's exchange layer (exchAPI) reading the exchange's replies: the status it gives a
''' bet, the market id and the account's balance, against the exchange stand-in.
''' </summary>
Public Class ExchangeRepliesTests
    Implements IDisposable

    Private Const marketId As String = "1.170000001"
    Private ReadOnly exchange As New ExchangeFixture

    Public Sub New()
        exchange.addMarket(marketId, "2m Hcap Chase", 7, "Horse Racing", 30000001, "Newbury", Date.UtcNow.AddHours(1))
        exchange.addRunner(marketId, 101, "Alpha")
        exchange.addOffer(marketId, 101, "BACK", 3.0, 20)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        exchange.Dispose()
    End Sub

    Private Shared Function backBet(ByVal price As Double, ByVal size As Double) As PlaceExchBets
        Return New PlaceExchBets With {.selectionId = 101, .betType = BetTypeEnum.B, .betCategoryType = BetCategoryTypeEnum.E,
                                       .betPersistenceType = BetPersistenceTypeEnum.NONE, .price = price, .size = size}
    End Function

    ' A back at 3.0 is matched (M) and a back at 4.0 waits (U); once cancelled it is read from
    ' the cleared orders (C). The balance is what is available plus what the bets hold: the 1000
    ' the account started with.
    <Fact>
    Public Sub bets_are_read_as_matched_waiting_and_cancelled_and_funds_give_the_balance()
        Dim api As New exchAPI
        Dim placed As PlaceBetsResp = api.placeOrders("170000001", False, {backBet(3.0, 10), backBet(4.0, 8)}, 10000, Nothing, Nothing, True, False)
        Assert.Equal(PlaceBetsErrorEnum.OK, placed.errorCode)
        Assert.True(placed.betResults(1).success)
        Dim matchedId As String = CStr(placed.betResults(0).betId)
        Dim waitingId As String = CStr(placed.betResults(1).betId)

        Dim bets As GetBetResp() = api.getBets({matchedId, waitingId}, False)
        Assert.Equal(BetStatusEnum.M, bets(0).bet.betStatus)
        Assert.Equal(170000001, bets(0).bet.marketId)
        Assert.Equal(BetStatusEnum.U, bets(1).bet.betStatus)
        Assert.Equal(1000.0, api.getAccountFunds(False, False).balance)

        Dim cancelled As CancelBetsResp = api.cancelOrders("170000001", False, {New CancelBets With {.betId = CLng(waitingId)}}, 10000)
        Assert.Equal(CancelBetsResultEnum.REMAINING_CANCELLED, cancelled.betResults(0).resultCode)
        Assert.Equal(BetStatusEnum.C, api.getBets({waitingId}, False)(0).bet.betStatus)
    End Sub
End Class
