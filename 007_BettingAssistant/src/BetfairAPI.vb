''' <summary>
''' Wraps calls to the exchAPI exchange client so that each request is timed, optionally throttled,
''' logged on failure and reported through one kind of exception. Each public method follows the
''' same path: it restarts the shared stopwatch and may wait on reqCounter for the throttle limit.
''' It then calls exchApi, may record the call in respCounter inside a Finally, stores the elapsed
''' milliseconds in responseTime, and returns the response, which is also kept in a per-method
''' field. Any failure, whatever its cause, reaches the caller as an Exception whose message ends in
''' "timed out", with the original as InnerException. Bet-changing calls first round amounts to two
''' decimals, then log any per-bet result codes they do not treat as success.
''' </summary>
Public Class BetfairAPI
    Public exchApi As exchAPI
    ''' <summary>
    ''' One stopwatch serves every method of the instance, and each call resets it, so only the
    ''' latest call's timing survives.
    ''' </summary>
    Private stopWatch As Stopwatch
    ''' <summary>
    ''' Milliseconds taken by the most recent call that completed. It is left unchanged when a call
    ''' throws, because the Stop and the assignment are then skipped.
    ''' </summary>
    Public responseTime As Long
    ''' <summary>
    ''' Each response field holds only the result of the latest call of its method and is
    ''' overwritten by the next one.
    ''' </summary>
    Private bfGetMarketResp As GetMarketResp
    Private bfGetMarketResps() As GetMarketResp
    Private bfAccountFundsResp As GetAccountFundsResp
    Private bfGetBetResp As GetBetResp
    Private bfCancelBetsResp As CancelBetsResp
    Private bfUpdateBetsresp As UpdateBetsResp
    Private bfPlaceBetsResp As PlaceBetsResp
    Private bfCancelBetsByMarketReq As CancelBetsByMarketReq
    Private bfCancelBetsByMarketResp As CancelBetsByMarketResp
    ''' <summary>
    ''' Public, so other code can read the last profit-and-loss result without repeating the
    ''' request.
    ''' </summary>
    Public bfGetMarketProfitAndLossResp As GetMarketProfitAndLossResp
    Private bfGetEventTypesResp As GetEventTypesResp

    Private Sub timeOutElapsed(ByVal state As Object)
    End Sub

    Public Function getMarket(ByVal marketId As Integer, ByVal locale As String, ByVal ausMarket As Boolean, ByVal timeout As Integer) As GetMarketResp
        Try
            ' The stopwatch starts before the throttle wait, so responseTime here includes any
            ' delay imposed by reqCounter, unlike in getBet.
            stopWatch.Reset()
            stopWatch.Start()
            ' Waits as the request counter requires for the configured throttleLimit before the
            ' request is sent.
            reqCounter.getRequestDelay(RequestCounter.requestType.getMarketPricesCompressed, My.Settings.throttleLimit)
            Try
                Try
                    ' The integer market id is sent in its string form, e.g. 1234 becomes "1234".
                    bfGetMarketResp = exchApi.getMarket(CStr(marketId), ausMarket, locale, timeout)
                Catch ex As Exception
                    Throw ex
                End Try
            Finally
                ' Runs whether or not the request succeeded, so respCounter counts failed requests
                ' too. The lock keeps concurrent callers from updating it at the same time.
                SyncLock respCounter
                    respCounter.updateExcessCount(Now)
                End SyncLock
            End Try
            stopWatch.Stop()

            responseTime = stopWatch.ElapsedMilliseconds
            Return bfGetMarketResp
        Catch ex As Exception
            If verboseDiagnostic Then logDiagnostic(Nothing, "getMarket error" & vbLf & ex.ToString)
            Throw New Exception("getMarket timed out", ex)
        End Try
    End Function

    ''' <summary>
    ''' Batch form of getMarket with the same throttling, counting and timing, but one request
    ''' covers every id in marketId and an array of responses comes back.
    ''' </summary>
    Public Function getMarkets(ByVal marketId() As String, ByVal locale As String, ByVal ausMarket As Boolean, ByVal timeout As Integer) As GetMarketResp()
        Try
            stopWatch.Reset()
            stopWatch.Start()
            reqCounter.getRequestDelay(RequestCounter.requestType.getMarketPricesCompressed, My.Settings.throttleLimit)
            Try
                Try
                    bfGetMarketResps = exchApi.getMarkets(marketId, ausMarket, locale, timeout)
                Catch ex As Exception
                    Throw ex
                End Try
            Finally
                SyncLock respCounter
                    respCounter.updateExcessCount(Now)
                End SyncLock
            End Try
            stopWatch.Stop()

            responseTime = stopWatch.ElapsedMilliseconds
            Return bfGetMarketResps
        Catch ex As Exception
            ' Logs and rethrows with the same text as getMarket, so the message alone does not
            ' show which of the two failed.
            If verboseDiagnostic Then logDiagnostic(Nothing, "getMarket error" & vbLf & ex.ToString)
            Throw New Exception("getMarket timed out", ex)
        End Try
    End Function

    ''' <summary>
    ''' Not throttled through reqCounter and not recorded in respCounter, unlike the market and bet
    ''' reads.
    ''' </summary>
    Public Function getAccountFunds(ByVal ausMarket As Boolean, ByVal timeout As Integer, ByVal mainThread As Boolean, Optional ByVal logResponse As Boolean = False, Optional ByVal historicMarkets As Boolean = False) As GetAccountFundsResp
        Try
            stopWatch.Reset()
            stopWatch.Start()
            Try
                ' For historic markets the balance comes from the test order stream instead of a
                ' live request, so the stopwatch then times only that read.
                If Not historicMarkets Then
                    bfAccountFundsResp = exchApi.getAccountFunds(ausMarket, logResponse)
                Else
                    ' If no test stream exists, the error raised here is wrapped as a timeout by
                    ' the outer handler.
                    bfAccountFundsResp = exchAPI.bfOrderTestStream.getHistoricBalance
                End If
            Catch ex As Exception
                Throw ex
            End Try
            stopWatch.Stop()

            responseTime = stopWatch.ElapsedMilliseconds
            Return bfAccountFundsResp
        Catch ex As Exception
            If verboseDiagnostic Then logDiagnostic(Nothing, "getAccountFunds error" & vbLf & ex.ToString)
            Throw New Exception("getAccountFunds timed out", ex)
        End Try
    End Function

    Public Function getBet(ByVal betId As Long, ByVal comInterface As Boolean, ByVal getSelecName As Boolean, ByVal timeout As Integer, ByVal mainThread As Boolean) As GetBetResp
        Try
            ' The throttle wait happens before the stopwatch starts, so responseTime measures only
            ' the exchange call.
            reqCounter.getRequestDelay(RequestCounter.requestType.getBet, My.Settings.throttleLimit)

            stopWatch.Reset()
            stopWatch.Start()

            Try
                Try
                    bfGetBetResp = exchApi.getBet(CStr(betId), comInterface, getSelecName)
                Catch ex As Exception
                    Throw ex
                End Try
            Finally
                SyncLock respCounter
                    respCounter.updateExcessCount(Now)
                End SyncLock
            End Try
            stopWatch.Stop()

            responseTime = stopWatch.ElapsedMilliseconds
            Return bfGetBetResp
        Catch ex As Exception
            If verboseDiagnostic Then logDiagnostic(Nothing, "getBet error" & vbLf & ex.ToString)
            Throw New Exception("getBet timed out", ex)
        End Try
    End Function


    Public Function cancelBets(ByVal bets() As CancelBets, ByVal marketId As String, ByVal mirrorBet As Boolean, ByVal mirrorBetId As Byte, ByVal ausMarket As Boolean, ByVal timeout As Integer) As CancelBetsResp
        Try
            ' Amounts are rounded to two decimal places before sending, e.g. 2.456 becomes 2.46.
            For Each bet As CancelBets In bets
                bet.cancelAmount = Math.Round(bet.cancelAmount, 2)
            Next
            stopWatch.Reset()
            stopWatch.Start()
            Try
                bfCancelBetsResp = exchApi.cancelOrders(marketId, ausMarket, bets, timeout)
            Catch ex As Exception
                Throw ex
            End Try
            stopWatch.Stop()

            responseTime = stopWatch.ElapsedMilliseconds
            ' A response without betResults is returned as is. If the response itself is Nothing,
            ' reading betResults throws, and the caller gets the wrapped timeout exception.
            If Not IsNothing(bfCancelBetsResp.betResults) Then
                For i As Integer = 0 To bfCancelBetsResp.betResults.Length - 1
                    ' Codes 0, REMAINING_CANCELLED and TAKEN_OR_LAPSED count as success. Any other
                    ' code is logged with its bet id, but the response is still returned rather
                    ' than thrown.
                    If bfCancelBetsResp.betResults(i).resultCode <> 0 And bfCancelBetsResp.betResults(i).resultCode <> CancelBetsResultEnum.REMAINING_CANCELLED And bfCancelBetsResp.betResults(i).resultCode <> CancelBetsResultEnum.TAKEN_OR_LAPSED Then
                        logDiagnostic(Nothing, "cancelBets error, ref: " & bfCancelBetsResp.betResults(i).betId.ToString & ", result code:" & bfCancelBetsResp.betResults(i).resultCode.ToString)
                    End If
                Next
            End If
            Return bfCancelBetsResp
        Catch ex As Exception
            If verboseDiagnostic Then logDiagnostic(Nothing, "cancelBets error" & vbLf & ex.ToString)
            Throw New Exception("cancelBets timed out", ex)
        End Try
    End Function

    Public Function updateBets(ByVal bets() As UpdateBets, ByVal marketId As String, ByVal mirrorBet As Boolean, ByVal mirrorBetId As Byte, ByVal ausMarket As Boolean, ByVal tb As betfairTabPage, ByVal timeout As Integer, Optional ByVal historicCallBack As BetCallBack = Nothing) As UpdateBetsResp
        Try
            ' Both the old and new sizes are rounded to two decimals before the request, e.g.
            ' 3.14159 becomes 3.14.
            For Each bet As UpdateBets In bets
                bet.oldSize = Math.Round(bet.oldSize, 2)
                bet.newSize = Math.Round(bet.newSize, 2)
            Next
            stopWatch.Reset()
            stopWatch.Start()
            Try
                ' tb and historicCallBack are forwarded to exchApi.updateOrders, and
                ' historicCallBack may be Nothing.
                bfUpdateBetsresp = exchApi.updateOrders(marketId, ausMarket, bets, timeout, tb, historicCallBack)
            Catch ex As Exception
                Throw ex
            End Try
            stopWatch.Stop()

            responseTime = stopWatch.ElapsedMilliseconds
            If Not IsNothing(bfUpdateBetsresp.betResults) Then
                For i As Integer = 0 To bfUpdateBetsresp.betResults.Length - 1
                    ' Five outcomes count as success: 0, NEW_BET_SUBMITTED_SUCCESSFULLY,
                    ' OK_REMAINING_CANCELLED, REMAINING_SIZE_CANCELLED and
                    ' PERSISTENCE_MODIFICATION_SUCCESS. Any other code is only logged.
                    If bfUpdateBetsresp.betResults(i).resultCode <> 0 And bfUpdateBetsresp.betResults(i).resultCode <> UpdateBetsResultEnum.NEW_BET_SUBMITTED_SUCCESSFULLY And bfUpdateBetsresp.betResults(i).resultCode <> UpdateBetsResultEnum.OK_REMAINING_CANCELLED And bfUpdateBetsresp.betResults(i).resultCode <> UpdateBetsResultEnum.REMAINING_SIZE_CANCELLED And bfUpdateBetsresp.betResults(i).resultCode <> UpdateBetsResultEnum.PERSISTENCE_MODIFICATION_SUCCESS Then
                        logDiagnostic(Nothing, "updateBets error, ref: " & bfUpdateBetsresp.betResults(i).betId.ToString & ", result code:" & bfUpdateBetsresp.betResults(i).resultCode.ToString)
                    End If
                Next
            End If
            ' The bets-updated event is raised for every response that carries results, including
            ' ones where some bets failed, so listeners must check each result code themselves.
            If Not IsNothing(bfUpdateBetsresp.betResults) Then raiseBetsUpdatedEvent(bfUpdateBetsresp.betResults)
            Return bfUpdateBetsresp
        Catch ex As Exception
            If verboseDiagnostic Then logDiagnostic(Nothing, "updateBets error" & vbLf & ex.ToString)
            Throw New Exception("updateBets timed out", ex)
        End Try
    End Function

    Public Function placeBets(ByVal bets() As PlaceExchBets, ByVal mirrorBet As Boolean, ByVal mirrorBetId As Byte, ByVal ausMarket As Boolean, ByVal tb As betfairTabPage, ByVal timeout As Integer, Optional ByVal historicCallBack As BetCallBack = Nothing, Optional ByVal suppressError As Boolean = False, Optional ByVal ignoreStrategyRef As Boolean = False) As PlaceBetsResp
        Try
            For Each bet As PlaceExchBets In bets
                ' Size is rounded to two decimals through Double conversions, e.g. 5.004 becomes
                ' 5.
                bet.size = Convert.ToDouble(Math.Round(Convert.ToDouble(bet.size), 2))
            Next
            stopWatch.Reset()
            stopWatch.Start()
            Try
                ' The whole batch is sent under the market id of the first bet, so bets must not
                ' be empty. An empty array throws on bets(0), and the caller sees the wrapped
                ' timeout exception.
                bfPlaceBetsResp = exchApi.placeOrders(CStr(bets(0).marketId), ausMarket, bets, timeout, tb, historicCallBack, suppressError, ignoreStrategyRef)
            Catch ex As Exception
                Throw ex
            End Try
            stopWatch.Stop()
            responseTime = stopWatch.ElapsedMilliseconds

            ' The request-level errorCode is checked only when betResults is Nothing. When results
            ' are present, only the per-bet codes are logged.
            If Not IsNothing(bfPlaceBetsResp.betResults) Then
                For i As Integer = 0 To bfPlaceBetsResp.betResults.Length - 1
                    ' Any non-zero code is a failure here. The log pairs result i with bets(i),
                    ' which assumes results come back in request order, and then dumps every bet
                    ' in the batch for each failing result.
                    If bfPlaceBetsResp.betResults(i).resultCode <> 0 Then
                        logDiagnostic(Nothing, "placeBets error, ref: " & bfPlaceBetsResp.betResults(i).betId.ToString & ",selection id:" & bets(i).selectionId.ToString & ", result code:" & bfPlaceBetsResp.betResults(i).resultCode.ToString)
                        For j As Integer = 0 To bets.Length - 1
                            logDiagnostic(Nothing, "Bet object:", bets(j))
                        Next
                    End If
                Next
            ElseIf bfPlaceBetsResp.errorCode <> 0 Then
                logDiagnostic(Nothing, "placeBets error: " & bfPlaceBetsResp.errorCode.ToString)
            End If
            Return bfPlaceBetsResp
        Catch ex As Exception
            If verboseDiagnostic Then logDiagnostic(Nothing, "placeBets error" & vbLf & ex.ToString)
            Throw New Exception("placeBets timed out", ex)
        End Try
    End Function

    Public Function cancelBetsByMarket(ByVal marketId As Integer, ByVal mirrorBet As Boolean, ByVal mirrorBetId As Byte, ByVal ausMarket As Boolean, ByVal tb As betfairTabPage, ByVal timeout As Integer) As CancelBetsByMarketResp
        Try
            ' The request takes an array of nullable market ids, so a one-element array is built
            ' around the single id.
            Dim marketIds(0) As Integer?
            marketIds(0) = marketId
            bfCancelBetsByMarketReq = New CancelBetsByMarketReq
            bfCancelBetsByMarketReq.markets = marketIds
            stopWatch.Reset()
            stopWatch.Start()
            Try
                ' Without a tab the call is treated as a live market; with a tab, its
                ' historicMarket flag decides.
                If IsNothing(tb) Then
                    ' Gets twice the caller's timeout, e.g. 5000 becomes 10000.
                    bfCancelBetsByMarketResp = exchApi.cancelOrdersByMarket(bfCancelBetsByMarketReq, ausMarket, timeout * 2, False)
                Else
                    bfCancelBetsByMarketResp = exchApi.cancelOrdersByMarket(bfCancelBetsByMarketReq, ausMarket, timeout * 2, tb.historicMarket)
                End If
            Catch ex As Exception
                Throw ex
            End Try
            stopWatch.Stop()
            responseTime = stopWatch.ElapsedMilliseconds

            Return bfCancelBetsByMarketResp
        Catch ex As Exception
            If verboseDiagnostic Then logDiagnostic(Nothing, "cancelBetsByMarket error" & vbLf & ex.ToString)
            Throw New Exception("cancelBetsByMarket timed out", ex)
        End Try
    End Function

    Public Function getMarketProfitAndLoss(ByVal marketId As Integer, ByVal ausMarket As Boolean, ByVal tb As betfairTabPage, ByVal timeout As Integer) As GetMarketProfitAndLossResp
        Try
            stopWatch.Reset()
            stopWatch.Start()
            Try
                bfGetMarketProfitAndLossResp = exchApi.getMarketProfitAndLoss(CStr(marketId), ausMarket, timeout)
            Catch ex As Exception
                Throw ex
            End Try
            stopWatch.Stop()
            responseTime = stopWatch.ElapsedMilliseconds
            Return bfGetMarketProfitAndLossResp
        Catch ex As Exception
            If verboseDiagnostic Then logDiagnostic(Nothing, "getMarketProfitAndLoss error" & vbLf & ex.ToString)
            Throw New Exception("getMarketProfitAndLoss timed out", ex)
        End Try
    End Function

    Public Function getActiveEventTypes(ByVal timeout As Integer) As GetEventTypesResp
        Try
            stopWatch.Reset()
            stopWatch.Start()
            ' Always requests the English locale, with no throttle wait and no respCounter update.
            bfGetEventTypesResp = exchApi.getEventTypes("en")
            stopWatch.Stop()
            responseTime = stopWatch.ElapsedMilliseconds

            Return bfGetEventTypesResp
        Catch ex As Exception
            If verboseDiagnostic Then logDiagnostic(Nothing, "getActiveEventTypes error" & vbLf & ex.ToString)
            Throw New Exception("getActiveEventTypes timed out", ex)
        End Try
    End Function

    Public Sub New(ByVal keepAlive As Boolean)
        ' Creates the exchange client and the stopwatch that every method depends on.
        ' bfPlaceBetsResp starts as an empty response object.
        exchApi = New exchAPI
        stopWatch = New Stopwatch
        bfPlaceBetsResp = New PlaceBetsResp
    End Sub

End Class
