''' <summary>
''' Per-market profit and loss figures with cross-match and in-play flags.
''' </summary>
Public Class MarketPortfolioTotals

    Public market As Market
    Public crossMatched As Boolean
    Public lockedInPL As Decimal
    Public floatingPL As Decimal
    Public inPlay As Boolean
End Class
