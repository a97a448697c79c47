' Looks up one bet on one of three exchanges and returns it as a common Bet, wrapped in a
' GetBetResp whose errorCode tells success from an API failure. The Betfair path first asks for
' current orders and only falls back to cleared orders when that list does not hold exactly one
' match; a bet found in neither is reported as cancelled. The Betdaq and matchbet paths either
' call an order-detail request directly or convert an entry from a hashtable of cached orders
' keyed by bet id. Cache reads first wait on the matching list-orders wait method and then hold
' betsRefreshSync, so they do not interleave with other code that takes that lock. Each source's
' own status, side and persistence codes are mapped onto BetStatusEnum, BetTypeEnum and
' BetPersistenceTypeEnum, so callers see the same shape from every exchange.
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Threading
Imports System.Web
Imports System.Security.Cryptography.X509Certificates
Imports Newtonsoft.Json
Imports System.Linq
Imports System.Math
Imports TimeZoneConverter

Partial Public Class exchAPI


    ''' <summary>
    ''' Shared across all instances and looked up by bet id string, with matchbet.Order values;
    ''' getMatchbetOrderAsBet reads it only while betsRefreshSync is held by getBetMatchbet.
    ''' </summary>
    Private Shared matchbetOrders As Hashtable

    ''' <summary>
    ''' Returns errorCode OK with a filled Bet, or API_ERROR after logging when any request, decode
    ''' or conversion throws. The thread culture is swapped for the whole call and restored in
    ''' Finally even on error.
    ''' </summary>
    Private Function getBetBetfair(ByVal betId As String, ByVal ausMarket As Boolean, ByVal getSelecName As Boolean) As GetBetResp

        Dim resp As New GetBetResp
        Dim jsonResp As String
        Dim decodedResults As Object
        Dim currentBetDic As Object
        Dim currentBet As Bet
        Dim historic As Boolean
        Dim originalCult As CultureInfo = Thread.CurrentThread.CurrentCulture

        ' Forces en-US with "." as decimal point so that string-to-number conversions during
        ' decoding and in the implicit assignments below read prices like "2.5" the same on any
        ' machine culture.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator = "."
        Thread.CurrentThread.CurrentCulture.NumberFormat.NumberGroupSeparator = ","

        Try

            ' Ids at or below 99000000 are sent to the historic test stream instead of the live
            ' API, e.g. "98765432" goes historic and "123456789" goes live. Val returns 0 for a
            ' non-numeric id, so such ids also take the historic path.
            If Val(betId) <= 99000000 Then historic = True

            Dim fullPath As String = apiURL
            ' The bet id is placed unquoted in the betIds array here, whereas the cleared-orders
            ' request below quotes it.
            Dim postData As String = "{""betIds"":[" & betId & "],""orderProjection"":""ALL""}"

            If historic = False Then
                jsonResp = doPostData(fullPath & "listCurrentOrders/", postData, 30000, True, False, Nothing, "", False)
            Else
                jsonResp = bfOrderTestStream.listCurrentOrdersHistoric(postData)
            End If

            decodedResults = JSON.JSON.JsonDecode(jsonResp)

            currentBet = New Bet

            With currentBet

                ' Exactly one current order means the bet is still live or recently complete; zero
                ' or more than one falls through to the cleared-orders query.
                If decodedResults("currentOrders").count = 1 Then

                    currentBetDic = decodedResults("currentOrders")(0)
                    ' Requested size is the original size minus what was cancelled, voided or
                    ' lapsed, e.g. size 10 with 2 cancelled and nothing voided or lapsed gives 8.
                    Dim requestedSize As Decimal = currentBetDic("priceSize")("size") - currentBetDic("sizeCancelled") - currentBetDic("sizeVoided") - currentBetDic("sizeLapsed")
                    .avgPrice = currentBetDic("averagePriceMatched")
                    .matchedSize = currentBetDic("sizeMatched")
                    .remainingSize = currentBetDic("sizeRemaining")
                    .price = currentBetDic("priceSize")("price")
                    .requestedSize = requestedSize
                    .matchedDate = currentBetDic("matchedDate")
                    .placedDate = currentBetDic("placedDate")

                    ' Every mapped persistence type sets category E; an unlisted value leaves both
                    ' fields at their defaults.
                    Select Case currentBetDic("persistenceType").ToString
                        Case "LAPSE"
                            .betCategoryType = BetCategoryTypeEnum.E
                            .betPersistenceType = BetPersistenceTypeEnum.NONE
                        Case "PERSIST"
                            .betCategoryType = BetCategoryTypeEnum.E
                            .betPersistenceType = BetPersistenceTypeEnum.IP
                        Case "MARKET_ON_CLOSE"
                            .betCategoryType = BetCategoryTypeEnum.E
                            .betPersistenceType = BetPersistenceTypeEnum.SP
                    End Select

                    .betId = currentBetDic("betId")

                    ' EXECUTABLE with nothing matched yet is U, anything partly matched is M. With
                    ' requestedSize 8, sizeRemaining 8 gives U and sizeRemaining 5 gives M. Any
                    ' other status leaves betStatus at its default.
                    Select Case currentBetDic("status").ToString
                        Case "EXECUTABLE"
                            If requestedSize = currentBetDic("sizeRemaining") Then
                                .betStatus = BetStatusEnum.U
                            Else
                                .betStatus = BetStatusEnum.M
                            End If
                        Case "EXECUTION_COMPLETE"
                            .betStatus = BetStatusEnum.M
                    End Select


                    Select Case currentBetDic("side").ToString
                        Case "BACK"
                            .betType = BetTypeEnum.B
                        Case "LAY"
                            .betType = BetTypeEnum.L
                    End Select

                    .bspLiability = currentBetDic("bspLiability")


                    .handicap = currentBetDic("handicap")
                    ' Mid from position 3 drops the first two characters of the market id, e.g.
                    ' "1.234567" becomes "234567".
                    .marketId = Mid(currentBetDic("marketId"), 3)
                    .selectionId = currentBetDic("selectionId")

                Else
                    ' Settled orders are queried with includeItemDescription so the runner name
                    ' comes back and can fill selectionName without a separate lookup.
                    postData = "{""betIds"":[""" & betId & """],""betStatus"":""SETTLED"",""includeItemDescription"":""true""}"

                    If historic = False Then
                        jsonResp = doPostData(fullPath & "listClearedOrders/", postData, 30000, True, False, Nothing, "", False)
                    Else
                        jsonResp = bfOrderTestStream.listClearedOrdersHistoric(postData)
                    End If

                    decodedResults = JSON.JSON.JsonDecode(jsonResp)

                    If decodedResults("clearedOrders").count = 1 Then

                        currentBetDic = decodedResults("clearedOrders")(0)

                        .avgPrice = currentBetDic("priceMatched")

                        Select Case currentBetDic("persistenceType").ToString
                            Case "LAPSE"
                                .betCategoryType = BetCategoryTypeEnum.E
                                .betPersistenceType = BetPersistenceTypeEnum.NONE
                            Case "PERSIST"
                                .betCategoryType = BetCategoryTypeEnum.E
                                .betPersistenceType = BetPersistenceTypeEnum.IP
                            Case "MARKET_ON_CLOSE"
                                .betCategoryType = BetCategoryTypeEnum.E
                                .betPersistenceType = BetPersistenceTypeEnum.SP
                        End Select

                        .betId = currentBetDic("betId")

                        ' Every order found in the cleared list is reported as settled, whatever
                        ' its profit.
                        .betStatus = BetStatusEnum.S

                        Select Case currentBetDic("side").ToString
                            Case "BACK"
                                .betType = BetTypeEnum.B
                            Case "LAY"
                                .betType = BetTypeEnum.L
                        End Select

                        .handicap = currentBetDic("handicap")
                        .marketId = Mid(currentBetDic("marketId"), 3)
                        ' Cleared orders give only the settled size, so it serves as both the
                        ' matched and the requested size; remainingSize is not set on this path.
                        .matchedSize = currentBetDic("sizeSettled")
                        .placedDate = currentBetDic("placedDate")
                        .matchedDate = currentBetDic("lastMatchedDate")
                        .price = currentBetDic("priceRequested")
                        .profitAndLoss = currentBetDic("profit")
                        .requestedSize = currentBetDic("sizeSettled")
                        .selectionId = currentBetDic("selectionId")
                        .settledDate = currentBetDic("settledDate")
                        .selectionName = currentBetDic("itemDescription")("runnerDesc")

                    Else
                        ' Found neither current nor cleared: only the id is kept and the bet is
                        ' reported as cancelled.
                        .betId = betId
                        .betStatus = BetStatusEnum.C
                    End If

                End If

                ' The name lookup runs only when asked for and not already filled, which in
                ' practice means the current-orders and not-found paths, since the cleared path
                ' sets runnerDesc.
                If getSelecName And .selectionName = "" Then .selectionName = getNameBySelecId(.marketId, .selectionId, ausMarket)

            End With

            resp.bet = currentBet
            resp.errorCode = GetBetErrorEnum.OK

        Catch ex As Exception
            logDiagnostic(Nothing, ex.ToString, Nothing)
            resp.errorCode = GetBetErrorEnum.API_ERROR

        Finally
            Thread.CurrentThread.CurrentCulture = originalCult
        End Try

        Return resp

    End Function
    ''' <summary>
    ''' Converts a cached Betdaq order into a Bet. An id missing from betdaqOrders is reported as
    ''' cancelled. An exception is swallowed, so the caller gets whatever fields were set before it
    ''' was thrown.
    ''' </summary>
    Private Function getBetdaqOrderAsBet(ByVal betid As String, ByVal getSelecName As Boolean) As Bet
        Dim bet As New Bet
        bet.betId = betid
        Try
            If betdaqOrders.ContainsKey(betid) Then
                Dim betdaqOrder As betdaq.Order = betdaqOrders(betid)
                bet.avgPrice = betdaqOrder.MatchedPrice
                ' Category ends up E on both branches below; the NONE set here is always
                ' overwritten.
                bet.betCategoryType = BetCategoryTypeEnum.NONE
                ' Orders cancelled at in-running map to persistence NONE, all others to IP; Betdaq
                ' orders never map to SP.
                If betdaqOrder.CancelOnInRunning = True Then
                    bet.betPersistenceType = BetPersistenceTypeEnum.NONE
                    bet.betCategoryType = BetCategoryTypeEnum.E
                Else
                    bet.betPersistenceType = BetPersistenceTypeEnum.IP
                    bet.betCategoryType = BetCategoryTypeEnum.E
                End If
                Select Case betdaqOrder.Status
                    Case betdaq.OrderStatus.Unmatched
                        ' No stake matched yet is U with requested size equal to the unmatched
                        ' stake; a partial match is M and requested is the sum, e.g. 6 unmatched
                        ' plus 4 matched gives 10.
                        If betdaqOrder.MatchedStake = 0 Then
                            bet.betStatus = BetStatusEnum.U
                            bet.price = betdaqOrder.RequestedPrice
                            bet.remainingSize = betdaqOrder.UnmatchedStake
                            bet.matchedSize = betdaqOrder.MatchedStake
                            bet.requestedSize = betdaqOrder.UnmatchedStake
                        Else
                            bet.betStatus = BetStatusEnum.M
                            bet.matchedDate = betdaqOrder.IssuedAt
                            bet.price = betdaqOrder.RequestedPrice
                            bet.remainingSize = betdaqOrder.UnmatchedStake
                            bet.matchedSize = betdaqOrder.MatchedStake
                            bet.requestedSize = betdaqOrder.UnmatchedStake + betdaqOrder.MatchedStake
                        End If
                    Case betdaq.OrderStatus.FullyMatched
                        bet.betStatus = BetStatusEnum.M
                        bet.matchedDate = betdaqOrder.IssuedAt
                        ' A fully matched order reports the matched price, not the requested
                        ' price, as its price.
                        bet.price = betdaqOrder.MatchedPrice
                        bet.matchedSize = betdaqOrder.MatchedStake
                        bet.remainingSize = betdaqOrder.UnmatchedStake
                        bet.requestedSize = betdaqOrder.MatchedStake
                    Case betdaq.OrderStatus.CancelledUser
                        ' A user cancellation that had matched some stake keeps that part as a
                        ' matched bet with nothing remaining; one that matched nothing is C.
                        If betdaqOrder.MatchedStake = 0 Then
                            bet.betStatus = BetStatusEnum.C
                        Else
                            bet.betStatus = BetStatusEnum.M
                            bet.matchedDate = betdaqOrder.IssuedAt
                            bet.price = betdaqOrder.MatchedPrice
                            bet.matchedSize = betdaqOrder.MatchedStake
                            bet.remainingSize = 0
                            bet.requestedSize = betdaqOrder.MatchedStake
                        End If
                    ' System-lapsed orders are reported as settled, voided as V and pending
                    ' cancellation as C; other statuses leave betStatus at its default.
                    Case betdaq.OrderStatus.LapsedSystem
                        bet.betStatus = BetStatusEnum.S
                    Case betdaq.OrderStatus.Voided
                        bet.betStatus = BetStatusEnum.V
                    Case betdaq.OrderStatus.CancellationPending
                        bet.betStatus = BetStatusEnum.C
                End Select
                Select Case betdaqOrder.Polarity
                    Case betdaq.Polarity.Back
                        bet.betType = BetTypeEnum.B
                    Case betdaq.Polarity.Lay
                        bet.betType = BetTypeEnum.L
                End Select
                ' Betdaq orders carry no BSP liability or handicap, so both are set to zero.
                bet.bspLiability = 0
                bet.handicap = 0
                bet.marketId = betdaqOrder.MarketId
                bet.placedDate = betdaqOrder.IssuedAt
                bet.selectionId = betdaqOrder.SelectionId
                If getSelecName = True And bet.selectionName = "" Then
                    ' Betdaq markets are never looked up as Australian markets.
                    bet.selectionName = getNameBySelecId(bet.marketId, bet.selectionId, False)
                End If
                ' Profit is taken from the gross settlement amount when commission information
                ' exists, otherwise it is zero.
                If Not IsNothing(betdaqOrder.OrderCommissionInformation) Then
                    bet.profitAndLoss = betdaqOrder.OrderCommissionInformation.GrossSettlementAmount
                Else
                    bet.profitAndLoss = 0
                End If
            Else
                bet.betStatus = BetStatusEnum.C
            End If

        Catch ex As Exception

        End Try
        Return bet
    End Function
    ''' <summary>
    ''' Converts a cached matchbet order into a Bet using the same mapping as the Betdaq conversion.
    ''' An id missing from matchbetOrders is reported as cancelled, and a thrown exception is
    ''' swallowed, leaving the fields set so far.
    ''' </summary>
    Private Function getMatchbetOrderAsBet(ByVal betid As String, ByVal getSelecName As Boolean) As Bet
        Dim bet As New Bet
        bet.betId = betid
        Try
            If matchbetOrders.ContainsKey(betid) Then
                Dim matchbetOrder As matchbet.Order = matchbetOrders(betid)
                bet.avgPrice = matchbetOrder.MatchedPrice
                ' Category is overwritten to E on both branches below.
                bet.betCategoryType = BetCategoryTypeEnum.NONE
                If matchbetOrder.CancelOnInRunning = True Then
                    bet.betPersistenceType = BetPersistenceTypeEnum.NONE
                    bet.betCategoryType = BetCategoryTypeEnum.E
                Else
                    bet.betPersistenceType = BetPersistenceTypeEnum.IP
                    bet.betCategoryType = BetCategoryTypeEnum.E
                End If
                Select Case matchbetOrder.Status
                    Case matchbet.OrderStatus.Unmatched
                        ' Unmatched with no stake matched is U; with some matched it is M and
                        ' requested is unmatched plus matched, e.g. 3 plus 7 gives 10.
                        If matchbetOrder.MatchedStake = 0 Then
                            bet.betStatus = BetStatusEnum.U
                            bet.price = matchbetOrder.RequestedPrice
                            bet.remainingSize = matchbetOrder.UnmatchedStake
                            bet.matchedSize = matchbetOrder.MatchedStake
                            bet.requestedSize = matchbetOrder.UnmatchedStake
                        Else
                            bet.betStatus = BetStatusEnum.M
                            bet.matchedDate = matchbetOrder.IssuedAt
                            bet.price = matchbetOrder.RequestedPrice
                            bet.remainingSize = matchbetOrder.UnmatchedStake
                            bet.matchedSize = matchbetOrder.MatchedStake
                            bet.requestedSize = matchbetOrder.UnmatchedStake + matchbetOrder.MatchedStake
                        End If
                    Case matchbet.OrderStatus.FullyMatched
                        bet.betStatus = BetStatusEnum.M
                        bet.matchedDate = matchbetOrder.IssuedAt
                        ' Fully matched orders report the matched price as price and the matched
                        ' stake as requested size.
                        bet.price = matchbetOrder.MatchedPrice
                        bet.matchedSize = matchbetOrder.MatchedStake
                        bet.remainingSize = matchbetOrder.UnmatchedStake
                        bet.requestedSize = matchbetOrder.MatchedStake
                    Case matchbet.OrderStatus.CancelledUser
                        ' A user cancellation keeps any matched part as M with zero remaining;
                        ' with nothing matched the bet is C.
                        If matchbetOrder.MatchedStake = 0 Then
                            bet.betStatus = BetStatusEnum.C
                        Else
                            bet.betStatus = BetStatusEnum.M
                            bet.matchedDate = matchbetOrder.IssuedAt
                            bet.price = matchbetOrder.MatchedPrice
                            bet.matchedSize = matchbetOrder.MatchedStake
                            bet.remainingSize = 0
                            bet.requestedSize = matchbetOrder.MatchedStake
                        End If
                    ' Lapsed maps to S, voided to V, pending cancellation to C; any other status
                    ' leaves betStatus unset.
                    Case matchbet.OrderStatus.LapsedSystem
                        bet.betStatus = BetStatusEnum.S
                    Case matchbet.OrderStatus.Voided
                        bet.betStatus = BetStatusEnum.V
                    Case matchbet.OrderStatus.CancellationPending
                        bet.betStatus = BetStatusEnum.C
                End Select
                Select Case matchbetOrder.Polarity
                    Case matchbet.Polarity.Back
                        bet.betType = BetTypeEnum.B
                    Case matchbet.Polarity.Lay
                        bet.betType = BetTypeEnum.L
                End Select
                ' Matchbet orders have no BSP liability or handicap here, so both are zero.
                bet.bspLiability = 0
                bet.handicap = 0
                bet.marketId = matchbetOrder.MarketId
                bet.placedDate = matchbetOrder.IssuedAt
                bet.selectionId = matchbetOrder.SelectionId
                If getSelecName = True And bet.selectionName = "" Then
                    bet.selectionName = getNameBySelecId(bet.marketId, bet.selectionId, False)
                End If
                ' Without commission information the profit is reported as zero rather than left
                ' unset.
                If Not IsNothing(matchbetOrder.OrderCommissionInformation) Then
                    bet.profitAndLoss = matchbetOrder.OrderCommissionInformation.GrossSettlementAmount
                Else
                    bet.profitAndLoss = 0
                End If
            Else
                bet.betStatus = BetStatusEnum.C
            End If
        Catch ex As Exception

        End Try
        Return bet
    End Function
    ''' <summary>
    ''' When comInterface is False the bet comes from the cached order list, otherwise from a direct
    ''' order-detail request. Any exception is logged and yields a response whose bet is Nothing
    ''' and whose errorCode is API_ERROR.
    ''' </summary>
    Private Function getBetBetdaq(ByVal betId As String, ByVal comInterface As Boolean, ByVal getSelecName As Boolean) As GetBetResp
        Dim getBetResp As New GetBetResp()
        Try


            If comInterface = False Then
                ' Waits before reading so the cached order list is the one produced by the next
                ' list-orders refresh rather than an older one.
                Me.waitForNextBetdaqListOrders()
                ' Holding betsRefreshSync keeps the conversion from interleaving with other code
                ' that takes the same lock around the cached orders.
                SyncLock betsRefreshSync
                    getBetResp.bet = getBetdaqOrderAsBet(betId, getSelecName)
                End SyncLock
            Else
                ' The direct path skips both the wait and the lock, since it does not read the
                ' cached order table.
                getBetResp.bet = getOrderDetailBetdaq(betId, getSelecName)
            End If

        Catch ex As Exception
            logDiagnostic(Nothing, ex.ToString, Nothing)
            getBetResp.errorCode = GetBetErrorEnum.API_ERROR
        End Try
        Return getBetResp
    End Function
    Private Function getBetMatchbet(ByVal betId As String, ByVal comInterface As Boolean, ByVal getSelecName As Boolean) As GetBetResp
        Dim getBetResp As New GetBetResp()
        Try

            ' When comInterface is False the bet comes from the cached matchbet order list,
            ' otherwise from a direct order-detail request. Any exception is logged and yields a
            ' response whose bet is Nothing and whose errorCode is API_ERROR.
            If comInterface = False Then
                ' Waits for the next matchbet list refresh so the cache read below reflects it.
                Me.waitForNextMatchbetListOrders()
                ' The lock is the same betsRefreshSync used by the Betdaq path, so Betdaq and
                ' matchbet cache reads also exclude each other.
                SyncLock betsRefreshSync
                    getBetResp.bet = getMatchbetOrderAsBet(betId, getSelecName)
                End SyncLock
            Else
                ' The direct path bypasses matchbetOrders entirely, so neither the wait nor the
                ' lock is needed.
                getBetResp.bet = getOrderDetailMatchbet(betId, getSelecName)
            End If

        Catch ex As Exception
            logDiagnostic(Nothing, ex.ToString, Nothing)
            getBetResp.errorCode = GetBetErrorEnum.API_ERROR
        End Try
        Return getBetResp
    End Function


End Class
