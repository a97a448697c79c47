' Declares callback signatures for COM clients as a dispatch-only interface, so its members are
' bound late by name.
Imports System.Runtime.InteropServices

<InterfaceType(ComInterfaceType.InterfaceIsIDispatch)>
Public Interface baEventsAPI

    ''' <summary>
    ''' Collections arrive as Object with a separate count, so receivers cast the Object and use the
    ''' count alongside it.
    ''' </summary>
    Sub pricesUpdated(ByRef prices As Object, pricesCount As Integer, tabIndex As Integer, marketId As Integer, marketName As String, port As String)
    Sub betPlaced(bet As Bet)
    Sub betsUpdated(ByRef bets As Object, betsCount As Integer, tabIndex As Integer, marketId As Integer, marketName As String, port As String)
    Sub getMarketDepthComplete(marketDepth As Object, resultCode As String)
    Sub getAllTradedVolumeComplete(tradedVolume As Object, resultCode As String)
    Sub getBetStatusComplete(bets As Object)
    Sub marketSettled(ByRef bets As Object)

    Sub betsCancelled(ByRef bets As Object, tabIndex As Integer)

End Interface
