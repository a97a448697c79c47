''' <summary>
''' One bet to place. All bets of one request are on the same market.
''' </summary>
Public Class PlaceExchBets
    Public marketId As Integer
    Public selectionId As Integer
    Public handicap As Double
    Public betType As BetTypeEnum
    Public betCategoryType As BetCategoryTypeEnum
    Public betPersistenceType As BetPersistenceTypeEnum
    Public price As Double
    Public size As Double?
    Public bspLiability As Double
    Public fillOrKill As Boolean
End Class

''' <summary>
''' Result of one placed bet, at the same index as the bet in the request. A betId of 0 marks a
''' bet the exchange did not accept.
''' </summary>
Public Class PlaceBetsResult
    Public betId As Long
    Public resultCode As PlaceBetsResultEnum
    Public success As Boolean
    Public averagePriceMatched As Double
    Public sizeMatched As Double
End Class

''' <summary>
''' betResults stays Nothing when the request as a whole failed; errorCode says why.
''' </summary>
Public Class PlaceBetsResp
    Public errorCode As PlaceBetsErrorEnum
    Public betResults() As PlaceBetsResult
End Class

''' <summary>
''' One change to a live bet: new price, new stake or new persistence.
''' </summary>
Public Class UpdateBets
    Public betId As Long
    Public selectionId As Integer
    Public handicap As Double
    Public betType As BetTypeEnum
    Public oldPrice As Double
    Public newPrice As Double
    Public oldSize As Double
    Public newSize As Double
    Public oldBetPersistenceType As BetPersistenceTypeEnum
    Public newBetPersistenceType As BetPersistenceTypeEnum
End Class

''' <summary>
''' Result of one update. newBetId holds the id of the bet that replaces the old one, or 0 when
''' none was placed.
''' </summary>
Public Class UpdateBetsResult
    Public betId As Long
    Public newBetId As Nullable(Of Long)
    Public resultCode As UpdateBetsResultEnum
    Public success As Boolean
    Public sizeCancelled As Double
    Public newPrice As Double
    Public newSize As Double
End Class

Public Class UpdateBetsResp
    Public errorCode As UpdateBetsErrorEnum
    Public betResults() As UpdateBetsResult
End Class

''' <summary>
''' One bet to cancel; cancelAmount is the part of the stake to take back.
''' </summary>
Public Class CancelBets
    Public betId As Long
    Public cancelAmount As Double
End Class

Public Class CancelBetsResult
    Public betId As Long
    Public resultCode As CancelBetsResultEnum
    Public sizeCancelled As Double

    ''' <summary>
    ''' The cancel went through: the whole remainder or the part asked for was cancelled.
    ''' </summary>
    Public ReadOnly Property success As Boolean
        Get
            Return resultCode = CancelBetsResultEnum.OK Or resultCode = CancelBetsResultEnum.REMAINING_CANCELLED
        End Get
    End Property
End Class

Public Class CancelBetsResp
    Public errorCode As CancelBetsErrorEnum
    Public betResults() As CancelBetsResult
End Class

''' <summary>
''' Cancels every bet on the markets listed.
''' </summary>
Public Class CancelBetsByMarketReq
    Public markets() As Nullable(Of Integer)
End Class

Public Class CancelBetsByMarketResp
End Class

''' <summary>
''' bet stays Nothing when the bet could not be read.
''' </summary>
Public Class GetBetResp
    Public errorCode As GetBetErrorEnum
    Public bet As Bet
End Class

''' <summary>
''' market stays Nothing when the market was not returned.
''' </summary>
Public Class GetMarketResp
    Public errorCode As GetMarketErrorEnum
    Public market As Market
End Class

Public Class GetAccountFundsResp
    Public errorCode As GetAccountFundsErrorEnum
    Public availBalance As Double
    Public balance As Double
    Public exposure As Double
    Public nextDiscount As Double
End Class

''' <summary>
''' marketId is the exchange id without its "1." prefix.
''' </summary>
Public Class GetMarketProfitAndLossResp
    Public errorCode As GetMarketProfitAndLossErrorEnum
    Public marketId As String
    Public commissionApplied As Double
End Class

Public Class GetEventTypesResp
End Class

''' <summary>
''' Outcome of a multi-bet request, one slot per bet: bets(i) is the placement result, or
''' updateBets(i) when the bet was an update of a live bet instead (bets(i) is then unused).
''' key(i) is the caller's token for the slot, selecId(i) its selection.
''' </summary>
Public Class MultiBetResults
    Public errorCode As PlaceBetsErrorEnum
    Public tabIndex As Integer
    Public bets() As PlaceBetsResult
    Public updateBets() As UpdateBetsResult
    Public selecId() As Integer
    Public key() As String
End Class
