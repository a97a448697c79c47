''' <summary>
''' One candle of a selection's price chart: the prices matched between openTime and closeTime,
''' the indicator values (MACD, moving average, Bollinger bands) worked out at its close, and
''' region, the rectangle it was last drawn in.
''' </summary>
Public Class Candle
    Public openTime As Date
    Public closeTime As Date
    Public openPrice As Decimal
    Public closePrice As Decimal
    Public hiPrice As Decimal
    Public lowPrice As Decimal
    Public macdEMAFast As Decimal
    Public macdEMASlow As Decimal
    Public macdEMA As Decimal
    Public movingAverage As Decimal
    Public bollUpper As Decimal
    Public bollLower As Decimal
    Public region As Rectangle
End Class
