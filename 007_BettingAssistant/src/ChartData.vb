''' <summary>
''' Price history of one selection for the chart: the recorded price points as items, and the
''' candles built from them.
''' </summary>
Public Class ChartArrayList
    Inherits ArrayList
    Public candles As New ArrayList
End Class

''' <summary>
''' Last price drawn for one overview line, and whether that line is shown.
''' </summary>
Public Structure overViewPricePointsStruc
    Public show As Boolean
    Public lastPriceDisplayed As Decimal
End Structure
