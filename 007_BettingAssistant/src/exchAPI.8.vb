' Reads orders from the Betdaq, Matchbet and Betfair exchanges and turns them into the shared Bet,
' GetBetResp and MUBet shapes. The Betdaq and Matchbet single-order readers call GetOrderDetails,
' then map the exchange's status, stake and polarity codes onto Bet fields. The Betdaq and
' Matchbet list readers take betsRefreshSync around their per-order loops. getBets is the public
' entry point, and its Select Case 1 always takes the Betfair branch. The Betfair readers split
' ids into batches of 100, force an en-US number culture while they run, and restore the caller's
' culture in Finally.
Imports System.Data.OleDb
Imports System.Math
Imports System.Diagnostics.Stopwatch
Imports System.Threading
Imports System.Net.Http
Imports Betting_Assistant.cbfSvc3
Imports System.Web
Imports System.Text
Imports TimeZoneConverter
Imports Betting_Assistant.betfairAPING
Imports IRemoteLib
Imports System.Runtime.Remoting
Imports RaldadorRecordIRemote
Imports RaldadorRecordIRemote.OBSERVABLE

Partial Public Class exchAPI

#Region "Betdaq"


    ''' <summary>
    ''' Builds a Bet for one Betdaq order. Any exception, including the rethrown timeout, is
    ''' swallowed by the outer Catch. In that case the caller gets back whatever fields were set
    ''' before the failure, and at least betId is always set.
    ''' </summary>
    Private Function getOrderDetailBetdaq(betId As String, getSelecName As Boolean) As Bet

        Dim thisBet As New Bet
        thisBet.betId = CLng(betId)

        Try
            Dim request As New betdaq.GetOrderDetailsRequest
            request.OrderId = CLng(betId)
            request.OrderIdSpecified = True

            ' Every order lookup goes through the shared reqCounter, using
            ' My.Settings.throttleLimit, before the request is sent.
            reqCounter.getRequestDelay(RequestCounter.requestType.getMarketPricesCompressed, My.Settings.throttleLimit, "") 'reqType is not getMarketPrice but just for info

            ' The shared client gets a 10-second limit for this call only. The Finally block puts
            ' back 30 seconds whether the call succeeds or fails, so other calls on the same
            ' client are not left on the short limit.
            betdaqExchSecure.Timeout = 10000
            stopWatch.Reset()
            stopWatch.Start()
            Dim betdaqResponse As betdaq.GetOrderDetailsResponse
            Try
                betdaqResponse = betdaqExchSecure.GetOrderDetails(request)
            Catch ex As System.Exception
                ' Any failure of the call is reported under one message, which then reaches the
                ' outer Catch.
                Throw New System.Exception("GetOrderDetails timeout")
            Finally
                ' respCounter is shared, so its update is serialized with SyncLock. It runs in
                ' Finally so that failed calls are counted as well.
                SyncLock (respCounter)
                    respCounter.updateExcessCount(Now)
                End SyncLock
                betdaqExchSecure.Timeout = 30000
            End Try

            ' Only a "Success" return status fills the order fields. Any other description marks
            ' the bet as cancelled (C).
            Select Case betdaqResponse.ReturnStatus.Description
                Case "Success"

                    thisBet.avgPrice = betdaqResponse.AveragePrice
                    thisBet.betCategoryType = BetCategoryTypeEnum.NONE
                    ' Both branches set category E. Only persistence differs: NONE when the order
                    ' is cancelled at in-running, IP otherwise.
                    If betdaqResponse.CancelOnInRunning = True Then
                        thisBet.betPersistenceType = BetPersistenceTypeEnum.NONE
                        thisBet.betCategoryType = BetCategoryTypeEnum.E
                    Else
                        thisBet.betPersistenceType = BetPersistenceTypeEnum.IP
                        thisBet.betCategoryType = BetCategoryTypeEnum.E
                    End If

                    ' Matched stake is always derived as RequestedStake minus UnmatchedStake. An
                    ' OrderStatus outside 1 to 6 leaves betStatus at its default.
                    Select Case betdaqResponse.OrderStatus

                        Case 1 'Outstanding
                            ' Example: requested 10 and unmatched 10 gives matched 0, so the order
                            ' is U with remaining 10. Requested 10 and unmatched 4 gives M with
                            ' matched 6, remaining 4 and requestedSize 10.
                            If betdaqResponse.RequestedStake - betdaqResponse.UnmatchedStake = 0 Then
                                'if matched stake =0, unmatch
                                thisBet.betStatus = BetStatusEnum.U
                                thisBet.price = betdaqResponse.RequestedPrice
                                thisBet.remainingSize = betdaqResponse.UnmatchedStake
                                thisBet.matchedSize = 0
                                thisBet.requestedSize = betdaqResponse.RequestedStake
                            Else
                                'if matched stake >0, partmatched
                                thisBet.betStatus = BetStatusEnum.M
                                thisBet.matchedDate = betdaqResponse.IssuedAt
                                thisBet.price = betdaqResponse.RequestedPrice
                                thisBet.remainingSize = betdaqResponse.UnmatchedStake
                                thisBet.matchedSize = betdaqResponse.RequestedStake - betdaqResponse.UnmatchedStake
                                thisBet.requestedSize = betdaqResponse.RequestedStake 'betdaq initial order size
                            End If
                        Case 2 'CompleteMatch
                            thisBet.betStatus = BetStatusEnum.M
                            thisBet.matchedDate = betdaqResponse.IssuedAt
                            ' A complete match uses AveragePrice rather than RequestedPrice.
                            ' requestedSize is set to the matched amount, so requested 10 with
                            ' unmatched 0 gives 10.
                            thisBet.price = betdaqResponse.AveragePrice
                            thisBet.matchedSize = betdaqResponse.RequestedStake - betdaqResponse.UnmatchedStake
                            thisBet.remainingSize = betdaqResponse.UnmatchedStake
                            thisBet.requestedSize = betdaqResponse.RequestedStake - betdaqResponse.UnmatchedStake
                        Case 3 'Cancelled
                            ' A cancelled order with some stake matched is reported as matched (M)
                            ' for only the matched part. Example: requested 10 and unmatched 4
                            ' gives matchedSize 6, requestedSize 6 and remainingSize 0.
                            If betdaqResponse.RequestedStake - betdaqResponse.UnmatchedStake = 0 Then
                                'if matched stake = 0
                                thisBet.betStatus = BetStatusEnum.C
                            Else
                                'If part-matched
                                thisBet.betStatus = BetStatusEnum.M
                                thisBet.matchedDate = betdaqResponse.IssuedAt
                                thisBet.price = betdaqResponse.AveragePrice
                                thisBet.matchedSize = betdaqResponse.RequestedStake - betdaqResponse.UnmatchedStake
                                thisBet.remainingSize = 0
                                thisBet.requestedSize = betdaqResponse.RequestedStake - betdaqResponse.UnmatchedStake
                            End If
                        Case 4 'marked suspended
                            thisBet.betStatus = BetStatusEnum.S 'betdaq equivalent of lapsed
                        Case 5 'void
                            thisBet.betStatus = BetStatusEnum.V
                        Case 6 'expired
                            ' Expired orders are treated the same as cancelled ones.
                            thisBet.betStatus = BetStatusEnum.C
                    End Select

                    ' Polarity 1 maps to back and 2 maps to lay. Any other value leaves betType
                    ' unset.
                    Select Case betdaqResponse.Polarity
                        Case 1
                            thisBet.betType = BetTypeEnum.B
                        Case 2
                            thisBet.betType = BetTypeEnum.L
                    End Select

                    thisBet.bspLiability = 0
                    thisBet.handicap = 0
                    ' MarketId and SelectionId are narrowed with CInt for the Bet fields.
                    thisBet.marketId = CInt(betdaqResponse.MarketId)
                    thisBet.placedDate = betdaqResponse.IssuedAt
                    thisBet.selectionId = CInt(betdaqResponse.SelectionId)
                    ' The name lookup only happens when the caller asks for it and the name is
                    ' still empty.
                    If getSelecName = True And thisBet.selectionName = "" Then
                        thisBet.selectionName = getNameBySelecId(thisBet.marketId, thisBet.selectionId, False)
                    End If
                    ' Settlement data is optional. Without it, profitAndLoss is 0 and settledDate
                    ' is left unset.
                    If Not IsNothing(betdaqResponse.OrderSettlementInformation) Then
                        thisBet.profitAndLoss = CDbl(betdaqResponse.OrderSettlementInformation.GrossSettlementAmount)
                        thisBet.settledDate = betdaqResponse.OrderSettlementInformation.MarketSettledDate
                    Else
                        thisBet.profitAndLoss = 0
                    End If

                Case Else
                    thisBet.betStatus = BetStatusEnum.C
            End Select

        Catch ex As System.Exception
        End Try

        Return thisBet
    End Function

    ''' <summary>
    ''' Matchbet counterpart of getOrderDetailBetdaq. It uses the same throttling, the same
    ''' 10-second then 30-second timeout handling and the same status mapping against the Matchbet
    ''' client. On any failure it returns a Bet that may only have betId set.
    ''' </summary>
    Private Function getOrderDetailMatchbet(betId As String, getSelecName As Boolean) As Bet

        Dim thisBet As New Bet
        thisBet.betId = CLng(betId)

        Try
            Dim request As New matchbet.GetOrderDetailsRequest
            request.OrderId = CLng(betId)
            request.OrderIdSpecified = True

            reqCounter.getRequestDelay(RequestCounter.requestType.getMarketPricesCompressed, My.Settings.throttleLimit, "") 'reqType is not getMarketPrice but just for info

            matchbetExchSecure.Timeout = 10000
            stopWatch.Reset()
            stopWatch.Start()
            Dim matchbetResponse As matchbet.GetOrderDetailsResponse
            Try
                matchbetResponse = matchbetExchSecure.GetOrderDetails(request)
            Catch ex As System.Exception
                ' As in the Betdaq version, every call failure becomes one generic exception that
                ' the outer Catch swallows.
                Throw New System.Exception("GetOrderDetails timeout")
            Finally
                SyncLock (respCounter)
                    respCounter.updateExcessCount(Now)
                End SyncLock
                matchbetExchSecure.Timeout = 30000
            End Try

            Select Case matchbetResponse.ReturnStatus.Description
                Case "Success"

                    thisBet.avgPrice = matchbetResponse.AveragePrice
                    thisBet.betCategoryType = BetCategoryTypeEnum.NONE
                    If matchbetResponse.CancelOnInRunning = True Then
                        thisBet.betPersistenceType = BetPersistenceTypeEnum.NONE
                        thisBet.betCategoryType = BetCategoryTypeEnum.E
                    Else
                        thisBet.betPersistenceType = BetPersistenceTypeEnum.IP
                        thisBet.betCategoryType = BetCategoryTypeEnum.E
                    End If

                    Select Case matchbetResponse.OrderStatus

                        Case 1 'Outstanding
                            ' Example: requested 20 and unmatched 5 gives M with matchedSize 15,
                            ' remainingSize 5 and requestedSize 20. If unmatched equals requested,
                            ' the order is U instead.
                            If matchbetResponse.RequestedStake - matchbetResponse.UnmatchedStake = 0 Then
                                'if matched stake =0, unmatch
                                thisBet.betStatus = BetStatusEnum.U
                                thisBet.price = matchbetResponse.RequestedPrice
                                thisBet.remainingSize = matchbetResponse.UnmatchedStake
                                thisBet.matchedSize = 0
                                thisBet.requestedSize = matchbetResponse.RequestedStake
                            Else
                                'if matched stake >0, partmatched
                                thisBet.betStatus = BetStatusEnum.M
                                thisBet.matchedDate = matchbetResponse.IssuedAt
                                thisBet.price = matchbetResponse.RequestedPrice
                                thisBet.remainingSize = matchbetResponse.UnmatchedStake
                                thisBet.matchedSize = matchbetResponse.RequestedStake - matchbetResponse.UnmatchedStake
                                thisBet.requestedSize = matchbetResponse.RequestedStake 'initial order size
                            End If
                        Case 2 'CompleteMatch
                            thisBet.betStatus = BetStatusEnum.M
                            thisBet.matchedDate = matchbetResponse.IssuedAt
                            thisBet.price = matchbetResponse.AveragePrice
                            thisBet.matchedSize = matchbetResponse.RequestedStake - matchbetResponse.UnmatchedStake
                            thisBet.remainingSize = matchbetResponse.UnmatchedStake
                            thisBet.requestedSize = matchbetResponse.RequestedStake - matchbetResponse.UnmatchedStake
                        Case 3 'Cancelled
                            ' A partly matched cancellation keeps only the matched part. Requested
                            ' 20 and unmatched 5 gives matched 15, requested 15 and remaining 0.
                            If matchbetResponse.RequestedStake - matchbetResponse.UnmatchedStake = 0 Then
                                'if matched stake = 0
                                thisBet.betStatus = BetStatusEnum.C
                            Else
                                'If part-matched
                                thisBet.betStatus = BetStatusEnum.M
                                thisBet.matchedDate = matchbetResponse.IssuedAt
                                thisBet.price = matchbetResponse.AveragePrice
                                thisBet.matchedSize = matchbetResponse.RequestedStake - matchbetResponse.UnmatchedStake
                                thisBet.remainingSize = 0
                                thisBet.requestedSize = matchbetResponse.RequestedStake - matchbetResponse.UnmatchedStake
                            End If
                        Case 4 'marked suspended
                            thisBet.betStatus = BetStatusEnum.S 'equivalent of lapsed
                        Case 5 'void
                            thisBet.betStatus = BetStatusEnum.V
                        Case 6 'expired
                            thisBet.betStatus = BetStatusEnum.C
                    End Select

                    Select Case matchbetResponse.Polarity
                        Case 1
                            thisBet.betType = BetTypeEnum.B
                        Case 2
                            thisBet.betType = BetTypeEnum.L
                    End Select

                    thisBet.bspLiability = 0
                    thisBet.handicap = 0
                    thisBet.marketId = CInt(matchbetResponse.MarketId)
                    thisBet.placedDate = matchbetResponse.IssuedAt
                    thisBet.selectionId = CInt(matchbetResponse.SelectionId)
                    If getSelecName = True And thisBet.selectionName = "" Then
                        thisBet.selectionName = getNameBySelecId(thisBet.marketId, thisBet.selectionId, False)
                    End If
                    ' profitAndLoss is the gross settlement amount when settlement information is
                    ' present, and 0 otherwise.
                    If Not IsNothing(matchbetResponse.OrderSettlementInformation) Then
                        thisBet.profitAndLoss = CDbl(matchbetResponse.OrderSettlementInformation.GrossSettlementAmount)
                        thisBet.settledDate = matchbetResponse.OrderSettlementInformation.MarketSettledDate
                    Else
                        thisBet.profitAndLoss = 0
                    End If

                Case Else
                    thisBet.betStatus = BetStatusEnum.C
            End Select

        Catch ex As System.Exception
        End Try

        Return thisBet
    End Function
    ''' <summary>
    ''' Returns one GetBetResp per id, in the same order as betIds. The array is filled with empty
    ''' responses first, so a failure part-way through still returns a full-length array. Entries
    ''' after the failure keep a Nothing bet. An empty input gives an empty array.
    ''' </summary>
    Private Function getBetsBetdaq(betIds() As String) As GetBetResp()

        Dim resp(betIds.Length - 1) As GetBetResp
        For i As Integer = 0 To resp.Length - 1
            resp(i) = New GetBetResp
        Next

        Try

            ' Waits on waitForNextBetdaqListOrders before any order is read.
            waitForNextBetdaqListOrders()

            ' Holding betsRefreshSync for the whole loop keeps other code that locks it from
            ' running while these orders are read.
            SyncLock betsRefreshSync
                For i As Integer = 0 To resp.Length - 1
                    resp(i).bet = getBetdaqOrderAsBet(betIds(i), False)
                Next
            End SyncLock

        Catch ex As Exception
        End Try

        Return resp

    End Function

    ''' <summary>
    ''' Matchbet version of getBetsBetdaq. It waits on waitForNextMatchbetListOrders, holds the same
    ''' betsRefreshSync lock and uses the same pre-filled result array.
    ''' </summary>
    Private Function getBetsMatchbet(betIds() As String) As GetBetResp()

        Dim resp(betIds.Length - 1) As GetBetResp
        For i As Integer = 0 To resp.Length - 1
            resp(i) = New GetBetResp
        Next

        Try

            waitForNextMatchbetListOrders()

            SyncLock betsRefreshSync
                For i As Integer = 0 To resp.Length - 1
                    resp(i).bet = getMatchbetOrderAsBet(betIds(i), False)
                Next
            End SyncLock

        Catch ex As Exception
        End Try

        Return resp

    End Function

    ''' <summary>
    ''' Example: {"1","2"} gives 1,2 without quotes and "1","2" with them. No trailing comma is
    ''' added, and an empty array gives an empty string.
    ''' </summary>
    Private Function makeJsonList(list() As String, inclQuotes As Boolean) As String
        'converts an array into a comma separated lists with or without quotes

        Dim sb As New StringBuilder
        For i As Integer = 0 To list.Length - 1
            If inclQuotes = False Then
                If i = list.Length - 1 Then
                    sb.Append(list(i))
                Else
                    sb.Append(list(i) & ",")
                End If
            Else
                If i = list.Length - 1 Then
                    sb.Append("""" & list(i) & """")
                Else
                    sb.Append("""" & list(i) & """,")
                End If
            End If
        Next
        Return sb.ToString

    End Function

    ''' <summary>
    ''' Only the Betfair path is reachable, because the selector is the constant 1. Callers cannot
    ''' ask for customer-reference lookups here: betIdsAreCustomerRefs is always passed as False.
    ''' </summary>
    Public Function getBets(betIds() As String, ausMarket As Boolean, Optional logJson As Boolean = False _
                     , Optional getSelecName As Boolean = False, Optional settledMarket As Boolean = False) As GetBetResp()

        Select Case 1
            Case 1
                Return getBetsBetfair(betIds, ausMarket, logJson _
                                      , False, getSelecName, settledMarket)
            Case 2
                Return getBetsBetdaq(betIds)
            Case 3
                Return getBetsMatchbet(betIds)
            Case Else
                Return Nothing
        End Select

    End Function

    ''' <summary>
    ''' Splits the ids into batches of 100 for getBetsBatch and copies the results into an array
    ''' sized to betIds. If any batch returns Nothing, or any exception occurs, the whole call
    ''' returns Nothing.
    ''' </summary>
    Private Function getBetsBetfair(betIds() As String, ausMarket As Boolean, logJson As Boolean _
            , Optional betIdsAreCustomerRefs As Boolean = False, Optional getSelecName As Boolean = False _
            , Optional settledMarket As Boolean = False) As GetBetResp()

        Dim culture As System.Globalization.CultureInfo = Thread.CurrentThread.CurrentCulture
        ' Uses en-US with "." as the decimal separator and "," as the group separator on the
        ' current thread. The caller's culture is saved first and put back in Finally on every
        ' exit path.
        Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
        Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator = "."
        Thread.CurrentThread.CurrentCulture.NumberFormat.NumberGroupSeparator = ","

        Try
            Dim batch() As String
            Dim i, j, k As Integer
            Dim resultBatch() As GetBetResp
            Dim result(betIds.Length - 1) As GetBetResp

            j = -1 'betids index
            k = -1  'results index
            For i = 0 To betIds.Length - 1
                j += 1
                ' ReDim Preserve resizes batch to j+1. Because j restarts at -1 after each batch,
                ' the array shrinks back to one element, and each batch holds only its own ids.
                ReDim Preserve batch(j)
                batch(j) = betIds(i)
                ' A batch is sent every 100 ids and again at the last id. Example: 250 ids sends
                ' batches at i=99, 199 and 249, holding 100, 100 and 50 ids.
                If (i + 1) Mod 100 = 0 Or i = betIds.Length - 1 Then
                    'batch size = 100
                    'getBatch
                    resultBatch = getBetsBatch(batch, ausMarket, logJson, betIdsAreCustomerRefs, getSelecName, settledMarket)
                    If IsNothing(resultBatch) Then
                        Return Nothing
                    Else
                        For resultBatchIndex As Integer = 0 To resultBatch.Length - 1
                            k += 1
                            ' k is the next free slot in result. Results are written in batch
                            ' order, so they line up with betIds only if each batch returns one
                            ' entry per id.
                            result(k) = resultBatch(resultBatchIndex)
                        Next
                        j = -1
                    End If
                End If
            Next

            Return result

        Catch ex As System.Exception
            Return Nothing
        Finally
            Thread.CurrentThread.CurrentCulture = culture
        End Try

    End Function


    ''' <summary>
    ''' Works like getBetsBetfair but calls getBetsGranularBatch for a single market. It returns
    ''' Nothing if any batch fails or any exception occurs.
    ''' </summary>
    Public Function getBetsGranularBetfair(betIds() As String, marketId As String) As MUBet()

        Dim culture As System.Globalization.CultureInfo = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
        Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator = "."
        Thread.CurrentThread.CurrentCulture.NumberFormat.NumberGroupSeparator = ","

        Try
            Dim batch() As String
            Dim i, j, k As Integer
            Dim resultBatch() As MUBet
            Dim result(betIds.Length - 1) As MUBet

            j = -1 'betids index
            k = -1  'results index
            For i = 0 To betIds.Length - 1
                j += 1
                ReDim Preserve batch(j)
                batch(j) = betIds(i)
                If (i + 1) Mod 100 = 0 Or i = betIds.Length - 1 Then
                    'batch size = 100
                    'getBatch
                    resultBatch = getBetsGranularBatch(batch, marketId)
                    If IsNothing(resultBatch) Then
                        Return Nothing
                    Else
                        For resultBatchIndex As Integer = 0 To resultBatch.Length - 1
                            k += 1
                            ' result is resized to k+1 at each step, so the returned length equals
                            ' the number of MUBets the batches returned. That count can differ
                            ' from the number of ids sent.
                            ReDim Preserve result(k)
                            result(k) = resultBatch(resultBatchIndex)
                        Next
                        j = -1
                    End If
                End If
            Next

            Return result

        Catch ex As Exception
            Return Nothing
        Finally
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Function

    ''' <summary>
    ''' Removes every element equal to betId. Example: {"a","b","a"} without "a" gives {"b"}. If
    ''' nothing remains, or the input is empty, the function returns Nothing rather than an empty
    ''' array.
    ''' </summary>
    Private Function removeBetIdFromArray(betIds() As String, betId As String) As String()
        Dim returnArray() As String = Nothing
        Dim j As Integer = -1
        For i As Integer = 0 To betIds.Length - 1
            If betIds(i) <> betId Then
                j += 1
                ReDim Preserve returnArray(j)
                returnArray(j) = betIds(i)
            End If
        Next
        Return returnArray
    End Function

#End Region

End Class
