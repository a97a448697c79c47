''' <summary>
''' Contract for one depth row, giving a price with the back and lay amounts at it.
''' </summary>
Public Interface IMarketDepth
    Property backAmountAvailable As Double
    Property layAmountAvailable As Double
    Property price As Double
    Property totalBSPBackAmountAvailable As Double
    Property totalBSPLayAmountAvailable As Double
End Interface
