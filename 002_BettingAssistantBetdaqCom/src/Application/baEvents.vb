' Declares the callbacks that a COM client receives from this component: price and bet updates,
' bet placement results, market depth and traded volume results, soccer score changes and bet
' status results. The interface is exposed through IDispatch, so late-bound clients bind to each
' callback by name.
Imports System, System.Collections.Generic
Imports System.Runtime.InteropServices

Namespace Application

    <InterfaceType(ComInterfaceType.InterfaceIsIDispatch)>
    Public Interface baEvents

        Sub pricesUpdated()

        Sub betPlaced(ByVal ref As String, selecId As Integer, avgPriceMatched As Double, sizeMatched As Double, resultCode As String, token As String)

        Sub betsUpdated(ByRef bets() As Object, betsCount As Integer, tabIndex As Integer, marketId As Integer, marketName As String, port As String)

        Sub getMarketDepthComplete(marketDepth As Object, resultCode As String)

        Sub getAllTradedVolumeComplete(tradedVolume As Object, resultCode As String)

        Sub soccerScoresUpdated(marketId As Integer, score As String, scorer As String, scorePeriod As Integer, scoreTime As Integer)

        Sub getBetStatusComplete(ByRef bets() As Object)

    End Interface
End Namespace
