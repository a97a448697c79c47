Partial Public Class PricesStream

    ''' <summary>
    ''' The connection to the exchange's stream service that fills the market cache.
    ''' </summary>
    Private WithEvents connection As New ExchangeStreamConnection("Price stream")
    ''' <summary>
    ''' The markets wanted from the stream ("1." ids), and those of the subscription last sent with
    ''' the depth it asked for.
    ''' </summary>
    Private ReadOnly wantedMarkets As New List(Of String)
    Private subscribedMarkets As String = ""
    Private subscribedFullDepth As Boolean
    Private subscribedConflateMs As Integer

    ''' <summary>
    ''' Connects to the stream service when the prices stream setting is on, and disconnects when
    ''' it is off.
    ''' </summary>
    Public Sub start()
        If My.Settings.streamPrices Then
            connection.start()
            resubscribe()
        Else
            connection.stop()
        End If
    End Sub

    Public Sub [stop]()
        connection.stop()
    End Sub

    ''' <summary>
    ''' Adds a market to the subscription; nothing when it is in already.
    ''' </summary>
    Private Sub addMarket(ByVal marketId As String)
        SyncLock wantedMarkets
            If wantedMarkets.Contains("1." & marketId) Then Exit Sub
            wantedMarkets.Add("1." & marketId)
        End SyncLock
        resubscribe()
    End Sub

    ''' <summary>
    ''' Makes the subscription's markets those of the open live tabs and of their coupon tabs.
    ''' </summary>
    Private Sub subscribeTabMarkets()
        If IsNothing(MainForm) Then Exit Sub
        Dim ids As New List(Of String)
        For Each page As Object In MainForm.TabControl1.TabPages
            Dim tb As betfairTabPage = TryCast(page, betfairTabPage)
            If IsNothing(tb) OrElse tb.historicMarket Then Continue For
            If tb.currentMarketId <> "" Then ids.Add("1." & tb.currentMarketId)
            If IsNothing(tb.TabControl2) Then Continue For
            For Each coupon As Object In tb.TabControl2.TabPages
                Dim ct As betfairTabPage = TryCast(coupon, betfairTabPage)
                If Not IsNothing(ct) AndAlso ct.currentMarketId <> "" AndAlso Not ids.Contains("1." & ct.currentMarketId) Then ids.Add("1." & ct.currentMarketId)
            Next
        Next
        SyncLock wantedMarkets
            wantedMarkets.Clear()
            wantedMarkets.AddRange(ids)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Sends the market subscription again when its markets, its depth or the conflation setting
    ''' changed: the full offers of each market when fullDepthRequired, else the best three levels.
    ''' </summary>
    Private Sub resubscribe()
        SyncLock wantedMarkets
            Dim ids As String() = wantedMarkets.ToArray
            Dim key As String = String.Join(",", ids)
            If key = subscribedMarkets And fullDepthRequired = subscribedFullDepth And My.Settings.conflateStreamMs = subscribedConflateMs Then Exit Sub
            subscribedMarkets = key
            subscribedFullDepth = fullDepthRequired
            subscribedConflateMs = My.Settings.conflateStreamMs
            If ids.Length = 0 Then Exit Sub
            Dim fields As New ArrayList From {"EX_MARKET_DEF", "EX_TRADED", "EX_TRADED_VOL", "EX_LTP", "SP_TRADED", "SP_PROJECTED"}
            fields.Add(If(fullDepthRequired, "EX_ALL_OFFERS", "EX_BEST_OFFERS_DISP"))
            connection.subscribe(New Hashtable From {
                {"op", "marketSubscription"}, {"heartbeatMs", ExchangeStreamConnection.heartbeatMs}, {"conflateMs", subscribedConflateMs},
                {"marketFilter", New Hashtable From {{"marketIds", ids}}},
                {"marketDataFilter", New Hashtable From {{"fields", fields}, {"ladderLevels", 3}}}})
        End SyncLock
    End Sub

    Private Sub connection_connectedChanged(ByVal connected As Boolean) Handles connection.connectedChanged
        pricesStreamConnected = connected
        refreshStatusBar()
    End Sub

    ''' <summary>
    ''' Redraws the status bar, whose PS and OS panels show the streams' state.
    ''' </summary>
    Friend Shared Sub refreshStatusBar()
        Try
            If Not IsNothing(MainForm) AndAlso MainForm.IsHandleCreated Then MainForm.BeginInvoke(Sub() MainForm.statBar.Refresh())
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Applies a market change message to the cache: an image (img) replaces the market, else the
    ''' changes are merged. Offers come as [price, size] (full depth: atb, atl) or as
    ''' [level, price, size] (best levels: bdatb, bdatl); a size of 0 removes the offer.
    ''' </summary>
    Private Sub connection_changeReceived(ByVal message As Hashtable) Handles connection.changeReceived
        If CStr(message("op")) <> "mcm" OrElse IsNothing(message("mc")) Then Exit Sub
        For Each mc As Hashtable In message("mc")
            Dim id As String = Mid(CStr(mc("id")), 3)
            Dim market As Hashtable
            SyncLock marketsSync
                market = markets(id)
            End SyncLock
            If IsNothing(market) Or mc("img") = True Then market = New Hashtable From {{"runners", New Hashtable}}
            market = market.Clone
            Dim runners As Hashtable = CType(market("runners"), Hashtable).Clone
            market("runners") = runners
            If Not IsNothing(mc("marketDefinition")) Then
                market("marketDefinition") = mc("marketDefinition")
                For Each def As Hashtable In mc("marketDefinition")("runners")
                    Dim r As Hashtable = runnerOf(runners, def("id"), def("hc"))
                    If Not IsNothing(def("bsp")) Then r("bsp") = def("bsp")
                Next
            End If
            If IsNothing(market("marketDefinition")) Then Continue For
            If Not IsNothing(mc("rc")) Then
                For Each rc As Hashtable In mc("rc")
                    Dim r As Hashtable = runnerOf(runners, rc("id"), rc("hc"))
                    For Each f As String In {"ltp", "tv", "spn", "spf"}
                        If Not IsNothing(rc(f)) Then r(f) = rc(f)
                    Next
                    For Each f As String In {"atb", "atl", "bdatb", "bdatl", "trd", "spb", "spl"}
                        If Not IsNothing(rc(f)) Then mergeOffers(r, f, rc(f))
                    Next
                    r("toBack") = ladder(r, "atb", "bdatb", True)
                    r("toLay") = ladder(r, "atl", "bdatl", False)
                    r("traded") = ladder(r, "trd", "", False)
                Next
            End If
            marketUpdated(CInt(id), market)
        Next
    End Sub

    ''' <summary>
    ''' The cache entry of a runner (a copy, so that readers of the old market are not disturbed),
    ''' made empty when there is none.
    ''' </summary>
    Private Shared Function runnerOf(ByVal runners As Hashtable, ByVal selectionId As Object, ByVal hc As Object) As Hashtable
        Dim key As String = selectionId.ToString & "_" & If(IsNothing(hc), "0", hc.ToString)
        Dim r As Hashtable = runners(key)
        If IsNothing(r) Then
            r = New Hashtable From {{"tv", 0.0}, {"ltp", 0.0}, {"toBack", New ArrayList}, {"toLay", New ArrayList}, {"traded", New ArrayList},
                                    {"spb", New Hashtable}, {"spl", New Hashtable}}
        Else
            r = r.Clone
            For Each f As String In {"atb", "atl", "bdatb", "bdatl", "trd", "spb", "spl"}
                If Not IsNothing(r(f)) Then r(f) = CType(r(f), Hashtable).Clone
            Next
        End If
        runners(key) = r
        Return r
    End Function

    ''' <summary>
    ''' Merges offers into the runner's table of field f, keyed by price, or by level for the
    ''' best-level fields; each value is the [price, size] offer.
    ''' </summary>
    Private Shared Sub mergeOffers(ByVal r As Hashtable, ByVal f As String, ByVal changes As ArrayList)
        If IsNothing(r(f)) Then r(f) = New Hashtable
        Dim table As Hashtable = r(f)
        For Each change As ArrayList In changes
            Dim offer As New ArrayList From {change(change.Count - 2), change(change.Count - 1)}
            Dim key As Double = change(0)
            If getVal(offer(1)) = 0 Then
                table.Remove(key)
            Else
                table(key) = offer
            End If
        Next
    End Sub

    ''' <summary>
    ''' A runner's offers best first (highest price first for backs), from the full-depth table
    ''' when it holds any, else from the best-level table.
    ''' </summary>
    Private Shared Function ladder(ByVal r As Hashtable, ByVal fullField As String, ByVal levelField As String, ByVal descending As Boolean) As ArrayList
        Dim offers As New List(Of ArrayList)
        Dim table As Hashtable = r(fullField)
        If (IsNothing(table) OrElse table.Count = 0) And levelField <> "" Then
            table = r(levelField)
            If Not IsNothing(table) Then
                For Each level As Double In table.Keys.Cast(Of Double).OrderBy(Function(x) x)
                    offers.Add(table(level))
                Next
            End If
            Return New ArrayList(offers)
        End If
        If Not IsNothing(table) Then
            offers.AddRange(table.Values.Cast(Of ArrayList).OrderBy(Function(o) CDbl(o(0))))
            If descending Then offers.Reverse()
        End If
        Return New ArrayList(offers)
    End Function

End Class
