''' <summary>
''' Holds one recorded price sample as public fields: its time, a selection id and eight Decimal
''' figures, with no behaviour or validation.
''' </summary>
Public Class chartPrice
    Public recordedTime As DateTime
    Public price As Decimal
    Public matchedAmount As Decimal
    Public volume As Decimal
    Public wom As Decimal
    Public avgPriceShortTerm As Decimal
    Public avgPriceShortTermDev As Decimal
    Public avgPriceMediumTerm As Decimal
    Public avgPriceLongTerm As Decimal
    Public selectionId As Integer

End Class
