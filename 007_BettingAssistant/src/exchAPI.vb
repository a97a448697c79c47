' Places exchange orders through the betdaq and matchbet SecureService proxies, turning the
' application's PlaceExchBets array into a service request and the reply into a PlaceBetsResp.
' placeOrdersBetdaq and placeOrdersMatchbet pick the no-receipt or with-receipt path. The
' with-receipt builders fill one request item per order and pass the whole request to a batch
' helper. That helper sends it in slices of at most ten and copies each reply back by index. State
' shared across calls is the two static proxies, the per-market withdrawal and reset-count tables
' read under selecSeqLock, and the stopWatch/responseTime pair. Accepted orders are registered as
' pending under the caller's pendingId, and any exception removes that pendingId's pending
' entries.
Imports Betting_Assistant.Betfair.ESAClient.Protocols
Imports System.Threading
Imports System.Runtime.Remoting
Imports System.Web.Services.Protocols
Imports Betting_Assistant.orInterface
Imports System.IO
Partial Public Class exchAPI


    ''' <summary>
    ''' Stopped after a with-receipt placement returns, and its elapsed milliseconds are copied into
    ''' responseTime, so it must already exist when those methods run.
    ''' </summary>
    Private stopWatch As Stopwatch
    '__________________________________________________________________________________
    'BETDAQ
    '_________________________________________________________________________________
    Public responseTime As Long
    ''' <summary>
    ''' Shared proxy used by every betdaq batch helper; each helper sets its Timeout, so the value
    ''' applies to all later calls on it.
    ''' </summary>
    Private Shared betdaqExchSecure As betdaq.SecureService
    Private Shared matchbetExchSecure As matchbet.SecureService
    ''' <summary>
    ''' Maps a market id to the withdrawal sequence number sent as ExpectedWithdrawalSequenceNumber;
    ''' a market that is absent is sent as 0.
    ''' </summary>
    Private Shared withDrawalSeqNumbers As Hashtable
    ''' <summary>
    ''' Two-level table: market id to a Hashtable keyed by selectionId.ToString, holding the value
    ''' sent as ExpectedSelectionResetCount; a missing key at either level gives 0.
    ''' </summary>
    Private Shared selectionResetCounts As Hashtable

    ''' <summary>
    ''' Held while both tables are read for one order, so the reset count and sequence number for
    ''' that order come from the same locked moment.
    ''' </summary>
    Private Shared selecSeqLock As Object

    ''' <summary>
    ''' Sends a with-receipt request in slices of ten orders and merges the replies into one
    ''' response whose Orders array matches the input by index. Slots for orders that were never
    ''' accepted stay Nothing, and callers test for that. ReturnStatus holds the status of the last
    ''' slice sent. With no orders, the loop never runs and ReturnStatus is left unset.
    ''' </summary>
    Private Function placeOrdersWithReceiptBatch(ByVal placeOrdersReq As betdaq.PlaceOrdersWithReceiptRequest) As betdaq.PlaceOrdersWithReceiptResponse

        Dim placeOrderResp As New betdaq.PlaceOrdersWithReceiptResponse
        ' Sized to the full input up front so each slice's results can be copied to the same
        ' offsets as their orders.
        ReDim placeOrderResp.Orders(placeOrdersReq.Orders.Length - 1)
        Dim req1 As New betdaq.PlaceOrdersWithReceiptRequest
        Dim i As Integer
        Dim j As Integer
        Try
            ' Set on the shared proxy before the first slice, so every slice in this call uses the
            ' same 30000 timeout.
            betdaqExchSecure.Timeout = 30000
            i = 0
            Do While i <= placeOrdersReq.Orders.Length - 1
                ' Slice end index, clipped to the last order. With 23 orders the slices are 0-9,
                ' 10-19 and 20-22, copying 10, 10 and then 3 items.
                j = i + 9
                If j > placeOrdersReq.Orders.Length - 1 Then
                    j = placeOrdersReq.Orders.Length - 1
                End If
                ' req1 is reused for every slice; ReDim replaces its Orders array with one sized
                ' to this slice.
                ReDim req1.Orders(j - i)
                Array.Copy(placeOrdersReq.Orders, i, req1.Orders, 0, j - i + 1)
                Dim placeOrderResp1 As betdaq.PlaceOrdersWithReceiptResponse = betdaqExchSecure.PlaceOrdersWithReceipt(req1)
                placeOrderResp.ReturnStatus = placeOrderResp1.ReturnStatus
                ' Stops at the first slice that does not return Success, so later orders are never
                ' sent and their result slots stay Nothing.
                If placeOrderResp1.ReturnStatus.Description <> "Success" Then
                    Exit Do
                End If
                ' Only a successful slice's results are copied, placed at offset i to line up with
                ' the orders that were sent.
                Array.Copy(placeOrderResp1.Orders, 0, placeOrderResp.Orders, i, j - i + 1)
                i = j + 1
            Loop
        Catch ex As Exception
            ' A thrown error replaces the status with API_ERROR but keeps results already copied
            ' from earlier slices. Callers therefore report those orders as accepted and the rest
            ' under API_ERROR.
            placeOrderResp.ReturnStatus = New betdaq.ReturnStatus
            placeOrderResp.ReturnStatus.Description = "API_ERROR"

        End Try

        Return placeOrderResp

    End Function

    ''' <summary>
    ''' Same slicing, stop-on-failure and index-aligned merge as placeOrdersWithReceiptBatch, sent
    ''' through the matchbet proxy.
    ''' </summary>
    Private Function placeOrdersWithReceiptBatchMatchbet(ByVal placeOrdersReq As matchbet.PlaceOrdersWithReceiptRequest) As matchbet.PlaceOrdersWithReceiptResponse

        Dim placeOrderResp As New matchbet.PlaceOrdersWithReceiptResponse
        ReDim placeOrderResp.Orders(placeOrdersReq.Orders.Length - 1)
        Dim req1 As New matchbet.PlaceOrdersWithReceiptRequest
        Dim i As Integer
        Dim j As Integer
        Try
            matchbetExchSecure.Timeout = 30000
            i = 0
            Do While i <= placeOrdersReq.Orders.Length - 1
                j = i + 9
                If j > placeOrdersReq.Orders.Length - 1 Then
                    j = placeOrdersReq.Orders.Length - 1
                End If
                ReDim req1.Orders(j - i)
                Array.Copy(placeOrdersReq.Orders, i, req1.Orders, 0, j - i + 1)
                Dim placeOrderResp1 As matchbet.PlaceOrdersWithReceiptResponse = matchbetExchSecure.PlaceOrdersWithReceipt(req1)
                placeOrderResp.ReturnStatus = placeOrderResp1.ReturnStatus
                If placeOrderResp1.ReturnStatus.Description <> "Success" Then
                    Exit Do
                End If
                Array.Copy(placeOrderResp1.Orders, 0, placeOrderResp.Orders, i, j - i + 1)
                i = j + 1
            Loop
        Catch ex As Exception
            placeOrderResp.ReturnStatus = New matchbet.ReturnStatus
            placeOrderResp.ReturnStatus.Description = "API_ERROR"

        End Try

        Return placeOrderResp

    End Function
    ''' <summary>
    ''' No-receipt counterpart of placeOrdersWithReceiptBatch: slices of ten, stops on the first
    ''' non-Success status, copies results by index, and sets API_ERROR on an exception.
    ''' </summary>
    Private Function placeOrdersNoReceiptBatch(ByVal placeOrdersReq As betdaq.PlaceOrdersNoReceiptRequest) As betdaq.PlaceOrdersNoReceiptResponse

        Dim placeOrderResp As New betdaq.PlaceOrdersNoReceiptResponse
        ReDim placeOrderResp.Orders(placeOrdersReq.Orders.Length - 1)
        Dim req1 As New betdaq.PlaceOrdersNoReceiptRequest
        Dim i As Integer
        Dim j As Integer
        Try
            betdaqExchSecure.Timeout = 30000
            i = 0
            Do While i <= placeOrdersReq.Orders.Length - 1
                j = i + 9
                If j > placeOrdersReq.Orders.Length - 1 Then
                    j = placeOrdersReq.Orders.Length - 1
                End If
                ReDim req1.Orders(j - i)
                Array.Copy(placeOrdersReq.Orders, i, req1.Orders, 0, j - i + 1)
                Dim placeOrderResp1 As betdaq.PlaceOrdersNoReceiptResponse = betdaqExchSecure.PlaceOrdersNoReceipt(req1)
                placeOrderResp.ReturnStatus = placeOrderResp1.ReturnStatus
                If placeOrderResp1.ReturnStatus.Description <> "Success" Then
                    Exit Do
                End If
                Array.Copy(placeOrderResp1.Orders, 0, placeOrderResp.Orders, i, j - i + 1)
                i = j + 1
            Loop
        Catch ex As Exception
            placeOrderResp.ReturnStatus = New betdaq.ReturnStatus
            placeOrderResp.ReturnStatus.Description = "API_ERROR"

        End Try

        Return placeOrderResp

    End Function
    ''' <summary>
    ''' No-receipt slicing for the matchbet proxy, with the same merge and failure rules as the
    ''' other batch helpers.
    ''' </summary>
    Private Function placeOrdersNoReceiptBatchMatchbet(ByVal placeOrdersReq As matchbet.PlaceOrdersNoReceiptRequest) As matchbet.PlaceOrdersNoReceiptResponse

        Dim placeOrderResp As New matchbet.PlaceOrdersNoReceiptResponse
        ReDim placeOrderResp.Orders(placeOrdersReq.Orders.Length - 1)
        Dim req1 As New matchbet.PlaceOrdersNoReceiptRequest
        Dim i As Integer
        Dim j As Integer
        Try
            matchbetExchSecure.Timeout = 30000
            i = 0
            Do While i <= placeOrdersReq.Orders.Length - 1
                j = i + 9
                If j > placeOrdersReq.Orders.Length - 1 Then
                    j = placeOrdersReq.Orders.Length - 1
                End If
                ReDim req1.Orders(j - i)
                Array.Copy(placeOrdersReq.Orders, i, req1.Orders, 0, j - i + 1)
                Dim placeOrderResp1 As matchbet.PlaceOrdersNoReceiptResponse = matchbetExchSecure.PlaceOrdersNoReceipt(req1)
                placeOrderResp.ReturnStatus = placeOrderResp1.ReturnStatus
                If placeOrderResp1.ReturnStatus.Description <> "Success" Then
                    Exit Do
                End If
                Array.Copy(placeOrderResp1.Orders, 0, placeOrderResp.Orders, i, j - i + 1)
                i = j + 1
            Loop
        Catch ex As Exception
            placeOrderResp.ReturnStatus = New matchbet.ReturnStatus
            placeOrderResp.ReturnStatus.Description = "API_ERROR"

        End Try

        Return placeOrderResp

    End Function

    ''' <summary>
    ''' Routes a betdaq placement. A single SP order anywhere in the array sends the whole array
    ''' down the no-receipt path. For example, with three orders where only the second is SP, all
    ''' three go without receipt.
    ''' </summary>
    Private Function placeOrdersBetdaq(ByVal marketId As String, ByVal ausMarket As Boolean, ByVal orders() As PlaceExchBets, ByVal timeOut As Integer, ByVal tb As betfairTabPage, ByVal pendingId As Long, ByVal suppressError As Boolean) As PlaceBetsResp
        Dim spBet As Boolean

        Dim i As Integer
        For i = 0 To orders.Length - 1
            If orders(i).betPersistenceType = BetPersistenceTypeEnum.SP Then
                spBet = True
            End If
        Next

        ' The no-receipt path is also taken for every order when the placeOrderWaitForMatch
        ' setting is off; otherwise the with-receipt builder is used.
        If spBet Or (Not My.Settings.placeOrderWaitForMatch) Then
            Return placeOrdersNoReceiptBetdaq(marketId, ausMarket, orders, timeOut, tb, pendingId, suppressError)
        Else
            Return placeOrdersWithReceiptBetdaq(marketId, ausMarket, orders, timeOut, tb, pendingId, suppressError)
        End If
    End Function
    ''' <summary>
    ''' Matchbet version of the routing: any SP order, or placeOrderWaitForMatch switched off,
    ''' selects the no-receipt path.
    ''' </summary>
    Private Function placeOrdersMatchbet(ByVal marketId As String, ByVal ausMarket As Boolean, ByVal orders() As PlaceExchBets, ByVal timeOut As Integer, ByVal tb As betfairTabPage, ByVal pendingId As Long) As PlaceBetsResp
        Dim spBet As Boolean

        Dim i As Integer
        For i = 0 To orders.Length - 1
            If orders(i).betPersistenceType = BetPersistenceTypeEnum.SP Then
                spBet = True
            End If
        Next

        If spBet Or (Not My.Settings.placeOrderWaitForMatch) Then
            Return placeOrdersNoReceiptMatchbet(marketId, ausMarket, orders, timeOut, tb, pendingId)
        Else
            Return placeOrdersWithReceiptMatchbet(marketId, ausMarket, orders, timeOut, tb, pendingId)
        End If
    End Function


    ''' <summary>
    ''' Builds one betdaq with-receipt request item per order, sends them through
    ''' placeOrdersWithReceiptBatch, and maps each reply slot to a PlaceBetsResult at the same
    ''' index. Accepted orders are added as pending under pendingId, and any exception yields
    ''' API_ERROR and removes that pendingId's pending entries.
    ''' </summary>
    Private Function placeOrdersWithReceiptBetdaq(ByVal marketId As String, ByVal ausMarket As Boolean, ByVal orders() As PlaceExchBets, ByVal timeOut As Integer, ByVal tb As betfairTabPage, ByVal pendingId As Long, ByVal suppressError As Boolean) As PlaceBetsResp

        Dim req As New betdaq.PlaceOrdersWithReceiptRequest
        Dim i As Integer
        Dim resp As betdaq.PlaceOrdersWithReceiptResponse
        Dim response As New PlaceBetsResp
        ' One request item per input order. Indexes are shared by orders, placeOrders, resp.Orders
        ' and betResults throughout.
        Dim placeOrders(orders.Length - 1) As betdaq.PlaceOrdersWithReceiptRequestItem
        Dim placementTime As DateTime

        Dim selectionResetCountsForMkt As Hashtable


        Dim virtualBets As Boolean

        Try

            ' A market counts as virtual when its node path contains "VIRTUAL SPORTS" in any
            ' letter case, since the path is upper-cased first. A missing tab or market node means
            ' not virtual.
            If Not IsNothing(tb) AndAlso Not IsNothing(tb.currentMarketNode) Then
                If InStr(tb.currentMarketNode.path.ToUpper, "VIRTUAL SPORTS") <> 0 Then
                    virtualBets = True
                End If
            End If

            For i = 0 To orders.Length - 1

                placeOrders(i) = New betdaq.PlaceOrdersWithReceiptRequestItem
                ' Both cancel flags start False, and each Specified flag is set so the values are
                ' sent. Without a tab, CancelOnInRunning stays False and CancelIfSelectionReset
                ' stays False.
                placeOrders(i).CancelIfSelectionReset = False
                placeOrders(i).CancelIfSelectionResetSpecified = True
                placeOrders(i).CancelOnInRunningSpecified = True
                ' With a tab and the market not yet in play, only NONE-persistence orders cancel
                ' when the market turns in play. Once in play, NONE orders instead cancel on a
                ' selection reset.
                If Not IsNothing(tb) Then
                    If Not tb.marketInPlay Then
                        placeOrders(i).CancelOnInRunning = (orders(i).betPersistenceType = BetPersistenceTypeEnum.NONE)
                    Else
                        placeOrders(i).CancelOnInRunning = False
                        placeOrders(i).CancelIfSelectionReset = (orders(i).betPersistenceType = BetPersistenceTypeEnum.NONE)
                    End If
                Else
                    placeOrders(i).CancelOnInRunning = False
                End If

                Select Case orders(i).betType
                    Case BetTypeEnum.B
                        placeOrders(i).Polarity = betdaq.Polarity.BACK
                    Case BetTypeEnum.L
                        placeOrders(i).Polarity = betdaq.Polarity.LAY
                End Select

                placeOrders(i).Price = orders(i).price
                placeOrders(i).SelectionId = orders(i).selectionId
                placeOrders(i).Stake = orders(i).size.Value
                placeOrders(i).FillOrKillThreshold = 0
                placeOrders(i).FillOrKillThresholdSpecified = True

                ' SP orders override the cancel flags chosen above. allowUnmatchedSPInPlay clears
                ' both flags; otherwise both are set True, whatever the in-play state.
                If orders(i).betPersistenceType = BetPersistenceTypeEnum.SP Then
                    placeOrders(i).KillType = betdaq.KillType.Game
                    If My.Settings.allowUnmatchedSPInPlay Then
                        placeOrders(i).CancelOnInRunning = False
                        placeOrders(i).CancelIfSelectionReset = False
                    Else
                        placeOrders(i).CancelOnInRunning = True
                        placeOrders(i).CancelIfSelectionReset = True
                    End If

                Else

                    ' Non-SP orders use Unmatched kill type, except on virtual markets, which use
                    ' the BetDaq kill type.
                    If Not virtualBets Then

                        placeOrders(i).KillType = betdaq.KillType.Unmatched
                    Else
                        placeOrders(i).KillType = betdaq.KillType.BetDaq
                    End If
                End If
                ' Reads the stored reset count for this selection and the market's withdrawal
                ' sequence number, sending 0 for any market or selection not yet in the tables.
                SyncLock selecSeqLock
                    If selectionResetCounts.ContainsKey(marketId) Then
                        selectionResetCountsForMkt = selectionResetCounts(marketId)
                        If selectionResetCountsForMkt.ContainsKey(orders(i).selectionId.ToString) Then
                            placeOrders(i).ExpectedSelectionResetCount = selectionResetCountsForMkt(orders(i).selectionId.ToString)
                        Else
                            placeOrders(i).ExpectedSelectionResetCount = 0
                        End If
                    Else
                        placeOrders(i).ExpectedSelectionResetCount = 0
                    End If
                    If withDrawalSeqNumbers.ContainsKey(marketId) Then
                        placeOrders(i).ExpectedWithdrawalSequenceNumber = withDrawalSeqNumbers(marketId)
                    Else
                        placeOrders(i).ExpectedWithdrawalSequenceNumber = 0
                    End If
                End SyncLock
                ' The same reprice option from settings goes on every order, narrowed to Byte by
                ' CType, which throws for values outside 0-255 and so lands in the API_ERROR
                ' catch.
                placeOrders(i).WithdrawalRepriceOption = CType(My.Settings.withdrawRepriceOption, Byte)
                placeOrders(i).WithdrawalRepriceOptionSpecified = True

            Next
            req.Orders = placeOrders

            Try
                ' The whole request is sent again while the returned status is
                ' OrderAPIInProgress and no batch has been accepted yet.
                Do
                    resp = placeOrdersWithReceiptBatch(req)
                Loop While resp.ReturnStatus.Description = "OrderAPIInProgress" AndAlso IsNothing(resp.Orders(0))
            Catch ex As Exception
                Throw ex
            End Try

            ' Timing stops once the final reply is in hand, before results are mapped, so
            ' responseTime covers only the request round trips.
            Me.stopWatch.Stop()
            Me.responseTime = Me.stopWatch.ElapsedMilliseconds

            response.errorCode = PlaceBetsErrorEnum.OK
            ' On MarketNotActive with no accepted batch there are no per-bet results. The loop
            ' below then only sets errorCode to EVENT_SUSPENDED and never indexes betResults.
            If resp.ReturnStatus.Description <> "MarketNotActive" OrElse Not IsNothing(resp.Orders(0)) Then
                ' In every other case a result slot exists for each order, including orders whose
                ' slice was never sent.
                ReDim response.betResults(orders.Length - 1)
            Else
                response.betResults = Nothing
            End If
            ' Taken once, so every accepted order in this call is registered as pending with the
            ' same placement time.
            placementTime = Now
            For i = 0 To orders.Length - 1
                If Not IsNothing(response.betResults) Then
                    response.betResults(i) = New PlaceBetsResult
                End If

                ' Bets with a copied result came from an accepted batch and count as Success; the
                ' rest take the request status. With 15 orders, if the first batch of 10 succeeds
                ' and the second returns InsufficientPunterFunds, 10 are recorded as pending and 5
                ' are reported as over exposure.
                Select Case If(IsNothing(resp.Orders(i)), resp.ReturnStatus.Description, "Success")
                    Case "Success"

                        ' Matched price and stake come straight from the returned item and may be
                        ' zero for an order that was accepted but not yet matched.
                        response.betResults(i).resultCode = PlaceBetsResultEnum.OK
                        response.betResults(i).betId = resp.Orders(i).OrderHandle
                        response.betResults(i).averagePriceMatched = Convert.ToDouble(resp.Orders(i).MatchedPrice)
                        response.betResults(i).sizeMatched = Convert.ToDouble(resp.Orders(i).MatchedStake)

                        response.betResults(i).success = True

                        ' Links the exchange order handle to the caller's pendingId so the order
                        ' can be tracked; the catch below removes these entries if a later step
                        ' throws.
                        addPendingOrderBetRef(resp.Orders(i).OrderHandle.ToString, pendingId.ToString, marketId, placementTime, tb)


                    ' Applies to every order left without a result when the failing slice reported
                    ' insufficient funds, including orders in slices never sent.
                    Case "InsufficientPunterFunds"
                        response.betResults(i).resultCode = PlaceBetsResultEnum.EXPOSURE_OR_AVAILABLE_BALANCE_EXCEEDED
                        response.betResults(i).averagePriceMatched = 0.0#
                        response.betResults(i).betId = 0
                        response.betResults(i).sizeMatched = 0.0#
                        response.betResults(i).success = False
                    ' Only the overall error code changes here. If an earlier slice was accepted,
                    ' betResults exists and this order's slot keeps a new result with default
                    ' fields.
                    Case "MarketNotActive"
                        response.errorCode = PlaceBetsErrorEnum.EVENT_SUSPENDED

                    Case "SelectionNotActive"
                        response.betResults(i).resultCode = PlaceBetsResultEnum.INVALID_SELECTION
                        response.betResults(i).averagePriceMatched = 0.0#
                        response.betResults(i).betId = 0
                        response.betResults(i).sizeMatched = 0.0#
                        response.betResults(i).success = False
                    ' Any other status, including API_ERROR from the batch helper, is logged and
                    ' reported as CANNOT_ACCEPT_BET for each order without a result.
                    Case Else
                        logDiagnostic(Nothing, "Betdaq api error description: " & resp.ReturnStatus.Description, Nothing)
                        response.betResults(i).resultCode = PlaceBetsResultEnum.CANNOT_ACCEPT_BET
                        response.betResults(i).averagePriceMatched = 0.0#
                        response.betResults(i).betId = 0
                        response.betResults(i).sizeMatched = 0.0#
                        response.betResults(i).success = False
                End Select
            Next

        Catch ex As Exception
            ' Any failure while building, sending or mapping marks the whole response API_ERROR;
            ' results already filled stay in betResults.
            response.errorCode = PlaceBetsErrorEnum.API_ERROR

            ' Also drops pending entries added for orders accepted earlier in this call, not only
            ' those for orders that failed.
            removePendingOrders(pendingId)
        End Try



        Return response
    End Function

    ''' <summary>
    ''' Matchbet twin of placeOrdersWithReceiptBetdaq. It applies the same flag, kill-type and
    ''' shared-table rules per order, sends through placeOrdersWithReceiptBatchMatchbet, and maps
    ''' each returned slot to a result at its order's index. Unlike the betdaq version it takes no
    ''' suppressError argument.
    ''' </summary>
    Private Function placeOrdersWithReceiptMatchbet(ByVal marketId As String, ByVal ausMarket As Boolean, ByVal orders() As PlaceExchBets, ByVal timeOut As Integer, ByVal tb As betfairTabPage, ByVal pendingId As Long) As PlaceBetsResp

        Dim req As New matchbet.PlaceOrdersWithReceiptRequest
        Dim i As Integer
        Dim resp As matchbet.PlaceOrdersWithReceiptResponse
        Dim response As New PlaceBetsResp
        Dim placeOrders(orders.Length - 1) As matchbet.PlaceOrdersWithReceiptRequestItem
        Dim placementTime As DateTime

        Dim selectionResetCountsForMkt As Hashtable
        Dim virtualBets As Boolean

        Try

            ' Virtual markets are detected by the case-insensitive path test, and they change the
            ' kill type for non-SP orders.
            If Not IsNothing(tb) AndAlso Not IsNothing(tb.currentMarketNode) Then
                If InStr(tb.currentMarketNode.path.ToUpper, "VIRTUAL SPORTS") <> 0 Then
                    virtualBets = True
                End If
            End If

            For i = 0 To orders.Length - 1

                placeOrders(i) = New matchbet.PlaceOrdersWithReceiptRequestItem
                placeOrders(i).CancelIfSelectionReset = False
                placeOrders(i).CancelIfSelectionResetSpecified = True
                placeOrders(i).CancelOnInRunningSpecified = True
                ' Same cancel rules as the betdaq builder. Before in-play, NONE orders cancel on
                ' going in play; once in play, they cancel on a selection reset; with no tab,
                ' neither flag is set.
                If Not IsNothing(tb) Then
                    If Not tb.marketInPlay Then
                        placeOrders(i).CancelOnInRunning = (orders(i).betPersistenceType = BetPersistenceTypeEnum.NONE)
                    Else
                        placeOrders(i).CancelOnInRunning = False
                        placeOrders(i).CancelIfSelectionReset = (orders(i).betPersistenceType = BetPersistenceTypeEnum.NONE)
                    End If
                Else
                    placeOrders(i).CancelOnInRunning = False
                End If

                Select Case orders(i).betType
                    Case BetTypeEnum.B
                        placeOrders(i).Polarity = matchbet.Polarity.BACK
                    Case BetTypeEnum.L
                        placeOrders(i).Polarity = matchbet.Polarity.LAY
                End Select

                placeOrders(i).Price = orders(i).price
                placeOrders(i).SelectionId = orders(i).selectionId
                placeOrders(i).Stake = orders(i).size.Value
                placeOrders(i).FillOrKillThreshold = 0
                placeOrders(i).FillOrKillThresholdSpecified = True

                ' SP orders always get Game kill type, and allowUnmatchedSPInPlay decides whether
                ' both cancel flags are cleared or set.
                If orders(i).betPersistenceType = BetPersistenceTypeEnum.SP Then
                    placeOrders(i).KillType = matchbet.KillType.Game
                    If My.Settings.allowUnmatchedSPInPlay Then
                        placeOrders(i).CancelOnInRunning = False
                        placeOrders(i).CancelIfSelectionReset = False
                    Else
                        placeOrders(i).CancelOnInRunning = True
                        placeOrders(i).CancelIfSelectionReset = True
                    End If

                Else

                    If Not virtualBets Then

                        placeOrders(i).KillType = matchbet.KillType.Unmatched
                    Else
                        placeOrders(i).KillType = matchbet.KillType.BetDaq
                    End If
                End If
                ' The same shared tables and lock serve both exchanges, so reads here are
                ' serialized with the betdaq builder's reads.
                SyncLock selecSeqLock
                    If selectionResetCounts.ContainsKey(marketId) Then
                        selectionResetCountsForMkt = selectionResetCounts(marketId)
                        If selectionResetCountsForMkt.ContainsKey(orders(i).selectionId.ToString) Then
                            placeOrders(i).ExpectedSelectionResetCount = selectionResetCountsForMkt(orders(i).selectionId.ToString)
                        Else
                            placeOrders(i).ExpectedSelectionResetCount = 0
                        End If
                    Else
                        placeOrders(i).ExpectedSelectionResetCount = 0
                    End If
                    If withDrawalSeqNumbers.ContainsKey(marketId) Then
                        placeOrders(i).ExpectedWithdrawalSequenceNumber = withDrawalSeqNumbers(marketId)
                    Else
                        placeOrders(i).ExpectedWithdrawalSequenceNumber = 0
                    End If
                End SyncLock
                placeOrders(i).WithdrawalRepriceOption = CType(My.Settings.withdrawRepriceOption, Byte)
                placeOrders(i).WithdrawalRepriceOptionSpecified = True

            Next
            req.Orders = placeOrders

            Try
                ' The whole request is resent while the status is OrderAPIInProgress and no
                ' batch has been accepted yet.
                Do
                    resp = placeOrdersWithReceiptBatchMatchbet(req)
                Loop While resp.ReturnStatus.Description = "OrderAPIInProgress" AndAlso IsNothing(resp.Orders(0))
            Catch ex As Exception
                Throw ex
            End Try

            ' Records the round-trip time in responseTime, overwriting any earlier placement's
            ' value.
            Me.stopWatch.Stop()
            Me.responseTime = Me.stopWatch.ElapsedMilliseconds

            response.errorCode = PlaceBetsErrorEnum.OK
            ' MarketNotActive with no accepted batch leaves betResults Nothing; only errorCode changes in the loop below.
            If resp.ReturnStatus.Description <> "MarketNotActive" OrElse Not IsNothing(resp.Orders(0)) Then
                ReDim response.betResults(orders.Length - 1)
            Else
                response.betResults = Nothing
            End If
            placementTime = Now
            ' An accepted order gets OK with its handle and matched figures; others are mapped by
            ' the last slice's status, as in the betdaq builder.
            For i = 0 To orders.Length - 1
                If Not IsNothing(response.betResults) Then
                    response.betResults(i) = New PlaceBetsResult
                End If

                ' Bets with a copied result came from an accepted batch and count as Success; the
                ' rest take the single request status.
                Select Case If(IsNothing(resp.Orders(i)), resp.ReturnStatus.Description, "Success")
                    Case "Success"

                        response.betResults(i).resultCode = PlaceBetsResultEnum.OK
                        response.betResults(i).betId = resp.Orders(i).OrderHandle
                        response.betResults(i).averagePriceMatched = Convert.ToDouble(resp.Orders(i).MatchedPrice)
                        response.betResults(i).sizeMatched = Convert.ToDouble(resp.Orders(i).MatchedStake)

                        response.betResults(i).success = True

                        ' Pending registration uses the shared placementTime and the caller's
                        ' pendingId, so a later exception in this call removes it again.
                        addPendingOrderBetRef(resp.Orders(i).OrderHandle.ToString, pendingId.ToString, marketId, placementTime, tb)


                    Case "InsufficientPunterFunds"
                        response.betResults(i).resultCode = PlaceBetsResultEnum.EXPOSURE_OR_AVAILABLE_BALANCE_EXCEEDED
                        response.betResults(i).averagePriceMatched = 0.0#
                        response.betResults(i).betId = 0
                        response.betResults(i).sizeMatched = 0.0#
                        response.betResults(i).success = False
                    Case "MarketNotActive"
                        response.errorCode = PlaceBetsErrorEnum.EVENT_SUSPENDED

                    Case "SelectionNotActive"
                        response.betResults(i).resultCode = PlaceBetsResultEnum.INVALID_SELECTION
                        response.betResults(i).averagePriceMatched = 0.0#
                        response.betResults(i).betId = 0
                        response.betResults(i).sizeMatched = 0.0#
                        response.betResults(i).success = False
                    Case Else
                        logDiagnostic(Nothing, "Betdaq api error description: " & resp.ReturnStatus.Description, Nothing)
                        response.betResults(i).resultCode = PlaceBetsResultEnum.CANNOT_ACCEPT_BET
                        response.betResults(i).averagePriceMatched = 0.0#
                        response.betResults(i).betId = 0
                        response.betResults(i).sizeMatched = 0.0#
                        response.betResults(i).success = False
                End Select
            Next

        Catch ex As Exception
            ' Any exception gives API_ERROR for the whole call and removes every pending entry
            ' under pendingId.
            response.errorCode = PlaceBetsErrorEnum.API_ERROR

            removePendingOrders(pendingId)
        End Try



        Return response
    End Function
End Class
