''' <summary>
''' Contract for one selection's price snapshot. It flattens three back and three lay levels into
''' numbered odds and money properties, and adds status flags, delay and matched totals.
''' </summary>
Public Interface IPrice
    Property averagePriceMatched As Double
    Property backMoney1 As Double
    Property backMoney2 As Double
    Property backMoney3 As Double
    Property backOdds1 As Double
    Property backOdds2 As Double
    Property backOdds3 As Double
    Property closed As Boolean
    Property inPlay As Boolean
    Property inPlayDelay As Integer
    Property lastMatched As Double
    Property layMoney1 As Double
    Property layMoney2 As Double
    Property layMoney3 As Double
    Property layOdds1 As Double
    Property layOdds2 As Double
    Property layOdds3 As Double
    Property liability As Double
    ''' <summary>
    ''' marketId is a String here but an Integer on IBet and TpdSelection, so matching records
    ''' across them needs a conversion.
    ''' </summary>
    Property marketId As String
    Property nonRunner As Boolean
    Property numberOfWinners As Integer
    Property reductionFactor As Double
    Property selection As String
    Property selectionId As Integer
    Property sp As Double
    Property suspended As Boolean
    Property timeOfWithdrawal As String
    Property totalMatched As Double
End Interface
