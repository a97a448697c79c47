''' <summary>
''' One withdrawn runner of a market, as DecompressedMarketPrices reads it from the non-runner
''' list ("selectionId,withdrawalTime,reductionFactor").
''' </summary>
<Serializable()>
Public Class nonRunnerStruc
    Public selecId As String
    Public withdrawalTime As String
    Public reductionFactor As Decimal
End Class

''' <summary>
''' The prices of one selection of a market: three levels a side, best first, with the money
''' available at each. virtualBet holds the tag of each of the six levels of the cross-matched
''' prices.
''' </summary>
<Serializable()>
Public Class SelectionPrices
    Public marketId As String
    Public selectionId As Integer
    Public totalMatched As Decimal
    Public lastPriceMatched As Decimal
    Public handicap As Decimal
    Public reductionFactor As Decimal
    Public sortPriority As Integer
    Public projectedSP As Decimal
    Public actualSP As Decimal
    Public backOdds As New ArrayList
    Public backAmounts As New ArrayList
    Public layOdds As New ArrayList
    Public layAmounts As New ArrayList
    Public virtualBet As String
End Class

''' <summary>
''' The best three prices a side of one runner, kept between price updates, and the traded volume
''' split into the part taken at the lay price (backers) and at the back price (layers).
''' </summary>
<Serializable()>
Public Class RunnerInfo
    Public bestBackPrices(2) As Decimal
    Public backAmounts(2) As Decimal
    Public bestLayPrices(2) As Decimal
    Public layAmounts(2) As Decimal
    Public lastPriceMatched As Decimal
    Public totalMatched As Decimal
    ''' <summary>
    ''' Volume traded at or above the best lay price, i.e. taken by backers.
    ''' </summary>
    Public backVolume As Decimal
    ''' <summary>
    ''' Volume traded at or below the best back price, i.e. taken by layers.
    ''' </summary>
    Public layVolume As Decimal
    Private prevTotalMatched As Decimal

    ''' <summary>
    ''' Adds the volume traded since the last call to the side its last price was matched on. The
    ''' first call only records the total. Volume matched between the best prices counts to
    ''' neither side.
    ''' </summary>
    Public Sub analyseTradedVolume()
        Dim traded As Decimal = totalMatched - prevTotalMatched
        If prevTotalMatched > 0 And traded > 0 Then
            If bestLayPrices(0) > 0 And lastPriceMatched >= bestLayPrices(0) Then
                backVolume += traded
            ElseIf bestBackPrices(0) > 0 And lastPriceMatched <= bestBackPrices(0) Then
                layVolume += traded
            End If
        End If
        prevTotalMatched = totalMatched
    End Sub
End Class

''' <summary>
''' Orders the offers of a price-stream ladder, each an ArrayList of (price, size), by price from
''' lowest to highest.
''' </summary>
Public Class streamOfferComparer
    Implements IComparer

    Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
        Return getVal(CType(x, IList)(0)).CompareTo(getVal(CType(y, IList)(0)))
    End Function
End Class
