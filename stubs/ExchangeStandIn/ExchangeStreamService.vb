' A stand-in of the exchange's stream service for tests and local runs, part of the exchange
' stand-in so that both answer from one state: line-delimited JSON over plain TCP on 127.0.0.1.
' A client authenticates (with a session token that the REST side issued; the application key is
' not checked), subscribes to markets (marketSubscription) and to the account's orders
' (orderSubscription), and is sent an image of what it subscribed to and then every change of the
' stand-in's state: offers, traded volumes and market definitions (mcm), and each order placed,
' matched or cancelled through the REST side (ocm). The state is compared with what each client
' was last sent every 50 ms; a subscription with nothing to send gets a heartbeat.
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports System.Web.Script.Serialization

Partial Public Class StandInExchange

    Private streamListener As TcpListener
    Private ReadOnly streamSessions As New List(Of StreamSession)

    ''' <summary>The port of the stream service.</summary>
    Public ReadOnly Property streamPort As Integer

    ''' <summary>The stream service's address as the program's setting takes it, "tcp://127.0.0.1:port".</summary>
    Public ReadOnly Property streamAddress As String
        Get
            Return "tcp://127.0.0.1:" & streamPort
        End Get
    End Property

    Private Sub startStream(ByVal port As Integer)
        streamListener = New TcpListener(IPAddress.Loopback, port)
        streamListener.Start()
        _streamPort = CType(streamListener.LocalEndpoint, IPEndPoint).Port
        Dim l As TcpListener = streamListener
        Dim acceptor As New Thread(Sub()
                                       Do
                                           Dim client As TcpClient
                                           Try
                                               client = l.AcceptTcpClient()
                                           Catch ex As Exception
                                               Return
                                           End Try
                                           Dim session As New StreamSession(Me, client)
                                           SyncLock streamSessions
                                               streamSessions.Add(session)
                                           End SyncLock
                                           session.start()
                                       Loop
                                   End Sub) With {.IsBackground = True}
        acceptor.Start()
    End Sub

    Private Sub stopStream()
        If IsNothing(streamListener) Then Return
        streamListener.Stop()
        streamListener = Nothing
        SyncLock streamSessions
            For Each s As StreamSession In streamSessions
                s.close()
            Next
            streamSessions.Clear()
        End SyncLock
    End Sub

    ''' <summary>
    ''' One client of the stream service: a thread reads its requests, another sends the changes.
    ''' </summary>
    Private Class StreamSession
        Private ReadOnly owner As StandInExchange
        Private ReadOnly client As TcpClient
        Private ReadOnly writer As StreamWriter
        Private ReadOnly json As New JavaScriptSerializer
        Private ReadOnly sendSync As New Object
        Private closed As Boolean
        Private authenticated As Boolean
        Private clock As Long

        ' The market subscription: its id (-1: none), markets (Nothing: all), depth, heartbeat.
        Private marketSubId As Integer = -1
        Private marketIds As List(Of String)
        Private fullDepth As Boolean
        Private ladderLevels As Integer = 3
        Private marketHeartbeatMs As Integer = 5000
        Private marketImagePending As Boolean
        Private lastMarketSend As Date
        ''' <summary>What was last sent of each market: "def" (its definition) and per runner its offers.</summary>
        Private ReadOnly sentMarkets As New Dictionary(Of String, Dictionary(Of String, Object))

        Private orderSubId As Integer = -1
        Private orderHeartbeatMs As Integer = 5000
        Private orderImagePending As Boolean
        Private lastOrderSend As Date
        Private ReadOnly sentOrders As New Dictionary(Of Long, String)

        Public Sub New(ByVal owner_ As StandInExchange, ByVal client_ As TcpClient)
            owner = owner_
            client = client_
            writer = New StreamWriter(client.GetStream, New UTF8Encoding(False)) With {.NewLine = vbCrLf, .AutoFlush = True}
        End Sub

        Public Sub start()
            send(obj("op", "connection", "connectionId", "standin-" & client.Client.RemoteEndPoint.ToString))
            Dim reader As New Thread(AddressOf readRequests) With {.IsBackground = True}
            reader.Start()
            Dim pusher As New Thread(AddressOf pushChanges) With {.IsBackground = True}
            pusher.Start()
        End Sub

        Public Sub close()
            closed = True
            Try
                client.Close()
            Catch ex As Exception
            End Try
        End Sub

        Private Sub send(ByVal message As Dictionary(Of String, Object))
            SyncLock sendSync
                If closed Then Return
                Try
                    writer.WriteLine(json.Serialize(message))
                Catch ex As Exception
                    close()
                End Try
            End SyncLock
        End Sub

        Private Sub status(ByVal id As Object, ByVal errorCode As String, ByVal closeAfter As Boolean)
            Dim m As Dictionary(Of String, Object) = obj("op", "status", "id", id, "statusCode", If(IsNothing(errorCode), "SUCCESS", "FAILURE"), "connectionClosed", closeAfter)
            If Not IsNothing(errorCode) Then m("errorCode") = errorCode : m("errorMessage") = errorCode
            send(m)
            If closeAfter Then close()
        End Sub

        Private Sub readRequests()
            Try
                Dim reader As New StreamReader(client.GetStream, Encoding.UTF8)
                Do While Not closed
                    Dim line As String = reader.ReadLine()
                    If IsNothing(line) Then Exit Do
                    If line.Trim = "" Then Continue Do
                    Dim req As Dictionary(Of String, Object) = json.DeserializeObject(line)
                    Dim id As Object = field(req, "id")
                    Dim op As String = CStr(field(req, "op"))
                    If op = "authentication" Then
                        authenticated = Not IsNothing(owner.sessionUser(CStr(field(req, "session"))))
                        status(id, If(authenticated, Nothing, "INVALID_SESSION_INFORMATION"), Not authenticated)
                    ElseIf Not authenticated Then
                        status(id, "NO_SESSION", True)
                    ElseIf op = "heartbeat" Then
                        status(id, Nothing, False)
                    ElseIf op = "marketSubscription" Then
                        SyncLock owner.sync
                            marketSubId = CInt(num(id))
                            marketIds = strings(field(req, "marketFilter"), "marketIds")
                            Dim fields As List(Of String) = If(strings(field(req, "marketDataFilter"), "fields"), New List(Of String))
                            fullDepth = fields.Contains("EX_ALL_OFFERS")
                            ladderLevels = CInt(num(If(field(field(req, "marketDataFilter"), "ladderLevels"), 3)))
                            marketHeartbeatMs = CInt(num(If(field(req, "heartbeatMs"), 5000)))
                            sentMarkets.Clear()
                            marketImagePending = True
                        End SyncLock
                        status(id, Nothing, False)
                    ElseIf op = "orderSubscription" Then
                        SyncLock owner.sync
                            orderSubId = CInt(num(id))
                            orderHeartbeatMs = CInt(num(If(field(req, "heartbeatMs"), 5000)))
                            sentOrders.Clear()
                            orderImagePending = True
                        End SyncLock
                        status(id, Nothing, False)
                    Else
                        status(id, "INVALID_REQUEST", False)
                    End If
                Loop
            Catch ex As Exception
            End Try
            close()
        End Sub

        Private Sub pushChanges()
            Do While Not closed
                Thread.Sleep(50)
                Dim messages As New List(Of Dictionary(Of String, Object))
                SyncLock owner.sync
                    If marketSubId >= 0 Then
                        Dim m As Dictionary(Of String, Object) = marketChanges()
                        If Not IsNothing(m) Then messages.Add(m)
                    End If
                    If orderSubId >= 0 Then
                        Dim m As Dictionary(Of String, Object) = orderChanges()
                        If Not IsNothing(m) Then messages.Add(m)
                    End If
                End SyncLock
                For Each m As Dictionary(Of String, Object) In messages
                    send(m)
                Next
            Loop
        End Sub

        ''' <summary>
        ''' The change message (op "mcm" or "ocm") of subscription id with the changes of list under
        ''' listName when there are any or it is an image; else a heartbeat once nothing was sent
        ''' for heartbeatMs, else Nothing. lastSend is when the subscription's last message went.
        ''' </summary>
        Private Function changeMessage(ByVal op As String, ByVal id As Integer, ByVal image As Boolean, ByVal listName As String, ByVal list As List(Of Object),
                                       ByRef lastSend As Date, ByVal heartbeatMs As Integer) As Dictionary(Of String, Object)
            Dim heartbeat As Boolean = list.Count = 0 And Not image
            If heartbeat AndAlso (Date.UtcNow - lastSend).TotalMilliseconds < heartbeatMs Then Return Nothing
            lastSend = Date.UtcNow
            clock += 1
            Dim m As Dictionary(Of String, Object) = obj("op", op, "id", id, "clk", CStr(clock), "pt", epochMs(Date.UtcNow))
            If image Then
                m("ct") = "SUB_IMAGE"
                m("initialClk") = CStr(clock)
            End If
            If heartbeat Then
                m("ct") = "HEARTBEAT"
            Else
                m(listName) = list
            End If
            Return m
        End Function

        ''' <summary>
        ''' The mcm message of what changed on the subscribed markets since the last one (all of it
        ''' after a subscription), a heartbeat when nothing changed for a heartbeat interval, or
        ''' Nothing.
        ''' </summary>
        Private Function marketChanges() As Dictionary(Of String, Object)
            Dim image As Boolean = marketImagePending
            marketImagePending = False
            Dim mcs As New List(Of Object)
            For Each m As StandInMarket In owner.markets
                If Not IsNothing(marketIds) AndAlso Not marketIds.Contains(m.marketId) Then Continue For
                Dim now_ As Dictionary(Of String, Object) = marketState(m)
                Dim before As Dictionary(Of String, Object) = Nothing
                sentMarkets.TryGetValue(m.marketId, before)
                Dim mc As Dictionary(Of String, Object) = obj("id", m.marketId)
                If IsNothing(before) Then
                    mc("img") = True
                    before = New Dictionary(Of String, Object)
                End If
                If CStr(now_("def")) <> CStr(If(before.ContainsKey("def"), before("def"), "")) Then mc("marketDefinition") = json.DeserializeObject(CStr(now_("def")))
                Dim rcs As New List(Of Object)
                For Each r As StandInRunner In m.runners
                    Dim key As String = CStr(r.selectionId)
                    Dim rNow As Dictionary(Of String, Object) = now_(key)
                    Dim rBefore As Dictionary(Of String, Object) = If(before.ContainsKey(key), before(key), New Dictionary(Of String, Object))
                    Dim rc As Dictionary(Of String, Object) = obj("id", r.selectionId)
                    If r.handicap <> 0 Then rc("hc") = r.handicap
                    For Each f As String In rNow.Keys
                        Dim changes As Object = fieldChanges(f, rNow(f), If(rBefore.ContainsKey(f), rBefore(f), Nothing))
                        If Not IsNothing(changes) Then rc(f) = changes
                    Next
                    If rc.Count > If(r.handicap <> 0, 2, 1) Then rcs.Add(rc)
                Next
                If rcs.Count > 0 Then mc("rc") = rcs
                sentMarkets(m.marketId) = now_
                If mc.Count > 1 Then mcs.Add(mc)
            Next
            Return changeMessage("mcm", marketSubId, image, "mc", mcs, lastMarketSend, marketHeartbeatMs)
        End Function

        ''' <summary>
        ''' A market as the stream sends it: "def" its definition as JSON text, and per runner
        ''' (by selection id) its offers, traded volumes ("trd", price to size), last traded price
        ''' and total matched. Offers are full depth ("atb", "atl": price to size) or the best
        ''' levels ("bdatb", "bdatl": level to [price, size]).
        ''' </summary>
        Private Function marketState(ByVal m As StandInMarket) As Dictionary(Of String, Object)
            Dim runnersDef As New List(Of Object)
            For Each r As StandInRunner In m.runners
                Dim d As Dictionary(Of String, Object) = obj("id", r.selectionId, "status", r.status, "sortPriority", runnersDef.Count + 1, "adjustmentFactor", 0)
                If r.handicap <> 0 Then d("hc") = r.handicap
                runnersDef.Add(d)
            Next
            Dim state As Dictionary(Of String, Object) = obj("def", json.Serialize(obj("status", m.status, "inPlay", m.inPlay, "betDelay", m.betDelay,
                "eventId", CStr(m.eventId), "eventTypeId", CStr(m.eventTypeId), "competitionId", If(m.competitionId = 0, "", CStr(m.competitionId)), "countryCode", m.countryCode,
                "venue", m.venue, "marketType", m.marketType, "turnInPlayEnabled", m.turnInPlayEnabled,
                "numberOfWinners", m.numberOfWinners, "bspMarket", m.bspMarket, "marketTime", m.startTime.ToUniversalTime.ToString("yyyy-MM-dd'T'HH:mm:ss.fff'Z'", CultureInfo.InvariantCulture),
                "version", m.version, "runners", runnersDef)))
            For Each r As StandInRunner In m.runners
                Dim back = owner.offers(m, r, "BACK").Where(Function(p) p.Value > 0).OrderByDescending(Function(p) p.Key).ToList
                Dim lay = owner.offers(m, r, "LAY").Where(Function(p) p.Value > 0).OrderBy(Function(p) p.Key).ToList
                Dim rs As New Dictionary(Of String, Object)
                If fullDepth Then
                    rs("atb") = back.ToDictionary(Function(p) p.Key, Function(p) Math.Round(p.Value, 2))
                    rs("atl") = lay.ToDictionary(Function(p) p.Key, Function(p) Math.Round(p.Value, 2))
                Else
                    rs("bdatb") = levelsOf(back)
                    rs("bdatl") = levelsOf(lay)
                End If
                rs("trd") = r.traded.ToDictionary(Function(p) p.Key, Function(p) Math.Round(p.Value, 2))
                rs("ltp") = r.lastPriceTraded
                rs("tv") = r.totalMatched
                state(CStr(r.selectionId)) = rs
            Next
            Return state
        End Function

        Private Function levelsOf(ByVal ladder As List(Of KeyValuePair(Of Double, Double))) As Dictionary(Of Double, Double())
            Dim d As New Dictionary(Of Double, Double())
            For i As Integer = 0 To Math.Min(ladderLevels, ladder.Count) - 1
                d(i) = {ladder(i).Key, Math.Round(ladder(i).Value, 2)}
            Next
            Return d
        End Function

        ''' <summary>
        ''' What the stream sends of field f that changed from before to now: the offers or
        ''' volumes that changed as [price, size] or [level, price, size] (size 0: gone), a new
        ''' number, or Nothing when nothing changed.
        ''' </summary>
        Private Shared Function fieldChanges(ByVal f As String, ByVal now_ As Object, ByVal before As Object) As Object
            If TypeOf now_ Is Double Then
                If Not IsNothing(before) AndAlso CDbl(before) = CDbl(now_) Then Return Nothing
                If IsNothing(before) And CDbl(now_) = 0 Then Return Nothing
                Return now_
            End If
            Dim changes As New List(Of Object)
            If f.StartsWith("bd") Then
                Dim n As Dictionary(Of Double, Double()) = now_
                Dim b As Dictionary(Of Double, Double()) = If(before, New Dictionary(Of Double, Double()))
                For Each level As Double In n.Keys.Union(b.Keys).OrderBy(Function(x) x)
                    Dim v As Double() = If(n.ContainsKey(level), n(level), {0.0, 0.0})
                    If Not b.ContainsKey(level) OrElse b(level)(0) <> v(0) OrElse b(level)(1) <> v(1) Then changes.Add(New Object() {level, v(0), v(1)})
                Next
            Else
                Dim n As Dictionary(Of Double, Double) = now_
                Dim b As Dictionary(Of Double, Double) = If(before, New Dictionary(Of Double, Double))
                For Each price As Double In n.Keys.Union(b.Keys).OrderBy(Function(x) x)
                    Dim v As Double = If(n.ContainsKey(price), n(price), 0)
                    If Not b.ContainsKey(price) OrElse b(price) <> v Then changes.Add(New Object() {price, v})
                Next
            End If
            If changes.Count = 0 Then Return Nothing
            Return changes
        End Function

        ''' <summary>
        ''' The ocm message of the orders that changed since the last one (all open orders after a
        ''' subscription), a heartbeat when nothing changed for a heartbeat interval, or Nothing.
        ''' An order that ended with nothing matched is sent only when it was sent before.
        ''' </summary>
        Private Function orderChanges() As Dictionary(Of String, Object)
            Dim image As Boolean = orderImagePending
            orderImagePending = False
            Dim byMarket As New Dictionary(Of String, Dictionary(Of String, List(Of Object)))
            For Each o As StandInOrder In owner.orders
                If o.settled Then Continue For
                Dim uo As Dictionary(Of String, Object) = streamOrder(o)
                Dim text As String = json.Serialize(uo)
                Dim last As String = Nothing
                If sentOrders.TryGetValue(o.betId, last) Then
                    If last = text Then Continue For
                ElseIf o.orderType = "LIMIT" And o.sizeMatched = 0 And o.sizeRemaining = 0 Then
                    Continue For
                End If
                sentOrders(o.betId) = text
                If Not byMarket.ContainsKey(o.marketId) Then byMarket(o.marketId) = New Dictionary(Of String, List(Of Object))
                Dim runnerKey As String = o.selectionId & "|" & o.handicap.ToString(CultureInfo.InvariantCulture)
                If Not byMarket(o.marketId).ContainsKey(runnerKey) Then byMarket(o.marketId)(runnerKey) = New List(Of Object)
                byMarket(o.marketId)(runnerKey).Add(uo)
            Next
            Dim ocs As New List(Of Object)
            For Each market In byMarket
                Dim orcs As New List(Of Object)
                For Each runner In market.Value
                    Dim parts() As String = runner.Key.Split("|"c)
                    Dim orc As Dictionary(Of String, Object) = obj("id", CLng(parts(0)), "uo", runner.Value)
                    Dim hc As Double = Double.Parse(parts(1), CultureInfo.InvariantCulture)
                    If hc <> 0 Then orc("hc") = hc
                    orcs.Add(orc)
                Next
                ocs.Add(obj("id", market.Key, "orc", orcs))
            Next
            Return changeMessage("ocm", orderSubId, image, "oc", ocs, lastOrderSend, orderHeartbeatMs)
        End Function

        ''' <summary>
        ''' An order in the stream's short form; dates are ms since 1970.
        ''' </summary>
        Private Shared Function streamOrder(ByVal o As StandInOrder) As Dictionary(Of String, Object)
            Dim executable As Boolean = o.sizeRemaining > 0 Or (o.orderType <> "LIMIT" And Not o.settled)
            Dim uo As Dictionary(Of String, Object) = obj("id", CStr(o.betId), "p", o.price, "s", o.size, "bsp", o.bspLiability,
                "side", If(o.side = "BACK", "B", "L"), "status", If(executable, "E", "EC"),
                "pt", If(o.persistenceType = "PERSIST", "P", If(o.persistenceType = "MARKET_ON_CLOSE", "MOC", "L")),
                "ot", If(o.orderType = "LIMIT_ON_CLOSE", "LOC", If(o.orderType = "MARKET_ON_CLOSE", "MOC", "L")),
                "pd", epochMs(o.placedDate), "avp", o.averagePriceMatched, "sm", o.sizeMatched, "sr", o.sizeRemaining,
                "sl", Math.Round(o.sizeLapsed, 2), "sc", o.sizeCancelled, "sv", 0)
            If o.sizeMatched > 0 Then uo("md") = epochMs(o.matchedDate)
            If Not IsNothing(o.customerOrderRef) Then uo("rfo") = o.customerOrderRef
            Return uo
        End Function

        Private Shared Function epochMs(ByVal d As Date) As Long
            Return CLng((d.ToUniversalTime - New Date(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)).TotalMilliseconds)
        End Function
    End Class

End Class
