Partial Public Class PricesStream

    ''' <summary>
    ''' Raised after a streamed market's prices changed.
    ''' </summary>
    Public Shared Event pricesUpdated(ByVal marketId As Integer)

End Class
