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
        Dim shown As DecompressedMarketPrices = Nothing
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
                        tb.marketStateRefreshed(decomp, currentMarketId = marketId)
                        currentMarketId = marketId
                        tb.lastMarketIdRefreshed = marketId
                        shown = decomp
                        If Not IsNothing(MainForm) AndAlso Not IsNothing(MainForm.server) Then MainForm.server.publishPrices(tb)
                    Else
                        logDiagnostic(tb, "Prices refresh of market " & marketId & " failed: " & apiMsg)
                    End If
                End If
            Catch ex As Exception
                logDiagnostic(tb, "Prices refresh error" & vbCrLf & ex.ToString)
            End Try
        End SyncLock
        ' Shown outside the lock: the tab's thread may be waiting for the lock itself.
        If Not IsNothing(shown) Then
            Try
                If Not IsNothing(tb.refreshBetsObj) Then tb.refreshBetsObj.pricesRefreshed()
                showPrices(shown)
            Catch ex As Exception
                logDiagnostic(tb, "Prices display error" & vbCrLf & ex.ToString)
            End Try
        End If
        SyncLock waitEvents
            For Each ev As ManualResetEvent In waitEvents
                ev.Set()
            Next
        End SyncLock
    End Sub

    ''' <summary>
    ''' Joins the decoded prices to the tab's table (BetsData), on the tab's thread: each runner's
    ''' row, found by selection id and handicap, gets its best three back and lay prices as "odds"
    ''' &amp; vbLf &amp; "money available" ("" where there is no offer), its last price matched and
    ''' its total matched; gridLastTradedPrice and gridLastTradedIncrease follow the last price
    ''' matched and the book percentages the best prices; the runner chart's history records them.
    ''' The level profit columns are worked out again from them. Then the tab shows them.
    ''' </summary>
    Private Sub showPrices(ByVal decomp As DecompressedMarketPrices)
        If tb.closing Or tb.IsDisposed Then Return
        If tb.InvokeRequired Then
            tb.Invoke(New Action(Of DecompressedMarketPrices)(AddressOf showPrices), decomp)
            Return
        End If
        If IsNothing(tb.BetsData) Or decomp.marketId <> tb.currentMarketId Then Return
        Dim useXRunners As Boolean = My.Settings.crossMatching And tb.isCrossMatched
        Dim runners As Hashtable = If(useXRunners, decomp.runnerVTable, decomp.runnerTable)
        Dim n As Integer = tb.BetsData.Rows.Count
        If IsNothing(tb.gridLastTradedPrice) OrElse tb.gridLastTradedPrice.Length <> n Then
            ReDim Preserve tb.gridLastTradedPrice(Math.Max(n - 1, 0))
            ReDim Preserve tb.gridLastTradedIncrease(Math.Max(n - 1, 0))
        End If
        Dim backBook As Decimal = 0
        Dim layBook As Decimal = 0
        Dim marketMatched As Decimal = 0
        For r As Integer = 0 To n - 1
            Dim row As DataRow = tb.BetsData.Rows(r)
            Dim sp As SelectionPrices = runners(row("SelectionId").ToString & "_" & getVal(row("SubMarket").ToString))
            If IsNothing(sp) Then Continue For
            For i As Integer = 0 To 2
                row("Back Odds " & (i + 1)) = priceCell(sp.backOdds(i), sp.backAmounts(i))
                row("Lay Odds " & (i + 1)) = priceCell(sp.layOdds(i), sp.layAmounts(i))
            Next
            If sp.backOdds(0) <> 0 Then backBook += 100 / sp.backOdds(0)
            If sp.layOdds(0) <> 0 Then layBook += 100 / sp.layOdds(0)
            If useXRunners Then row("virtualBet") = sp.virtualBet
            If sp.lastPriceMatched <> 0 And sp.lastPriceMatched <> tb.gridLastTradedPrice(r) Then
                tb.gridLastTradedIncrease(r) = sp.lastPriceMatched > tb.gridLastTradedPrice(r)
                tb.gridLastTradedPrice(r) = sp.lastPriceMatched
            End If
            row("lastMatched") = sp.lastPriceMatched.ToString
            row("totalMatched") = sp.totalMatched.ToString
            tb.recordChartPrice(r, sp)
            marketMatched += sp.totalMatched
        Next
        tb.backBookPerc = backBook
        tb.layBookPerc = layBook
        tb.calcGreenUp()
        tb.pricesShown(marketMatched)
    End Sub

    Private Shared Function priceCell(ByVal odds As Decimal, ByVal amount As Decimal) As String
        If odds = 0 Then Return ""
        Return CStr(odds) & vbLf & CStr(amount)
    End Function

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
