Partial Public Class exchAPI

    ' These record the withdrawal sequence numbers raised at each market (for Betdaq)
    ' This records the selection reset counts raised at each market (for Betdaq)

    ''' <summary>
    ''' Builds one request per order and sends them as a single batch. The batch-wide ReturnStatus
    ''' is then mapped onto every order. Any exception, including while building the requests, ends
    ''' in API_ERROR and drops the pending orders held under pendingId.
    ''' </summary>
    Private Function placeOrdersNoReceiptBetdaq(ByVal marketId As String, ByVal ausMarket As Boolean, ByVal orders() As PlaceExchBets, ByVal timeOut As Integer,
                                                    ByVal tb As betfairTabPage, ByVal pendingId As Long, ByVal suppressError As Boolean) As PlaceBetsResp
        Dim req As New betdaq.PlaceOrdersNoReceiptRequest
        Dim i As Integer
        Dim resp As betdaq.PlaceOrdersNoReceiptResponse
        Dim nowis As Date
        Dim outcome As New PlaceBetsResp

        Try
            Dim newOrders(orders.Length - 1) As betdaq.SimpleOrderRequest
            For i = 0 To orders.Length - 1
                newOrders(i) = New betdaq.SimpleOrderRequest
                newOrders(i).CancelIfSelectionReset = False
                If Not IsNothing(tb) Then
                    If tb.marketInPlay = False Then
                        ' Before the off, only orders with persistence NONE ask to be cancelled on
                        ' going in-running. Once in play, or with no tab page, no order asks for
                        ' this.
                        newOrders(i).CancelOnInRunning = (orders(i).betPersistenceType = BetPersistenceTypeEnum.NONE)
                    Else
                        newOrders(i).CancelOnInRunning = False
                    End If
                Else
                    newOrders(i).CancelOnInRunning = False
                End If
                Select Case orders(i).betType
                    Case BetTypeEnum.B
                        ' Polarity is 1 for a back and 2 for a lay.
                        newOrders(i).Polarity = 1
                    Case BetTypeEnum.L
                        newOrders(i).Polarity = 2
                End Select
                newOrders(i).Price = orders(i).price
                newOrders(i).SelectionId = orders(i).selectionId
                newOrders(i).Stake = orders(i).size.Value
                ' The matching Specified flag must be True, or the serializer leaves this
                ' value-type field out of the request.
                newOrders(i).FillOrKillThreshold = 0
                newOrders(i).FillOrKillThresholdSpecified = True

                ' This block must stay after the in-running setting, because SP orders overwrite
                ' CancelOnInRunning and CancelIfSelectionReset here.
                If orders(i).betPersistenceType = BetPersistenceTypeEnum.SP Then
                    newOrders(i).KillType = 5
                    If My.Settings.allowUnmatchedSPInPlay Then
                        newOrders(i).CancelOnInRunning = False
                        newOrders(i).CancelIfSelectionReset = False
                    Else
                        ' Note that there is an outstanding bug in the Betdaq Api whereby the field specifying
                        ' whether or not to cancel an SP order in running is being ignored if the market is not
                        ' actually in play on Betdaq. However this would apply to other events and markets that
                        ' are necessarily in play at the time whereas the race in question may not yet be. In
                        ' this case, the order would not be cancelled when the race went in-running.
                        ' Using the "CancelIfSelectionReset" flag may not be fully necessary but is nevertheless
                        ' retained for thoroughness
                        newOrders(i).CancelOnInRunning = True
                        newOrders(i).CancelIfSelectionReset = True
                    End If
                    ' Only SP orders set KillTypeSpecified, so no KillType is sent for the others.
                    newOrders(i).KillTypeSpecified = True
                End If

                ' Because the market reference count is maintained only locally using the event stream,
                ' there is always the risk that we may have missed an event altering the prior sequence number
                ' This time we must obtain a lock to avoid interference by the market reference processing thread
                SyncLock selecSeqLock
                    ' selectionResetCounts maps marketId to a nested Hashtable keyed by the
                    ' selection id as a string. The key therefore has to be built with ToString.
                    ' Any missing market or selection sends 0.
                    If selectionResetCounts.ContainsKey(marketId) Then
                        Dim resetCounts As Hashtable = selectionResetCounts.Item(marketId)
                        If resetCounts.ContainsKey(orders(i).selectionId.ToString) Then
                            newOrders(i).ExpectedSelectionResetCount = resetCounts.Item(orders(i).selectionId.ToString)
                        Else
                            ' It could be that a rogue selection is involved ie. a Mix-Up
                            newOrders(i).ExpectedSelectionResetCount = 0
                        End If

                    Else
                        newOrders(i).ExpectedSelectionResetCount = 0
                        ' Nothing has ever happened yet (at least not yet heard by the Betting Assistant)
                    End If
                    ' The withdrawal sequence number is held per market, not per selection. Every
                    ' order in the batch for this market sends the same value.
                    If withDrawalSeqNumbers.ContainsKey(marketId) Then
                        newOrders(i).ExpectedWithdrawalSequenceNumber = withDrawalSeqNumbers.Item(marketId)
                    Else
                        ' Nothing has ever happened yet (at least not yet heard by the Betting Assistant)
                        newOrders(i).ExpectedWithdrawalSequenceNumber = 0
                    End If
                End SyncLock

                ' Every order in the batch uses the same reprice option from the user settings.
                newOrders(i).WithdrawalRepriceOption = My.Settings.withdrawRepriceOption
                newOrders(i).WithdrawalRepriceOptionSpecified = True
            Next
            req.Orders = newOrders
            Try
                ' The whole batch is resent for as long as the service reports OrderAPIInProgress.
                ' An exception here passes to the outer handler.
                Do
                    resp = placeOrdersNoReceiptBatch(req)
                Loop While resp.ReturnStatus.Description = "OrderAPIInProgress"
            Catch ex As Exception
                Throw ex
            End Try
            ' We'll record the response time here (Before response is processed)

            stopWatch.Stop()
            responseTime = stopWatch.ElapsedMilliseconds

            ' Starts as OK. The result loop may change it to EVENT_SUSPENDED.
            outcome.errorCode = PlaceBetsErrorEnum.OK

            ' This is a bodge to remove a small peformance impairment pending a full "NoReceipt" installtion by Betdaq
            ' Problems are that the order ID does not appear to be present and so cannot be saved to the PendingOrder file
            ' And if the .DESCRIPTION is "MarketNotActive" then the .ORDERS array is empty and a .BETRESULTS array has
            ' to be manufactured of the same length as the original BETS array
            If resp.ReturnStatus.Description <> "MarketNotActive" Then
                ' One result per submitted order, index-aligned with orders.
                ReDim outcome.betResults(orders.Length - 1)
            Else
                ' With MarketNotActive, betResults stays Nothing. This is only safe because that
                ' Select case never touches betResults.
                outcome.betResults = Nothing
            End If
            ' Taken once so that every pending reference in this batch shares the same timestamp.
            nowis = Now
            For i = 0 To orders.Length - 1
                If Not IsNothing(outcome.betResults) Then outcome.betResults(i) = New PlaceBetsResult
                ' ReturnStatus describes the whole batch, so every order gets the same result
                ' code. For example, with 3 orders and InsufficientPunterFunds, all 3 results are
                ' marked EXPOSURE_OR_AVAILABLE_BALANCE_EXCEEDED.
                Select Case resp.ReturnStatus.Description
                    Case "Success"
                        outcome.betResults(i).resultCode = PlaceBetsResultEnum.OK
                        ' This assumes resp.Orders holds at least as many entries as orders, in
                        ' the same order as they were submitted.
                        outcome.betResults(i).betId = resp.Orders(i).OrderHandle
                        outcome.betResults(i).averagePriceMatched = 0.0
                        outcome.betResults(i).sizeMatched = 0.0
                        outcome.betResults(i).success = True
                        ' Only accepted orders are linked to pendingId, using the order handle as
                        ' the bet reference.
                        addPendingOrderBetRef(resp.Orders(i).OrderHandle.ToString, pendingId.ToString, marketId, nowis, tb)
                    Case "InsufficientPunterFunds"
                        outcome.betResults(i).resultCode = PlaceBetsResultEnum.EXPOSURE_OR_AVAILABLE_BALANCE_EXCEEDED
                        outcome.betResults(i).averagePriceMatched = 0.0
                        ' A betId of 0 marks an order the service did not accept.
                        outcome.betResults(i).betId = 0
                        outcome.betResults(i).sizeMatched = 0.0
                        outcome.betResults(i).success = False
                    Case "MarketNotActive"
                        outcome.errorCode = PlaceBetsErrorEnum.EVENT_SUSPENDED
                    Case "SelectionNotActive"
                        outcome.betResults(i).resultCode = PlaceBetsResultEnum.INVALID_SELECTION
                        outcome.betResults(i).averagePriceMatched = 0.0
                        outcome.betResults(i).betId = 0
                        outcome.betResults(i).sizeMatched = 0.0
                        outcome.betResults(i).success = False
                    Case Else
                        ' Runs once per order, so an unknown description is logged as many times
                        ' as there are orders.
                        logDiagnostic(Nothing, "Betdaq api error description: " + resp.ReturnStatus.Description, Nothing)
                        outcome.betResults(i).resultCode = PlaceBetsResultEnum.CANNOT_ACCEPT_BET
                        outcome.betResults(i).averagePriceMatched = 0.0
                        outcome.betResults(i).betId = 0
                        outcome.betResults(i).sizeMatched = 0.0
                        outcome.betResults(i).success = False
                End Select
            Next
        Catch ex As Exception
            ' betResults may be Nothing or only partly filled here, depending on where the failure
            ' happened.
            outcome.errorCode = PlaceBetsErrorEnum.API_ERROR
            removePendingOrders(pendingId)
        End Try
        Return outcome
    End Function

    ''' <summary>
    ''' Matches the Betdaq version step for step. It reads the same shared tables under the same
    ''' lock, keyed only by marketId.
    ''' </summary>
    Private Function placeOrdersNoReceiptMatchbet(ByVal marketId As String, ByVal ausMarket As Boolean, ByVal orders() As PlaceExchBets, ByVal timeOut As Integer,
                                                    ByVal tb As betfairTabPage, ByVal pendingId As Long) As PlaceBetsResp
        Dim req As New matchbet.PlaceOrdersNoReceiptRequest
        Dim i As Integer
        Dim resp As matchbet.PlaceOrdersNoReceiptResponse
        Dim nowis As Date
        Dim outcome As New PlaceBetsResp

        Try
            Dim newOrders(orders.Length - 1) As matchbet.SimpleOrderRequest
            For i = 0 To orders.Length - 1
                newOrders(i) = New matchbet.SimpleOrderRequest
                newOrders(i).CancelIfSelectionReset = False
                If Not IsNothing(tb) Then
                    If tb.marketInPlay = False Then
                        newOrders(i).CancelOnInRunning = (orders(i).betPersistenceType = BetPersistenceTypeEnum.NONE)
                    Else
                        newOrders(i).CancelOnInRunning = False
                    End If
                Else
                    newOrders(i).CancelOnInRunning = False
                End If
                Select Case orders(i).betType
                    Case BetTypeEnum.B
                        newOrders(i).Polarity = 1
                    Case BetTypeEnum.L
                        newOrders(i).Polarity = 2
                End Select
                newOrders(i).Price = orders(i).price
                newOrders(i).SelectionId = orders(i).selectionId
                newOrders(i).Stake = orders(i).size.Value
                newOrders(i).FillOrKillThreshold = 0
                newOrders(i).FillOrKillThresholdSpecified = True

                If orders(i).betPersistenceType = BetPersistenceTypeEnum.SP Then
                    newOrders(i).KillType = 5
                    If My.Settings.allowUnmatchedSPInPlay Then
                        newOrders(i).CancelOnInRunning = False
                        newOrders(i).CancelIfSelectionReset = False
                    Else
                        ' Note that there is an outstanding bug in the Betdaq Api whereby the field specifying
                        ' whether or not to cancel an SP order in running is being ignored if the market is not
                        ' actually in play on Betdaq. However this would apply to other events and markets that
                        ' are necessarily in play at the time whereas the race in question may not yet be. In
                        ' this case, the order would not be cancelled when the race went in-running.
                        ' Using the "CancelIfSelectionReset" flag may not be fully necessary but is nevertheless
                        ' retained for thoroughness
                        newOrders(i).CancelOnInRunning = True
                        newOrders(i).CancelIfSelectionReset = True
                    End If
                    newOrders(i).KillTypeSpecified = True
                End If

                ' Because the market reference count is maintained only locally using the event stream,
                ' there is always the risk that we may have missed an event altering the prior sequence number
                ' This time we must obtain a lock to avoid interference by the market reference processing thread
                SyncLock selecSeqLock
                    ' Same lookup as for Betdaq. A market or selection with no recorded events
                    ' sends a reset count of 0.
                    If selectionResetCounts.ContainsKey(marketId) Then
                        Dim resetCounts As Hashtable = selectionResetCounts.Item(marketId)
                        If resetCounts.ContainsKey(orders(i).selectionId.ToString) Then
                            newOrders(i).ExpectedSelectionResetCount = resetCounts.Item(orders(i).selectionId.ToString)
                        Else
                            ' It could be that a rogue selection is involved ie. a Mix-Up
                            newOrders(i).ExpectedSelectionResetCount = 0
                        End If

                    Else
                        newOrders(i).ExpectedSelectionResetCount = 0
                        ' Nothing has ever happened yet (at least not yet heard by the Betting Assistant)
                    End If
                    If withDrawalSeqNumbers.ContainsKey(marketId) Then
                        newOrders(i).ExpectedWithdrawalSequenceNumber = withDrawalSeqNumbers.Item(marketId)
                    Else
                        ' Nothing has ever happened yet (at least not yet heard by the Betting Assistant)
                        newOrders(i).ExpectedWithdrawalSequenceNumber = 0
                    End If
                End SyncLock

                newOrders(i).WithdrawalRepriceOption = My.Settings.withdrawRepriceOption
                newOrders(i).WithdrawalRepriceOptionSpecified = True
            Next
            req.Orders = newOrders
            Try
                Do
                    ' Resends the whole batch while OrderAPIInProgress is reported. Exceptions
                    ' fall to the outer handler, which returns API_ERROR.
                    resp = placeOrdersNoReceiptBatchMatchbet(req)
                Loop While resp.ReturnStatus.Description = "OrderAPIInProgress"
            Catch ex As Exception
                Throw ex
            End Try
            ' We'll record the response time here (Before response is processed)

            stopWatch.Stop()
            responseTime = stopWatch.ElapsedMilliseconds

            outcome.errorCode = PlaceBetsErrorEnum.OK

            ' This is a bodge to remove a small peformance impairment pending a full "NoReceipt" installtion by Betdaq
            ' Problems are that the order ID does not appear to be present and so cannot be saved to the PendingOrder file
            ' And if the .DESCRIPTION is "MarketNotActive" then the .ORDERS array is empty and a .BETRESULTS array has
            ' to be manufactured of the same length as the original BETS array
            If resp.ReturnStatus.Description <> "MarketNotActive" Then
                ReDim outcome.betResults(orders.Length - 1)
            Else
                ' For MarketNotActive, the loop only sets EVENT_SUSPENDED and never touches the
                ' missing betResults.
                outcome.betResults = Nothing
            End If
            nowis = Now
            For i = 0 To orders.Length - 1
                If Not IsNothing(outcome.betResults) Then outcome.betResults(i) = New PlaceBetsResult
                ' One batch-wide status is applied to every order, as in the Betdaq version.
                Select Case resp.ReturnStatus.Description
                    Case "Success"
                        outcome.betResults(i).resultCode = PlaceBetsResultEnum.OK
                        outcome.betResults(i).betId = resp.Orders(i).OrderHandle
                        outcome.betResults(i).averagePriceMatched = 0.0
                        outcome.betResults(i).sizeMatched = 0.0
                        outcome.betResults(i).success = True
                        ' Only successful orders are recorded against pendingId.
                        addPendingOrderBetRef(resp.Orders(i).OrderHandle.ToString, pendingId.ToString, marketId, nowis, tb)
                    Case "InsufficientPunterFunds"
                        outcome.betResults(i).resultCode = PlaceBetsResultEnum.EXPOSURE_OR_AVAILABLE_BALANCE_EXCEEDED
                        outcome.betResults(i).averagePriceMatched = 0.0
                        outcome.betResults(i).betId = 0
                        outcome.betResults(i).sizeMatched = 0.0
                        outcome.betResults(i).success = False
                    Case "MarketNotActive"
                        outcome.errorCode = PlaceBetsErrorEnum.EVENT_SUSPENDED
                    Case "SelectionNotActive"
                        outcome.betResults(i).resultCode = PlaceBetsResultEnum.INVALID_SELECTION
                        outcome.betResults(i).averagePriceMatched = 0.0
                        outcome.betResults(i).betId = 0
                        outcome.betResults(i).sizeMatched = 0.0
                        outcome.betResults(i).success = False
                    Case Else
                        logDiagnostic(Nothing, "Betdaq api error description: " + resp.ReturnStatus.Description, Nothing)
                        outcome.betResults(i).resultCode = PlaceBetsResultEnum.CANNOT_ACCEPT_BET
                        outcome.betResults(i).averagePriceMatched = 0.0
                        outcome.betResults(i).betId = 0
                        outcome.betResults(i).sizeMatched = 0.0
                        outcome.betResults(i).success = False
                End Select
            Next
        Catch ex As Exception
            outcome.errorCode = PlaceBetsErrorEnum.API_ERROR
            removePendingOrders(pendingId)
        End Try
        Return outcome
    End Function

    ''' <summary>
    ''' Dispatches on whichProxy. A value outside these three cases reaches End Function and returns
    ''' the default value of CancelBetsResp.
    ''' </summary>
    Public Function cancelOrders(ByVal marketId As String, ByVal ausMarket As Boolean, ByVal orders() As CancelBets, ByVal timeOut As Integer) As CancelBetsResp

        Select Case whichProxy
            Case Proxies.betfair
                Return cancelOrdersBetfair(marketId, ausMarket, orders, timeOut)

            Case Proxies.betdaq
                Return cancelOrdersBetdaq(marketId, ausMarket, orders, timeOut)

            Case Proxies.matchbet
                Return cancelOrdersMatchbet(marketId, ausMarket, orders, timeOut)
        End Select

    End Function

End Class
