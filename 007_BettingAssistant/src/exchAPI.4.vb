' Fetches market prices and traded volume from the Betdaq and Matchbet read-only exchange services
' and turns them into compact strings for the rest of the program. The two getPrices functions try
' the shared price stream first. If it gives nothing, they send a throttled, timed GetPrices
' request, record its response time and, when asked, pass the market's first price entry to a
' traded-volume routine, either on a single background thread or inline. The traded-volume
' routines page through ListSelectionTrades in batches of ten selections, merge each trade into
' per-price totals held in tradedVolumes, recompute volume-weighted averages into averagePrices
' and publish tradedVolumeString. A per-selection high-water trade id kept in tradedVolumes lets
' each refresh ask only for trades newer than those already counted. getCurrentBets forwards to
' getCurrentBetsBetfair.
Option Strict Off
Option Explicit On

Partial Public Class exchAPI

    ''' <summary>
    ''' Per-selection traded volume keyed by the selection id as a string; each value is an array of
    ''' myVolumeInfo, one per traded price, kept sorted so it can be binary searched, with element 0
    ''' also carrying the highest trade id fetched so far.
    ''' </summary>
    Public tradedVolumes As Hashtable
    ''' <summary>
    ''' Set at the end of a traded-volume refresh that completes without an exception, so it names
    ''' the market that tradedVolumeString describes.
    ''' </summary>
    Public lastTradedVolumeMarketId As Long
    ''' <summary>
    ''' Volume-weighted average traded price per selection, keyed by the selection id as a string
    ''' and rounded to two decimal places; 0 when the stored volume totals zero.
    ''' </summary>
    Public averagePrices As Hashtable
    ''' <summary>
    ''' Background worker for traded-volume refreshes, shared by the Betdaq and Matchbet price
    ''' paths; a new one is started only when none exists or the previous one has finished.
    ''' </summary>
    Private getTradedVolumeBetdaqThread As Threading.Thread
    Public settledSelecIds As Hashtable
    Public tradedVolumeString As String     ' string of traded volume data stored for fast access by user terminals
    ''' <summary>
    ''' Price stream consulted before any request when the streamPrices setting is on.
    ''' </summary>
    Public Shared bqStream As BetdaqStream
    ''' <summary>
    ''' Collects the timing of each GetPrices request made here.
    ''' </summary>
    Public Shared pricesResponseTimes As ResponseTimesData
    ''' <summary>
    ''' Shared Betdaq client; it is also the lock object, so its Timeout can be changed for one call
    ''' while other users wait.
    ''' </summary>
    Private Shared betdaqExch As betdaq.ReadOnlyService
    Private Shared matchbetExch As matchbet.ReadOnlyService

    ''' <summary>
    ''' Returns the compressed price string for one Betdaq market, or an empty string with
    ''' resultCode set to API_ERROR when anything fails. ladderDepth sets how many prices are
    ''' requested per side unless includeFullDepth asks for all of them, and waitForTradedVolume
    ''' decides whether traded volume is refreshed before returning or left to the background
    ''' worker.
    ''' </summary>
    Private Function getPricesBetdaq(marketId As Integer, ausMarket As Boolean, includeFullDepth As Boolean, includeTradedVol As Boolean, tb As betfairTabPage, timeout As Integer, ByRef resultCode As String, ladderDepth As Integer, waitForTradedVolume As Boolean) As String

        ' This empty value is what callers receive when the catch block exits early.
        getPricesBetdaq = ""
        Try
            Dim reqtime As DateTime = Now

            Dim getPricesReq As New betdaq.GetPricesRequest
            Dim getPricesResponse As betdaq.GetPricesResponse
            Dim mids(0) As Long

            ' if using streaming and market is contained then return streamed result
            If My.Settings.streamPrices Then
                Dim resultCode1 As String = ""
                ' resultCode1 receives extra data from the stream, which is fed to
                ' extractTradedVolume when traded volume is wanted, even if no price string came
                ' back.
                getPricesBetdaq = bqStream.getPricesString(marketId, resultCode1)
                ' pass updated tradedVolumes to getTradedVolume function (called only if includeTradedVol set True)
                If includeTradedVol And resultCode1 <> "" Then
                    extractTradedVolume(resultCode1, False, tb, Val(marketId))
                End If
                '   return result here, or get from request below if not contained in stream
                ' if got a result then return it
                If getPricesBetdaq <> "" Then
                    Exit Function
                End If
            End If

            ' The request always carries exactly one market id.
            mids(0) = marketId
            getPricesReq.MarketIds = mids

            getPricesReq.NumberAgainstPricesRequired = ladderDepth
            getPricesReq.NumberForPricesRequired = ladderDepth     ' only need 2 and get rest of prices by using exchange depth function
            If includeFullDepth Then
                ' When the full ladder is wanted, -1 is sent on both sides in place of
                ' ladderDepth.
                getPricesReq.NumberAgainstPricesRequired = -1
                getPricesReq.NumberForPricesRequired = -1
            End If

            ' Each Want value is paired with its Specified flag set to True so that the option is
            ' actually sent in the request.
            getPricesReq.ThresholdAmount = 0
            getPricesReq.WantMarketMatchedAmount = True
            getPricesReq.WantMarketMatchedAmountSpecified = True
            getPricesReq.WantSelectionMatchedDetails = True
            getPricesReq.WantSelectionMatchedDetailsSpecified = True
            getPricesReq.WantSelectionsMatchedAmounts = True
            getPricesReq.WantSelectionsMatchedAmountsSpecified = True

            ' Waits as needed to stay within the configured throttle limit, attributing the
            ' request to the tab's current market when a tab is given.
            If Not IsNothing(tb) Then
                reqCounter.getRequestDelay(RequestCounter.requestType.getMarketPricesCompressed, My.Settings.throttleLimit, tb.currentMarket)
            Else
                reqCounter.getRequestDelay(RequestCounter.requestType.getMarketPricesCompressed, My.Settings.throttleLimit, "")
            End If

            ' The lock spans the timeout change, the call and the reset to 30000 in Finally, so
            ' other callers that lock betdaqExch never run with this call's timeout.
            SyncLock betdaqExch
                betdaqExch.Timeout = timeout
                stopWatch.Reset()
                stopWatch.Start()
                Try
                    ' Any failure of the call, not only a timeout, is rethrown as a "GetPrices
                    ' timeout" exception, which the outer catch turns into API_ERROR.
                    Try
                        getPricesResponse = betdaqExch.GetPrices(getPricesReq)
                    Catch e As Exception
                        Throw New Exception("GetPrices timeout")
                    End Try
                Finally
                    ' Runs whether or not the call succeeded, so every attempted request is
                    ' counted.
                    SyncLock respCounter
                        respCounter.updateExcessCount(Now)
                    End SyncLock
                    betdaqExch.Timeout = 30000
                End Try
            End SyncLock
            stopWatch.Stop()
            ' The stopwatch starts only after the lock is taken, so time spent waiting for the
            ' lock is not part of responseTime.
            responseTime = stopWatch.ElapsedMilliseconds
            ' A blacklisted account is only logged; the response is still processed below.
            If getPricesResponse.ReturnStatus.Description = "PunterIsBlacklisted" Then
                logDiagnostic(Nothing, "Blacklisted: getPrices", Nothing)
            End If

            pricesResponseTimes.addResponseTime(reqtime, responseTime, timeout, ResponseTimesData.reqType.prices, -1, -1, DateTime.MinValue, DateTime.MinValue, -1, "", 0)

            ' Traded volume is refreshed only when the response holds a first market entry with
            ' selections.
            If includeTradedVol = True Then
                If waitForTradedVolume = False Then    ' throtle requests when in play
                    If Not IsNothing(getPricesResponse.MarketPrices) Then
                        If Not IsNothing(getPricesResponse.MarketPrices(0).Selections) Then
                            ' If the worker from an earlier call is still running, this call
                            ' starts nothing and lets that refresh carry on, so background
                            ' refreshes do not overlap.
                            If IsNothing(getTradedVolumeBetdaqThread) Then
                                getTradedVolumeBetdaqThread = New Threading.Thread(AddressOf getTradedVolumeBetdaq)
                                getTradedVolumeBetdaqThread.IsBackground = True
                                ' The market's first price entry is passed as the thread's start
                                ' parameter.
                                getTradedVolumeBetdaqThread.Start(getPricesResponse.MarketPrices(0))
                            ElseIf Not getTradedVolumeBetdaqThread.IsAlive Then
                                getTradedVolumeBetdaqThread = New Threading.Thread(AddressOf getTradedVolumeBetdaq)
                                getTradedVolumeBetdaqThread.IsBackground = True
                                getTradedVolumeBetdaqThread.Start(getPricesResponse.MarketPrices(0))
                            End If
                        End If
                    End If
                Else
                    If Not IsNothing(getPricesResponse.MarketPrices) Then
                        If Not IsNothing(getPricesResponse.MarketPrices(0).Selections) Then
                            ' Join waits for any running background refresh, so the inline refresh
                            ' below does not update the shared tables alongside it, and the string
                            ' built afterwards sees the fresh volume.
                            If Not IsNothing(getTradedVolumeBetdaqThread) Then getTradedVolumeBetdaqThread.Join()
                            getTradedVolumeBetdaq(getPricesResponse.MarketPrices(0))
                        End If
                    End If

                End If
            End If

            ' Ladders deeper than three prices, or the full ladder, are also handed to
            ' compressMarketDepthBetdaq before the main string is built.
            If includeFullDepth Or ladderDepth > 3 Then
                compressMarketDepthBetdaq(getPricesResponse.MarketPrices(0), tb)
            End If
            Return compressBetdaqPrices(getPricesResponse, includeTradedVol, tb)

        Catch ex As Exception
            ' Any exception, including the rethrown timeout, leaves the empty return value and
            ' reports API_ERROR through resultCode.
            resultCode = "API_ERROR"
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Matchbet counterpart of getPricesBetdaq with the same parameters and result; the streamed
    ''' string comes from the same bqStream, and traded volume goes through getTradedVolumeMatchbet
    ''' on the same worker thread field.
    ''' </summary>
    Private Function getPricesMatchbet(marketId As Integer, ausMarket As Boolean, includeFullDepth As Boolean, includeTradedVol As Boolean, tb As betfairTabPage, timeout As Integer, ByRef resultCode As String, ladderDepth As Integer, waitForTradedVolume As Boolean) As String
        getPricesMatchbet = ""
        Try
            Dim reqtime As DateTime = Now
            Dim getPricesReq As New matchbet.GetPricesRequest
            Dim getPricesResponse As matchbet.GetPricesResponse
            Dim mids(0) As Long

            ' if using streaming and market is contained then return streamed result
            If My.Settings.streamPrices Then
                Dim resultCode1 As String = ""
                ' Only the price string is taken from the stream on this path; extractTradedVolume
                ' is not called.
                getPricesMatchbet = bqStream.getPricesString(marketId, resultCode1)
                '   return result here, or get from request below if not contained in stream
                ' if got a result then return it
                If getPricesMatchbet <> "" Then
                    Exit Function
                End If
            End If


            mids(0) = marketId
            getPricesReq.MarketIds = mids
            getPricesReq.NumberAgainstPricesRequired = ladderDepth
            getPricesReq.NumberForPricesRequired = ladderDepth     ' only need 2 and get rest of prices by using exchange depth function
            If includeFullDepth = True Then
                getPricesReq.NumberAgainstPricesRequired = -1
                getPricesReq.NumberForPricesRequired = -1
            End If
            getPricesReq.ThresholdAmount = 0
            getPricesReq.WantMarketMatchedAmount = True
            getPricesReq.WantMarketMatchedAmountSpecified = True
            getPricesReq.WantSelectionMatchedDetails = True
            getPricesReq.WantSelectionMatchedDetailsSpecified = True
            getPricesReq.WantSelectionsMatchedAmounts = True
            getPricesReq.WantSelectionsMatchedAmountsSpecified = True
            If Not IsNothing(tb) Then
                reqCounter.getRequestDelay(RequestCounter.requestType.getMarketPricesCompressed, My.Settings.throttleLimit, tb.currentMarket)
            Else
                reqCounter.getRequestDelay(RequestCounter.requestType.getMarketPricesCompressed, My.Settings.throttleLimit, "")
            End If

            ' Each Matchbet call in this file assigns Timeout itself just before calling.
            matchbetExch.Timeout = timeout
            stopWatch.Reset()
            stopWatch.Start()
            Try
                Try
                    ' As in the Betdaq path, any failure becomes "GetPrices timeout" and ends in
                    ' API_ERROR.
                    getPricesResponse = matchbetExch.GetPrices(getPricesReq)
                Catch e As Exception
                    Throw New Exception("GetPrices timeout")
                End Try
            Finally
                SyncLock respCounter
                    respCounter.updateExcessCount(Now)
                End SyncLock
            End Try
            stopWatch.Stop()
            responseTime = stopWatch.ElapsedMilliseconds
            If getPricesResponse.ReturnStatus.Description = "PunterIsBlacklisted" Then
                logDiagnostic(Nothing, "Blacklisted: getPrices", Nothing)
            End If

            pricesResponseTimes.addResponseTime(reqtime, responseTime, timeout, ResponseTimesData.reqType.prices, -1, -1, DateTime.MinValue, DateTime.MinValue, -1, "", 0)

            If includeTradedVol = True Then
                If waitForTradedVolume = False Then    ' throtle requests when in play
                    If Not IsNothing(getPricesResponse.MarketPrices) Then
                        If Not IsNothing(getPricesResponse.MarketPrices(0).Selections) Then
                            ' Uses the same worker field as the Betdaq path, so a running refresh
                            ' for either exchange stops a new background one from starting here.
                            If IsNothing(getTradedVolumeBetdaqThread) Then
                                getTradedVolumeBetdaqThread = New Threading.Thread(AddressOf getTradedVolumeMatchbet)
                                getTradedVolumeBetdaqThread.IsBackground = True
                                getTradedVolumeBetdaqThread.Start(getPricesResponse.MarketPrices(0))
                            ElseIf Not getTradedVolumeBetdaqThread.IsAlive Then
                                getTradedVolumeBetdaqThread = New Threading.Thread(AddressOf getTradedVolumeMatchbet)
                                getTradedVolumeBetdaqThread.IsBackground = True
                                getTradedVolumeBetdaqThread.Start(getPricesResponse.MarketPrices(0))
                            End If
                        End If
                    End If
                Else
                    If Not IsNothing(getPricesResponse.MarketPrices) Then
                        If Not IsNothing(getPricesResponse.MarketPrices(0).Selections) Then
                            getTradedVolumeMatchbet(getPricesResponse.MarketPrices(0))
                        End If
                    End If
                End If
            End If

            If includeFullDepth = True Or ladderDepth > 3 Then
                compressMarketDepthMatchbet(getPricesResponse.MarketPrices(0), tb)
            End If
            Return compressMatchbetPrices(getPricesResponse, includeTradedVol, tb)

        Catch ex As Exception
            ' Failures return an empty string with API_ERROR, as in getPricesBetdaq.
            resultCode = "API_ERROR"
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Splits a ListSelectionTrades request into calls of at most ten selections and joins the
    ''' replies into one response whose SelectionTrades array matches the request in length and
    ''' order. Example: 23 selections are sent as 0 to 9, 10 to 19 and 20 to 22, with finish clamped
    ''' to 22 on the last pass.
    ''' </summary>
    Private Function listSelecTradesBatch(listReq As betdaq.ListSelectionTradesRequest) As betdaq.ListSelectionTradesResponse
        Dim listSelecTrades As New betdaq.ListSelectionTradesResponse
        ' Slots for batches that are never fetched stay Nothing, and the traded-volume routines
        ' skip them.
        ReDim listSelecTrades.SelectionTrades(listReq.selectionRequests.Length - 1)
        Try
            ' can pass 10 at a time to betdaq so loop through setting up requests
            Dim start, finish As Integer
            ' One request object is reused for every batch, and its selectionRequests array is
            ' replaced each pass.
            Dim listReqS As New betdaq.ListSelectionTradesRequest
            start = 0

            Do While start <= listReq.selectionRequests.Length - 1
                finish = start + 9
                If finish > listReq.selectionRequests.Length - 1 Then finish = listReq.selectionRequests.Length - 1
                ReDim listReqS.selectionRequests(finish - start)
                Array.Copy(listReq.selectionRequests, start, listReqS.selectionRequests, 0, finish - start + 1)
                ' Waits as the listSelectionTrades counter requires, with a limit of 1, before
                ' each batch.
                listSelecTradesReqCounter.getRequestDelay(RequestCounter.requestType.listSelectionTrades, 1, "")
                Dim listSelecTradesS As betdaq.ListSelectionTradesResponse
                ' Takes the same lock as getPricesBetdaq around the timeout change and the call.
                SyncLock betdaqExch
                    betdaqExch.Timeout = 5000
                    listSelecTradesS = betdaqExch.ListSelectionTrades(listReqS)
                End SyncLock
                If listSelecTradesS.ReturnStatus.Description = "PunterIsBlacklisted" Then
                    logDiagnostic(Nothing, "Blacklisted: listSelectionTrades", Nothing)
                End If
                ' The combined status is always that of the latest batch, so a failed batch is
                ' what the caller sees.
                listSelecTrades.ReturnStatus = listSelecTradesS.ReturnStatus

                ' A non-Success status stops the loop before copying, leaving this batch's slots
                ' and all later ones empty.
                If listSelecTradesS.ReturnStatus.Description <> "Success" Then Exit Do
                ' Copies finish - start + 1 entries into positions start to finish, so the replies
                ' line up with the full request.
                Array.Copy(listSelecTradesS.SelectionTrades, 0, listSelecTrades.SelectionTrades, start, finish - start + 1)
                start = finish + 1
            Loop

        Catch ex As Exception
            ' An exception replaces the status with API_ERROR but keeps any batches already
            ' copied.
            listSelecTrades.ReturnStatus = New betdaq.ReturnStatus
            listSelecTrades.ReturnStatus.Description = "API_ERROR"
        End Try
        Return listSelecTrades
    End Function

    ''' <summary>
    ''' Matchbet version of listSelecTradesBatch with the same ten-per-call split, status rules and
    ''' API_ERROR handling.
    ''' </summary>
    Private Function listSelecTradesBatchMatchbet(listReq As matchbet.ListSelectionTradesRequest) As matchbet.ListSelectionTradesResponse
        Dim listSelecTrades As New matchbet.ListSelectionTradesResponse
        ReDim listSelecTrades.SelectionTrades(listReq.selectionRequests.Length - 1)
        Try
            ' can pass 10 at a time to betdaq so loop through setting up requests
            Dim start, finish As Integer
            Dim listReqS As New matchbet.ListSelectionTradesRequest
            start = 0

            Do While start <= listReq.selectionRequests.Length - 1
                finish = start + 9
                If finish > listReq.selectionRequests.Length - 1 Then finish = listReq.selectionRequests.Length - 1
                ReDim listReqS.selectionRequests(finish - start)
                Array.Copy(listReq.selectionRequests, start, listReqS.selectionRequests, 0, finish - start + 1)

                ' Each batch sets a 5000 ms timeout before its call.
                matchbetExch.Timeout = 5000
                listSelecTradesReqCounter.getRequestDelay(RequestCounter.requestType.listSelectionTrades, 1, "")
                Dim listSelecTradesS As matchbet.ListSelectionTradesResponse = matchbetExch.ListSelectionTrades(listReqS)
                If listSelecTradesS.ReturnStatus.Description = "PunterIsBlacklisted" Then
                    logDiagnostic(Nothing, "Blacklisted: listSelectionTrades", Nothing)
                End If
                listSelecTrades.ReturnStatus = listSelecTradesS.ReturnStatus

                If listSelecTradesS.ReturnStatus.Description <> "Success" Then Exit Do
                Array.Copy(listSelecTradesS.SelectionTrades, 0, listSelecTrades.SelectionTrades, start, finish - start + 1)
                start = finish + 1
            Loop

        Catch ex As Exception
            listSelecTrades.ReturnStatus = New matchbet.ReturnStatus
            listSelecTrades.ReturnStatus.Description = "API_ERROR"
        End Try
        Return listSelecTrades
    End Function

    ''' <summary>
    ''' Brings traded volume for every selection of one Betdaq market up to date, then refreshes
    ''' averagePrices, records history and rebuilds tradedVolumeString. It runs either on the
    ''' background worker or inline from getPricesBetdaq. Any exception is logged, and the shared
    ''' tables keep whatever updates were made before it.
    ''' </summary>
    Private Sub getTradedVolumeBetdaq(betdaqMarket As betdaq.MarketTypeWithPrices)
        Try
            Dim selecs() As betdaq.SelectionTypeWithPrices = betdaqMarket.Selections

            ' Upper bound of the selection arrays, so the loops below run from 0 to selecCount
            ' inclusive.
            Dim selecCount As Integer = selecs.Length - 1
            Dim listReq As New betdaq.ListSelectionTradesRequest
            Dim selecTradesReq(selecCount) As betdaq.SelectionTradesRequestItem
            Dim listSelecTrades As betdaq.ListSelectionTradesResponse
            Dim selecIndex As Integer
            Dim volInfos() As myVolumeInfo
            Dim volInfo As myVolumeInfo
            Dim tradeIndex As Integer
            Dim priceIndex As Integer
            Dim averagePrice As Decimal
            Dim totalMatched As Decimal
            Dim volumeTotal As Decimal

            ' start string builder for tradedVolume data to send to client
            Dim stb As New Text.StringBuilder

            listReq.currency = sessionCurrency

            Dim moreTrades As Boolean

            ' Each pass asks for trades after the stored high-water mark, so repeated passes page
            ' forward until no selection reports trades still pending.
            Do     ' get all trades after current trades
                moreTrades = False
                For selecIndex = 0 To selecCount
                    selecTradesReq(selecIndex) = New betdaq.SelectionTradesRequestItem
                    selecTradesReq(selecIndex).selectionId = selecs(selecIndex).Id

                    ' A missing key gives Nothing from the Hashtable, in which case
                    ' fromTradeIdSpecified stays False for that selection.
                    volInfos = tradedVolumes(selecs(selecIndex).Id.ToString)
                    If Not IsNothing(volInfos) Then
                        selecTradesReq(selecIndex).fromTradeId = volInfos(0).maxTradeId
                        selecTradesReq(selecIndex).fromTradeIdSpecified = True
                    End If

                Next

                listReq.selectionRequests = selecTradesReq
                listSelecTrades = listSelecTradesBatch(listReq)

                If Not IsNothing(listSelecTrades.SelectionTrades) Then

                    For Each listSelecTrade In listSelecTrades.SelectionTrades
                        If Not IsNothing(listSelecTrade) Then

                            If tradedVolumes.ContainsKey(listSelecTrade.selectionId.ToString) = False Then
                                volInfos = Nothing
                            Else
                                volInfos = tradedVolumes(listSelecTrade.selectionId.ToString)
                            End If

                            If Not IsNothing(listSelecTrade.TradeItems) Then
                                For tradeIndex = 0 To listSelecTrade.TradeItems.Length - 1
                                    If Not IsNothing(volInfos) Then
                                        ' The array is kept sorted, so the binary search finds an
                                        ' existing entry for this price, and a negative result
                                        ' means the price is new.
                                        priceIndex = Array.BinarySearch(volInfos, listSelecTrade.TradeItems(tradeIndex).price)
                                    Else
                                        priceIndex = -1
                                    End If
                                    If priceIndex >= 0 Then
                                        volInfo = volInfos(priceIndex)
                                    Else
                                        volInfo = New myVolumeInfo
                                    End If
                                    volInfo.selecId = listSelecTrade.selectionId
                                    volInfo.odds = listSelecTrade.TradeItems(tradeIndex).price
                                    ' Volume at a price grows by the backer's stake plus the
                                    ' layer's liability of each trade. Example: a trade with
                                    ' backersStake 10 and layersLiability 15 adds 25.
                                    volInfo.totalMatchedAmount += listSelecTrade.TradeItems(tradeIndex).backersStake + listSelecTrade.TradeItems(tradeIndex).layersLiability
                                    If priceIndex < 0 Then
                                        If Not IsNothing(volInfos) Then
                                            ' A new price grows the array by one, and the sort
                                            ' puts it back in order for later binary searches.
                                            ReDim Preserve volInfos(volInfos.Length)
                                        Else
                                            ReDim volInfos(0)
                                        End If
                                        volInfos(volInfos.Length - 1) = volInfo
                                        Array.Sort(volInfos)
                                    End If
                                Next
                                ' Records the highest trade id returned on element 0, where the
                                ' next pass and the next refresh read fromTradeId.
                                volInfos(0).maxTradeId = listSelecTrade.maxTradeIdReturned
                                ' check to see if all trades returned - if not need to ask for rest
                                If listSelecTrade.maxTradeIdReturned < listSelecTrade.maxTradeId Then moreTrades = True
                            End If

                            ' Remove then Add replaces any earlier entry; if the selection had no
                            ' stored array and no trades came back, Nothing is stored under its
                            ' id.
                            tradedVolumes.Remove(listSelecTrade.selectionId.ToString)
                            tradedVolumes.Add(listSelecTrade.selectionId.ToString, volInfos)

                        End If
                    Next

                End If

                ' update average prices
                For selecIndex = 0 To selecCount
                    totalMatched = selecs(selecIndex).MatchedSelectionAgainstStake + selecs(selecIndex).MatchedSelectionForStake
                    volumeTotal = 0
                    averagePrice = 0
                    volInfos = tradedVolumes.Item(selecs(selecIndex).Id.ToString)
                    If Not IsNothing(volInfos) Then
                        For priceIndex = 0 To volInfos.Length - 1
                            volumeTotal += volInfos(priceIndex).totalMatchedAmount
                            ' Weights each price's odds minus one by its volume, and adding one
                            ' after dividing gives the volume-weighted average odds. Example: 100
                            ' at 2.0 and 50 at 3.0 give (1×100 + 2×50) / 150 + 1 = 2.33 after
                            ' rounding.
                            averagePrice += (volInfos(priceIndex).odds - 1) * volInfos(priceIndex).totalMatchedAmount
                        Next
                        Dim matchedDiff As Decimal = totalMatched - volumeTotal
                        If volumeTotal <> 0 Then
                            averagePrice = Math.Round(averagePrice / volumeTotal + 1, 2)
                        Else
                            ' A zero total volume stores 0 rather than dividing by zero.
                            averagePrice = 0
                        End If
                        ' Selections with no stored array skip this step and keep whatever average
                        ' they had before.
                        If averagePrices.Contains(selecs(selecIndex).Id.ToString) Then
                            averagePrices(selecs(selecIndex).Id.ToString) = averagePrice
                        Else
                            averagePrices.Add(selecs(selecIndex).Id.ToString, averagePrice)
                        End If
                    End If
                Next
                If moreTrades Then
                    logDiagnostic(Nothing, "more trades", Nothing)
                End If
            Loop Until moreTrades = False

            ' History is recorded once per refresh, after all paging has finished.
            addTradedVolHistory(betdaqMarket.Id)

            ' build string to give remote access the volume data
            '   format is hopefully self explanatory - same as streaming except for separator and first part which is marketId, then last update time
            For selecIndex = 0 To selecCount
                stb.Append(":" & selecs(selecIndex).Id.ToString & "~0~~0.0~0.0")                ' add data for releaseStatus, selectionStatus, reductionFactor, vacant
                ' Each selection contributes a ":"-prefixed block followed by one "|odds~amount"
                ' pair per traded price, in the sorted order of its array.
                volInfos = tradedVolumes.Item(selecs(selecIndex).Id.ToString)
                ' now add the traded volumes 
                If Not IsNothing(volInfos) Then
                    For priceIndex = 0 To volInfos.Length - 1
                        stb.Append("|" & volInfos(priceIndex).odds & "~" & volInfos(priceIndex).totalMatchedAmount.ToString)
                    Next
                End If
            Next
            ' The string is built in a local StringBuilder and assigned in one step, so readers
            ' see either the previous string or the complete new one.
            tradedVolumeString = stb.ToString
            ' Set last, so it changes only after a refresh completes without an exception.
            lastTradedVolumeMarketId = betdaqMarket.Id

        Catch ex As Exception
            ' Errors are only logged; the caller gets no signal, and the price request that
            ' started the refresh carries on.
            logDiagnostic(Nothing, ex.ToString, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Matchbet version of getTradedVolumeBetdaq with the same paging, merging, averaging and
    ''' string building, fetching trades through listSelecTradesBatchMatchbet. Both versions write
    ''' to the same tradedVolumes, averagePrices and tradedVolumeString.
    ''' </summary>
    Private Sub getTradedVolumeMatchbet(betdaqMarket As matchbet.MarketTypeWithPrices)
        Try
            Dim selecs() As matchbet.SelectionTypeWithPrices = betdaqMarket.Selections

            Dim selecCount As Integer = selecs.Length - 1
            Dim listReq As New matchbet.ListSelectionTradesRequest
            Dim selecTradesReq(selecCount) As matchbet.SelectionTradesRequestItem
            Dim listSelecTrades As matchbet.ListSelectionTradesResponse
            Dim selecIndex As Integer
            Dim volInfos() As myVolumeInfo
            Dim volInfo As myVolumeInfo
            Dim tradeIndex As Integer
            Dim priceIndex As Integer
            Dim averagePrice As Decimal
            Dim totalMatched As Decimal
            Dim volumeTotal As Decimal

            ' start string builder for tradedVolume data to send to client
            Dim stb As New Text.StringBuilder

            listReq.currency = sessionCurrency

            Dim moreTrades As Boolean

            Do     ' get all trades after current trades
                moreTrades = False
                For selecIndex = 0 To selecCount
                    selecTradesReq(selecIndex) = New matchbet.SelectionTradesRequestItem
                    selecTradesReq(selecIndex).selectionId = selecs(selecIndex).Id

                    volInfos = tradedVolumes(selecs(selecIndex).Id.ToString)
                    If Not IsNothing(volInfos) Then
                        selecTradesReq(selecIndex).fromTradeId = volInfos(0).maxTradeId
                        selecTradesReq(selecIndex).fromTradeIdSpecified = True
                    End If

                Next

                listReq.selectionRequests = selecTradesReq
                ' Unfetched or failed batches come back as Nothing entries, which the loop below
                ' skips.
                listSelecTrades = listSelecTradesBatchMatchbet(listReq)

                If Not IsNothing(listSelecTrades.SelectionTrades) Then

                    For Each listSelecTrade In listSelecTrades.SelectionTrades
                        If Not IsNothing(listSelecTrade) Then

                            If tradedVolumes.ContainsKey(listSelecTrade.selectionId.ToString) = False Then
                                volInfos = Nothing
                            Else
                                volInfos = tradedVolumes(listSelecTrade.selectionId.ToString)
                            End If

                            If Not IsNothing(listSelecTrade.TradeItems) Then
                                For tradeIndex = 0 To listSelecTrade.TradeItems.Length - 1
                                    If Not IsNothing(volInfos) Then
                                        priceIndex = Array.BinarySearch(volInfos, listSelecTrade.TradeItems(tradeIndex).price)
                                    Else
                                        priceIndex = -1
                                    End If
                                    If priceIndex >= 0 Then
                                        volInfo = volInfos(priceIndex)
                                    Else
                                        volInfo = New myVolumeInfo
                                    End If
                                    volInfo.selecId = listSelecTrade.selectionId
                                    volInfo.odds = listSelecTrade.TradeItems(tradeIndex).price
                                    volInfo.totalMatchedAmount += listSelecTrade.TradeItems(tradeIndex).backersStake + listSelecTrade.TradeItems(tradeIndex).layersLiability
                                    If priceIndex < 0 Then
                                        If Not IsNothing(volInfos) Then
                                            ReDim Preserve volInfos(volInfos.Length)
                                        Else
                                            ReDim volInfos(0)
                                        End If
                                        volInfos(volInfos.Length - 1) = volInfo
                                        Array.Sort(volInfos)
                                    End If
                                Next
                                ' The high-water trade id for the next pass is again kept on
                                ' element 0.
                                volInfos(0).maxTradeId = listSelecTrade.maxTradeIdReturned
                                ' check to see if all trades returned - if not need to ask for rest
                                If listSelecTrade.maxTradeIdReturned < listSelecTrade.maxTradeId Then moreTrades = True
                            End If

                            tradedVolumes.Remove(listSelecTrade.selectionId.ToString)
                            tradedVolumes.Add(listSelecTrade.selectionId.ToString, volInfos)

                        End If
                    Next

                End If

                ' update average prices
                For selecIndex = 0 To selecCount
                    totalMatched = selecs(selecIndex).MatchedSelectionAgainstStake + selecs(selecIndex).MatchedSelectionForStake
                    volumeTotal = 0
                    averagePrice = 0
                    volInfos = tradedVolumes.Item(selecs(selecIndex).Id.ToString)
                    If Not IsNothing(volInfos) Then
                        For priceIndex = 0 To volInfos.Length - 1
                            volumeTotal += volInfos(priceIndex).totalMatchedAmount
                            averagePrice += (volInfos(priceIndex).odds - 1) * volInfos(priceIndex).totalMatchedAmount
                        Next
                        Dim matchedDiff As Decimal = totalMatched - volumeTotal
                        If volumeTotal <> 0 Then
                            averagePrice = Math.Round(averagePrice / volumeTotal + 1, 2)
                        Else
                            averagePrice = 0
                        End If
                        If averagePrices.Contains(selecs(selecIndex).Id.ToString) Then
                            averagePrices(selecs(selecIndex).Id.ToString) = averagePrice
                        Else
                            averagePrices.Add(selecs(selecIndex).Id.ToString, averagePrice)
                        End If
                    End If
                Next
                If moreTrades Then
                    logDiagnostic(Nothing, "more trades", Nothing)
                End If
            Loop Until moreTrades = False

            addTradedVolHistory(betdaqMarket.Id)

            ' build string to give remote access the volume data
            '   format is hopefully self explanatory - same as streaming except for separator and first part which is marketId, then last update time
            For selecIndex = 0 To selecCount
                stb.Append(":" & selecs(selecIndex).Id.ToString & "~0~~0.0~0.0")                ' add data for releaseStatus, selectionStatus, reductionFactor, vacant
                volInfos = tradedVolumes.Item(selecs(selecIndex).Id.ToString)
                ' now add the traded volumes 
                If Not IsNothing(volInfos) Then
                    For priceIndex = 0 To volInfos.Length - 1
                        stb.Append("|" & volInfos(priceIndex).odds & "~" & volInfos(priceIndex).totalMatchedAmount.ToString)
                    Next
                End If
            Next
            tradedVolumeString = stb.ToString
            lastTradedVolumeMarketId = betdaqMarket.Id

        Catch ex As Exception
            logDiagnostic(Nothing, ex.ToString, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Passes every argument unchanged to getCurrentBetsBetfair and returns its result; inside this
    ''' function the settledSelecIds parameter hides the field of the same name.
    ''' </summary>
    Function getCurrentBets(marketId As String, settledSelecIds As Hashtable, betIds() As Long,
                        ausMarket As Boolean, tb As betfairTabPage, timeout As Integer, ByRef resultCode As String,
                        Optional matchedOnly As Boolean = False, Optional noStreaming As Boolean = False, Optional historicData As Boolean = False,
                        Optional settledOnly As Boolean = False) As MUBet()
        Return getCurrentBetsBetfair(marketId, settledSelecIds, betIds, ausMarket, tb, timeout, resultCode, matchedOnly, noStreaming, historicData, settledOnly)
    End Function

End Class
