Public Class getMarketDepthParams
    Public marketId As Integer
    Public tabIndex As Integer
    Public historicMarket As Boolean
    ''' <summary>
    ''' Unset, this keeps the Date default of 1 January 0001, not Nothing.
    ''' </summary>
    Public historicTickTime As Date
    Public thisInstance As Integer
End Class

''' <summary>
''' The fields of getMarketDepthParams plus ausMarket, but a separate type with no shared base.
''' </summary>
Public Class getAllTradedVolumeParams
    Public marketId As Integer
    Public tabIndex As Integer
    Public historicMarket As Boolean
    Public historicTickTime As Date
    Public thisInstance As Integer
    Public ausMarket As Boolean
End Class
