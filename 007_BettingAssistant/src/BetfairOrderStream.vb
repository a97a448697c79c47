Imports System.Globalization
Imports Newtonsoft.Json

''' <summary>
''' Order stream of the exchange. exchAPI holds one for the live account and one for the replay
''' of historic markets, which also keeps the test bets and balance of that replay.
''' The orders are kept in the exchange's currentOrder shape, keyed by betId. Test bets take ids
''' from 1 up, so they stay at or below the 99000000 that exchAPI routes here. An executable test
''' bet is matched against the latest prices of the tab it was placed from, when it is placed and
''' again whenever the orders are read.
''' </summary>
Public Class BetfairOrderStream

    ''' <summary>
    ''' Raised after the orders changed.
    ''' </summary>
    Public Shared Event ordersUpdated()

    Private ReadOnly orders As New Hashtable
    Private ReadOnly clearedOrders As New Hashtable
    ''' <summary>
    ''' The tab whose prices an order is matched against, and its ticks away from best, by betId.
    ''' </summary>
    Private ReadOnly orderTabs As New Hashtable
    Private ReadOnly orderTicks As New Hashtable
    ''' <summary>
    ''' Callbacks waiting for the outcome of the next test bets placed.
    ''' </summary>
    Private ReadOnly historicCallBacks As New List(Of BetCallBack)
    Private ReadOnly ordersSync As New Object
    Private nextBetId As Long = 1
    ''' <summary>
    ''' Sum of the profits of the settled test bets.
    ''' </summary>
    Private settledProfit As Double

    ''' <summary>
    ''' Registers a callback that is invoked with the outcome of the next test bets placed.
    ''' </summary>
    Public Sub addHistoricBetCallBack(ByVal cb As BetCallBack)
        SyncLock ordersSync
            If Not historicCallBacks.Contains(cb) Then historicCallBacks.Add(cb)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Balance of the replay account: the settled profit, less the worst loss the open test bets
    ''' can still make.
    ''' </summary>
    Public Function getHistoricBalance() As GetAccountFundsResp
        Dim resp As New GetAccountFundsResp
        SyncLock ordersSync
            Dim markets As New Hashtable
            For Each order As Hashtable In orders.Values
                If Not markets.ContainsKey(order("marketId")) Then markets.Add(order("marketId"), New ArrayList)
                markets(order("marketId")).Add(order)
            Next
            Dim exposure As Double = 0
            For Each marketOrders As ArrayList In markets.Values
                exposure += marketExposure(marketOrders)
            Next
            resp.balance = settledProfit
            resp.exposure = exposure
            resp.availBalance = settledProfit - exposure
        End SyncLock
        Return resp
    End Function

    ''' <summary>
    ''' Worst loss of one market's open bets over the outcomes "selection s wins" for every
    ''' selection bet on, and "another selection wins". Unmatched stakes count as if matched.
    ''' </summary>
    Private Function marketExposure(ByVal marketOrders As ArrayList) As Double
        Dim outcomes As New ArrayList
        outcomes.Add("")
        For Each order As Hashtable In marketOrders
            Dim key As String = order("selectionId").ToString & "_" & order("handicap").ToString
            If Not outcomes.Contains(key) Then outcomes.Add(key)
        Next
        Dim worst As Double = 0
        For Each winner As String In outcomes
            Dim pl As Double = 0
            For Each order As Hashtable In marketOrders
                Dim key As String = order("selectionId").ToString & "_" & order("handicap").ToString
                Dim matched As Double = order("sizeMatched")
                Dim remaining As Double = order("sizeRemaining")
                Dim won As Double = matched * (order("averagePriceMatched") - 1) + remaining * (order("priceSize")("price") - 1)
                Dim stake As Double = matched + remaining
                If order("side") = "BACK" Then
                    pl += If(key = winner, won, -stake)
                Else
                    pl += If(key = winner, -won, stake)
                End If
            Next
            If pl < worst Then worst = pl
        Next
        Return -worst
    End Function

    ''' <summary>
    ''' placeOrders of the replay: reqParameters is the request body, the reply is the exchange's
    ''' reply. With fillOrKill the part not matched at once lapses. A placedDate of
    ''' Date.MinValue means now.
    ''' </summary>
    Public Function placeTestBets(ByVal reqParameters As String, ByVal fillOrKill As Boolean, ByVal ticksAwayFromBest As Integer, ByVal placedDate As Date, ByVal historicCallBack As BetCallBack, ByVal tb As betfairTabPage) As String
        Dim req As Hashtable = JSON.JSON.JsonDecode(reqParameters)
        Dim reports As New ArrayList
        Dim placed As New ArrayList
        If placedDate = Date.MinValue Then placedDate = Now
        SyncLock ordersSync
            For Each instr As Hashtable In req("instructions")
                Dim limit As Hashtable = instr("limitOrder")
                Dim order As New Hashtable
                Dim betId As Long = nextBetId
                nextBetId += 1
                order("betId") = betId.ToString
                order("marketId") = req("marketId")
                order("selectionId") = CLng(instr("selectionId"))
                order("handicap") = If(IsNothing(instr("handicap")), 0.0, CDbl(instr("handicap")))
                order("priceSize") = New Hashtable From {{"price", CDbl(limit("price"))}, {"size", CDbl(limit("size"))}}
                order("bspLiability") = 0.0
                order("side") = instr("side")
                order("status") = "EXECUTABLE"
                order("persistenceType") = limit("persistenceType")
                order("orderType") = instr("orderType")
                order("placedDate") = isoDate(placedDate)
                order("averagePriceMatched") = 0.0
                order("sizeMatched") = 0.0
                order("sizeRemaining") = CDbl(limit("size"))
                order("sizeLapsed") = 0.0
                order("sizeCancelled") = 0.0
                order("sizeVoided") = 0.0
                If instr.ContainsKey("customerOrderRef") Then order("customerOrderRef") = instr("customerOrderRef")
                If req.ContainsKey("customerStrategyRef") Then order("customerStrategyRef") = req("customerStrategyRef")
                orders(betId) = order
                orderTabs(betId) = tb
                orderTicks(betId) = ticksAwayFromBest
                matchOrder(betId)
                If fillOrKill And order("sizeRemaining") > 0 Then
                    order("sizeLapsed") = order("sizeRemaining")
                    order("sizeRemaining") = 0.0
                    order("status") = "EXECUTION_COMPLETE"
                End If
                placed.Add(order)
                reports.Add(New Hashtable From {{"status", "SUCCESS"}, {"instruction", instr}, {"betId", order("betId")},
                                                {"placedDate", order("placedDate")}, {"averagePriceMatched", order("averagePriceMatched")},
                                                {"sizeMatched", order("sizeMatched")}, {"orderStatus", order("status")}})
            Next
        End SyncLock
        invokeCallBacks(historicCallBack, placed, tb)
        RaiseEvent ordersUpdated()
        Return reply(req("marketId"), reports)
    End Function

    ''' <summary>
    ''' cancelOrders of the replay. Each instruction takes back sizeReduction of the bet's
    ''' unmatched stake, or all of it when no reduction is given. cancelAllOfMarket cancels every
    ''' executable bet of the request's market instead; with lapse the stake taken back counts as
    ''' lapsed rather than cancelled.
    ''' </summary>
    Public Function cancelTestBets(ByVal reqParameters As String, ByVal cancelAllOfMarket As Boolean, ByVal lapse As Boolean) As String
        Dim req As Hashtable = JSON.JSON.JsonDecode(reqParameters)
        Dim reports As New ArrayList
        Dim instructions As New ArrayList
        SyncLock ordersSync
            If cancelAllOfMarket Or IsNothing(req("instructions")) Then
                For Each order As Hashtable In orders.Values
                    If order("marketId") = req("marketId") And order("status") = "EXECUTABLE" Then
                        instructions.Add(New Hashtable From {{"betId", order("betId")}})
                    End If
                Next
            Else
                instructions = req("instructions")
            End If
            For Each instr As Hashtable In instructions
                Dim betId As Long = CLng(instr("betId"))
                Dim order As Hashtable = orders(betId)
                If IsNothing(order) OrElse order("status") <> "EXECUTABLE" Then
                    reports.Add(New Hashtable From {{"status", "FAILURE"}, {"errorCode", "BET_TAKEN_OR_LAPSED"}, {"instruction", instr}})
                    Continue For
                End If
                Dim size As Double = order("sizeRemaining")
                If Not IsNothing(instr("sizeReduction")) Then size = Math.Min(size, CDbl(instr("sizeReduction")))
                order("sizeRemaining") = order("sizeRemaining") - size
                If lapse Then
                    order("sizeLapsed") = order("sizeLapsed") + size
                Else
                    order("sizeCancelled") = order("sizeCancelled") + size
                End If
                If order("sizeRemaining") = 0 Then order("status") = "EXECUTION_COMPLETE"
                reports.Add(New Hashtable From {{"status", "SUCCESS"}, {"instruction", instr}, {"sizeCancelled", size}, {"cancelledDate", isoDate(Now)}})
            Next
        End SyncLock
        RaiseEvent ordersUpdated()
        Return reply(req("marketId"), reports)
    End Function

    ''' <summary>
    ''' replaceOrders of the replay: the unmatched stake of each bet is cancelled and placed again
    ''' at newPrice, with the same persistence, as a new bet. The bets placed are passed to
    ''' historicCallBack. replaySpeed is not used: the replay's test bets take no bet delay.
    ''' </summary>
    Public Function updateTestBet(ByVal reqParameters As String, ByVal replaySpeed As Decimal, ByVal historicCallBack As BetCallBack, ByVal ticksAwayFromBest As Integer, ByVal tb As betfairTabPage) As String
        Dim req As Hashtable = JSON.JSON.JsonDecode(reqParameters)
        Dim reports As New ArrayList
        Dim placed As New ArrayList
        SyncLock ordersSync
            For Each instr As Hashtable In req("instructions")
                Dim betId As Long = CLng(instr("betId"))
                Dim order As Hashtable = orders(betId)
                Dim cancelReport As Hashtable
                If IsNothing(order) OrElse order("status") <> "EXECUTABLE" Then
                    cancelReport = New Hashtable From {{"status", "FAILURE"}, {"errorCode", "BET_TAKEN_OR_LAPSED"}, {"instruction", New Hashtable From {{"betId", instr("betId")}}}}
                    reports.Add(New Hashtable From {{"status", "FAILURE"}, {"errorCode", "BET_TAKEN_OR_LAPSED"}, {"cancelInstructionReport", cancelReport}})
                    Continue For
                End If
                Dim size As Double = order("sizeRemaining")
                order("sizeCancelled") = order("sizeCancelled") + size
                order("sizeRemaining") = 0.0
                order("status") = "EXECUTION_COMPLETE"
                cancelReport = New Hashtable From {{"status", "SUCCESS"}, {"instruction", New Hashtable From {{"betId", instr("betId")}}}, {"sizeCancelled", size}, {"cancelledDate", isoDate(Now)}}

                Dim newOrder As Hashtable = order.Clone
                Dim newBetId As Long = nextBetId
                nextBetId += 1
                newOrder("betId") = newBetId.ToString
                newOrder("priceSize") = New Hashtable From {{"price", CDbl(instr("newPrice"))}, {"size", size}}
                newOrder("status") = "EXECUTABLE"
                newOrder("placedDate") = isoDate(Now)
                newOrder.Remove("matchedDate")
                newOrder("averagePriceMatched") = 0.0
                newOrder("sizeMatched") = 0.0
                newOrder("sizeRemaining") = size
                newOrder("sizeLapsed") = 0.0
                newOrder("sizeCancelled") = 0.0
                newOrder("sizeVoided") = 0.0
                orders(newBetId) = newOrder
                orderTabs(newBetId) = tb
                orderTicks(newBetId) = ticksAwayFromBest
                matchOrder(newBetId)
                placed.Add(newOrder)
                Dim placeReport As New Hashtable From {{"status", "SUCCESS"}, {"betId", newOrder("betId")}, {"placedDate", newOrder("placedDate")},
                                                       {"averagePriceMatched", newOrder("averagePriceMatched")}, {"sizeMatched", newOrder("sizeMatched")},
                                                       {"orderStatus", newOrder("status")}}
                reports.Add(New Hashtable From {{"status", "SUCCESS"}, {"cancelInstructionReport", cancelReport}, {"placeInstructionReport", placeReport}})
            Next
        End SyncLock
        invokeCallBacks(historicCallBack, placed, tb)
        RaiseEvent ordersUpdated()
        Return reply(req("marketId"), reports)
    End Function

    ''' <summary>
    ''' updateOrders of the replay: sets newPersistenceType on each executable bet.
    ''' </summary>
    Public Function updateTestBetPersistence(ByVal reqParameters As String) As String
        Dim req As Hashtable = JSON.JSON.JsonDecode(reqParameters)
        Dim reports As New ArrayList
        SyncLock ordersSync
            For Each instr As Hashtable In req("instructions")
                Dim order As Hashtable = orders(CLng(instr("betId")))
                If IsNothing(order) OrElse order("status") <> "EXECUTABLE" Then
                    reports.Add(New Hashtable From {{"status", "FAILURE"}, {"errorCode", "BET_TAKEN_OR_LAPSED"}, {"instruction", instr}})
                Else
                    order("persistenceType") = instr("newPersistenceType")
                    reports.Add(New Hashtable From {{"status", "SUCCESS"}, {"instruction", instr}})
                End If
            Next
        End SyncLock
        RaiseEvent ordersUpdated()
        Return reply(req("marketId"), reports)
    End Function

    ''' <summary>
    ''' The bets of a market (marketId without its "1." prefix) in the shape exchAPI reads from
    ''' the exchange: a bet partly matched gives a matched and an unmatched entry. Bets on the
    ''' selections of settledSelecIds ("id_hc" to "id_hc_WINNER" or "id_hc_LOSER") are settled
    ''' first and left out. Nothing when the market has no bets.
    ''' </summary>
    Public Function getCurrentBets(ByVal marketId As String, ByVal settledSelecIds As Hashtable) As MUBet()
        Dim result As New List(Of MUBet)
        Dim changed As Boolean
        SyncLock ordersSync
            changed = rematchOrders()
            settleOrders(settledSelecIds)
            For Each order As Hashtable In orders.Values
                If Mid(order("marketId"), 3) <> marketId Then Continue For
                Dim bet As New MUBet
                bet.betId = CLng(order("betId"))
                bet.betType = If(order("side") = "BACK", BetTypeEnum.B, BetTypeEnum.L)
                bet.handicap = order("handicap")
                bet.marketId = CInt(Mid(order("marketId"), 3))
                bet.selectionId = order("selectionId")
                bet.placedDate = CDate(order("placedDate"))
                bet.betCategoryType = BetCategoryTypeEnum.E
                Select Case order("persistenceType")
                    Case "PERSIST"
                        bet.betPersistenceType = BetPersistenceTypeEnum.IP
                    Case "MARKET_ON_CLOSE"
                        bet.betPersistenceType = BetPersistenceTypeEnum.SP
                    Case Else
                        bet.betPersistenceType = BetPersistenceTypeEnum.NONE
                End Select
                If order.ContainsKey("customerOrderRef") AndAlso IsNumeric(order("customerOrderRef")) Then bet.orderSeq = order("customerOrderRef")
                If order.ContainsKey("customerStrategyRef") Then bet.customerRef = order("customerStrategyRef")
                bet.requestedPrice = order("priceSize")("price")
                If order("sizeMatched") > 0 Then
                    bet.betStatus = BetStatusEnum.M
                    bet.price = order("averagePriceMatched")
                    bet.size = order("sizeMatched")
                    bet.sizeMatched = order("sizeMatched")
                    bet.requestedSize = order("sizeMatched")
                    bet.matchedDate = CDate(order("matchedDate"))
                    bet.matchedPortionDate = bet.matchedDate
                    result.Add(bet)
                End If
                If order("sizeRemaining") > 0 Then
                    Dim unmatched As MUBet = bet.getClone
                    unmatched.betStatus = BetStatusEnum.U
                    unmatched.price = order("priceSize")("price")
                    unmatched.size = order("sizeRemaining")
                    unmatched.requestedSize = order("sizeRemaining")
                    unmatched.matchedDate = Nothing
                    result.Add(unmatched)
                End If
            Next
        End SyncLock
        If changed Then RaiseEvent ordersUpdated()
        If result.Count = 0 Then Return Nothing
        Return result.ToArray
    End Function

    ''' <summary>
    ''' listCurrentOrders of the replay: postData is the request body (betIds, marketIds,
    ''' orderProjection), the reply the exchange's.
    ''' </summary>
    Public Function listCurrentOrdersHistoric(ByVal postData As String) As String
        Dim req As Hashtable = JSON.JSON.JsonDecode(postData)
        Dim list As New ArrayList
        Dim changed As Boolean
        Dim text As String
        SyncLock ordersSync
            changed = rematchOrders()
            For Each order As Hashtable In orders.Values
                If Not selected(order, req) Then Continue For
                Select Case req("orderProjection")
                    Case "EXECUTABLE"
                        If order("status") <> "EXECUTABLE" Then Continue For
                    Case "EXECUTION_COMPLETE"
                        If order("status") <> "EXECUTION_COMPLETE" Then Continue For
                End Select
                list.Add(order)
            Next
            text = JsonConvert.SerializeObject(New Hashtable From {{"currentOrders", list}, {"moreAvailable", False}})
        End SyncLock
        If changed Then RaiseEvent ordersUpdated()
        Return text
    End Function

    ''' <summary>
    ''' listClearedOrders of the replay: the settled test bets selected by betIds and marketIds.
    ''' </summary>
    Public Function listClearedOrdersHistoric(ByVal postData As String) As String
        Dim req As Hashtable = JSON.JSON.JsonDecode(postData)
        Dim list As New ArrayList
        SyncLock ordersSync
            For Each order As Hashtable In clearedOrders.Values
                If selected(order, req) Then list.Add(order)
            Next
            Return JsonConvert.SerializeObject(New Hashtable From {{"clearedOrders", list}, {"moreAvailable", False}})
        End SyncLock
    End Function

    Private Function selected(ByVal order As Hashtable, ByVal req As Hashtable) As Boolean
        If Not IsNothing(req("betIds")) AndAlso req("betIds").Count > 0 Then
            Dim found As Boolean = False
            For Each id As Object In req("betIds")
                If CLng(id) = CLng(order("betId")) Then found = True
            Next
            If Not found Then Return False
        End If
        If Not IsNothing(req("marketIds")) AndAlso req("marketIds").Count > 0 Then
            If Not req("marketIds").Contains(order("marketId")) Then Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Matches as much of the bet's unmatched stake as the tab's latest prices offer, at the
    ''' offered prices, best first. An offer counts when it is better than the bet's price by at
    ''' least the bet's ticks away from best (0: at the bet's price or better).
    ''' </summary>
    Private Sub matchOrder(ByVal betId As Long)
        Dim order As Hashtable = orders(betId)
        Dim tb As betfairTabPage = orderTabs(betId)
        If IsNothing(tb) OrElse IsNothing(tb.marketPricesDecomp) OrElse order("status") <> "EXECUTABLE" Then Exit Sub
        Dim prices As Object = tb.marketPricesDecomp.runnerTable(order("selectionId").ToString & "_" & getVal(order("handicap")).ToString)
        If IsNothing(prices) Then Exit Sub
        Dim isBack As Boolean = order("side") = "BACK"
        Dim limit As Decimal = order("priceSize")("price")
        For t As Integer = 1 To CInt(orderTicks(betId))
            limit = If(isBack, getNextOdds(limit, False, tb.asianMarket), getPrevOdds(limit, False, tb.asianMarket))
        Next
        Dim offerOdds As Object = If(isBack, prices.backOdds, prices.layOdds)
        Dim offerAmounts As Object = If(isBack, prices.backAmounts, prices.layAmounts)
        Dim matched As Double = order("sizeMatched")
        Dim value As Double = matched * order("averagePriceMatched")
        For i As Integer = 0 To offerOdds.Count - 1
            Dim odds As Double = offerOdds(i)
            If order("sizeRemaining") <= 0 Or odds <= 0 Then Exit For
            If (isBack And odds < limit) Or (Not isBack And odds > limit) Then Exit For
            Dim size As Double = Math.Min(order("sizeRemaining"), CDbl(offerAmounts(i)))
            If size <= 0 Then Continue For
            matched += size
            value += size * odds
            order("sizeRemaining") = Math.Round(order("sizeRemaining") - size, 2)
        Next
        If matched > order("sizeMatched") Then
            order("sizeMatched") = Math.Round(matched, 2)
            order("averagePriceMatched") = Math.Round(value / matched, 2)
            order("matchedDate") = isoDate(Now)
            If order("sizeRemaining") <= 0 Then order("status") = "EXECUTION_COMPLETE"
        End If
    End Sub

    ''' <summary>
    ''' Matches the executable bets again; True when any got matched.
    ''' </summary>
    Private Function rematchOrders() As Boolean
        Dim changed As Boolean = False
        For Each betId As Long In New ArrayList(orders.Keys)
            Dim before As Double = orders(betId)("sizeMatched")
            matchOrder(betId)
            If orders(betId)("sizeMatched") <> before Then changed = True
        Next
        Return changed
    End Function

    ''' <summary>
    ''' Moves the bets on settled selections to the cleared orders with their profit, which is
    ''' added to the balance. The unmatched stake lapses.
    ''' </summary>
    Private Sub settleOrders(ByVal settledSelecIds As Hashtable)
        If IsNothing(settledSelecIds) Then Exit Sub
        For Each betId As Long In New ArrayList(orders.Keys)
            Dim order As Hashtable = orders(betId)
            Dim key As String = order("selectionId").ToString & "_" & getVal(order("handicap")).ToString
            If Not settledSelecIds.ContainsKey(key) Then Continue For
            Dim winner As Boolean = settledSelecIds(key).ToString.EndsWith("_WINNER")
            Dim matched As Double = order("sizeMatched")
            Dim profit As Double
            If order("side") = "BACK" Then
                profit = If(winner, matched * (order("averagePriceMatched") - 1), -matched)
            Else
                profit = If(winner, -matched * (order("averagePriceMatched") - 1), matched)
            End If
            profit = Math.Round(profit, 2)
            settledProfit += profit
            clearedOrders(betId) = New Hashtable From {
                {"betId", order("betId")}, {"marketId", order("marketId")}, {"selectionId", order("selectionId")},
                {"handicap", order("handicap")}, {"side", order("side")}, {"orderType", order("orderType")},
                {"persistenceType", order("persistenceType")}, {"priceRequested", order("priceSize")("price")},
                {"priceMatched", order("averagePriceMatched")}, {"sizeSettled", matched}, {"profit", profit},
                {"betOutcome", If(profit >= 0, "WON", "LOST")}, {"placedDate", order("placedDate")},
                {"settledDate", isoDate(Now)}, {"betCount", 1}}
            orders.Remove(betId)
            orderTabs.Remove(betId)
            orderTicks.Remove(betId)
        Next
    End Sub

    ''' <summary>
    ''' Gives each placed bet's outcome to historicCallBack and to the callbacks registered by
    ''' addHistoricBetCallBack, which are then done.
    ''' </summary>
    Private Sub invokeCallBacks(ByVal historicCallBack As BetCallBack, ByVal placed As ArrayList, ByVal tb As betfairTabPage)
        Dim callBacks As List(Of BetCallBack)
        SyncLock ordersSync
            callBacks = New List(Of BetCallBack)(historicCallBacks)
            historicCallBacks.Clear()
        End SyncLock
        If Not IsNothing(historicCallBack) AndAlso Not callBacks.Contains(historicCallBack) Then callBacks.Add(historicCallBack)
        Dim tabIndex As Integer = -1
        If Not IsNothing(tb) AndAlso Not IsNothing(MainForm) Then tabIndex = MainForm.TabControl1.TabPages.IndexOf(tb)
        For Each cb As BetCallBack In callBacks
            For Each order As Hashtable In placed
                cb.invokeCallBack(CLng(order("betId")), CInt(order("selectionId")), order("averagePriceMatched"), order("sizeMatched"),
                                  "SUCCESS", If(order.ContainsKey("customerOrderRef"), CStr(order("customerOrderRef")), ""), tabIndex)
            Next
        Next
    End Sub

    Private Shared Function reply(ByVal marketId As Object, ByVal reports As ArrayList) As String
        Dim failed As Integer = 0
        For Each r As Hashtable In reports
            If r("status") <> "SUCCESS" Then failed += 1
        Next
        Dim resp As New Hashtable From {{"marketId", marketId}, {"instructionReports", reports}}
        If failed = 0 Then
            resp("status") = "SUCCESS"
        ElseIf failed = reports.Count Then
            resp("status") = "FAILURE"
            resp("errorCode") = "BET_ACTION_ERROR"
        Else
            resp("status") = "PROCESSED_WITH_ERRORS"
        End If
        Return JsonConvert.SerializeObject(resp)
    End Function

#Region "Live stream"

    ''' <summary>
    ''' The connection of the live account's order stream.
    ''' </summary>
    Private WithEvents connection As ExchangeStreamConnection

    ''' <summary>
    ''' Connects to the stream service and subscribes to the account's orders when the orders
    ''' stream setting is on, and disconnects when it is off.
    ''' </summary>
    Public Sub start()
        If IsNothing(connection) Then connection = New ExchangeStreamConnection("Order stream")
        If My.Settings.streamOrders Then
            connection.subscribe(New Hashtable From {{"op", "orderSubscription"}, {"heartbeatMs", ExchangeStreamConnection.heartbeatMs},
                                                     {"orderFilter", New Hashtable From {{"includeOverallPosition", True}}}})
            connection.start()
        Else
            connection.stop()
        End If
    End Sub

    Public Sub [stop]()
        If Not IsNothing(connection) Then connection.stop()
    End Sub

    Private Sub connection_connectedChanged(ByVal connected As Boolean) Handles connection.connectedChanged
        orderStreamConnected = connected
        PricesStream.refreshStatusBar()
    End Sub

    ''' <summary>
    ''' Applies an order change message: each unmatched-order entry (uo) of a market's runner
    ''' replaces the order of its id. A full image of the subscription, a market or a runner first
    ''' drops the orders it covers.
    ''' </summary>
    Private Sub connection_changeReceived(ByVal message As Hashtable) Handles connection.changeReceived
        If CStr(message("op")) <> "ocm" OrElse IsNothing(message("oc")) Then Exit Sub
        SyncLock ordersSync
            If CStr(message("ct")) = "SUB_IMAGE" Then orders.Clear()
            For Each oc As Hashtable In message("oc")
                Dim marketId As String = oc("id")
                If oc("fullImage") = True Then dropOrders(marketId, Nothing)
                If IsNothing(oc("orc")) Then Continue For
                For Each orc As Hashtable In oc("orc")
                    Dim handicap As Double = getVal(orc("hc"))
                    If orc("fullImage") = True Then dropOrders(marketId, CLng(orc("id")))
                    If IsNothing(orc("uo")) Then Continue For
                    For Each uo As Hashtable In orc("uo")
                        orders(CLng(uo("id"))) = streamOrder(marketId, CLng(orc("id")), handicap, uo)
                    Next
                Next
            Next
        End SyncLock
        RaiseEvent ordersUpdated()
    End Sub

    Private Sub dropOrders(ByVal marketId As String, ByVal selectionId As Object)
        For Each betId As Long In New ArrayList(orders.Keys)
            Dim order As Hashtable = orders(betId)
            If order("marketId") = marketId AndAlso (IsNothing(selectionId) OrElse order("selectionId") = selectionId) Then orders.Remove(betId)
        Next
    End Sub

    ''' <summary>
    ''' An order of the stream (short field names, dates in ms since 1970) in the exchange's
    ''' currentOrder shape.
    ''' </summary>
    Private Shared Function streamOrder(ByVal marketId As String, ByVal selectionId As Long, ByVal handicap As Double, ByVal uo As Hashtable) As Hashtable
        Dim order As New Hashtable
        order("betId") = CStr(uo("id"))
        order("marketId") = marketId
        order("selectionId") = selectionId
        order("handicap") = handicap
        order("priceSize") = New Hashtable From {{"price", getVal(uo("p"))}, {"size", getVal(uo("s"))}}
        order("bspLiability") = getVal(uo("bsp"))
        order("side") = If(CStr(uo("side")) = "B", "BACK", "LAY")
        order("status") = If(CStr(uo("status")) = "E", "EXECUTABLE", "EXECUTION_COMPLETE")
        order("persistenceType") = If(CStr(uo("pt")) = "P", "PERSIST", If(CStr(uo("pt")) = "MOC", "MARKET_ON_CLOSE", "LAPSE"))
        order("orderType") = If(CStr(uo("ot")) = "LOC", "LIMIT_ON_CLOSE", If(CStr(uo("ot")) = "MOC", "MARKET_ON_CLOSE", "LIMIT"))
        order("placedDate") = isoDate(epochDate(uo("pd")))
        If Not IsNothing(uo("md")) Then order("matchedDate") = isoDate(epochDate(uo("md")))
        order("averagePriceMatched") = getVal(uo("avp"))
        order("sizeMatched") = getVal(uo("sm"))
        order("sizeRemaining") = getVal(uo("sr"))
        order("sizeLapsed") = getVal(uo("sl"))
        order("sizeCancelled") = getVal(uo("sc"))
        order("sizeVoided") = getVal(uo("sv"))
        If Not IsNothing(uo("rfo")) Then order("customerOrderRef") = uo("rfo")
        If Not IsNothing(uo("rfs")) Then order("customerStrategyRef") = uo("rfs")
        Return order
    End Function

    Private Shared Function epochDate(ByVal ms As Object) As Date
        Return New Date(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc).AddMilliseconds(getVal(ms))
    End Function

#End Region

    Private Shared Function isoDate(ByVal d As Date) As String
        Return d.ToUniversalTime.ToString("yyyy-MM-dd'T'HH:mm:ss.fff'Z'", CultureInfo.InvariantCulture)
    End Function

End Class
