Imports System.Threading

''' <summary>
''' Refreshes the prices of one betfairTabPage's market (the tab's refreshPricesObj). Each refresh
''' reads the market's prices, depths and traded volumes through its own exchAPI (which keeps the
''' depths and volumes it read), decodes them into the tab's marketPricesDecomp and then releases
''' every thread waiting for the next refresh.
''' </summary>
Public Class RefreshPrices
    Public exchAPI As New exchAPI
    ''' <summary>
    ''' Market of the prices last read; "" until the first refresh succeeds.
    ''' </summary>
    Public currentMarketId As String = ""

    Private ReadOnly tb As betfairTabPage
    Private ReadOnly refreshSync As New Object
    Private ReadOnly waitEvents As New List(Of ManualResetEvent)

    Public Sub New(ByVal tb_ As betfairTabPage)
        tb = tb_
    End Sub

    ''' <summary>
    ''' Refreshes the prices of the tab's current market now and returns when the refresh is
    ''' done. Concurrent requests run one after the other.
    ''' </summary>
    Public Sub requestRefreshWait()
        SyncLock refreshSync
            Dim marketId As String = tb.currentMarketId
            Dim apiMsg As String = ""
            Try
                If marketId <> "" Then
                    Dim prices As String = exchAPI.getPrices(marketId, tb.ausMarket, True, True, tb, My.Settings.pricesTimeout, apiMsg, 3, False, tb.historicMarket, Date.MinValue)
                    If apiMsg = "OK" Then
                        Dim decomp As New DecompressedMarketPrices
                        decomp.decompressMarketPrices(prices, tb, tb.asianMarket)
                        tb.marketPricesDecomp = decomp
                        currentMarketId = marketId
                        If Not IsNothing(MainForm) AndAlso Not IsNothing(MainForm.server) Then MainForm.server.publishPrices(tb)
                    Else
                        logDiagnostic(tb, "Prices refresh of market " & marketId & " failed: " & apiMsg)
                    End If
                End If
            Catch ex As Exception
                logDiagnostic(tb, "Prices refresh error" & vbCrLf & ex.ToString)
            End Try
        End SyncLock
        SyncLock waitEvents
            For Each ev As ManualResetEvent In waitEvents
                ev.Set()
            Next
        End SyncLock
    End Sub

    ''' <summary>
    ''' Returns an unset event that the end of the next refresh sets. The caller hands it back to
    ''' removePriceRefreshWaitEvent when it has waited.
    ''' </summary>
    Public Function getPriceRefreshWaitEvent() As ManualResetEvent
        Dim ev As New ManualResetEvent(False)
        SyncLock waitEvents
            waitEvents.Add(ev)
        End SyncLock
        Return ev
    End Function

    Public Sub removePriceRefreshWaitEvent(ByVal ev As ManualResetEvent)
        SyncLock waitEvents
            waitEvents.Remove(ev)
        End SyncLock
        ev.Close()
    End Sub
End Class
