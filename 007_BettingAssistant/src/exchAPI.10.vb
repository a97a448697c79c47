Imports System.Globalization
Imports System.Net
Imports System.Net.Http
Imports System.Text
Imports System.Threading

''' <summary>
''' The exchange layer's entry points, its HTTP layer and its shared state: the REST JSON API of
''' the exchange (betting and account operations) reached through apiURL, apiRPCURL and
''' accountURL, and the dispatch to the second exchange's SOAP services by whichProxy.
''' </summary>
Partial Public Class exchAPI

#Region "Addresses, session and shared state"

    ''' <summary>
    ''' Which exchange the calls go to. Betfair uses the REST API, the other two the SOAP services.
    ''' </summary>
    Public Enum Proxies
        betfair = 1
        betdaq = 2
        matchbet = 3
    End Enum

    Public Shared whichProxy As Proxies = Proxies.betfair
    ''' <summary>
    ''' The exchange of this session, one of the MarketData exchange ids; it selects which order
    ''' list the bets timer polls.
    ''' </summary>
    Public Shared thisExchangeId As Integer = MarketData.exchangeIdBetfair

    ''' <summary>
    ''' Base of the account operations (getAccountFunds/, getVendorClientId/), set with apiURL.
    ''' </summary>
    Public Shared accountURL As String
    ''' <summary>
    ''' The direct sign-in's address at the exchange chosen on the sign-in form, set with apiURL.
    ''' </summary>
    Public Shared loginURL As String
    ''' <summary>
    ''' The application key the exchange issued to the program, sent as X-Application with every
    ''' request; the session token goes as X-Authentication.
    ''' </summary>
    Public Shared appKey As String = ""

    ''' <summary>
    ''' Price stream of the exchange; it also replays the prices of historic markets.
    ''' </summary>
    Public Shared bfStream As PricesStream

    ''' <summary>
    ''' Counts of the order-list polls of the second exchange, and of the failed ones.
    ''' </summary>
    Public Shared betsRequestCount As Integer
    Public Shared failedBetsRequestCount As Integer

    Public Shared Event matchbetOrdersUpdated As matchbetOrdersUpdatedEventHandler

    ''' <summary>
    ''' The markets of the market tree by id (MarketPath values), the replies of the start-time
    ''' requests of getStartTimesByMarketTest and the event set when a new round of them starts.
    ''' </summary>
    Public Shared allMarketPaths As Hashtable
    Public Shared getStartTimesByMarketTokens As ArrayList
    Public Shared getStartTimesByMarketTokensReset As ManualResetEvent

    ''' <summary>
    ''' Bets accepted by the second exchange, keyed by their order handle, with the pending id of the
    ''' placement they came from.
    ''' </summary>
    Public Shared pendingOrderBetRefs As Hashtable
    Private Shared pendingOrderSeq As Long
    Private Shared matchbetOrdersSeqNr As Long

    ''' <summary>
    ''' Full depth of the last market priced with full depth (or more than three levels), in the
    ''' compressed form "marketId~betDelay~:selectionId~...|odds~back~lay~bspBack~bspLay~...".
    ''' </summary>
    Public marketDepthString As String = ""
    Public lastMarketDepthMarketId As Long
    ''' <summary>
    ''' Traded volumes of the current market as the prices brought them in, one entry a change.
    ''' </summary>
    Public tradedVolumeHistory As List(Of TradedVolumesWithTime)
    ''' <summary>
    ''' The depth of each selection of the market of marketDepthString (myMarketDepth by
    ''' selection id), read from it whenever it is set.
    ''' </summary>
    Public marketDepths As Hashtable
    ''' <summary>
    ''' Traded volumes and depths of the place market shown beside a tab's win market, in the
    ''' form of tradedVolumes and marketDepths.
    ''' </summary>
    Public tradedVolumesPlace As Hashtable
    Public marketDepthsPlace As Hashtable

    Shared Sub New()
        selecSeqLock = New Object
        selectionResetCounts = New Hashtable
        withDrawalSeqNumbers = New Hashtable
        betsRefreshSync = New Object
        betdaqOrders = New Hashtable
        matchbetOrders = New Hashtable
        activeMarketIds = ArrayList.Synchronized(New ArrayList)
        pendingOrderBetRefs = Hashtable.Synchronized(New Hashtable)
        allMarketPaths = Hashtable.Synchronized(New Hashtable)
        getStartTimesByMarketTokens = New ArrayList
        getStartTimesByMarketTokensReset = New ManualResetEvent(False)
        betsResponseTimes = New ResponseTimesData
        pricesResponseTimes = New ResponseTimesData
        exchSessionToken = ""
        apiURL = My.Settings.apiURLInternational
        apiRPCURL = My.Settings.apiRPCURLInternational
        accountURL = My.Settings.accountURLInternational
        loginURL = My.Settings.loginURLInternational
    End Sub

    Public Sub New()
        stopWatch = New Stopwatch
        tradedVolumes = Hashtable.Synchronized(New Hashtable)
        averagePrices = Hashtable.Synchronized(New Hashtable)
        settledSelecIds = New Hashtable
        currentOrdersHistory = New ArrayList
        tradedVolumeHistory = New List(Of TradedVolumesWithTime)
    End Sub

    ''' <summary>
    ''' Points the REST addresses at the exchange the user signs in to: the New Zealand (Australian)
    ''' exchange when NZCustomer is set, otherwise the international one, and the direct sign-in at
    ''' the exchange chosen on the sign-in form (loginExchange). The addresses are the program's
    ''' application settings.
    ''' </summary>
    Public Shared Sub enableNewZealandAPI()
        If My.Settings.NZCustomer Then
            apiURL = My.Settings.apiURLNewZealand
            apiRPCURL = My.Settings.apiRPCURLNewZealand
            accountURL = My.Settings.accountURLNewZealand
        Else
            apiURL = My.Settings.apiURLInternational
            apiRPCURL = My.Settings.apiRPCURLInternational
            accountURL = My.Settings.accountURLInternational
        End If
        Select Case My.Settings.loginExchange
            Case "Romanian" : loginURL = My.Settings.loginURLRomanian
            Case "New Zealand" : loginURL = My.Settings.loginURLNewZealand
            Case Else : loginURL = My.Settings.loginURLInternational
        End Select
    End Sub

    ''' <summary>
    ''' The direct sign-in: the exchange's interactive login with the user name and password, at
    ''' loginURL. A good sign-in sets exchSessionToken and reads the account's currency; the
    ''' reply's text is kept in BetfairLoginForm.loginResponseText, and a refusal gives its error
    ''' in errorString.
    ''' </summary>
    Public Function login(ByVal userName As String, ByVal password As String) As LoginResp
        Dim resp As New LoginResp
        Dim url As String = loginURL
        Dim reply As String = postExchangeRequest(url, "username=" & Uri.EscapeDataString(If(userName, "")) & "&password=" & Uri.EscapeDataString(If(password, "")), 30000, False, False)
        BetfairLoginForm.loginResponseText = reply
        Dim result As Hashtable = TryCast(JSON.JSON.JsonDecode(reply), Hashtable)
        If IsNothing(result) Then
            resp.errorCode = LoginErrorEnum.API_ERROR
            resp.errorString = If(reply = "", "no reply from " & url, reply)
        ElseIf CStr(result("status")) <> "SUCCESS" OrElse CStr(result("token")) = "" Then
            resp.errorCode = LoginErrorEnum.API_ERROR
            resp.errorString = CStr(result("error"))
        Else
            exchSessionToken = CStr(result("token"))
            resp.errorCode = LoginErrorEnum.OK
            resp.currency = getAccountCurrency()
        End If
        Return resp
    End Function

    ''' <summary>
    ''' The account's currency (currencyCode of getAccountDetails/), or "" when it could not be
    ''' read.
    ''' </summary>
    Public Function getAccountCurrency() As String
        Dim details As Hashtable = TryCast(JSON.JSON.JsonDecode(doPostData(accountURL & "getAccountDetails/", "{}", 30000)), Hashtable)
        If IsNothing(details) OrElse IsNothing(details("currencyCode")) Then Return ""
        Return CStr(details("currencyCode"))
    End Function

#End Region

#Region "HTTP layer"

    Private Shared httpClientShared As HttpClient
    Private Shared ReadOnly httpClientSync As New Object

    ''' <summary>
    ''' One client serves every request; HTTP/2 is asked for when the user enabled it at sign-in.
    ''' Each request carries its own timeout.
    ''' </summary>
    Private Shared Function exchangeHttpClient() As HttpClient
        SyncLock httpClientSync
            If IsNothing(httpClientShared) Then
                ' WinHttpHandler needs Windows' winhttp.dll: elsewhere it is built but every request fails.
                If My.Settings.http2Enabled AndAlso Environment.OSVersion.Platform = PlatformID.Win32NT Then
                    httpClientShared = CreateHttpClientPreferH2()
                Else
                    httpClientShared = New HttpClient(New HttpClientHandler With {.AutomaticDecompression = DecompressionMethods.GZip Or DecompressionMethods.Deflate})
                End If
                httpClientShared.Timeout = System.Threading.Timeout.InfiniteTimeSpan
            End If
            Return httpClientShared
        End SyncLock
    End Function

    ''' <summary>
    ''' A request to the exchange with the application key and session token headers.
    ''' </summary>
    Private Shared Function newExchangeRequest(ByVal url As String, ByVal postData As String, ByVal jsonContent As Boolean) As HttpRequestMessage
        Dim req As New HttpRequestMessage(HttpMethod.Post, url)
        req.Headers.TryAddWithoutValidation("X-Application", appKey)
        req.Headers.TryAddWithoutValidation("X-Authentication", exchSessionToken)
        req.Headers.TryAddWithoutValidation("Accept", "application/json")
        If jsonContent Then
            req.Content = New StringContent(postData, Encoding.UTF8, "application/json")
        Else
            req.Content = New StringContent(postData, Encoding.UTF8, "application/x-www-form-urlencoded")
        End If
        Return req
    End Function

    ''' <summary>
    ''' Posts postData to url and returns the body of the reply, also for an error status (the
    ''' exchange describes its errors in the body). A timeout or a failed connection gives "",
    ''' which the callers read as a timeout. With asyncCall the request runs on its own thread,
    ''' "" is returned at once and callBack gets the reply with callBackToken, url and postData.
    ''' logExchange writes the request and the reply to the diagnostic log.
    ''' </summary>
    Friend Function doPostData(ByVal url As String, ByVal postData As String, ByVal timeout As Integer,
                                Optional ByVal jsonContent As Boolean = True, Optional ByVal asyncCall As Boolean = False,
                                Optional ByVal callBack As doPostDataCallBack = Nothing, Optional ByVal callBackToken As String = "",
                                Optional ByVal logExchange As Boolean = False) As String
        If asyncCall Then
            Dim t As New Thread(Sub()
                                    Dim reply As String = postExchangeRequest(url, postData, timeout, jsonContent, logExchange)
                                    If Not IsNothing(callBack) Then callBack(reply, callBackToken, url, postData)
                                End Sub)
            t.IsBackground = True
            t.Start()
            Return ""
        End If
        Return postExchangeRequest(url, postData, timeout, jsonContent, logExchange)
    End Function

    Private Shared Function postExchangeRequest(ByVal url As String, ByVal postData As String, ByVal timeout As Integer, ByVal jsonContent As Boolean, ByVal logExchange As Boolean) As String
        Try
            Using req As HttpRequestMessage = newExchangeRequest(url, postData, jsonContent)
                Using cts As New CancellationTokenSource(If(timeout > 0, timeout, System.Threading.Timeout.Infinite))
                    Using resp As HttpResponseMessage = exchangeHttpClient().SendAsync(req, cts.Token).GetAwaiter().GetResult()
                        Dim reply As String = resp.Content.ReadAsStringAsync().GetAwaiter().GetResult()
                        If logExchange Then
                            logDiagnostic(Nothing, String.Format("{0}{1}Request:{2}{3}Response:{4}", url, vbCrLf, postData, vbCrLf, reply), Nothing)
                        End If
                        Return reply
                    End Using
                End Using
            End Using
        Catch ex As Exception
            If verboseDiagnostic Or logExchange Then
                logDiagnostic(Nothing, url & " request failed: " & ex.Message, Nothing)
            End If
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Posts JSON data to a page of the exchange's web services (cash out) and returns the body of
    ''' the reply. The session goes both as header and as the ssoid cookie those services read.
    ''' Failures throw to the caller.
    ''' </summary>
    Private Async Function postPage(ByVal url As String, ByVal timeout As Integer, ByVal data As String) As Task(Of String)
        Using req As HttpRequestMessage = newExchangeRequest(url, data, True)
            req.Headers.TryAddWithoutValidation("Cookie", "ssoid=" & exchSessionToken)
            Using cts As New CancellationTokenSource(timeout)
                Using resp As HttpResponseMessage = Await exchangeHttpClient().SendAsync(req, cts.Token).ConfigureAwait(False)
                    Return Await resp.Content.ReadAsStringAsync().ConfigureAwait(False)
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' The exchange's market id of a bare id: "1." and the id.
    ''' </summary>
    Private Shared Function exchangeMarketId(ByVal marketId As String) As String
        If InStr(marketId, ".") <> 0 Then Return marketId
        Return "1." & marketId
    End Function

    ''' <summary>
    ''' A decoded JSON number, string or Nothing as Double; Nothing and "" give 0.
    ''' </summary>
    Private Shared Function jsonDouble(ByVal v As Object) As Double
        If IsNothing(v) Then Return 0
        If TypeOf v Is String Then
            If v = "" Then Return 0
            Return Double.Parse(CStr(v), CultureInfo.InvariantCulture)
        End If
        Return Convert.ToDouble(v, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' An ISO 8601 time of the exchange (UTC) as local time; Nothing gives Date.MinValue.
    ''' </summary>
    Private Shared Function jsonDate(ByVal v As Object) As Date
        If IsNothing(v) OrElse CStr(v) = "" Then Return Date.MinValue
        Return Date.Parse(CStr(v), CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal Or DateTimeStyles.AssumeUniversal).ToLocalTime
    End Function

    ''' <summary>
    ''' A number for a JSON body, always with "." as the decimal point.
    ''' </summary>
    Private Shared Function jsonNumber(ByVal v As Double) As String
        Return v.ToString(CultureInfo.InvariantCulture)
    End Function

#End Region

#Region "Markets"

    Public Function getMarket(ByVal marketId As String, ByVal ausMarket As Boolean, ByVal locale As String, ByVal timeout As Integer) As GetMarketResp
        Dim ids() As String = {marketId}
        Return getMarkets(ids, ausMarket, locale, timeout)(0)
    End Function

    ''' <summary>
    ''' One GetMarketResp per requested id, at the same index.
    ''' </summary>
    Public Function getMarkets(ByVal marketId() As String, ByVal ausMarket As Boolean, ByVal locale As String, ByVal timeout As Integer) As GetMarketResp()
        Select Case whichProxy
            Case Proxies.betdaq
                Return getMarketsBetdaq(marketId, ausMarket, locale, timeout)
            Case Proxies.matchbet
                Return getMarketsMatchbet(marketId, ausMarket, locale, timeout)
            Case Else
                Return getMarketsBetfair(marketId, ausMarket, locale, timeout)
        End Select
    End Function

    ''' <summary>
    ''' Reads the markets' catalogue (names, times, runners and their metadata) and their books
    ''' (status, winners, removed runners). Markets the exchange does not return keep market
    ''' Nothing; a reply that does not decode marks every slot API_ERROR.
    ''' </summary>
    Private Function getMarketsBetfair(ByVal marketId() As String, ByVal ausMarket As Boolean, ByVal locale As String, ByVal timeout As Integer) As GetMarketResp()
        Dim respRec(marketId.Length - 1) As GetMarketResp
        For i As Integer = 0 To marketId.Length - 1
            respRec(i) = New GetMarketResp
        Next
        If marketId.Length = 0 Then Return respRec
        Try
            Dim ids As New StringBuilder
            For i As Integer = 0 To marketId.Length - 1
                If i > 0 Then ids.Append(",")
                ids.Append("""").Append(exchangeMarketId(marketId(i))).Append("""")
            Next
            If String.IsNullOrEmpty(locale) Then locale = "en"
            Dim catalogueReq As String = "{""filter"":{""marketIds"":[" & ids.ToString & "]},""marketProjection"":[""EVENT"",""EVENT_TYPE"",""COMPETITION"",""MARKET_DESCRIPTION"",""RUNNER_DESCRIPTION"",""RUNNER_METADATA"",""MARKET_START_TIME""],""maxResults"":""1000"",""locale"":""" & locale & """}"
            Dim catalogue As ArrayList = TryCast(JSON.JSON.JsonDecode(doPostData(apiURL & "listMarketCatalogue/", catalogueReq, timeout)), ArrayList)
            Dim bookReq As String = "{""marketIds"":[" & ids.ToString & "]}"
            Dim books As ArrayList = TryCast(JSON.JSON.JsonDecode(doPostData(apiURL & "listMarketBook/", bookReq, timeout)), ArrayList)
            If IsNothing(catalogue) Then
                For i As Integer = 0 To respRec.Length - 1
                    respRec(i).errorCode = GetMarketErrorEnum.API_ERROR
                Next
                Return respRec
            End If
            Dim bookById As New Hashtable
            If Not IsNothing(books) Then
                For Each book As Hashtable In books
                    bookById(book("marketId")) = book
                Next
            End If
            For Each cat As Hashtable In catalogue
                Dim pos As Integer = Array.IndexOf(marketId, Mid(cat("marketId"), 3))
                If pos < 0 Then pos = Array.IndexOf(marketId, CStr(cat("marketId")))
                If pos >= 0 Then
                    respRec(pos).market = marketFromCatalogue(cat, bookById(cat("marketId")))
                    respRec(pos).errorCode = GetMarketErrorEnum.OK
                End If
            Next
        Catch ex As Exception
            logDiagnostic(Nothing, "getMarkets error: " & ex.ToString, Nothing)
            For i As Integer = 0 To respRec.Length - 1
                If IsNothing(respRec(i).market) Then respRec(i).errorCode = GetMarketErrorEnum.API_ERROR
            Next
        End Try
        Return respRec
    End Function

    Private Shared Function marketFromCatalogue(ByVal cat As Hashtable, ByVal book As Hashtable) As Market
        Dim m As New Market
        Dim desc As Hashtable = cat("description")
        Dim evt As Hashtable = cat("event")
        Dim evtType As Hashtable = cat("eventType")
        m.completeMarketId = cat("marketId")
        m.marketId = CInt(Mid(cat("marketId"), 3))
        m.name = cat("marketName")
        m.marketTime = jsonDate(cat("marketStartTime"))
        m.marketDisplayTime = m.marketTime
        m.marketType = MarketTypeEnum.O
        If Not IsNothing(evtType) Then
            m.eventType = evtType("name")
            m.eventTypeId = CInt(jsonDouble(evtType("id")))
        End If
        If Not IsNothing(evt) Then
            m.parentEventId = CInt(jsonDouble(evt("id")))
            m.countryISO3 = If(evt("countryCode"), "")
            m.menuPath = "\" & m.eventType & "\" & evt("name")
        End If
        If Not IsNothing(desc) Then
            m.bspMarket = desc("bspMarket")
            m.turnInPlay = desc("turnInPlayEnabled")
            m.discountAllowed = desc("discountAllowed")
            m.marketBaseRate = jsonDouble(desc("marketBaseRate"))
            m.marketDescription = If(desc("rules"), "")
            m.marketDescriptionHasDate = desc("rulesHasDate")
            If Not IsNothing(desc("lineRangeInfo")) Then
                m.interval = jsonDouble(desc("lineRangeInfo")("interval"))
                m.unit = desc("lineRangeInfo")("marketUnit")
            End If
        End If
        m.marketStatus = MarketStatusEnum.ACTIVE
        Dim removed As New Hashtable
        If Not IsNothing(book) Then
            Select Case CStr(book("status"))
                Case "INACTIVE"
                    m.marketStatus = MarketStatusEnum.INACTIVE
                Case "SUSPENDED"
                    m.marketStatus = MarketStatusEnum.SUSPENDED
                Case "CLOSED"
                    m.marketStatus = MarketStatusEnum.CLOSED
            End Select
            m.numberOfWinners = CInt(jsonDouble(book("numberOfWinners")))
            If Not IsNothing(book("runners")) Then
                For Each r As Hashtable In book("runners")
                    If CStr(r("status")) = "REMOVED" Then removed(CLng(jsonDouble(r("selectionId"))) & "_" & jsonDouble(r("handicap"))) = True
                Next
            End If
        End If
        Dim runners As New List(Of Runner)
        Dim removedRunners As New List(Of Runner)
        If Not IsNothing(cat("runners")) Then
            For Each r As Hashtable In cat("runners")
                Dim run As New Runner
                run.selectionId = CInt(jsonDouble(r("selectionId")))
                run.name = r("runnerName")
                run.handicap = jsonDouble(r("handicap"))
                If Not IsNothing(r("metadata")) Then
                    run.metaData = New Hashtable
                    For Each md As DictionaryEntry In CType(r("metadata"), Hashtable)
                        run.metaData(md.Key) = md.Value
                    Next
                    If Not String.IsNullOrEmpty(run.metaData("COLOURS_FILENAME")) Then m.hasSilks = True
                End If
                If removed.ContainsKey(CLng(run.selectionId) & "_" & run.handicap) Then
                    removedRunners.Add(run)
                Else
                    runners.Add(run)
                End If
            Next
        End If
        m.runners = runners.ToArray
        m.removedRunners = removedRunners.ToArray
        Return m
    End Function

    ''' <summary>
    ''' The name of a selection of a market, or "" when the market or the selection is not found.
    ''' </summary>
    Private Function getNameBySelecId(ByVal marketId As Integer, ByVal selectionId As Integer, ByVal ausMarket As Boolean) As String
        Try
            Dim resp As GetMarketResp = getMarket(CStr(marketId), ausMarket, "en", 30000)
            If IsNothing(resp) OrElse IsNothing(resp.market) Then Return ""
            For Each r As Runner In resp.market.runners
                If r.selectionId = selectionId Then Return r.name
            Next
            For Each r As Runner In resp.market.removedRunners
                If r.selectionId = selectionId Then Return r.name
            Next
        Catch ex As Exception
            logDiagnostic(Nothing, ex.ToString, Nothing)
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Keeps the markets of nodes whose book says in play (when inPlayOnly) and whose matched
    ''' total reaches minTotalMatched. Books are asked for 40 markets at a time. Nothing in gives
    ''' Nothing out, as does a list where no market is kept.
    ''' </summary>
    Public Function filterInPlayMarkets(ByVal nodes() As eventTreeNode, ByVal minTotalMatched As Decimal, ByVal ausMarket As Boolean, ByVal inPlayOnly As Boolean) As eventTreeNode()
        If IsNothing(nodes) Then Return Nothing
        Dim kept As New List(Of eventTreeNode)
        Try
            For start As Integer = 0 To nodes.Length - 1 Step 40
                Dim finish As Integer = Math.Min(start + 39, nodes.Length - 1)
                Dim ids As New StringBuilder
                For i As Integer = start To finish
                    If i > start Then ids.Append(",")
                    ids.Append("""").Append(exchangeMarketId(CStr(nodes(i).bfEvent.eventId))).Append("""")
                Next
                Dim books As ArrayList = TryCast(JSON.JSON.JsonDecode(doPostData(apiURL & "listMarketBook/", "{""marketIds"":[" & ids.ToString & "]}", My.Settings.pricesTimeout)), ArrayList)
                If IsNothing(books) Then Continue For
                Dim bookById As New Hashtable
                For Each book As Hashtable In books
                    bookById(Mid(book("marketId"), 3)) = book
                Next
                For i As Integer = start To finish
                    Dim book As Hashtable = bookById(CStr(nodes(i).bfEvent.eventId))
                    If IsNothing(book) Then Continue For
                    If inPlayOnly And Not CBool(book("inplay")) Then Continue For
                    If jsonDouble(book("totalMatched")) < minTotalMatched Then Continue For
                    nodes(i).bfEvent.inPlay = CBool(book("inplay"))
                    kept.Add(nodes(i))
                Next
            Next
        Catch ex As Exception
            logDiagnostic(Nothing, "filterInPlayMarkets error: " & ex.ToString, Nothing)
        End Try
        If kept.Count = 0 Then Return Nothing
        Return kept.ToArray
    End Function

    ''' <summary>
    ''' The event types (sports) with markets. The reply's list is logged when verbose logging is
    ''' on; GetEventTypesResp carries no fields of its own.
    ''' </summary>
    Public Function getEventTypes(ByVal locale As String) As GetEventTypesResp
        Dim reply As String = doPostData(apiURL & "listEventTypes/", "{""filter"":{},""locale"":""" & locale & """}", 30000)
        Dim types As ArrayList = TryCast(JSON.JSON.JsonDecode(reply), ArrayList)
        If IsNothing(types) Then Throw New Exception("listEventTypes failed: " & reply)
        If verboseDiagnostic Then logDiagnostic(Nothing, "listEventTypes: " & reply, Nothing)
        Return New GetEventTypesResp
    End Function

#End Region

#Region "Prices"

    ''' <summary>
    ''' The prices of a market in the compressed form the price grids decompress:
    ''' "marketId~currency~status~betDelay~winners~H~false~version~0~nonRunners~N" followed by
    ''' ":selectionId~index~matched~lastPrice~handicap~reductionFactor~sortPriority~farSP~nearSP~bsp|
    ''' back offers (price~amount~L~level~)|lay offers (price~amount~B~level~)" per runner.
    ''' Streamed and historic markets are read from bfStream. With includeTradedVol the traded
    ''' volumes are refreshed, with full depth (or ladderDepth over 3) marketDepthString. On failure
    ''' "" is returned and resultCode is "API_ERROR"; on success resultCode is "OK".
    ''' </summary>
    Public Function getPrices(ByVal marketId As Integer, ByVal ausMarket As Boolean, ByVal includeFullDepth As Boolean, ByVal includeTradedVol As Boolean,
                              ByVal tb As betfairTabPage, ByVal timeout As Integer, ByRef resultCode As String, ByVal ladderDepth As Integer,
                              ByVal waitForTradedVolume As Boolean, ByVal historicMarket As Boolean, ByVal historicTime As Date) As String
        Select Case whichProxy
            Case Proxies.betdaq
                Return getPricesBetdaq(marketId, ausMarket, includeFullDepth, includeTradedVol, tb, timeout, resultCode, ladderDepth, waitForTradedVolume)
            Case Proxies.matchbet
                Return getPricesMatchbet(marketId, ausMarket, includeFullDepth, includeTradedVol, tb, timeout, resultCode, ladderDepth, waitForTradedVolume)
        End Select
        Return getPricesBetfair(marketId, includeFullDepth, includeTradedVol, tb, timeout, resultCode, ladderDepth, historicMarket)
    End Function

    Private Function getPricesBetfair(ByVal marketId As Integer, ByVal includeFullDepth As Boolean, ByVal includeTradedVol As Boolean, ByVal tb As betfairTabPage,
                                      ByVal timeout As Integer, ByRef resultCode As String, ByVal ladderDepth As Integer, ByVal historicMarket As Boolean) As String
        Try
            Dim reqtime As Date = Now
            If historicMarket Or (My.Settings.streamPrices And pricesStreamConnected And Not IsNothing(bfStream)) Then
                Dim tradedVol As String = ""
                Dim streamed As String = bfStream.getPricesString(CStr(marketId), tradedVol)
                If includeTradedVol And tradedVol <> "" Then extractTradedVolume(tradedVol, False, tb, marketId)
                If streamed <> "" Or historicMarket Then
                    If streamed <> "" And (includeFullDepth Or ladderDepth > 3) Then setMarketDepth(bfStream.getMarketDepthString(CStr(marketId)), marketId)
                    resultCode = "OK"
                    Return streamed
                End If
            End If

            Dim priceData As String
            If includeFullDepth Then
                priceData = """EX_ALL_OFFERS"",""SP_AVAILABLE"",""SP_TRADED"""
            Else
                priceData = """EX_BEST_OFFERS"",""SP_AVAILABLE"",""SP_TRADED"""
            End If
            If includeTradedVol Then priceData &= ",""EX_TRADED"""
            Dim depth As Integer = Math.Max(ladderDepth, 3)
            Dim req As String = "{""marketIds"":[""" & exchangeMarketId(CStr(marketId)) & """],""priceProjection"":{""priceData"":[" & priceData & "],""exBestOffersOverrides"":{""bestPricesDepth"":" & depth & "}}"
            If sessionCurrency <> "" Then req &= ",""currencyCode"":""" & sessionCurrency & """"
            req &= "}"

            If Not IsNothing(tb) Then
                reqCounter.getRequestDelay(RequestCounter.requestType.getMarketPricesCompressed, My.Settings.throttleLimit, tb.currentMarket)
            Else
                reqCounter.getRequestDelay(RequestCounter.requestType.getMarketPricesCompressed, My.Settings.throttleLimit, "")
            End If
            stopWatch.Reset()
            stopWatch.Start()
            Dim reply As String
            Try
                reply = doPostData(apiURL & "listMarketBook/", req, timeout)
            Finally
                SyncLock respCounter
                    respCounter.updateExcessCount(Now)
                End SyncLock
            End Try
            stopWatch.Stop()
            responseTime = stopWatch.ElapsedMilliseconds
            Dim books As ArrayList = TryCast(JSON.JSON.JsonDecode(reply), ArrayList)
            If IsNothing(books) OrElse books.Count = 0 Then
                If verboseDiagnostic Then logDiagnostic(tb, "listMarketBook failed: " & reply, Nothing)
                resultCode = "API_ERROR"
                Return ""
            End If
            pricesResponseTimes.addResponseTime(reqtime, responseTime, timeout, ResponseTimesData.reqType.prices, marketId, -1, DateTime.MinValue, DateTime.MinValue, -1, "", 0)
            Dim book As Hashtable = books(0)

            If includeTradedVol Then extractTradedVolume(tradedVolumeFromBook(book), True, tb, marketId)
            If includeFullDepth Or ladderDepth > 3 Then
                setMarketDepth(marketDepthFromBook(book, marketId), marketId)
            End If
            resultCode = "OK"
            Return compressBook(book, marketId)
        Catch ex As Exception
            logDiagnostic(tb, "getPrices error: " & ex.ToString, Nothing)
            resultCode = "API_ERROR"
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' The compressed price string of one market book (see getPrices); three levels a side.
    ''' </summary>
    Private Shared Function compressBook(ByVal book As Hashtable, ByVal marketId As Integer) As String
        Dim sb As New StringBuilder
        Dim status As String = book("status")
        If status = "OPEN" Then status = "ACTIVE"
        Dim betDelay As Integer = CInt(jsonDouble(book("betDelay")))
        If CBool(book("inplay")) And betDelay = 0 Then betDelay = -1
        Dim nonRunners As New StringBuilder
        Dim runnersSb As New StringBuilder
        Dim index As Integer = -1
        For Each r As Hashtable In book("runners")
            index += 1
            Dim selectionId As String = CLng(jsonDouble(r("selectionId"))).ToString
            Dim hc As String = jsonNumber(jsonDouble(r("handicap")))
            Select Case CStr(r("status"))
                Case "REMOVED"
                    nonRunners.Append(selectionId).Append("_").Append(hc).Append(",").Append(Replace(Mid(CStr(r("removalDate")), 12, 5), ":", ".")).Append(",").Append(jsonNumber(jsonDouble(r("adjustmentFactor")))).Append(";")
                Case "ACTIVE"
                    Dim sp As Hashtable = r("sp")
                    Dim ex As Hashtable = r("ex")
                    Dim far As String = "", near As String = "", actual As String = ""
                    If Not IsNothing(sp) Then
                        If Not IsNothing(sp("farPrice")) AndAlso Not TypeOf sp("farPrice") Is String Then far = jsonNumber(Math.Round(jsonDouble(sp("farPrice")), 2))
                        If Not IsNothing(sp("nearPrice")) AndAlso Not TypeOf sp("nearPrice") Is String Then near = jsonNumber(Math.Round(jsonDouble(sp("nearPrice")), 2))
                        If Not IsNothing(sp("actualSP")) AndAlso Not TypeOf sp("actualSP") Is String Then actual = jsonNumber(Math.Round(jsonDouble(sp("actualSP")), 2))
                    End If
                    Dim ltp As String = ""
                    If Not IsNothing(r("lastPriceTraded")) Then ltp = jsonNumber(jsonDouble(r("lastPriceTraded")))
                    runnersSb.Append(":").Append(selectionId).Append("~").Append(index).Append("~").Append(jsonNumber(jsonDouble(r("totalMatched")))).Append("~").Append(ltp).Append("~").Append(hc).Append("~").Append(jsonNumber(jsonDouble(r("adjustmentFactor")))).Append("~").Append(index + 1).Append("~").Append(far).Append("~").Append(near).Append("~").Append(actual)
                    runnersSb.Append("|")
                    If Not IsNothing(ex) Then appendOffers(runnersSb, ex("availableToBack"), "L")
                    runnersSb.Append("|")
                    If Not IsNothing(ex) Then appendOffers(runnersSb, ex("availableToLay"), "B")
            End Select
        Next
        sb.Append(marketId).Append("~").Append(sessionCurrency).Append("~").Append(status).Append("~").Append(betDelay).Append("~").Append(CInt(jsonDouble(book("numberOfWinners")))).Append("~H~false~").Append(CLng(jsonDouble(book("version")))).Append("~0~").Append(nonRunners.ToString).Append("~N")
        sb.Append(runnersSb.ToString)
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Writes at most three offers "price~amount~side~level~"; levels count from 1.
    ''' </summary>
    Private Shared Function appendOffers(ByVal sb As StringBuilder, ByVal offers As ArrayList, ByVal side As String) As StringBuilder
        If IsNothing(offers) Then Return sb
        Dim level As Integer = 0
        For Each o As Hashtable In offers
            If level = 3 Then Exit For
            level += 1
            sb.Append(jsonNumber(jsonDouble(o("price")))).Append("~").Append(jsonNumber(Math.Round(jsonDouble(o("size")), 2))).Append("~").Append(side).Append("~").Append(level).Append("~")
        Next
        Return sb
    End Function

    ''' <summary>
    ''' The traded volumes of a book as ":selectionId~0~bsp~0~0|price~amount|..." per runner.
    ''' </summary>
    Private Shared Function tradedVolumeFromBook(ByVal book As Hashtable) As String
        Dim sb As New StringBuilder
        For Each r As Hashtable In book("runners")
            If CStr(r("status")) <> "ACTIVE" Then Continue For
            Dim bsp As String = ""
            If Not IsNothing(r("sp")) AndAlso Not IsNothing(r("sp")("actualSP")) AndAlso Not TypeOf r("sp")("actualSP") Is String Then bsp = jsonNumber(jsonDouble(r("sp")("actualSP")))
            sb.Append(":").Append(CLng(jsonDouble(r("selectionId")))).Append("~0~").Append(bsp).Append("~0~0")
            If Not IsNothing(r("ex")) AndAlso Not IsNothing(r("ex")("tradedVolume")) Then
                For Each tv As Hashtable In r("ex")("tradedVolume")
                    sb.Append("|").Append(jsonNumber(jsonDouble(tv("price")))).Append("~").Append(jsonNumber(Math.Round(jsonDouble(tv("size")), 2)))
                Next
            End If
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' The full depth of a book: "marketId~betDelay~" then per runner
    ''' ":selectionId~index~matched~lastPrice~handicap~reductionFactor~~~farSP~nearSP~bsp|" (the
    ''' starting prices at fields 8 to 10, where part 005's decompressMarketDepth reads them) and
    ''' "odds~backAmount~layAmount~0~0~" per price, prices ascending.
    ''' </summary>
    Private Shared Function marketDepthFromBook(ByVal book As Hashtable, ByVal marketId As Integer) As String
        Dim sb As New StringBuilder
        sb.Append(marketId).Append("~").Append(CInt(jsonDouble(book("betDelay")))).Append("~")
        Dim index As Integer = -1
        For Each r As Hashtable In book("runners")
            index += 1
            If CStr(r("status")) <> "ACTIVE" Then Continue For
            Dim ltp As String = ""
            If Not IsNothing(r("lastPriceTraded")) Then ltp = jsonNumber(jsonDouble(r("lastPriceTraded")))
            sb.Append(":").Append(CLng(jsonDouble(r("selectionId")))).Append("~").Append(index).Append("~").Append(jsonNumber(jsonDouble(r("totalMatched")))).Append("~").Append(ltp).Append("~").Append(jsonNumber(jsonDouble(r("handicap")))).Append("~").Append(jsonNumber(jsonDouble(r("adjustmentFactor")))).Append("~~~")
            Dim sp As Hashtable = TryCast(r("sp"), Hashtable)
            For Each key As String In {"farPrice", "nearPrice", "actualSP"}
                If Not IsNothing(sp) AndAlso Not IsNothing(sp(key)) Then sb.Append(jsonNumber(jsonDouble(sp(key))))
                If key <> "actualSP" Then sb.Append("~")
            Next
            sb.Append("|")
            Dim levels As New SortedDictionary(Of Double, Double())
            If Not IsNothing(r("ex")) Then
                addDepthSide(levels, r("ex")("availableToBack"), 0)
                addDepthSide(levels, r("ex")("availableToLay"), 1)
            End If
            For Each lvl As KeyValuePair(Of Double, Double()) In levels
                sb.Append(jsonNumber(lvl.Key)).Append("~").Append(jsonNumber(lvl.Value(0))).Append("~").Append(jsonNumber(lvl.Value(1))).Append("~0~0~")
            Next
        Next
        Return sb.ToString
    End Function

    Private Shared Sub addDepthSide(ByVal levels As SortedDictionary(Of Double, Double()), ByVal offers As ArrayList, ByVal side As Integer)
        If IsNothing(offers) Then Exit Sub
        For Each o As Hashtable In offers
            Dim price As Double = jsonDouble(o("price"))
            If Not levels.ContainsKey(price) Then levels(price) = New Double() {0, 0}
            levels(price)(side) = Math.Round(jsonDouble(o("size")), 2)
        Next
    End Sub

    ''' <summary>
    ''' Reads a traded-volume string (":selectionId~0~bsp~back~lay|odds~amount|..." per selection)
    ''' into tradedVolumes, one myVolumeInfo per price in ascending odds, works out each selection's
    ''' average matched price and keeps the string in tradedVolumeString. clearFirst drops the
    ''' volumes of selections the string does not name (a whole-market string). A changed string
    ''' is added to the traded-volume history.
    ''' </summary>
    Private Sub extractTradedVolume(ByVal volumeString As String, ByVal clearFirst As Boolean, ByVal tb As betfairTabPage, ByVal marketId As Long)
        Try
            Dim changed As Boolean = (volumeString <> tradedVolumeString Or lastTradedVolumeMarketId <> marketId)
            If clearFirst Or lastTradedVolumeMarketId <> marketId Then tradedVolumes.Clear()
            For Each selection As String In Split(volumeString, ":")
                If selection = "" Then Continue For
                Dim parts() As String = Split(selection, "|")
                Dim selecId As Long = CLng(Val(Split(parts(0), "~")(0)))
                Dim volInfos(parts.Length - 2) As myVolumeInfo
                Dim volumeTotal As Double = 0
                Dim weighted As Double = 0
                For i As Integer = 1 To parts.Length - 1
                    Dim pv() As String = Split(parts(i), "~")
                    volInfos(i - 1) = New myVolumeInfo
                    volInfos(i - 1).selecId = selecId
                    volInfos(i - 1).odds = Double.Parse(pv(0), CultureInfo.InvariantCulture)
                    volInfos(i - 1).totalMatchedAmount = Double.Parse(pv(1), CultureInfo.InvariantCulture)
                    volumeTotal += volInfos(i - 1).totalMatchedAmount
                    weighted += (volInfos(i - 1).odds - 1) * volInfos(i - 1).totalMatchedAmount
                Next
                Array.Sort(volInfos)
                If volInfos.Length = 0 Then volInfos = Nothing
                tradedVolumes(selecId.ToString) = volInfos
                If volumeTotal <> 0 Then
                    averagePrices(selecId.ToString) = CDec(Math.Round(weighted / volumeTotal + 1, 2))
                Else
                    averagePrices(selecId.ToString) = 0D
                End If
            Next
            tradedVolumeString = volumeString
            lastTradedVolumeMarketId = marketId
            If changed Then addTradedVolHistory(marketId)
        Catch ex As Exception
            logDiagnostic(tb, "extractTradedVolume error: " & ex.ToString, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Minutes of traded-volume history kept for the current market.
    ''' </summary>
    Private Const tradedVolumeHistoryMinutes As Integer = 15

    ''' <summary>
    ''' Adds a copy of tradedVolumes, stamped with the time, to tradedVolumeHistory. The history
    ''' holds the current market's last tradedVolumeHistoryMinutes and starts again when the
    ''' market changes.
    ''' </summary>
    Private Sub addTradedVolHistory(ByVal marketId As Long)
        SyncLock tradedVolumeHistory
            If tradedVolumeHistory.Count > 0 AndAlso tradedVolumeHistory(tradedVolumeHistory.Count - 1).marketId <> marketId Then tradedVolumeHistory.Clear()
            Dim oldest As Long = Now.AddMinutes(-tradedVolumeHistoryMinutes).Ticks
            Do While tradedVolumeHistory.Count > 0 AndAlso tradedVolumeHistory(0).timeTicks < oldest
                tradedVolumeHistory.RemoveAt(0)
            Loop
            Dim entry As New TradedVolumesWithTime
            entry.marketId = marketId
            entry.timeTicks = Now.Ticks
            entry.tradedVolumes = New Hashtable
            SyncLock tradedVolumes.SyncRoot
                For Each de As DictionaryEntry In tradedVolumes
                    Dim vols() As myVolumeInfo = de.Value
                    If IsNothing(vols) Then
                        entry.tradedVolumes(de.Key) = Nothing
                    Else
                        Dim copy(vols.Length - 1) As myVolumeInfo
                        For i As Integer = 0 To vols.Length - 1
                            copy(i) = vols(i).Clone
                        Next
                        entry.tradedVolumes(de.Key) = copy
                    End If
                Next
            End SyncLock
            tradedVolumeHistory.Add(entry)
        End SyncLock
    End Sub

#End Region

#Region "Orders"

    ''' <summary>
    ''' Places bets on one market. The second exchange's bets are recorded against a new pending id.
    ''' </summary>
    Public Function placeOrders(ByVal marketId As String, ByVal ausMarket As Boolean, ByVal orders() As PlaceExchBets, ByVal timeout As Integer, ByVal tb As betfairTabPage,
                                ByVal historicCallBack As BetCallBack, ByVal suppressError As Boolean, ByVal ignoreStrategyRef As Boolean) As PlaceBetsResp
        stopWatch.Reset()
        stopWatch.Start()
        Select Case whichProxy
            Case Proxies.betdaq
                Return placeOrdersBetdaq(marketId, ausMarket, orders, timeout, tb, Interlocked.Increment(pendingOrderSeq), suppressError)
            Case Proxies.matchbet
                Return placeOrdersMatchbet(marketId, ausMarket, orders, timeout, tb, Interlocked.Increment(pendingOrderSeq))
        End Select
        Return placeOrdersBetfair(marketId, orders, timeout, tb, historicCallBack, suppressError)
    End Function

    ''' <summary>
    ''' placeOrders/ of the exchange; historic (replayed) markets go to the replay's order stream.
    ''' betResults(i) is the report of orders(i).
    ''' </summary>
    Private Function placeOrdersBetfair(ByVal marketId As String, ByVal orders() As PlaceExchBets, ByVal timeout As Integer, ByVal tb As betfairTabPage,
                                        ByVal historicCallBack As BetCallBack, ByVal suppressError As Boolean) As PlaceBetsResp
        Dim result As New PlaceBetsResp
        Dim req As New StringBuilder
        Dim reply As String = ""
        Try
            req.Append("{""marketId"":""").Append(exchangeMarketId(marketId)).Append(""",""instructions"":[")
            For i As Integer = 0 To orders.Length - 1
                Dim o As PlaceExchBets = orders(i)
                If i > 0 Then req.Append(",")
                req.Append("{""selectionId"":").Append(o.selectionId).Append(",""handicap"":").Append(jsonNumber(o.handicap))
                req.Append(",""side"":""").Append(If(o.betType = BetTypeEnum.B, "BACK", "LAY")).Append("""")
                Select Case o.betCategoryType
                    Case BetCategoryTypeEnum.M
                        req.Append(",""orderType"":""MARKET_ON_CLOSE"",""marketOnCloseOrder"":{""liability"":").Append(jsonNumber(o.bspLiability)).Append("}}")
                    Case BetCategoryTypeEnum.L
                        req.Append(",""orderType"":""LIMIT_ON_CLOSE"",""limitOnCloseOrder"":{""liability"":").Append(jsonNumber(o.bspLiability)).Append(",""price"":").Append(jsonNumber(o.price)).Append("}}")
                    Case Else
                        req.Append(",""orderType"":""LIMIT"",""limitOrder"":{""size"":").Append(jsonNumber(o.size)).Append(",""price"":").Append(jsonNumber(o.price))
                        Select Case o.betPersistenceType
                            Case BetPersistenceTypeEnum.IP
                                req.Append(",""persistenceType"":""PERSIST""")
                            Case BetPersistenceTypeEnum.SP
                                req.Append(",""persistenceType"":""MARKET_ON_CLOSE""")
                            Case Else
                                req.Append(",""persistenceType"":""LAPSE""")
                        End Select
                        If o.fillOrKill Then req.Append(",""timeInForce"":""FILL_OR_KILL""")
                        req.Append("}}")
                End Select
            Next
            req.Append("]}")

            If Not IsNothing(tb) AndAlso tb.historicMarket Then
                reply = bfOrderTestStream.placeTestBets(req.ToString, False, getVal(tb.inPlayDelay), Date.MinValue, historicCallBack, tb)
            Else
                reply = doPostData(apiURL & "placeOrders/", req.ToString, timeout)
            End If
            stopWatch.Stop()
            responseTime = stopWatch.ElapsedMilliseconds

            Dim resp As Hashtable = TryCast(JSON.JSON.JsonDecode(reply), Hashtable)
            If IsNothing(resp) OrElse IsNothing(resp("status")) Then
                result.errorCode = PlaceBetsErrorEnum.API_ERROR
                If Not suppressError Then logDiagnostic(tb, String.Format("placeOrders failure.{0}Request:{1}{2}Response:{3}", vbCrLf, req, vbCrLf, reply), Nothing)
                Return result
            End If
            result.errorCode = PlaceBetsErrorEnum.OK
            If CStr(resp("errorCode")) = "MARKET_SUSPENDED" Or CStr(resp("errorCode")) = "MARKET_NOT_OPEN_FOR_BETTING" Then result.errorCode = PlaceBetsErrorEnum.EVENT_SUSPENDED
            Dim reports As ArrayList = resp("instructionReports")
            If IsNothing(reports) OrElse reports.Count = 0 Then
                If result.errorCode = PlaceBetsErrorEnum.OK Then result.errorCode = PlaceBetsErrorEnum.API_ERROR
            Else
                ReDim result.betResults(reports.Count - 1)
                For i As Integer = 0 To reports.Count - 1
                    Dim rep As Hashtable = reports(i)
                    Dim br As New PlaceBetsResult
                    If CStr(rep("status")) = "SUCCESS" Then
                        br.success = True
                        br.resultCode = PlaceBetsResultEnum.OK
                        br.betId = CLng(Val(CStr(rep("betId"))))
                        br.averagePriceMatched = jsonDouble(rep("averagePriceMatched"))
                        br.sizeMatched = jsonDouble(rep("sizeMatched"))
                    Else
                        br.success = False
                        Select Case CStr(rep("errorCode"))
                            Case "INVALID_RUNNER", "RUNNER_REMOVED"
                                br.resultCode = PlaceBetsResultEnum.INVALID_SELECTION
                            Case "BET_IN_PROGRESS"
                                br.resultCode = PlaceBetsResultEnum.BET_IN_PROGRESS
                            Case "INSUFFICIENT_FUNDS", "LOSS_LIMIT_EXCEEDED"
                                br.resultCode = PlaceBetsResultEnum.EXPOSURE_OR_AVAILABLE_BALANCE_EXCEEDED
                            Case Else
                                If CStr(resp("errorCode")) = "INSUFFICIENT_FUNDS" Then
                                    br.resultCode = PlaceBetsResultEnum.EXPOSURE_OR_AVAILABLE_BALANCE_EXCEEDED
                                Else
                                    br.resultCode = PlaceBetsResultEnum.CANNOT_ACCEPT_BET
                                End If
                        End Select
                    End If
                    result.betResults(i) = br
                Next
            End If
            If CStr(resp("status")) <> "SUCCESS" And Not suppressError Then
                logDiagnostic(tb, String.Format("placeOrders failure.{0}Request:{1}{2}Response:{3}", vbCrLf, req, vbCrLf, reply), Nothing)
            End If
        Catch ex As Exception
            logDiagnostic(tb, String.Format("{0}{1}Request:{2}{3}Response:{4}", ex, vbCrLf, req, vbCrLf, reply), Nothing)
            result.errorCode = PlaceBetsErrorEnum.API_ERROR
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Changes price, stake or persistence of live bets; every exchange goes through the REST
    ''' operations of updateOrdersBetfair.
    ''' </summary>
    Public Function updateOrders(ByVal marketId As String, ByVal ausMarket As Boolean, ByVal orders() As UpdateBets, ByVal timeout As Integer, ByVal tb As betfairTabPage,
                                 Optional ByVal historicCallBack As BetCallBack = Nothing) As UpdateBetsResp
        Return updateOrdersBetfair(marketId, ausMarket, orders, timeout, tb, historicCallBack)
    End Function

    ''' <summary>
    ''' cancelOrders/ for the given bets; a cancelAmount of 0 cancels the whole remaining stake.
    ''' Bets of replayed markets (ids up to 99000000) go to the replay's order stream.
    ''' </summary>
    Private Function cancelOrdersBetfair(ByVal marketId As String, ByVal ausMarket As Boolean, ByVal orders() As CancelBets, ByVal timeout As Integer) As CancelBetsResp
        Dim result As New CancelBetsResp
        Dim req As New StringBuilder
        Dim reply As String = ""
        Try
            Dim historic As Boolean = False
            req.Append("{""marketId"":""").Append(exchangeMarketId(marketId)).Append(""",""instructions"":[")
            For i As Integer = 0 To orders.Length - 1
                If orders(i).betId <= 99000000 Then historic = True
                If i > 0 Then req.Append(",")
                req.Append("{""betId"":""").Append(orders(i).betId).Append("""")
                If orders(i).cancelAmount > 0 Then req.Append(",""sizeReduction"":").Append(jsonNumber(orders(i).cancelAmount))
                req.Append("}")
            Next
            req.Append("]}")
            If historic Then
                reply = bfOrderTestStream.cancelTestBets(req.ToString, False, False)
            Else
                reply = doPostData(apiURL & "cancelOrders/", req.ToString, timeout)
            End If
            Dim resp As Hashtable = TryCast(JSON.JSON.JsonDecode(reply), Hashtable)
            If IsNothing(resp) Then Throw New Exception("cancelOrders reply not readable")
            Dim reports As ArrayList = resp("instructionReports")
            If Not IsNothing(reports) Then
                ReDim result.betResults(reports.Count - 1)
                For i As Integer = 0 To reports.Count - 1
                    Dim rep As Hashtable = reports(i)
                    Dim cr As New CancelBetsResult
                    cr.betId = CLng(Val(CStr(rep("instruction")("betId"))))
                    cr.sizeCancelled = jsonDouble(rep("sizeCancelled"))
                    If CStr(rep("status")) = "SUCCESS" Then
                        cr.resultCode = CancelBetsResultEnum.REMAINING_CANCELLED
                    ElseIf CStr(rep("errorCode")) = "BET_TAKEN_OR_LAPSED" Then
                        cr.resultCode = CancelBetsResultEnum.TAKEN_OR_LAPSED
                    Else
                        cr.resultCode = CancelBetsResultEnum.UNKNOWN_ERROR
                    End If
                    result.betResults(i) = cr
                Next
            End If
            If CStr(resp("status")) <> "SUCCESS" Then
                logDiagnostic(Nothing, String.Format("Cancel bet failure.{0}Request:{1}{2}Response:{3}", vbCrLf, req, vbCrLf, reply), Nothing)
            End If
        Catch ex As Exception
            logDiagnostic(Nothing, String.Format("{0}{1}Request:{2}{3}Response:{4}", ex, vbCrLf, req, vbCrLf, reply), Nothing)
            Throw
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Cancels every unmatched bet of each market of the request (cancelOrders/ with only the
    ''' market id); replayed markets go to the replay's order stream.
    ''' </summary>
    Public Function cancelOrdersByMarket(ByVal req As CancelBetsByMarketReq, ByVal ausMarket As Boolean, ByVal timeout As Integer, ByVal historicMarket As Boolean) As CancelBetsByMarketResp
        For Each m As Integer? In req.markets
            If Not m.HasValue Then Continue For
            Dim postData As String = "{""marketId"":""" & exchangeMarketId(CStr(m.Value)) & """}"
            Dim reply As String
            If historicMarket Then
                reply = bfOrderTestStream.cancelTestBets(postData, False, False)
            Else
                reply = doPostData(apiURL & "cancelOrders/", postData, timeout)
            End If
            Dim resp As Hashtable = TryCast(JSON.JSON.JsonDecode(reply), Hashtable)
            If IsNothing(resp) Then Throw New Exception("cancelOrders by market failed: " & reply)
            If CStr(resp("status")) <> "SUCCESS" Then
                logDiagnostic(Nothing, "cancelOrders by market " & m.Value & ": " & reply, Nothing)
            End If
        Next
        Return New CancelBetsByMarketResp
    End Function

    ''' <summary>
    ''' Reads up to 100 bets (or customer order refs) of listCurrentOrders/; those not current are
    ''' read from listClearedOrders/ (settled, then cancelled, lapsed and voided), and those in
    ''' neither come back with API_ERROR. Nothing when the exchange does not answer.
    ''' </summary>
    Private Function getBetsBatch(ByVal betIds() As String, ByVal ausMarket As Boolean, ByVal logJson As Boolean, ByVal betIdsAreCustomerRefs As Boolean,
                                  ByVal getSelecName As Boolean, ByVal settledMarket As Boolean) As GetBetResp()
        Try
            Dim historic As Boolean = False
            For Each id As String In betIds
                If Not betIdsAreCustomerRefs And Val(id) <= 99000000 Then historic = True
            Next
            Dim key As String = If(betIdsAreCustomerRefs, "customerOrderRefs", "betIds")
            Dim postData As String = "{""" & key & """:[" & makeJsonList(betIds, True) & "],""orderProjection"":""ALL""}"
            Dim reply As String
            If historic Then
                reply = bfOrderTestStream.listCurrentOrdersHistoric(postData)
            Else
                reply = doPostData(apiURL & "listCurrentOrders/", postData, 30000)
            End If
            If logJson Then logDiagnostic(Nothing, "listCurrentOrders: " & reply, Nothing)
            Dim current As Hashtable = TryCast(JSON.JSON.JsonDecode(reply), Hashtable)
            If IsNothing(current) OrElse IsNothing(current("currentOrders")) Then Return Nothing

            Dim found As New Hashtable
            For Each o As Hashtable In current("currentOrders")
                Dim b As Bet = betFromCurrentOrder(o)
                found(If(betIdsAreCustomerRefs, CStr(o("customerOrderRef")), b.betId.ToString)) = b
            Next

            Dim missing As New List(Of String)
            For Each id As String In betIds
                If Not found.ContainsKey(id) Then missing.Add(id)
            Next
            If missing.Count > 0 And (settledMarket Or Not betIdsAreCustomerRefs) Then
                For Each clearedStatus As String In {"SETTLED", "CANCELLED", "LAPSED", "VOIDED"}
                    Dim ask() As String = (From id In missing Where Not found.ContainsKey(id)).ToArray
                    If ask.Length = 0 Then Exit For
                    Dim clearedReq As String = "{""" & key & """:[" & makeJsonList(ask, True) & "],""betStatus"":""" & clearedStatus & """,""includeItemDescription"":""true""}"
                    If historic Then
                        reply = bfOrderTestStream.listClearedOrdersHistoric(clearedReq)
                    Else
                        reply = doPostData(apiURL & "listClearedOrders/", clearedReq, 30000)
                    End If
                    If logJson Then logDiagnostic(Nothing, "listClearedOrders: " & reply, Nothing)
                    Dim cleared As Hashtable = TryCast(JSON.JSON.JsonDecode(reply), Hashtable)
                    If Not IsNothing(cleared) AndAlso Not IsNothing(cleared("clearedOrders")) Then
                        For Each o As Hashtable In cleared("clearedOrders")
                            Dim b As Bet = betFromClearedOrder(o)
                            If clearedStatus = "VOIDED" Then b.betStatus = BetStatusEnum.V
                            If clearedStatus = "CANCELLED" Or clearedStatus = "LAPSED" Then b.betStatus = BetStatusEnum.C
                            found(If(betIdsAreCustomerRefs, CStr(o("customerOrderRef")), b.betId.ToString)) = b
                        Next
                    End If
                Next
            End If

            Dim result(betIds.Length - 1) As GetBetResp
            For i As Integer = 0 To betIds.Length - 1
                result(i) = New GetBetResp
                result(i).errorCode = GetBetErrorEnum.OK
                Dim b As Bet = found(betIds(i))
                If IsNothing(b) Then
                    b = New Bet
                    b.betId = CLng(Val(betIds(i)))
                    If betIdsAreCustomerRefs Then b.customerOrderRef = betIds(i)
                    result(i).errorCode = GetBetErrorEnum.API_ERROR
                ElseIf getSelecName And String.IsNullOrEmpty(b.selectionName) Then
                    b.selectionName = getNameBySelecId(b.marketId, b.selectionId, ausMarket)
                End If
                result(i).bet = b
            Next
            Return result
        Catch ex As Exception
            logDiagnostic(Nothing, "getBetsBatch error: " & ex.ToString, Nothing)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' A current order as getBetBetfair reads it: stake net of cancelled, voided and lapsed parts;
    ''' executable with nothing matched is U, otherwise M.
    ''' </summary>
    Private Shared Function betFromCurrentOrder(ByVal o As Hashtable) As Bet
        Dim b As New Bet
        Dim requestedSize As Double = jsonDouble(o("priceSize")("size")) - jsonDouble(o("sizeCancelled")) - jsonDouble(o("sizeVoided")) - jsonDouble(o("sizeLapsed"))
        b.betId = CLng(Val(CStr(o("betId"))))
        b.avgPrice = jsonDouble(o("averagePriceMatched"))
        b.matchedSize = jsonDouble(o("sizeMatched"))
        b.remainingSize = jsonDouble(o("sizeRemaining"))
        b.price = jsonDouble(o("priceSize")("price"))
        b.requestedSize = requestedSize
        b.matchedDate = jsonDate(o("matchedDate"))
        b.placedDate = jsonDate(o("placedDate"))
        setPersistence(b, CStr(o("persistenceType")))
        If CStr(o("status")) = "EXECUTABLE" And requestedSize = b.remainingSize Then
            b.betStatus = BetStatusEnum.U
        Else
            b.betStatus = BetStatusEnum.M
        End If
        b.betType = If(CStr(o("side")) = "LAY", BetTypeEnum.L, BetTypeEnum.B)
        b.bspLiability = jsonDouble(o("bspLiability"))
        b.handicap = jsonDouble(o("handicap"))
        b.marketId = CInt(Mid(o("marketId"), 3))
        b.selectionId = CInt(jsonDouble(o("selectionId")))
        b.customerOrderRef = o("customerOrderRef")
        b.customerStrategyRef = o("customerStrategyRef")
        Return b
    End Function

    Private Shared Function betFromClearedOrder(ByVal o As Hashtable) As Bet
        Dim b As New Bet
        b.betId = CLng(Val(CStr(o("betId"))))
        b.avgPrice = jsonDouble(o("priceMatched"))
        setPersistence(b, CStr(o("persistenceType")))
        b.betStatus = BetStatusEnum.S
        b.betType = If(CStr(o("side")) = "LAY", BetTypeEnum.L, BetTypeEnum.B)
        b.handicap = jsonDouble(o("handicap"))
        b.marketId = CInt(Mid(o("marketId"), 3))
        b.matchedSize = jsonDouble(o("sizeSettled"))
        b.placedDate = jsonDate(o("placedDate"))
        b.matchedDate = jsonDate(o("lastMatchedDate"))
        b.price = jsonDouble(o("priceRequested"))
        b.profitAndLoss = jsonDouble(o("profit"))
        b.requestedSize = jsonDouble(o("sizeSettled"))
        b.selectionId = CInt(jsonDouble(o("selectionId")))
        b.settledDate = jsonDate(o("settledDate"))
        If Not IsNothing(o("itemDescription")) Then b.selectionName = o("itemDescription")("runnerDesc")
        b.customerOrderRef = o("customerOrderRef")
        b.customerStrategyRef = o("customerStrategyRef")
        Return b
    End Function

    Private Shared Sub setPersistence(ByVal b As Bet, ByVal persistenceType As String)
        Select Case persistenceType
            Case "LAPSE"
                b.betCategoryType = BetCategoryTypeEnum.E
                b.betPersistenceType = BetPersistenceTypeEnum.NONE
            Case "PERSIST"
                b.betCategoryType = BetCategoryTypeEnum.E
                b.betPersistenceType = BetPersistenceTypeEnum.IP
            Case "MARKET_ON_CLOSE"
                b.betCategoryType = BetCategoryTypeEnum.E
                b.betPersistenceType = BetPersistenceTypeEnum.SP
        End Select
    End Sub

    ''' <summary>
    ''' The orders of up to 100 bets of one market as MUBet rows (a part-matched bet gives a matched
    ''' and an unmatched row); Nothing when the exchange does not answer.
    ''' </summary>
    Private Function getBetsGranularBatch(ByVal betIds() As String, ByVal marketId As String) As MUBet()
        Dim postData As String = "{""betIds"":[" & makeJsonList(betIds, True) & "],""marketIds"":[""" & exchangeMarketId(marketId) & """],""orderProjection"":""ALL""}"
        Dim reply As String = doPostData(apiURL & "listCurrentOrders/", postData, 30000)
        Dim orders As Hashtable = TryCast(JSON.JSON.JsonDecode(reply), Hashtable)
        If IsNothing(orders) OrElse IsNothing(orders("currentOrders")) Then Return Nothing
        betsJsonText = reply
        Dim rows() As MUBet = extractOrders(orders, Nothing)
        If IsNothing(rows) Then Return New MUBet() {}
        Return rows
    End Function

#End Region

#Region "Account"

    ''' <summary>
    ''' The account's funds from getAccountFunds/: available to bet, exposure (negative), the balance
    ''' as available less exposure, and the discount rate.
    ''' </summary>
    Public Function getAccountFunds(ByVal ausMarket As Boolean, ByVal logResponse As Boolean) As GetAccountFundsResp
        Dim resp As New GetAccountFundsResp
        Dim reply As String = doPostData(accountURL & "getAccountFunds/", If(ausMarket, "{""wallet"":""AUSTRALIAN""}", "{}"), 30000)
        If logResponse Then logDiagnostic(Nothing, "getAccountFunds response: " & reply, Nothing)
        Dim funds As Hashtable = TryCast(JSON.JSON.JsonDecode(reply), Hashtable)
        If IsNothing(funds) OrElse IsNothing(funds("availableToBetBalance")) Then
            resp.errorCode = GetAccountFundsErrorEnum.API_ERROR
            Return resp
        End If
        resp.availBalance = jsonDouble(funds("availableToBetBalance"))
        resp.exposure = jsonDouble(funds("exposure"))
        resp.balance = resp.availBalance - resp.exposure
        resp.nextDiscount = jsonDouble(funds("discountRate"))
        resp.errorCode = GetAccountFundsErrorEnum.OK
        Return resp
    End Function

    ''' <summary>
    ''' The account's client id with the program's vendor, from getVendorClientId/; "" when the
    ''' exchange gives none.
    ''' </summary>
    Public Function getVendorClientId() As String
        Dim reply As String = doPostData(accountURL & "getVendorClientId/", "{}", 30000)
        Dim id As Object = JSON.JSON.JsonDecode(reply)
        If TypeOf id Is String Then Return CStr(id)
        If TypeOf id Is Hashtable AndAlso Not IsNothing(id("vendorClientId")) Then Return CStr(id("vendorClientId"))
        logDiagnostic(Nothing, "getVendorClientId response: " & reply, Nothing)
        Return ""
    End Function

    ''' <summary>
    ''' Base of the exchange's cash-out service, the host of addAutoCashout and cancelAutoCashout
    ''' (the application setting cashoutURL).
    ''' </summary>
    Private Shared ReadOnly Property cashoutURL As String
        Get
            Return My.Settings.cashoutURL
        End Get
    End Property

    ''' <summary>
    ''' The automatic cash-out profit level of each market of the comma-separated list of exchange
    ''' market ids ("1.x,1.y"), keyed by exchange market id; 0 for a market without one. A
    ''' market the service does not answer for is left out.
    ''' </summary>
    Public Function getCashoutAmount(ByVal marketIds As String) As Dictionary(Of String, Decimal)
        Dim result As New Dictionary(Of String, Decimal)
        Try
            Dim ids As New StringBuilder
            For Each id As String In Split(marketIds, ",")
                If ids.Length > 0 Then ids.Append(",")
                ids.Append("""").Append(id).Append("""")
            Next
            Dim reply As String = postPage(cashoutURL & "listAutoCashout?alt=json", 2000, "{""marketIds"":[" & ids.ToString & "]}").GetAwaiter().GetResult()
            Dim rules As ArrayList = TryCast(JSON.JSON.JsonDecode(reply), ArrayList)
            If IsNothing(rules) Then Return result
            For Each id As String In Split(marketIds, ",")
                result(id) = 0D
            Next
            For Each rule As Hashtable In rules
                If Not IsNothing(rule("condition")) Then result(CStr(rule("marketId"))) = CDec(jsonDouble(rule("condition")("profit")))
            Next
        Catch ex As Exception
            If verboseDiagnostic Then logDiagnostic(Nothing, "getCashoutAmount error: " & ex.Message, Nothing)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Whether the cash-out service offers cash out on the market (exchange market id "1.x").
    ''' Only an exact "true" reply counts, as for setCashOut.
    ''' </summary>
    Public Function isCashOutAvailable(ByVal marketId As String) As Boolean
        Try
            Dim reply As String = postPage(cashoutURL & "isCashoutAvailable?alt=json", 2000, "{""marketId"":""" & marketId & """}").GetAwaiter().GetResult()
            Return (reply = "true")
        Catch
        End Try
        Return False
    End Function

#End Region

#Region "Second exchange"

    ''' <summary>
    ''' Records that the bet betRef came from the placement pendingId.
    ''' </summary>
    Private Shared Sub addPendingOrderBetRef(ByVal betRef As String, ByVal pendingId As String, ByVal marketId As String, ByVal placementTime As Date, ByVal tb As betfairTabPage)
        Dim entry As New pendingIdTimeStamped
        entry.pendingId = pendingId
        entry.marketId = marketId
        entry.timeStamp = placementTime
        pendingOrderBetRefs(betRef) = entry
        If verboseDiagnostic Then logDiagnostic(tb, "Pending order " & pendingId & " bet " & betRef, Nothing)
    End Sub

    ''' <summary>
    ''' Drops every bet recorded against the placement pendingId.
    ''' </summary>
    Private Shared Sub removePendingOrders(ByVal pendingId As Long)
        SyncLock pendingOrderBetRefs.SyncRoot
            Dim refs As New List(Of Object)
            For Each de As DictionaryEntry In pendingOrderBetRefs
                If CType(de.Value, pendingIdTimeStamped).pendingId = pendingId.ToString Then refs.Add(de.Key)
            Next
            For Each r As Object In refs
                pendingOrderBetRefs.Remove(r)
            Next
        End SyncLock
    End Sub

    ''' <summary>
    ''' Waits until the order list of the second exchange has been polled after this call began, at
    ''' most the bets timeout plus one refresh interval.
    ''' </summary>
    Private Sub waitForNextBetdaqListOrders()
        waitForNextListOrders()
    End Sub

    Private Sub waitForNextMatchbetListOrders()
        waitForNextListOrders()
    End Sub

    Private Shared Sub waitForNextListOrders()
        Dim started As Date = Now
        Dim limit As Integer = My.Settings.betsTimeout + Math.Max(fastestRefreshRate, 250)
        Do While lastListOrdersSuccessTime <= started And (Now - started).TotalMilliseconds < limit
            Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>
    ''' The markets' information of the second exchange (GetMarketInformation); Nothing when the
    ''' service cannot be reached.
    ''' </summary>
    Private Function getBetdaqMarketsInformation(ByVal marketIds() As Long, ByVal timeout As Integer) As betdaq.GetMarketInformationResponse
        Dim req As New betdaq.GetMarketInformationRequest
        req.MarketIds = marketIds
        Try
            betdaqExch.Timeout = timeout
            Return betdaqExch.GetMarketInformation(req)
        Catch ex As Exception
            logDiagnostic(Nothing, "GetMarketInformation error: " & ex.Message, Nothing)
            Return Nothing
        Finally
            betdaqExch.Timeout = 30000
        End Try
    End Function

    ''' <summary>
    ''' Polls the matchbet order list the same way refreshBetdaqBets polls the Betdaq one.
    ''' </summary>
    Private Shared Sub refreshMatchBetBets()
        Try
            If exchSessionToken = "" Then Exit Sub
            Dim ordersRefreshed As Boolean = False
            SyncLock betsRefreshSync
                Dim sWatch As New Stopwatch
                Dim listOrdersReq As New matchbet.ListOrdersChangedSinceRequest
                Dim listOrdersResp As matchbet.ListOrdersChangedSinceResponse
                Dim dateTime0 As Date = Now
                matchbetExchSecure.Timeout = My.Settings.betsTimeout
                reqCounter.getRequestDelay(RequestCounter.requestType.getCurrentBets, 0, "")
                sWatch.Start()
                Try
                    betsRequestCount += 1
                    listOrdersReq.SequenceNumber = matchbetOrdersSeqNr
                    lastListOrdersCallTime = Now
                    listOrdersResp = matchbetExchSecure.ListOrdersChangedSince(listOrdersReq)
                Catch ex As Exception
                    Throw New Exception("listOdersChangedSince timeout")
                Finally
                    SyncLock respCounter
                        respCounter.updateExcessCount(Now)
                    End SyncLock
                    matchbetExchSecure.Timeout = 30000
                End Try
                sWatch.Stop()
                betsRefreshResponseTime = sWatch.ElapsedMilliseconds
                betsResponseTimes.addResponseTime(dateTime0, CInt(betsRefreshResponseTime), My.Settings.betsTimeout, ResponseTimesData.reqType.bets, -1, -1, Nothing, Nothing, -1, "", 0)
                If listOrdersResp.ReturnStatus.Description = "Success" Then
                    ordersRefreshed = True
                    If Not IsNothing(listOrdersResp.Orders) Then
                        For Each thisOrder As matchbet.Order In listOrdersResp.Orders
                            matchbetOrders(thisOrder.Id.ToString) = thisOrder
                            If thisOrder.SequenceNumber > matchbetOrdersSeqNr Then matchbetOrdersSeqNr = thisOrder.SequenceNumber
                        Next
                    End If
                    activeMarketIds.Clear()
                    For Each thisOrderPair As DictionaryEntry In matchbetOrders
                        Dim thisOrder As matchbet.Order = thisOrderPair.Value
                        If thisOrder.Status = matchbet.OrderStatus.Unmatched And Not activeMarketIds.Contains(thisOrder.MarketId) Then
                            activeMarketIds.Add(thisOrder.MarketId)
                        End If
                    Next
                Else
                    logDiagnostic(Nothing, "listOrdersChanged since ReturnStatus = " & listOrdersResp.ReturnStatus.Description, Nothing)
                End If
            End SyncLock
            If ordersRefreshed Then
                RaiseEvent matchbetOrdersUpdated()
                lastListOrdersSuccessTime = Now
            End If
        Catch ex As Exception
            logDiagnostic(Nothing, ex.ToString, Nothing)
            failedBetsRequestCount += 1
        End Try
        If Not IsNothing(betsRefreshTimer) Then betsRefreshTimer.Dispose()
        If fastestRefreshRate < 250 Then fastestRefreshRate = 250
        betsRefreshTimer = New Threading.Timer(AddressOf betsRefreshTimerElapsed, Nothing, fastestRefreshRate, -1)
    End Sub

    ''' <summary>
    ''' Cancels the unmatched stake of the orders (the service takes no partial cancel). An order
    ''' the reply does not list could not be cancelled: it was matched or lapsed meanwhile.
    ''' </summary>
    Private Function cancelOrdersBetdaq(ByVal marketId As String, ByVal ausMarket As Boolean, ByVal orders() As CancelBets, ByVal timeout As Integer) As CancelBetsResp
        Dim req As New betdaq.CancelOrdersRequest
        req.OrderHandle = orders.Select(Function(o) o.betId).ToArray
        Dim resp As betdaq.CancelOrdersResponse
        betdaqExchSecure.Timeout = timeout
        Try
            resp = betdaqExchSecure.CancelOrders(req)
        Finally
            betdaqExchSecure.Timeout = 30000
        End Try
        If resp.ReturnStatus.Description <> "Success" Then Throw New Exception("CancelOrders: " & resp.ReturnStatus.Description)
        Dim cancelled As New Dictionary(Of Long, Decimal)
        If Not IsNothing(resp.Orders) Then
            For Each item As betdaq.CancelOrdersResponseItem In resp.Orders
                cancelled(item.OrderHandle) = item.cancelledForSideStake
            Next
        End If
        Return cancelResult(orders, cancelled)
    End Function

    Private Function cancelOrdersMatchbet(ByVal marketId As String, ByVal ausMarket As Boolean, ByVal orders() As CancelBets, ByVal timeout As Integer) As CancelBetsResp
        Dim req As New matchbet.CancelOrdersRequest
        req.OrderHandle = orders.Select(Function(o) o.betId).ToArray
        Dim resp As matchbet.CancelOrdersResponse
        matchbetExchSecure.Timeout = timeout
        Try
            resp = matchbetExchSecure.CancelOrders(req)
        Finally
            matchbetExchSecure.Timeout = 30000
        End Try
        If resp.ReturnStatus.Description <> "Success" Then Throw New Exception("CancelOrders: " & resp.ReturnStatus.Description)
        Dim cancelled As New Dictionary(Of Long, Decimal)
        If Not IsNothing(resp.Orders) Then
            For Each item As matchbet.CancelOrdersResponseItem In resp.Orders
                cancelled(item.OrderHandle) = item.cancelledForSideStake
            Next
        End If
        Return cancelResult(orders, cancelled)
    End Function

    Private Shared Function cancelResult(ByVal orders() As CancelBets, ByVal cancelled As Dictionary(Of Long, Decimal)) As CancelBetsResp
        Dim result As New CancelBetsResp
        ReDim result.betResults(orders.Length - 1)
        For i As Integer = 0 To orders.Length - 1
            result.betResults(i) = New CancelBetsResult
            result.betResults(i).betId = orders(i).betId
            If cancelled.ContainsKey(orders(i).betId) Then
                result.betResults(i).resultCode = CancelBetsResultEnum.REMAINING_CANCELLED
                result.betResults(i).sizeCancelled = cancelled(orders(i).betId)
            Else
                result.betResults(i).resultCode = CancelBetsResultEnum.TAKEN_OR_LAPSED
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' The compressed price string (see getPrices) of a GetPrices reply. It also records the
    ''' market's withdrawal sequence number and the selections' reset counts that orders send.
    ''' Traded volumes come from getTradedVolumeBetdaq, not from here.
    ''' </summary>
    Private Function compressBetdaqPrices(ByVal resp As betdaq.GetPricesResponse, ByVal includeTradedVol As Boolean, ByVal tb As betfairTabPage) As String
        Return compressSecondExchangePrices(resp.MarketPrices(0))
    End Function

    Private Function compressMatchbetPrices(ByVal resp As matchbet.GetPricesResponse, ByVal includeTradedVol As Boolean, ByVal tb As betfairTabPage) As String
        Return compressSecondExchangePrices(resp.MarketPrices(0))
    End Function

    ''' <summary>
    ''' Builds the string from a betdaq or matchbet MarketTypeWithPrices (the two have the same
    ''' members). Withdrawn selections (status 4) go to the non-runner list as "id_0,,factor;".
    ''' </summary>
    Private Shared Function compressSecondExchangePrices(ByVal market As Object) As String
        Dim marketKey As String = market.Id.ToString
        Dim status As String
        Select Case CInt(market.Status)
            Case 1
                status = "INACTIVE"
            Case 2
                status = "ACTIVE"
            Case 3
                status = "SUSPENDED"
            Case Else
                status = "CLOSED"
        End Select
        Dim delay As Integer = 0
        If market.IsCurrentlyInRunning Then delay = If(market.InRunningDelaySeconds = 0, -1, CInt(market.InRunningDelaySeconds))
        Dim nonRunners As New StringBuilder
        Dim runnersSb As New StringBuilder
        SyncLock selecSeqLock
            withDrawalSeqNumbers(marketKey) = market.WithdrawalSequenceNumber
            If IsNothing(selectionResetCounts(marketKey)) Then selectionResetCounts(marketKey) = New Hashtable
            Dim counts As Hashtable = selectionResetCounts(marketKey)
            If Not IsNothing(market.Selections) Then
                For Each sel As Object In market.Selections
                    counts(sel.Id.ToString) = sel.ResetCount
                Next
            End If
        End SyncLock
        If Not IsNothing(market.Selections) Then
            Dim index As Integer = -1
            For Each sel As Object In market.Selections
                index += 1
                If CInt(sel.Status) = 4 Then
                    nonRunners.Append(sel.Id.ToString).Append("_0,,").Append(jsonNumber(CDbl(sel.WithdrawalFactor))).Append(";")
                    Continue For
                End If
                Dim lastPrice As String = ""
                If sel.LastMatchedPrice <> 0 Then lastPrice = jsonNumber(CDbl(sel.LastMatchedPrice))
                runnersSb.Append(":").Append(sel.Id.ToString).Append("~").Append(index).Append("~").Append(jsonNumber(CDbl(sel.MatchedSelectionForStake + sel.MatchedSelectionAgainstStake))).Append("~").Append(lastPrice).Append("~0~").Append(jsonNumber(CDbl(sel.WithdrawalFactor))).Append("~").Append(sel.DisplayOrder).Append("~~~")
                runnersSb.Append("|")
                appendSecondExchangeOffers(runnersSb, sel.ForSidePrices, "L")
                runnersSb.Append("|")
                appendSecondExchangeOffers(runnersSb, sel.AgainstSidePrices, "B")
            Next
        End If
        Return marketKey & "~" & sessionCurrency & "~" & status & "~" & delay & "~" & market.NumberOfWinningSelections & "~H~false~0~0~" & nonRunners.ToString & "~N" & runnersSb.ToString
    End Function

    Private Shared Sub appendSecondExchangeOffers(ByVal sb As StringBuilder, ByVal offers As Object, ByVal side As String)
        If IsNothing(offers) Then Exit Sub
        Dim level As Integer = 0
        For Each o As Object In offers
            If level = 3 Then Exit For
            level += 1
            sb.Append(jsonNumber(CDbl(o.Price))).Append("~").Append(jsonNumber(Math.Round(CDbl(o.Stake), 2))).Append("~").Append(side).Append("~").Append(level).Append("~")
        Next
    End Sub

    ''' <summary>
    ''' Puts the full depth of the market into marketDepthString, in the form of
    ''' marketDepthFromBook, and notes the market in lastMarketDepthMarketId.
    ''' </summary>
    Private Sub compressMarketDepthBetdaq(ByVal market As betdaq.MarketTypeWithPrices, ByVal tb As betfairTabPage)
        setMarketDepth(secondExchangeDepth(market), market.Id)
    End Sub

    Private Sub compressMarketDepthMatchbet(ByVal market As matchbet.MarketTypeWithPrices, ByVal tb As betfairTabPage)
        setMarketDepth(secondExchangeDepth(market), market.Id)
    End Sub

    ''' <summary>
    ''' Keeps a full depth string in marketDepthString, notes its market in lastMarketDepthMarketId
    ''' and reads it into marketDepths: five fields a price (odds, back, lay, BSP back, BSP lay)
    ''' after each selection's "|".
    ''' </summary>
    Private Sub setMarketDepth(ByVal depthString As String, ByVal marketId As Long)
        Dim depths As Hashtable = Hashtable.Synchronized(New Hashtable)
        For Each selection As String In Split(depthString, ":").Skip(1)
            Dim details() As String = Split(selection, "|")
            Dim md As New myMarketDepth
            md.selecId = Split(details(0), "~")(0)
            Dim fields() As String = If(details.Length > 1, Split(details(1), "~"), New String() {})
            Dim levels As New List(Of AvailabilityInfo)
            For i As Integer = 0 To fields.Length - 5 Step 5
                Dim a As New AvailabilityInfo
                a.odds = getVal(fields(i))
                a.totalAvailableBackAmount = getVal(fields(i + 1))
                a.totalAvailableLayAmount = getVal(fields(i + 2))
                a.totalBspBackAmount = getVal(fields(i + 3))
                a.totalBspLayAmount = getVal(fields(i + 4))
                levels.Add(a)
            Next
            md.marketDepth = levels.ToArray
            depths(md.selecId) = md
        Next
        marketDepthString = depthString
        marketDepths = depths
        lastMarketDepthMarketId = marketId
    End Sub

    ''' <summary>
    ''' Drops the traded volumes read so far and their history, so that those of a replayed
    ''' market build up again from where the replay now stands.
    ''' </summary>
    Public Sub clearRecentTradedVolumes()
        SyncLock tradedVolumeHistory
            tradedVolumeHistory.Clear()
        End SyncLock
        tradedVolumes.Clear()
        averagePrices.Clear()
        tradedVolumeString = ""
    End Sub

    ''' <summary>
    ''' The exchange's rates from GBP by currency code (listCurrencyRates/ of the account
    ''' operations), or Nothing when they could not be read.
    ''' </summary>
    Public Shared Function getCurrencyRates() As Hashtable
        Dim reply As String = postExchangeRequest(accountURL & "listCurrencyRates/", "{""fromCurrency"":""GBP""}", 30000, True, False)
        Dim rates As ArrayList = TryCast(JSON.JSON.JsonDecode(reply), ArrayList)
        If IsNothing(rates) Then Return Nothing
        Dim table As New Hashtable
        For Each r As Hashtable In rates
            table(CStr(r("currencyCode"))) = jsonDouble(r("rate"))
        Next
        Return table
    End Function

    Private Shared Function secondExchangeDepth(ByVal market As Object) As String
        Dim sb As New StringBuilder
        Dim delay As Integer = 0
        If market.IsCurrentlyInRunning Then delay = market.InRunningDelaySeconds
        sb.Append(market.Id.ToString).Append("~").Append(delay).Append("~")
        If IsNothing(market.Selections) Then Return sb.ToString
        Dim index As Integer = -1
        For Each sel As Object In market.Selections
            index += 1
            If CInt(sel.Status) = 4 Then Continue For
            Dim lastPrice As String = ""
            If sel.LastMatchedPrice <> 0 Then lastPrice = jsonNumber(CDbl(sel.LastMatchedPrice))
            sb.Append(":").Append(sel.Id.ToString).Append("~").Append(index).Append("~").Append(jsonNumber(CDbl(sel.MatchedSelectionForStake + sel.MatchedSelectionAgainstStake))).Append("~").Append(lastPrice).Append("~0~").Append(jsonNumber(CDbl(sel.WithdrawalFactor))).Append("~~~~|")
            Dim levels As New SortedDictionary(Of Double, Double())
            For side As Integer = 0 To 1
                Dim offers As Object = If(side = 0, sel.ForSidePrices, sel.AgainstSidePrices)
                If IsNothing(offers) Then Continue For
                For Each o As Object In offers
                    Dim price As Double = CDbl(o.Price)
                    If Not levels.ContainsKey(price) Then levels(price) = New Double() {0, 0}
                    levels(price)(side) = Math.Round(CDbl(o.Stake), 2)
                Next
            Next
            For Each lvl As KeyValuePair(Of Double, Double()) In levels
                sb.Append(jsonNumber(lvl.Key)).Append("~").Append(jsonNumber(lvl.Value(0))).Append("~").Append(jsonNumber(lvl.Value(1))).Append("~0~0~")
            Next
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' A horse name reduced to upper-case letters, without a leading cloth number or a bracketed
    ''' country: "3 Some Horse (IRE)" gives "SOMEHORSE". Names of both exchanges match on it.
    ''' </summary>
    Private Shared Function normaliseHorseName(ByVal name As String) As String
        If IsNothing(name) Then Return ""
        Dim n As String = Text.RegularExpressions.Regex.Replace(name, "\([^)]*\)", "")
        n = Text.RegularExpressions.Regex.Replace(n, "^\s*\d+\.?\s+", "")
        Return Text.RegularExpressions.Regex.Replace(n.ToUpperInvariant, "[^A-Z]", "")
    End Function

    ''' <summary>
    ''' Runner metadata (silks, jockey, cloth number ...) of a second-exchange race, read from the
    ''' exchange's catalogue: the horse racing or greyhound WIN (PLACE for ausPlaceMarket) market
    ''' starting at the same time whose runners share the most names with the race. The table
    ''' is keyed by normalised name, and for the race's selections also by selection id. It is
    ''' empty when no market matches.
    ''' </summary>
    Private Function getBetdaqMetaData(ByVal marketId As String, ByVal ausPlaceMarket As Boolean, ByVal locale As String, ByVal resp As betdaq.GetMarketInformationResponse) As Hashtable
        Dim table As New Hashtable
        Try
            Dim race As betdaq.MarketType = Nothing
            For Each m As betdaq.MarketType In resp.Markets
                If m.Id.ToString = marketId Then race = m
            Next
            If IsNothing(race) OrElse IsNothing(race.Selections) Then Return table
            Dim startUtc As Date = race.StartTime.ToUniversalTime
            Dim req As String = "{""filter"":{""eventTypeIds"":[""7"",""4339""],""marketTypeCodes"":[""" & If(ausPlaceMarket, "PLACE", "WIN") & """]," &
                """marketStartTime"":{""from"":""" & startUtc.AddMinutes(-1).ToString("yyyy-MM-ddTHH:mm:ssZ", CultureInfo.InvariantCulture) & """,""to"":""" & startUtc.AddMinutes(1).ToString("yyyy-MM-ddTHH:mm:ssZ", CultureInfo.InvariantCulture) & """}}," &
                """marketProjection"":[""RUNNER_DESCRIPTION"",""RUNNER_METADATA""],""maxResults"":""100"",""locale"":""" & If(String.IsNullOrEmpty(locale), "en", locale) & """}"
            Dim catalogue As ArrayList = TryCast(JSON.JSON.JsonDecode(doPostData(apiURL & "listMarketCatalogue/", req, 30000)), ArrayList)
            If IsNothing(catalogue) Then Return table
            Dim raceNames As New Hashtable
            For Each sel As betdaq.SelectionType In race.Selections
                raceNames(normaliseHorseName(sel.Name)) = sel.Id.ToString
            Next
            Dim best As Hashtable = Nothing
            Dim bestCount As Integer = 0
            For Each cat As Hashtable In catalogue
                If IsNothing(cat("runners")) Then Continue For
                Dim count As Integer = 0
                For Each r As Hashtable In cat("runners")
                    If raceNames.ContainsKey(normaliseHorseName(r("runnerName"))) Then count += 1
                Next
                If count > bestCount Then
                    best = cat
                    bestCount = count
                End If
            Next
            If IsNothing(best) Then Return table
            For Each r As Hashtable In best("runners")
                If IsNothing(r("metadata")) Then Continue For
                Dim md As New Hashtable
                For Each de As DictionaryEntry In CType(r("metadata"), Hashtable)
                    md(de.Key) = de.Value
                Next
                Dim key As String = normaliseHorseName(r("runnerName"))
                table(key) = md
                If raceNames.ContainsKey(key) Then table(raceNames(key)) = md
            Next
        Catch ex As Exception
            logDiagnostic(Nothing, "getBetdaqMetaData error: " & ex.ToString, Nothing)
        End Try
        Return table
    End Function

#End Region

End Class

''' <summary>
''' The exchanges a market or a session can belong to.
''' </summary>
Public Class MarketData
    Public Const exchangeIdBetfair As Integer = 1
    Public Const exchangeIdBetdaq As Integer = 2
    Public Const exchangeIdMatchbook As Integer = 3
End Class

''' <summary>
''' The depth of one selection: what is on offer at each price, prices ascending.
''' </summary>
Public Class myMarketDepth
    Public selecId As String
    Public marketDepth() As AvailabilityInfo
End Class

''' <summary>
''' Traded volume at one price of one selection, with the last trade id read for it (kept in the
''' first entry of a selection's array). Arrays of it sort by odds, and a binary search takes a
''' price as its key.
''' </summary>
<Serializable()>
Public Class myVolumeInfo
    Inherits VolumeInfo
    Implements IComparable

    Public selecId As Long
    Public maxTradeId As Long

    Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
        If TypeOf obj Is VolumeInfo Then Return odds.CompareTo(CType(obj, VolumeInfo).odds)
        Return odds.CompareTo(Convert.ToDouble(obj))
    End Function

    Public Function Clone() As myVolumeInfo
        Return CType(MemberwiseClone(), myVolumeInfo)
    End Function
End Class
