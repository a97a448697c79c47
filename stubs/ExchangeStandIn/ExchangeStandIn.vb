' A stand-in of the exchange's API for tests and local runs: a small exchange on 127.0.0.1 that
' keeps markets, prices, orders and funds in memory and answers the REST JSON operations the
' program calls (betting: listEventTypes, listMarketCatalogue, listMarketBook, placeOrders,
' cancelOrders, replaceOrders, updateOrders, listCurrentOrders, listClearedOrders,
' listMarketProfitAndLoss; account: getAccountFunds) from that state. The operation is the last
' part of the request's path, so any base address on this host serves both the betting and the
' account operations. Sign-in, the session check and the other operations: ExchangeSessions.vb.
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports System.Web.Script.Serialization

Partial Public Class StandInExchange
    Implements IDisposable

    Private ReadOnly markets As New List(Of StandInMarket)
    Private ReadOnly orders As New List(Of StandInOrder)
    Private ReadOnly sync As New Object
    Private ReadOnly json As New JavaScriptSerializer
    Private listener As HttpListener
    Private worker As Thread
    Private nextBetId As Long = 300000000001L

    ''' <summary>The account's cash; what bets can lose is held against it as exposure.</summary>
    Public balance As Double

    Public Sub New(ByVal startingBalance As Double)
        balance = startingBalance
    End Sub

    ''' <summary>The address the stand-in listens on, "http://127.0.0.1:port/".</summary>
    Public ReadOnly Property baseAddress As String

#Region "Seeding and settling"

    Public Function addMarket(ByVal marketId As String, ByVal marketName As String, ByVal eventTypeId As Integer, ByVal eventTypeName As String,
                              ByVal eventId As Integer, ByVal eventName As String, ByVal startTime As Date) As StandInMarket
        Dim m As New StandInMarket With {.marketId = marketId, .marketName = marketName, .eventTypeId = eventTypeId, .eventTypeName = eventTypeName,
                                         .eventId = eventId, .eventName = eventName, .startTime = startTime}
        SyncLock sync
            markets.Add(m)
        End SyncLock
        Return m
    End Function

    Public Function addRunner(ByVal marketId As String, ByVal selectionId As Long, ByVal runnerName As String) As StandInRunner
        Dim r As New StandInRunner With {.selectionId = selectionId, .runnerName = runnerName}
        SyncLock sync
            findMarket(marketId).runners.Add(r)
        End SyncLock
        Return r
    End Function

    ''' <summary>
    ''' Money other bettors offer on a runner: side BACK adds to what is available to back at
    ''' price, LAY to what is available to lay.
    ''' </summary>
    Public Sub addOffer(ByVal marketId As String, ByVal selectionId As Long, ByVal side As String, ByVal price As Double, ByVal size As Double)
        SyncLock sync
            Dim r As StandInRunner = findRunner(findMarket(marketId), selectionId)
            Dim ladder As SortedDictionary(Of Double, Double) = If(side = "BACK", r.toBack, r.toLay)
            ladder(price) = If(ladder.ContainsKey(price), ladder(price), 0) + size
            findMarket(marketId).version += 1
        End SyncLock
    End Sub

    ''' <summary>
    ''' Closes a market with its winner: unmatched stakes lapse, matched bets are settled into the
    ''' balance, less commission at the market's rate on the net winnings.
    ''' </summary>
    Public Sub settleMarket(ByVal marketId As String, ByVal winnerSelectionId As Long)
        SyncLock sync
            Dim m As StandInMarket = findMarket(marketId)
            m.status = "CLOSED"
            For Each r As StandInRunner In m.runners
                If r.status = "ACTIVE" Then r.status = If(r.selectionId = winnerSelectionId, "WINNER", "LOSER")
            Next
            Dim net As Double = 0
            For Each o As StandInOrder In orders
                If o.marketId <> marketId Or o.settled Then Continue For
                o.sizeLapsed += o.sizeRemaining
                o.profit = Math.Round(o.ifWin(winnerSelectionId), 2)
                o.settled = True
                o.settledDate = Date.UtcNow
                net += o.profit
            Next
            If net > 0 Then net -= Math.Round(net * m.baseRate / 100, 2)
            balance = Math.Round(balance + net, 2)
            m.version += 1
        End SyncLock
    End Sub

    Private Function findMarket(ByVal marketId As String) As StandInMarket
        For Each m As StandInMarket In markets
            If m.marketId = marketId Then Return m
        Next
        Return Nothing
    End Function

    Private Shared Function findRunner(ByVal m As StandInMarket, ByVal selectionId As Long) As StandInRunner
        If IsNothing(m) Then Return Nothing
        For Each r As StandInRunner In m.runners
            If r.selectionId = selectionId Then Return r
        Next
        Return Nothing
    End Function

    Private Function findOrder(ByVal betId As Long) As StandInOrder
        For Each o As StandInOrder In orders
            If o.betId = betId Then Return o
        Next
        Return Nothing
    End Function

#End Region

