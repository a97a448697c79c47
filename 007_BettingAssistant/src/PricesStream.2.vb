Partial Public Class PricesStream

    ''' <summary>
    ''' Raised after a streamed market's prices changed.
    ''' </summary>
    Public Shared Event pricesUpdated(ByVal marketId As Integer)

End Class

''' <summary>
''' Orders the stream's offers (ArrayList of price, amount) by price, lowest first.
''' </summary>
Public Class streamOfferComparer
    Implements IComparer

    Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
        Return Decimal.Compare(getVal(x(0)), getVal(y(0)))
    End Function

End Class
