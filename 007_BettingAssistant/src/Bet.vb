' Plain data holder for one bet's identifiers, market and selection details, sizes, prices, status
' and lifecycle dates, with no behaviour of its own.
Imports System.DateTime

Public Class Bet
    Public avgPrice As Double
    Public betId As Long
    Public betStatus As BetStatusEnum
    Public betType As BetTypeEnum
    Public betCategoryType As BetCategoryTypeEnum
    Public betPersistenceType As BetPersistenceTypeEnum
    Public cancelledDate As Date
    Public lapsedDate As Date
    Public marketId As Integer
    Public marketName As String
    Public fullMarketName As String
    Public marketType As MarketTypeEnum
    Public marketTypeVariant As MarketTypeVariantEnum
    Public matchedDate As Date
    Public matchedSize As Double
    Public matches() As Match
    Public placedDate As Date
    Public price As Double
    ''' <summary>
    ''' Unlike the other numeric fields, this one can be absent: HasValue is False until a value is
    ''' assigned, whereas unset Date fields hold Date.MinValue.
    ''' </summary>
    Public bspLiability As Nullable(Of Double)
    Public profitAndLoss As Double
    Public selectionId As Integer
    Public selectionName As String
    Public settledDate As Date
    Public remainingSize As Double
    Public requestedSize As Double
    Public voidedDate As Date
    Public handicap As Double
    Public customerOrderRef As String
    Public customerStrategyRef As String
End Class