#Region "Funds"

    ''' <summary>
    ''' The account's exposure (zero or negative): on each market the worst outcome of its matched
    ''' bets, plus what every unmatched stake can lose.
    ''' </summary>
    Private Function exposure() As Double
        Dim total As Double = 0
        For Each m As StandInMarket In markets
            Dim worst As Double = 0
            For Each r As StandInRunner In m.runners
                worst = Math.Min(worst, marketIfWin(m, r.selectionId))
            Next
            total += worst
        Next
        For Each o As StandInOrder In orders
            If Not o.settled Then total -= o.unmatchedLiability
        Next
        Return Math.Round(total, 2)
    End Function

    Private Function marketIfWin(ByVal m As StandInMarket, ByVal winnerId As Long) As Double
        Dim sum As Double = 0
        For Each o As StandInOrder In orders
            If o.marketId = m.marketId And Not o.settled Then sum += o.ifWin(winnerId)
        Next
        Return sum
    End Function

    Private Function availableToBet() As Double
        Return Math.Round(balance + exposure(), 2)
    End Function

#End Region

#Region "Listener"

    ''' <summary>
    ''' Starts listening on a free loopback port (port 0) or on the given one, and starts the stream
    ''' service on the next port (on a free one with port 0).
    ''' </summary>
    Public Sub start(Optional ByVal port As Integer = 0)
        Dim streamPortWanted As Integer = If(port = 0, 0, port + 1)
        If port = 0 Then
            Dim probe As New TcpListener(IPAddress.Loopback, 0)
            probe.Start()
            port = CType(probe.LocalEndpoint, IPEndPoint).Port
            probe.Stop()
        End If
        _baseAddress = "http://127.0.0.1:" & port & "/"
        listener = New HttpListener
        listener.Prefixes.Add(_baseAddress)
        listener.Start()
        worker = New Thread(AddressOf serve) With {.IsBackground = True}
        worker.Start()
        startStream(streamPortWanted)
    End Sub

    Public Sub [stop]()
        stopStream()
        If IsNothing(listener) Then Return
        listener.Close()
        listener = Nothing
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        [stop]()
    End Sub

    Private Sub serve()
        Dim l As HttpListener = listener
        Do
            Dim ctx As HttpListenerContext
            Try
                ctx = l.GetContext()
            Catch ex As Exception
                Return
            End Try
            ThreadPool.QueueUserWorkItem(Sub() answer(ctx))
        Loop
    End Sub

    Private Sub answer(ByVal ctx As HttpListenerContext)
        Dim status As Integer = 200
        Dim reply As Object
        Try
            Dim body As String
            Using rd As New StreamReader(ctx.Request.InputStream, Encoding.UTF8)
                body = rd.ReadToEnd()
            End Using
            Dim operation As String = ctx.Request.Url.AbsolutePath.TrimEnd("/"c)
            operation = operation.Substring(operation.LastIndexOf("/"c) + 1)
            logRequest(operation)
            If operation = "login" Then
                SyncLock sync
                    reply = login(body, ctx.Request.Headers("X-Application"))
                End SyncLock
            ElseIf IsNothing(sessionUser(ctx.Request.Headers("X-Authentication"))) Then
                status = 400
                reply = errorReply("INVALID_SESSION_INFORMATION", "no session issued by this exchange")
            Else
                Dim req As Dictionary(Of String, Object) = TryCast(json.DeserializeObject(If(body = "", "{}", body)), Dictionary(Of String, Object))
                If IsNothing(req) Then req = New Dictionary(Of String, Object)
                Dim rpcId As Object = Nothing
                If req.ContainsKey("jsonrpc") Then
                    ' JSON-RPC: the operation is the last part of the method, its request the params.
                    rpcId = field(req, "id")
                    operation = CStr(field(req, "method"))
                    operation = operation.Substring(operation.LastIndexOf("/"c) + 1)
                    req = If(TryCast(field(req, "params"), Dictionary(Of String, Object)), New Dictionary(Of String, Object))
                End If
                SyncLock sync
                    currentUser = sessionUser(ctx.Request.Headers("X-Authentication"))
                    reply = dispatch(operation, req)
                End SyncLock
                If IsNothing(reply) Then
                    status = 404
                    reply = errorReply("NO_SUCH_OPERATION", operation)
                End If
                If Not IsNothing(rpcId) Then
                    reply = obj("jsonrpc", "2.0", If(status = 200, "result", "error"), reply, "id", rpcId)
                    status = 200
                End If
            End If
        Catch ex As Exception
            status = 400
            reply = errorReply("INVALID_INPUT_DATA", ex.Message)
        End Try
        Try
            Dim bytes() As Byte = Encoding.UTF8.GetBytes(json.Serialize(reply))
            ctx.Response.StatusCode = status
            ctx.Response.ContentType = "application/json"
            ctx.Response.ContentLength64 = bytes.Length
            ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
            ctx.Response.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Shared Function errorReply(ByVal code As String, ByVal detail As String) As Object
        Return New Dictionary(Of String, Object) From {{"faultcode", "Client"}, {"faultstring", code}, {"detail", New Dictionary(Of String, Object) From {{"errorCode", code}, {"errorDetails", detail}}}}
    End Function

    Private Function dispatch(ByVal operation As String, ByVal req As Dictionary(Of String, Object)) As Object
        Select Case operation
            Case "listEventTypes" : Return listEventTypes()
            Case "listMarketCatalogue" : Return listMarketCatalogue(req)
            Case "listMarketBook" : Return listMarketBook(req)
            Case "placeOrders" : Return placeOrders(req)
            Case "cancelOrders" : Return cancelOrders(req)
            Case "replaceOrders" : Return replaceOrders(req)
            Case "updateOrders" : Return updateOrders(req)
            Case "listCurrentOrders" : Return listCurrentOrders(req)
            Case "listClearedOrders" : Return listClearedOrders(req)
            Case "listMarketProfitAndLoss" : Return listMarketProfitAndLoss(req)
            Case "getAccountFunds" : Return getAccountFunds()
        End Select
        Return dispatchAccount(operation, req)
    End Function

