' A stand-in of the exchange's API for tests and local runs: the in-memory state it answers from
' (markets, runners and their price ladders, orders, the account's funds and tennis scores).

''' <summary>
''' A market of the stand-in. marketId is the exchange's form, "1." and the number.
''' </summary>
Public Class StandInMarket
    Public marketId As String
    Public marketName As String
    Public eventTypeId As Integer
    Public eventTypeName As String
    Public eventId As Integer
    Public eventName As String
    Public countryCode As String = ""
    Public venue As String = ""
    ''' <summary>The market's competition; competitionId 0 when it has none.</summary>
    Public competitionId As Integer
    Public competitionName As String = ""
    ''' <summary>The market type code (WIN, PLACE, MATCH_ODDS ...); "" when not given.</summary>
    Public marketType As String = ""
    Public startTime As Date
    ''' <summary>OPEN, SUSPENDED or CLOSED.</summary>
    Public status As String = "OPEN"
    Public inPlay As Boolean
    Public turnInPlayEnabled As Boolean = True
    Public bspMarket As Boolean
    Public betDelay As Integer
    ''' <summary>Commission rate in percent, charged on a market's net winnings at settlement.</summary>
    Public baseRate As Double = 5
    Public numberOfWinners As Integer = 1
    Public version As Long = 1
    Public runners As New List(Of StandInRunner)
End Class

''' <summary>
''' A runner and the money other bettors offer on it: toBack holds what is available to back
''' (price to size), toLay what is available to lay, traded the volume matched at each price.
''' </summary>
Public Class StandInRunner
    Public selectionId As Long
    Public runnerName As String
    Public handicap As Double
    ''' <summary>ACTIVE, REMOVED, WINNER or LOSER.</summary>
    Public status As String = "ACTIVE"
    Public toBack As New SortedDictionary(Of Double, Double)
    Public toLay As New SortedDictionary(Of Double, Double)
    Public traded As New SortedDictionary(Of Double, Double)
    Public lastPriceTraded As Double
    Public totalMatched As Double
End Class

''' <summary>
''' An order of the account. side is BACK or LAY; orderType LIMIT, LIMIT_ON_CLOSE or
''' MARKET_ON_CLOSE (the last two wait for the starting price and match nothing here).
''' </summary>
Public Class StandInOrder
    Public betId As Long
    Public marketId As String
    Public selectionId As Long
    Public handicap As Double
    Public side As String
    Public orderType As String
    Public persistenceType As String
    Public price As Double
    Public size As Double
    Public bspLiability As Double
    Public sizeMatched As Double
    ''' <summary>Sum of price times size of the matched parts, for the average matched price.</summary>
    Public matchedValue As Double
    Public sizeCancelled As Double
    Public sizeLapsed As Double
    Public placedDate As Date
    Public matchedDate As Date
    Public customerOrderRef As String
    Public customerStrategyRef As String
    Public settled As Boolean
    Public profit As Double
    Public settledDate As Date

    Public ReadOnly Property sizeRemaining As Double
        Get
            If orderType <> "LIMIT" Then Return 0
            Return Math.Round(size - sizeMatched - sizeCancelled - sizeLapsed, 2)
        End Get
    End Property

    Public ReadOnly Property averagePriceMatched As Double
        Get
            If sizeMatched = 0 Then Return 0
            Return Math.Round(matchedValue / sizeMatched, 2)
        End Get
    End Property

    ''' <summary>
    ''' What the order can lose while unmatched: the stake of a back, the stake times (price - 1)
    ''' of a lay, the liability of a starting-price order.
    ''' </summary>
    Public ReadOnly Property unmatchedLiability As Double
        Get
            If orderType <> "LIMIT" Then Return If(settled, 0, bspLiability)
            If side = "BACK" Then Return sizeRemaining
            Return sizeRemaining * (price - 1)
        End Get
    End Property

    ''' <summary>
    ''' The matched part's profit (negative: loss) if selection winnerId wins.
    ''' </summary>
    Public Function ifWin(ByVal winnerId As Long) As Double
        Dim backProfit As Double = If(selectionId = winnerId, matchedValue - sizeMatched, -sizeMatched)
        Return If(side = "BACK", backProfit, -backProfit)
    End Function
End Class

''' <summary>
''' The score of a tennis match as the scores service gives it: each player's sets, games and
''' points in the current game. updateSequence grows with each change.
''' </summary>
Public Class StandInScore
    Public eventId As Integer
    Public homeName, awayName As String
    Public homeSets, awaySets, homeGames, awayGames, homePoints, awayPoints As String
    Public updateSequence As Long
End Class
