Partial Public Class PricesStream

    ''' <summary>
    ''' Raised after a streamed market's prices changed.
    ''' </summary>
    Public Shared Event pricesUpdated(ByVal marketId As Integer)

    ''' <summary>
    ''' Set while a client of the automation interface is connected.
    ''' </summary>
    Public comInterfaceConnected As Boolean

    ''' <summary>
    ''' Whether the open windows need the full depth of the streamed markets rather than their
    ''' best offers; checkResubRequired keeps it up to date.
    ''' </summary>
    Public fullDepthRequired As Boolean

    ''' <summary>
    ''' The streamed markets by id, each in the form getPricesStringForHistoric reads: the
    ''' "marketDefinition" and the "runners" keyed selectionId_hc, whose "toBack" and "toLay" hold
    ''' [price, size] offers best first and "spb" and "spl" the starting-price offers by price.
    ''' </summary>
    Private ReadOnly markets As New Hashtable
    Private ReadOnly marketsSync As New Object
    ''' <summary>
    ''' The selections seen settled, filled by getPricesStringForHistoric.
    ''' </summary>
    Private ReadOnly settledSelecIds As New Hashtable

    ''' <summary>
    ''' Stores a market of the stream and raises pricesUpdated.
    ''' </summary>
    Public Sub marketUpdated(ByVal marketId As Integer, ByVal market As Hashtable)
        SyncLock marketsSync
            markets(CStr(marketId)) = market
        End SyncLock
        RaiseEvent pricesUpdated(marketId)
    End Sub

    Private Function getMarket(ByVal marketId As String) As Hashtable
        SyncLock marketsSync
            Return markets(marketId)
        End SyncLock
    End Function

    ''' <summary>
    ''' The streamed price string of a market (see exchAPI.getPrices), or "" when the stream does
    ''' not hold the market, which is then added to the subscription. tradedVolStr gets the
    ''' market's traded volume string ("" when there is none).
    ''' </summary>
    Public Function getPricesString(ByVal marketId As String, ByRef tradedVolStr As String) As String
        tradedVolStr = ""
        Dim market As Hashtable = getMarket(marketId)
        If IsNothing(market) Then
            If connection.isRunning Then addMarket(marketId)
            Return ""
        End If
        Dim inPlay As Boolean, suspended As Boolean
        SyncLock settledSelecIds
            Return getPricesStringForHistoric(market, marketId, tradedVolStr, settledSelecIds, inPlay, suspended)
        End SyncLock
    End Function

    ''' <summary>
    ''' How many units of currency one GBP (the currency of the stream's amounts) is worth. The
    ''' exchange's rates are read once; GBP, an unknown currency or rates that could not be read
    ''' give 1.
    ''' </summary>
    Public Function getExchangeRate(ByVal currency As String) As Double
        If IsNothing(currencies) Then currencies = exchAPI.getCurrencyRates()
        Return conversionRate(currency)
    End Function

    Private Function conversionRate(ByVal currency As String) As Double
        If currency = "GBP" Or IsNothing(currencies) Then Return 1
        If currencies.ContainsKey(currency) Then Return currencies(currency)
        Return 1
    End Function

    ''' <summary>
    ''' The full depth of a streamed market, "" when the stream does not hold it:
    ''' "marketId~betDelay~" then per active runner
    ''' ":selectionId~index~matched~lastPrice~handicap~reductionFactor~sortPriority~~farSP~nearSP~bsp|"
    ''' and "odds~backAmount~layAmount~bspBackAmount~bspLayAmount~" per price, prices ascending.
    ''' Amounts are in the session currency.
    ''' </summary>
    Public Function getMarketDepthString(ByVal marketId As String) As String
        Dim market As Hashtable = getMarket(marketId)
        If IsNothing(market) Then Return ""
        Dim rate As Double = conversionRate(sessionCurrency)
        Dim sb As New System.Text.StringBuilder
        Try
            Dim def As Hashtable = market("marketDefinition")
            Dim runners As Hashtable = market("runners")
            sb.Append(marketId).Append("~").Append(def("betDelay")).Append("~")
            Dim index As Integer = -1
            For Each runnerE As Hashtable In def("runners")
                index += 1
                Dim hc As String = If(IsNothing(runnerE("hc")), "0", runnerE("hc").ToString)
                Dim runnerEx As Hashtable = runners(runnerE("id").ToString & "_" & hc)
                If runnerE("status").ToString <> "ACTIVE" Or IsNothing(runnerEx) Then Continue For
                sb.Append(":").Append(runnerE("id")).Append("~").Append(index).Append("~").Append(getVal(runnerEx("tv")) * rate).Append("~").Append(runnerEx("ltp")).Append("~").Append(hc).Append("~").Append(runnerE("adjustmentFactor")).Append("~").Append(runnerE("sortPriority")).Append("~~").Append(runnerEx("spf")).Append("~").Append(runnerEx("spn")).Append("~").Append(runnerEx("bsp")).Append("|")
                For Each a As AvailabilityInfo In runnerDepth(runnerEx, rate)
                    sb.Append(a.odds).Append("~").Append(a.totalAvailableBackAmount).Append("~").Append(a.totalAvailableLayAmount).Append("~").Append(a.totalBspBackAmount).Append("~").Append(a.totalBspLayAmount).Append("~")
                Next
            Next
        Catch ex As Exception
            logDiagnostic(Nothing, ex.ToString, Nothing)
        End Try
        Return sb.ToString
    End Function

    ''' <summary>
    ''' The depth of one selection of a streamed (or replayed) market, keyed by the selection id
    ''' as the charts read it; empty when the stream does not hold the selection.
    ''' </summary>
    Public Function getHistoricMarketDepths(ByVal marketId As Integer, ByVal selectionId As Integer) As Hashtable
        Dim depths As New Hashtable
        Dim market As Hashtable = getMarket(CStr(marketId))
        If IsNothing(market) Then Return depths
        Dim rate As Double = conversionRate(sessionCurrency)
        For Each de As DictionaryEntry In CType(market("runners"), Hashtable)
            If CStr(de.Key).StartsWith(selectionId.ToString & "_") Then
                Dim md As New myMarketDepth
                md.selecId = selectionId.ToString
                md.marketDepth = runnerDepth(de.Value, rate)
                depths(md.selecId) = md
                Exit For
            End If
        Next
        Return depths
    End Function

    ''' <summary>
    ''' What a runner has on offer at each price, prices ascending: back and lay offers and the
    ''' starting-price back and lay offers, amounts multiplied by rate and rounded to 2 places.
    ''' Prices of 0 are left out.
    ''' </summary>
    Private Shared Function runnerDepth(ByVal runnerEx As Hashtable, ByVal rate As Double) As AvailabilityInfo()
        Dim levels As New SortedDictionary(Of Double, AvailabilityInfo)
        Dim sides() As String = {"toBack", "toLay", "spb", "spl"}
        For side As Integer = 0 To 3
            Dim offers As IEnumerable = runnerEx(sides(side))
            If IsNothing(offers) Then Continue For
            For Each o As Object In offers
                Dim offer As IList = If(TypeOf o Is DictionaryEntry, CType(o, DictionaryEntry).Value, o)
                Dim price As Double = getVal(offer(0))
                If price = 0 Then Continue For
                If Not levels.ContainsKey(price) Then
                    levels(price) = New AvailabilityInfo
                    levels(price).odds = price
                End If
                Dim amount As Double = Math.Round(getVal(offer(1)) * rate, 2)
                Select Case side
                    Case 0 : levels(price).totalAvailableBackAmount = amount
                    Case 1 : levels(price).totalAvailableLayAmount = amount
                    Case 2 : levels(price).totalBspBackAmount = amount
                    Case 3 : levels(price).totalBspLayAmount = amount
                End Select
            Next
        Next
        Return levels.Values.ToArray
    End Function

    ''' <summary>
    ''' Works out whether the open windows need the full depth of the streamed markets: a ladder
    ''' popup or a chart open on a live (not replayed) tab does. A change is kept in
    ''' fullDepthRequired and logged. The subscription is then made again for that depth and the
    ''' markets of the open tabs.
    ''' </summary>
    Public Sub checkResubRequired()
        Dim needed As Boolean = False
        For Each page As Object In MainForm.TabControl1.TabPages
            Dim tb As betfairTabPage = TryCast(page, betfairTabPage)
            If IsNothing(tb) OrElse tb.historicMarket Then Continue For
            If tb.ladderPopUpInstances > 0 Or (Not IsNothing(tb.popUpCharts) AndAlso tb.popUpCharts.Count > 0) Then needed = True
        Next
        If needed <> fullDepthRequired Then
            fullDepthRequired = needed
            logDiagnostic(Nothing, "Price stream: resubscription required, full depth " & needed.ToString, Nothing)
        End If
        subscribeTabMarkets()
        resubscribe()
    End Sub

End Class
