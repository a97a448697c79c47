''' <summary>
''' Contract for one selection's depth: summary prices and totals, plus the MarketDepth rows held in
''' prices.
''' </summary>
Public Interface IMarketDepthSelection
    Property actualSPPrice As Double
    Property farSPPrice As Double
    Property handicap As Double
    Property lastPriceMatched As Double
    Property nearSPPrice As Double
    Property prices As MarketDepth()
    Property reductionFactor As Double
    Property selectionName As String
    Property totalAmountMatched As Double
End Interface