#End Region

#Region "JSON helpers"

    Private Shared Function num(ByVal v As Object) As Double
        If IsNothing(v) Then Return 0
        If TypeOf v Is String Then Return Double.Parse(CStr(v), CultureInfo.InvariantCulture)
        Return Convert.ToDouble(v, CultureInfo.InvariantCulture)
    End Function

    Private Shared Function field(ByVal d As Dictionary(Of String, Object), ByVal name As String) As Object
        If IsNothing(d) OrElse Not d.ContainsKey(name) Then Return Nothing
        Return d(name)
    End Function

    ''' <summary>The strings of a JSON list field, or Nothing when the field is absent.</summary>
    Private Shared Function strings(ByVal d As Dictionary(Of String, Object), ByVal name As String) As List(Of String)
        Dim items As Object() = TryCast(field(d, name), Object())
        If IsNothing(items) Then Return Nothing
        Return items.Select(Function(x) Convert.ToString(x, CultureInfo.InvariantCulture)).ToList
    End Function

    Private Shared Function isoDate(ByVal d As Date) As String
        Return d.ToUniversalTime.ToString("yyyy-MM-dd'T'HH:mm:ss.fff'Z'", CultureInfo.InvariantCulture)
    End Function

    Private Shared Function obj(ParamArray pairs() As Object) As Dictionary(Of String, Object)
        Dim d As New Dictionary(Of String, Object)
        For i As Integer = 0 To pairs.Length - 1 Step 2
            d(CStr(pairs(i))) = pairs(i + 1)
        Next
        Return d
    End Function

#End Region

#Region "Markets"

    Private Function listEventTypes() As Object
        Dim result As New List(Of Object)
        For Each g In markets.GroupBy(Function(m) m.eventTypeId)
            result.Add(obj("eventType", obj("id", CStr(g.Key), "name", g.First.eventTypeName), "marketCount", g.Count))
        Next
        Return result
    End Function

    ''' <summary>Markets whose ids are in marketIds, or all when the request names none.</summary>
    Private Function selectMarkets(ByVal ids As List(Of String)) As List(Of StandInMarket)
        Return markets.Where(Function(m) IsNothing(ids) OrElse ids.Contains(m.marketId)).ToList
    End Function

    Private Function listMarketCatalogue(ByVal req As Dictionary(Of String, Object)) As Object
        Dim result As New List(Of Object)
        Dim maxResults As Integer = CInt(num(If(field(req, "maxResults"), 1000)))
        Dim filter As Dictionary(Of String, Object) = field(req, "filter")
        For Each m As StandInMarket In markets.Where(Function(x) passesFilter(x, filter)).Take(maxResults)
            Dim runners As New List(Of Object)
            For Each r As StandInRunner In m.runners
                runners.Add(obj("selectionId", r.selectionId, "runnerName", r.runnerName, "handicap", r.handicap, "sortPriority", runners.Count + 1))
            Next
            Dim entry As Dictionary(Of String, Object) = obj("marketId", m.marketId, "marketName", m.marketName, "marketStartTime", isoDate(m.startTime),
                           "totalMatched", m.runners.Sum(Function(r) r.totalMatched),
                           "eventType", obj("id", CStr(m.eventTypeId), "name", m.eventTypeName),
                           "event", obj("id", CStr(m.eventId), "name", m.eventName, "countryCode", m.countryCode, "venue", m.venue),
                           "description", obj("bspMarket", m.bspMarket, "turnInPlayEnabled", m.turnInPlayEnabled, "discountAllowed", True, "marketBaseRate", m.baseRate,
                                              "persistenceEnabled", True, "marketTime", isoDate(m.startTime), "rulesHasDate", False, "marketType", m.marketType),
                           "runners", runners)
            If m.competitionId <> 0 Then entry("competition") = obj("id", CStr(m.competitionId), "name", m.competitionName)
            result.Add(entry)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Whether a market passes a catalogue filter as the exchange applies it: a list field given
    ''' and not empty keeps the markets whose value is in it; inPlayOnly, turnInPlayEnabled and
    ''' bspOnly keep those whose state equals the flag; marketStartTime those starting from its
    ''' "from" to its "to"; textQuery (* any text) those whose market, event, competition, venue or
    ''' sport name holds it, in any case.
    ''' </summary>
    Private Shared Function passesFilter(ByVal m As StandInMarket, ByVal f As Dictionary(Of String, Object)) As Boolean
        Dim listed As Func(Of String, String, Boolean) = Function(name, value) If(strings(f, name), New List(Of String)).DefaultIfEmpty(value).Contains(value)
        Dim flag As Func(Of String, Boolean, Boolean) = Function(name, value) IsNothing(field(f, name)) OrElse CStr(field(f, name)).ToLower = value.ToString.ToLower
        Dim times As Dictionary(Of String, Object) = field(f, "marketStartTime")
        Dim query As String = CStr(field(f, "textQuery"))
        Return listed("marketIds", m.marketId) AndAlso listed("eventTypeIds", CStr(m.eventTypeId)) AndAlso listed("eventIds", CStr(m.eventId)) AndAlso
            listed("competitionIds", CStr(m.competitionId)) AndAlso listed("marketCountries", m.countryCode) AndAlso listed("venues", m.venue) AndAlso
            listed("marketTypeCodes", m.marketType) AndAlso flag("inPlayOnly", m.inPlay) AndAlso flag("turnInPlayEnabled", m.turnInPlayEnabled) AndAlso
            flag("bspOnly", m.bspMarket) AndAlso
            (IsNothing(field(times, "from")) OrElse m.startTime.ToUniversalTime >= isoParse(field(times, "from"))) AndAlso
            (IsNothing(field(times, "to")) OrElse m.startTime.ToUniversalTime <= isoParse(field(times, "to"))) AndAlso
            (String.IsNullOrEmpty(query) OrElse {m.marketName, m.eventName, m.competitionName, m.venue, m.eventTypeName}.Any(
                Function(t) RegularExpressions.Regex.IsMatch(If(t, ""), RegularExpressions.Regex.Escape(query).Replace("\*", ".*"), RegularExpressions.RegexOptions.IgnoreCase)))
    End Function

    Private Shared Function isoParse(ByVal v As Object) As Date
        Return Date.Parse(CStr(v), CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal Or DateTimeStyles.AssumeUniversal)
    End Function

    ''' <summary>
    ''' The books of the markets. Offers are those of other bettors joined with the account's own
    ''' unmatched stakes (a back waiting at a price is money available to lay there); depth follows
    ''' priceProjection: EX_BEST_OFFERS gives bestPricesDepth levels (3 by default), EX_ALL_OFFERS
    ''' all of them, EX_TRADED the traded volumes.
    ''' </summary>
    Private Function listMarketBook(ByVal req As Dictionary(Of String, Object)) As Object
        Dim projection As Dictionary(Of String, Object) = field(req, "priceProjection")
        Dim priceData As List(Of String) = If(strings(projection, "priceData"), New List(Of String))
        Dim depth As Integer = 0
        If priceData.Contains("EX_ALL_OFFERS") Then
            depth = Integer.MaxValue
        ElseIf priceData.Contains("EX_BEST_OFFERS") Then
            depth = CInt(num(If(field(field(projection, "exBestOffersOverrides"), "bestPricesDepth"), 3)))
        End If
        Dim result As New List(Of Object)
        For Each m As StandInMarket In selectMarkets(strings(req, "marketIds"))
            Dim runners As New List(Of Object)
            For Each r As StandInRunner In m.runners
                Dim run As Dictionary(Of String, Object) = obj("selectionId", r.selectionId, "handicap", r.handicap, "status", r.status,
                                                               "adjustmentFactor", 0, "totalMatched", r.totalMatched)
                If r.lastPriceTraded > 0 Then run("lastPriceTraded") = r.lastPriceTraded
                Dim ex As New Dictionary(Of String, Object)
                ex("availableToBack") = levels(offers(m, r, "BACK").OrderByDescending(Function(p) p.Key), depth)
                ex("availableToLay") = levels(offers(m, r, "LAY").OrderBy(Function(p) p.Key), depth)
                ex("tradedVolume") = levels(If(priceData.Contains("EX_TRADED"), r.traded, New SortedDictionary(Of Double, Double)), Integer.MaxValue)
                run("ex") = ex
                runners.Add(run)
            Next
            result.Add(obj("marketId", m.marketId, "isMarketDataDelayed", False, "status", m.status, "betDelay", m.betDelay, "inplay", m.inPlay,
                           "numberOfWinners", m.numberOfWinners, "numberOfRunners", m.runners.Count, "version", m.version,
                           "totalMatched", m.runners.Sum(Function(r) r.totalMatched), "runners", runners))
        Next
        Return result
    End Function

    Private Shared Function levels(ByVal ladder As IEnumerable(Of KeyValuePair(Of Double, Double)), ByVal depth As Integer) As List(Of Object)
        Return ladder.Take(depth).Select(Function(p) CObj(obj("price", p.Key, "size", Math.Round(p.Value, 2)))).ToList
    End Function

    ''' <summary>
    ''' The money available to take on side ("BACK": available to back) of a runner, by price:
    ''' other bettors' offers and the account's unmatched stakes on the opposite side.
    ''' </summary>
    Private Function offers(ByVal m As StandInMarket, ByVal r As StandInRunner, ByVal side As String) As Dictionary(Of Double, Double)
        Dim d As New Dictionary(Of Double, Double)
        For Each p In If(side = "BACK", r.toBack, r.toLay)
            d(p.Key) = p.Value
        Next
        For Each o As StandInOrder In restingOrders(m.marketId, r.selectionId, If(side = "BACK", "LAY", "BACK"))
            d(o.price) = If(d.ContainsKey(o.price), d(o.price), 0) + o.sizeRemaining
        Next
        Return d
    End Function

    Private Function restingOrders(ByVal marketId As String, ByVal selectionId As Long, ByVal side As String) As List(Of StandInOrder)
        Return orders.Where(Function(o) o.marketId = marketId AndAlso o.selectionId = selectionId AndAlso o.side = side AndAlso
                                            Not o.settled AndAlso o.sizeRemaining > 0).ToList
    End Function

#End Region

#Region "Orders"

    ''' <summary>
    ''' Checks every instruction, then places them all or none. A limit order matches at once
    ''' against the best prices on the other side up to its price; what is left waits, or lapses
    ''' with timeInForce FILL_OR_KILL.
    ''' </summary>
    Private Function placeOrders(ByVal req As Dictionary(Of String, Object)) As Object
        Dim marketId As String = CStr(field(req, "marketId"))
        Dim instructions As Object() = If(TryCast(field(req, "instructions"), Object()), New Object() {})
        Dim m As StandInMarket = findMarket(marketId)
        Dim errors(instructions.Length - 1) As String
        Dim topError As String = Nothing
        Dim liability As Double = 0
        For i As Integer = 0 To instructions.Length - 1
            Dim ins As Dictionary(Of String, Object) = instructions(i)
            Dim r As StandInRunner = findRunner(m, CLng(num(field(ins, "selectionId"))))
            Dim o As StandInOrder = newOrder(marketId, ins)
            If IsNothing(m) Then
                topError = "INVALID_MARKET_ID" : errors(i) = "ERROR_IN_ORDER"
            ElseIf m.status <> "OPEN" Then
                topError = If(m.status = "SUSPENDED", "MARKET_SUSPENDED", "MARKET_NOT_OPEN_FOR_BETTING") : errors(i) = "ERROR_IN_ORDER"
            ElseIf IsNothing(r) Then
                errors(i) = "INVALID_RUNNER"
            ElseIf r.status <> "ACTIVE" Then
                errors(i) = "RUNNER_REMOVED"
            ElseIf o.orderType = "LIMIT" AndAlso (o.price < 1.01 Or o.price > 1000) Then
                errors(i) = "INVALID_ODDS"
            ElseIf (o.orderType = "LIMIT" And o.size <= 0) Or (o.orderType <> "LIMIT" And o.bspLiability <= 0) Then
                errors(i) = "INVALID_BET_SIZE"
            Else
                liability += o.unmatchedLiability
                If liability > availableToBet() Then topError = "INSUFFICIENT_FUNDS" : errors(i) = "ERROR_IN_ORDER"
            End If
            If Not IsNothing(errors(i)) And IsNothing(topError) Then topError = "BET_ACTION_ERROR"
        Next
        Dim reports As New List(Of Object)
        For i As Integer = 0 To instructions.Length - 1
            If Not IsNothing(topError) Then
                reports.Add(obj("status", "FAILURE", "errorCode", If(errors(i), "ERROR_IN_ORDER"), "instruction", instructions(i)))
            Else
                Dim o As StandInOrder = newOrder(marketId, instructions(i))
                placeOrder(m, o, CStr(field(field(instructions(i), "limitOrder"), "timeInForce")) = "FILL_OR_KILL")
                reports.Add(placeReport(o, instructions(i)))
            End If
        Next
        Dim reply As Dictionary(Of String, Object) = obj("status", If(IsNothing(topError), "SUCCESS", "FAILURE"), "marketId", marketId, "instructionReports", reports)
        If Not IsNothing(topError) Then reply("errorCode") = topError
        If Not IsNothing(field(req, "customerRef")) Then reply("customerRef") = field(req, "customerRef")
        Return reply
    End Function

    Private Shared Function newOrder(ByVal marketId As String, ByVal ins As Dictionary(Of String, Object)) As StandInOrder
        Dim o As New StandInOrder With {.marketId = marketId, .selectionId = CLng(num(field(ins, "selectionId"))), .handicap = num(field(ins, "handicap")),
                                        .side = CStr(field(ins, "side")), .orderType = If(CStr(field(ins, "orderType")), "LIMIT"),
                                        .customerOrderRef = CStr(field(ins, "customerOrderRef")), .persistenceType = "LAPSE"}
        Select Case o.orderType
            Case "LIMIT"
                Dim lim As Dictionary(Of String, Object) = field(ins, "limitOrder")
                o.size = num(field(lim, "size"))
                o.price = num(field(lim, "price"))
                o.persistenceType = If(CStr(field(lim, "persistenceType")), "LAPSE")
            Case "LIMIT_ON_CLOSE"
                o.bspLiability = num(field(field(ins, "limitOnCloseOrder"), "liability"))
                o.price = num(field(field(ins, "limitOnCloseOrder"), "price"))
                o.persistenceType = "MARKET_ON_CLOSE"
            Case Else
                o.bspLiability = num(field(field(ins, "marketOnCloseOrder"), "liability"))
                o.persistenceType = "MARKET_ON_CLOSE"
        End Select
        Return o
    End Function

    Private Sub placeOrder(ByVal m As StandInMarket, ByVal o As StandInOrder, ByVal fillOrKill As Boolean)
        o.betId = nextBetId
        nextBetId += 1
        o.placedDate = Date.UtcNow
        orders.Add(o)
        If o.orderType = "LIMIT" Then
            match(m, findRunner(m, o.selectionId), o)
            If fillOrKill Then o.sizeLapsed = o.sizeRemaining
        End If
        m.version += 1
    End Sub

    ''' <summary>
    ''' Matches o against the best prices it accepts: a back takes what is available to back at its
    ''' price or higher, a lay what is available to lay at its price or lower. Other bettors' money
    ''' at a price goes first, then the account's own waiting stakes in the order they came.
    ''' </summary>
    Private Sub match(ByVal m As StandInMarket, ByVal r As StandInRunner, ByVal o As StandInOrder)
        Dim isBack As Boolean = o.side = "BACK"
        Dim ladder As SortedDictionary(Of Double, Double) = If(isBack, r.toBack, r.toLay)
        Dim candidates = offers(m, r, o.side).Keys.Where(Function(p) If(isBack, p >= o.price, p <= o.price))
        Dim prices As List(Of Double) = If(isBack, candidates.OrderByDescending(Function(p) p), candidates.OrderBy(Function(p) p)).ToList
        For Each p As Double In prices
            If o.sizeRemaining <= 0 Then Exit For
            If ladder.ContainsKey(p) Then
                Dim take As Double = Math.Min(o.sizeRemaining, ladder(p))
                fill(r, o, p, take)
                ladder(p) = Math.Round(ladder(p) - take, 2)
                If ladder(p) <= 0 Then ladder.Remove(p)
            End If
            For Each other As StandInOrder In restingOrders(m.marketId, r.selectionId, If(isBack, "LAY", "BACK")).Where(Function(x) x.price = p AndAlso x IsNot o)
                If o.sizeRemaining <= 0 Then Exit For
                Dim take As Double = Math.Min(o.sizeRemaining, other.sizeRemaining)
                fill(r, o, p, take)
                other.sizeMatched += take
                other.matchedValue += take * p
                other.matchedDate = Date.UtcNow
            Next
        Next
    End Sub

    Private Shared Sub fill(ByVal r As StandInRunner, ByVal o As StandInOrder, ByVal price As Double, ByVal size As Double)
        o.sizeMatched = Math.Round(o.sizeMatched + size, 2)
        o.matchedValue += size * price
        o.matchedDate = Date.UtcNow
        r.traded(price) = If(r.traded.ContainsKey(price), r.traded(price), 0) + size
        r.totalMatched = Math.Round(r.totalMatched + size, 2)
        r.lastPriceTraded = price
    End Sub

    Private Shared Function placeReport(ByVal o As StandInOrder, ByVal instruction As Object) As Dictionary(Of String, Object)
        Return obj("status", "SUCCESS", "instruction", instruction, "betId", CStr(o.betId), "placedDate", isoDate(o.placedDate),
                   "averagePriceMatched", o.averagePriceMatched, "sizeMatched", o.sizeMatched,
                   "orderStatus", If(o.sizeRemaining > 0, "EXECUTABLE", "EXECUTION_COMPLETE"))
    End Function

    ''' <summary>
    ''' Cancels the listed bets (sizeReduction takes back only that much of the unmatched stake),
    ''' or, with no instructions, every unmatched stake of the market, or of all markets when no
    ''' market is named.
    ''' </summary>
    Private Function cancelOrders(ByVal req As Dictionary(Of String, Object)) As Object
        Dim marketId As String = CStr(field(req, "marketId"))
        Dim instructions As Object() = TryCast(field(req, "instructions"), Object())
        Dim reports As New List(Of Object)
        Dim failed As Boolean = False
        If IsNothing(instructions) Then
            For Each o As StandInOrder In orders.Where(Function(x) (marketId Is Nothing OrElse x.marketId = marketId) AndAlso Not x.settled AndAlso x.sizeRemaining > 0)
                reports.Add(cancelReport(o, o.sizeRemaining, obj("betId", CStr(o.betId))))
            Next
        Else
            For Each ins As Dictionary(Of String, Object) In instructions
                Dim o As StandInOrder = findOrder(CLng(num(field(ins, "betId"))))
                If IsNothing(o) OrElse o.settled OrElse o.sizeRemaining <= 0 OrElse (marketId IsNot Nothing AndAlso o.marketId <> marketId) Then
                    failed = True
                    reports.Add(obj("status", "FAILURE", "errorCode", If(IsNothing(o), "INVALID_BET_ID", "BET_TAKEN_OR_LAPSED"), "instruction", ins, "sizeCancelled", 0))
                Else
                    Dim reduction As Double = If(IsNothing(field(ins, "sizeReduction")), o.sizeRemaining, Math.Min(num(field(ins, "sizeReduction")), o.sizeRemaining))
                    reports.Add(cancelReport(o, reduction, ins))
                End If
            Next
        End If
        Dim reply As Dictionary(Of String, Object) = obj("status", If(failed, "FAILURE", "SUCCESS"), "instructionReports", reports)
        If marketId IsNot Nothing Then reply("marketId") = marketId
        If failed Then reply("errorCode") = "BET_ACTION_ERROR"
        Return reply
    End Function

    Private Function cancelReport(ByVal o As StandInOrder, ByVal size As Double, ByVal instruction As Object) As Dictionary(Of String, Object)
        o.sizeCancelled = Math.Round(o.sizeCancelled + size, 2)
        findMarket(o.marketId).version += 1
        Return obj("status", "SUCCESS", "instruction", instruction, "sizeCancelled", size, "cancelledDate", isoDate(Date.UtcNow))
    End Function

    ''' <summary>
    ''' Moves the unmatched stake of each bet to a new price: the stake is cancelled and placed
    ''' again as a new bet at newPrice, with the old bet's side and persistence.
    ''' </summary>
    Private Function replaceOrders(ByVal req As Dictionary(Of String, Object)) As Object
        Dim marketId As String = CStr(field(req, "marketId"))
        Dim m As StandInMarket = findMarket(marketId)
        Dim reports As New List(Of Object)
        Dim failed As Boolean = False
        For Each ins As Dictionary(Of String, Object) In If(TryCast(field(req, "instructions"), Object()), New Object() {})
            Dim o As StandInOrder = findOrder(CLng(num(field(ins, "betId"))))
            Dim newPrice As Double = num(field(ins, "newPrice"))
            Dim cancelIns As Dictionary(Of String, Object) = obj("betId", CStr(field(ins, "betId")))
            If IsNothing(o) OrElse o.settled OrElse o.sizeRemaining <= 0 OrElse o.marketId <> marketId OrElse m.status <> "OPEN" OrElse newPrice < 1.01 OrElse newPrice > 1000 Then
                failed = True
                Dim code As String = If(IsNothing(o), "INVALID_BET_ID", If(newPrice < 1.01 Or newPrice > 1000, "INVALID_ODDS", "BET_TAKEN_OR_LAPSED"))
                reports.Add(obj("status", "FAILURE", "errorCode", code,
                                "cancelInstructionReport", obj("status", "FAILURE", "errorCode", code, "instruction", cancelIns, "sizeCancelled", 0)))
                Continue For
            End If
            Dim size As Double = o.sizeRemaining
            Dim cancelRep As Dictionary(Of String, Object) = cancelReport(o, size, cancelIns)
            Dim placed As New StandInOrder With {.marketId = marketId, .selectionId = o.selectionId, .handicap = o.handicap, .side = o.side, .orderType = "LIMIT",
                                                 .persistenceType = o.persistenceType, .price = newPrice, .size = size, .customerOrderRef = o.customerOrderRef}
            placeOrder(m, placed, False)
            Dim placeIns As Dictionary(Of String, Object) = obj("selectionId", placed.selectionId, "handicap", placed.handicap, "side", placed.side, "orderType", "LIMIT",
                                                                "limitOrder", obj("size", size, "price", newPrice, "persistenceType", placed.persistenceType))
            reports.Add(obj("status", "SUCCESS", "cancelInstructionReport", cancelRep, "placeInstructionReport", placeReport(placed, placeIns)))
        Next
        Dim reply As Dictionary(Of String, Object) = obj("status", If(failed, "FAILURE", "SUCCESS"), "marketId", marketId, "instructionReports", reports)
        If failed Then reply("errorCode") = "BET_ACTION_ERROR"
        Return reply
    End Function

    ''' <summary>Changes the persistence of unmatched bets.</summary>
    Private Function updateOrders(ByVal req As Dictionary(Of String, Object)) As Object
        Dim marketId As String = CStr(field(req, "marketId"))
        Dim reports As New List(Of Object)
        Dim failed As Boolean = False
        For Each ins As Dictionary(Of String, Object) In If(TryCast(field(req, "instructions"), Object()), New Object() {})
            Dim o As StandInOrder = findOrder(CLng(num(field(ins, "betId"))))
            Dim persistence As String = CStr(field(ins, "newPersistenceType"))
            If IsNothing(o) OrElse o.settled OrElse o.sizeRemaining <= 0 OrElse o.marketId <> marketId Then
                failed = True
                reports.Add(obj("status", "FAILURE", "errorCode", If(IsNothing(o), "INVALID_BET_ID", "BET_TAKEN_OR_LAPSED"), "instruction", ins))
            ElseIf persistence <> "LAPSE" And persistence <> "PERSIST" And persistence <> "MARKET_ON_CLOSE" Then
                failed = True
                reports.Add(obj("status", "FAILURE", "errorCode", "INVALID_PERSISTENCE_TYPE", "instruction", ins))
            Else
                o.persistenceType = persistence
                reports.Add(obj("status", "SUCCESS", "instruction", ins))
            End If
        Next
        Dim reply As Dictionary(Of String, Object) = obj("status", If(failed, "FAILURE", "SUCCESS"), "marketId", marketId, "instructionReports", reports)
        If failed Then reply("errorCode") = "BET_ACTION_ERROR"
        Return reply
    End Function

    ''' <summary>
    ''' The orders not yet settled, filtered by betIds, customerOrderRefs and marketIds, and by
    ''' orderProjection (ALL, EXECUTABLE or EXECUTION_COMPLETE). An order that ended with nothing
    ''' matched (wholly cancelled or lapsed) is no longer current.
    ''' </summary>
    Private Function listCurrentOrders(ByVal req As Dictionary(Of String, Object)) As Object
        Dim betIds As List(Of String) = strings(req, "betIds")
        Dim refs As List(Of String) = strings(req, "customerOrderRefs")
        Dim marketIds As List(Of String) = strings(req, "marketIds")
        Dim projection As String = If(CStr(field(req, "orderProjection")), "ALL")
        Dim result As New List(Of Object)
        For Each o As StandInOrder In orders
            If o.settled Or (o.sizeMatched = 0 And o.sizeRemaining = 0 And o.orderType = "LIMIT") Then Continue For
            If betIds IsNot Nothing AndAlso Not betIds.Contains(CStr(o.betId)) Then Continue For
            If refs IsNot Nothing AndAlso Not refs.Contains(o.customerOrderRef) Then Continue For
            If marketIds IsNot Nothing AndAlso Not marketIds.Contains(o.marketId) Then Continue For
            Dim status As String = If(o.sizeRemaining > 0 Or o.orderType <> "LIMIT", "EXECUTABLE", "EXECUTION_COMPLETE")
            If projection <> "ALL" And projection <> status Then Continue For
            Dim d As Dictionary(Of String, Object) = obj("betId", CStr(o.betId), "marketId", o.marketId, "selectionId", o.selectionId, "handicap", o.handicap,
                "priceSize", obj("price", o.price, "size", o.size), "bspLiability", o.bspLiability, "side", o.side, "status", status,
                "persistenceType", o.persistenceType, "orderType", o.orderType, "placedDate", isoDate(o.placedDate),
                "averagePriceMatched", o.averagePriceMatched, "sizeMatched", o.sizeMatched, "sizeRemaining", o.sizeRemaining,
                "sizeLapsed", o.sizeLapsed, "sizeCancelled", o.sizeCancelled, "sizeVoided", 0)
            If o.sizeMatched > 0 Then d("matchedDate") = isoDate(o.matchedDate)
            If o.customerOrderRef IsNot Nothing Then d("customerOrderRef") = o.customerOrderRef
            result.Add(d)
        Next
        Return obj("currentOrders", result, "moreAvailable", False)
    End Function

    ''' <summary>
    ''' By betStatus: SETTLED, settled bets with something matched; CANCELLED and LAPSED, limit
    ''' bets that ended with nothing matched, by whether a cancel or the market's end took what
    ''' was left. Filtered like listCurrentOrders; includeItemDescription adds the runner's name.
    ''' </summary>
    Private Function listClearedOrders(ByVal req As Dictionary(Of String, Object)) As Object
        Dim betIds As List(Of String) = strings(req, "betIds")
        Dim refs As List(Of String) = strings(req, "customerOrderRefs")
        Dim marketIds As List(Of String) = strings(req, "marketIds")
        Dim withDescription As Boolean = CStr(field(req, "includeItemDescription")).ToLower = "true"
        Dim betStatus As String = CStr(field(req, "betStatus"))
        Dim result As New List(Of Object)
        If betStatus = "SETTLED" Or betStatus = "CANCELLED" Or betStatus = "LAPSED" Then
            For Each o As StandInOrder In orders
                If betStatus = "SETTLED" And (Not o.settled Or o.sizeMatched = 0) Then Continue For
                If betStatus <> "SETTLED" And (o.sizeMatched <> 0 Or o.sizeRemaining <> 0 Or o.orderType <> "LIMIT") Then Continue For
                If betStatus = "CANCELLED" And o.sizeCancelled = 0 Then Continue For
                If betStatus = "LAPSED" And o.sizeCancelled <> 0 Then Continue For
                If betIds IsNot Nothing AndAlso Not betIds.Contains(CStr(o.betId)) Then Continue For
                If refs IsNot Nothing AndAlso Not refs.Contains(o.customerOrderRef) Then Continue For
                If marketIds IsNot Nothing AndAlso Not marketIds.Contains(o.marketId) Then Continue For
                Dim m As StandInMarket = findMarket(o.marketId)
                Dim d As Dictionary(Of String, Object) = obj("eventTypeId", CStr(m.eventTypeId), "eventId", CStr(m.eventId), "marketId", o.marketId,
                    "selectionId", o.selectionId, "handicap", o.handicap, "betId", CStr(o.betId), "placedDate", isoDate(o.placedDate),
                    "persistenceType", o.persistenceType, "orderType", o.orderType, "side", o.side, "betOutcome", If(o.profit >= 0, "WON", "LOST"),
                    "priceRequested", o.price, "settledDate", isoDate(o.settledDate), "lastMatchedDate", isoDate(o.matchedDate),
                    "betCount", 1, "priceMatched", o.averagePriceMatched, "sizeSettled", o.sizeMatched, "profit", o.profit)
                If o.customerOrderRef IsNot Nothing Then d("customerOrderRef") = o.customerOrderRef
                If withDescription Then
                    d("itemDescription") = obj("eventTypeDesc", m.eventTypeName, "eventDesc", m.eventName, "marketDesc", m.marketName,
                                               "marketStartTime", isoDate(m.startTime), "runnerDesc", findRunner(m, o.selectionId).runnerName)
                End If
                result.Add(d)
            Next
        End If
        Return obj("clearedOrders", result, "moreAvailable", False)
    End Function

    ''' <summary>
    ''' The profit or loss of the account's matched bets on each market if each runner wins; with
    ''' netOfCommission a win is shown less the market's commission.
    ''' </summary>
    Private Function listMarketProfitAndLoss(ByVal req As Dictionary(Of String, Object)) As Object
        Dim net As Boolean = CStr(field(req, "netOfCommission")).ToLower = "true"
        Dim result As New List(Of Object)
        For Each m As StandInMarket In selectMarkets(If(strings(req, "marketIds"), New List(Of String)))
            Dim pl As New List(Of Object)
            For Each r As StandInRunner In m.runners
                Dim w As Double = marketIfWin(m, r.selectionId)
                If net And w > 0 Then w -= w * m.baseRate / 100
                pl.Add(obj("selectionId", r.selectionId, "ifWin", Math.Round(w, 2)))
            Next
            result.Add(obj("marketId", m.marketId, "commissionApplied", m.baseRate, "profitAndLosses", pl))
        Next
        Return result
    End Function

    Private Function getAccountFunds() As Object
        Return obj("availableToBetBalance", availableToBet(), "exposure", exposure(), "discountRate", 0, "wallet", "UK")
    End Function

#End Region

End Class
