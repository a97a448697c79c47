' Fetches the account's orders and keeps a polled order cache. getCurrentBetsBetfair returns bets
' either from an order stream object or by paging a REST order listing 1000 records at a time.
' Each page goes through extractOrders or extractSettledOrders, the results are merged into one
' MUBet array, and the outcome is reported as OK, NO_RESULTS, ERROR or TIMEOUT through resultCode.
' Raw responses are kept in betsJsonText and, when the setting is on, in currentOrdersHistory,
' which exportBetfairOrdersHistory writes to a file. A one-shot timer drives refreshBetdaqBets,
' which fetches orders changed since the last sequence number, merges them into betdaqOrders,
' rebuilds activeMarketIds, raises betdaqOrdersUpdated and re-arms the timer.
Imports JSON.JSON
Imports System.Threading
Imports System.Security.Cryptography.X509Certificates
Imports System.Collections.Generic
Imports System.Web.HttpUtility
Imports System.Web
Imports System.Data.OleDb
Imports Newtonsoft.Json
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core

Partial Public Class exchAPI
    ''' <summary>
    ''' Raw text of the most recent order-listing response. It is compared with the next response to
    ''' skip recording duplicates, and it is written into error logs.
    ''' </summary>
    Public betsJsonText As String
    Public Shared exchSessionToken As String
    ''' <summary>
    ''' One-shot timer: a new instance is created with no period at the end of each refresh, so two
    ''' refreshes never overlap through this timer.
    ''' </summary>
    Private Shared betsRefreshTimer As Timer
    ''' <summary>
    ''' Set only after a refresh whose ReturnStatus was Success.
    ''' </summary>
    Private Shared lastListOrdersSuccessTime As Date
    Private Shared lastListOrdersCallTime As Date
    Public Shared betsRefreshResponseTime As Long
    ''' <summary>
    ''' Raised outside the betsRefreshSync lock after a successful refresh, so handlers run without
    ''' holding that lock.
    ''' </summary>
    Public Shared Event betdaqOrdersUpdated As betdaqOrdersUpdatedEventHandler
    Public Shared bfOrderStream As BetfairOrderStream
    Public Shared bfOrderTestStream As BetfairOrderStream
    ''' <summary>
    ''' Timestamped raw responses, capped at 3000 entries with the oldest dropped first.
    ''' </summary>
    Public currentOrdersHistory As ArrayList
    ''' <summary>
    ''' In the shown code this is the 50 ms step added to My.Settings.betsTimeout after a failed
    ''' refresh.
    ''' </summary>
    Const getCashAmountBatchSize As Integer = 50
    Public Shared apiURL As String
    Public Shared apiRPCURL As String
    Public Shared betsResponseTimes As ResponseTimesData
    ''' <summary>
    ''' Order Id as a string mapped to the latest betdaq.Order seen for it. Later versions of an
    ''' order replace earlier ones.
    ''' </summary>
    Private Shared betdaqOrders As Hashtable
    ''' <summary>
    ''' Markets that have at least one Unmatched or PartlyMatched order, rebuilt from betdaqOrders
    ''' after each successful refresh.
    ''' </summary>
    Public Shared activeMarketIds As ArrayList
    ''' <summary>
    ''' Highest order SequenceNumber seen so far. It is sent with each request so the reply only
    ''' holds changes after it.
    ''' </summary>
    Private Shared betdaqOrdersSeqNr As Long
    ''' <summary>
    ''' Guards the request, betdaqOrders, betdaqOrdersSeqNr and activeMarketIds against concurrent
    ''' refreshes.
    ''' </summary>
    Private Shared betsRefreshSync As Object
    ''' <summary>
    ''' Same paging and merging as getCurrentBetsBetfair, but it posts a JSON-RPC envelope to
    ''' apiRPCURL, names the method in the body and reads the payload from the "result" member.
    ''' </summary>
    Private Function getCurrentBetsBetfairOLd(marketId As String, settledSelecIds As Hashtable, betIds() As Long, ausMarket As Boolean, tb As betfairTabPage, timeout As Integer, ByRef resultCode As String) As MUBet()
        ' The caller's culture is saved and then replaced with en-US using "." as the decimal
        ' separator, so numbers are formatted and parsed the same way on every machine. The
        ' Finally block restores it.
        Dim ci As System.Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Dim cultInfo As New System.Globalization.CultureInfo("en-US")
        cultInfo.NumberFormat.NumberDecimalSeparator = "."
        cultInfo.NumberFormat.NumberGroupSeparator = ","
        Threading.Thread.CurrentThread.CurrentCulture = cultInfo
        Try
            Dim dateTime0 As Date = Now
            Dim postData, resultString As String
            Dim jsonResponses(), json As Hashtable
            Dim allCurOrders(), tCurOrders() As MUBet
            Dim respIndx, i, start As Integer
            Dim recCount As Integer = 1000
            Dim fromRecord As Integer = 0
            Dim u As String
            u = apiRPCURL

            Dim iMarketId As Byte
            respIndx = -1
            ' The market id goes out as "1." followed by marketId. For example, "123456" becomes
            ' "1.123456".
            iMarketId = 1

            Dim noMoreOrders As Boolean = True

            If Not IsNothing(tb) Then
                ' Waits as needed under the shared request throttle before the first page is
                ' requested.
                reqCounter.getRequestDelay(RequestCounter.requestType.getCurrentBets, My.Settings.throttleLimit, tb.currentMarket)
            Else
                reqCounter.getRequestDelay(RequestCounter.requestType.getCurrentBets, My.Settings.throttleLimit, "")
            End If
            Do

                ' A marketId of "0" means all markets, so no marketIds filter is sent.
                If Not marketId = "0" Then
                    postData = "{""jsonrpc"":""2.0"",""method"":""SportsAPING/v1.0/listCurrentOrders"",""params"":{""marketIds"":[""" & iMarketId & "." & marketId & """],""orderProjection"":""ALL"",""sortDir"":""LATEST_TO_EARLIEST"",""fromRecord"":" & fromRecord & "," &
                    """recordCount"":" & recCount & "},""id"":""1""}"
                Else
                    postData = "{""jsonrpc"":""2.0"",""method"":""SportsAPING/v1.0/listCurrentOrders"",""params"":{""orderProjection"":""ALL"",""sortDir"":""LATEST_TO_EARLIEST"",""fromRecord"":" & fromRecord & "," &
                    """recordCount"":" & recCount & "},""id"":""2""}"
                End If
                stopWatch.Reset()
                stopWatch.Start()
                Try
                    resultString = doPostData(u, postData, timeout, True, False, Nothing, "", False)
                    If verboseDiagnostic Then
                        logDiagnostic(tb, "listCurrentOrders raw response: " & resultString, Nothing)
                    End If
                    betsJsonText = resultString
                    ' An empty reply counts as a timeout. Its response time is recorded here
                    ' because the throw skips the normal recording below, and the message text is
                    ' what the outer Catch tests to return TIMEOUT.
                    If resultString = "" Then
                        stopWatch.Stop()
                        responseTime = stopWatch.ElapsedMilliseconds
                        betsResponseTimes.addResponseTime(dateTime0, CInt(responseTime), timeout, ResponseTimesData.reqType.bets, -1, -1, Nothing, Nothing, -1, "", 0)
                        Throw New Exception("listCurrentOrders timeout")
                    End If
                Catch ex As Exception
                    Throw ex
                Finally
                    ' Runs for every attempt, whether it succeeded or failed.
                    SyncLock respCounter
                        respCounter.updateExcessCount(Now)
                    End SyncLock
                End Try

                stopWatch.Stop()
                responseTime = stopWatch.ElapsedMilliseconds
                betsResponseTimes.addResponseTime(dateTime0, CInt(responseTime), timeout, ResponseTimesData.reqType.bets, -1, -1, Nothing, Nothing, -1, "", 0)

                json = JsonDecode(resultString)("result")
                If Not IsNothing(json.Item("moreAvailable")) Then
                    ' Paging continues only while moreAvailable is present and not "false". A
                    ' missing flag ends the loop.
                    noMoreOrders = (json.Item("moreAvailable") = "false")
                Else
                    noMoreOrders = True
                End If

                respIndx = respIndx + 1
                ReDim Preserve jsonResponses(respIndx)
                jsonResponses(respIndx) = json
                If Not noMoreOrders Then
                    ' For example, with 2500 orders the pages start at records 0, 1000 and 2000.
                    fromRecord = fromRecord + recCount
                End If
                If verboseDiagnostic Then
                    logDiagnostic(tb, "noMoreOrders=" & noMoreOrders.ToString, Nothing)
                End If
            Loop Until noMoreOrders

            ' Only the last page decoded is checked for the orders member. If it is absent, every
            ' page is discarded as an error.
            If Not IsNothing(json.Item("currentOrders")) Then

                allCurOrders = Nothing
                For i = 0 To respIndx
                    tCurOrders = extractOrders(jsonResponses(i), settledSelecIds)
                    If IsNothing(allCurOrders) Then
                        allCurOrders = tCurOrders
                    Else
                        If Not IsNothing(tCurOrders) Then
                            start = allCurOrders.Length
                            ' Appends each page. For example, 3 bets followed by 2 bets grows the
                            ' array to length 5, and the second page is copied in starting at
                            ' index 3.
                            ReDim Preserve allCurOrders(allCurOrders.Length + tCurOrders.Length - 1)
                            tCurOrders.CopyTo(allCurOrders, start)
                        End If
                    End If
                Next
                ' NO_RESULTS means every page extracted to Nothing.
                If IsNothing(allCurOrders) Then
                    resultCode = "NO_RESULTS"
                Else
                    resultCode = "OK"
                End If
            Else
                resultCode = "ERROR"
                allCurOrders = Nothing
                logDiagnostic(Nothing, "getCurrentBets API error. Full response: " & resultString, Nothing)
            End If

            Return allCurOrders
        Catch ex As Exception
            If ex.Message <> "listCurrentOrders timeout" Then
                logDiagnostic(Nothing, ex.ToString & vbCrLf & "getCurrentOrders response:" & betsJsonText, Nothing)
                resultCode = "ERROR"
            Else
                If verboseDiagnostic Then
                    logDiagnostic(tb, "listCurrentOrders timed out.", Nothing)
                End If
                resultCode = "TIMEOUT"
            End If
            Return Nothing
        Finally
            Thread.CurrentThread.CurrentCulture = ci
        End Try
    End Function

    ''' <summary>
    ''' Returns the account's bets as MUBet objects, or Nothing on failure, with resultCode set.
    ''' historicData reads from bfOrderTestStream. A connected order stream is used when streaming
    ''' is enabled and noStreaming is False. Otherwise the REST endpoints are paged. settledOnly
    ''' switches to listClearedOrders with settled bets and item descriptions, and matchedOnly
    ''' requests only EXECUTION_COMPLETE orders.
    ''' </summary>
    Private Function getCurrentBetsBetfair(marketId As String, settledSelecIds As Hashtable, betIds() As Long, ausMarket As Boolean, tb As betfairTabPage, timeout As Integer, ByRef resultCode As String, matchedOnly As Boolean, noStreaming As Boolean, historicData As Boolean, settledOnly As Boolean) As MUBet()
        Dim ci As System.Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Dim cultInfo As New System.Globalization.CultureInfo("en-US")
        cultInfo.NumberFormat.NumberDecimalSeparator = "."
        cultInfo.NumberFormat.NumberGroupSeparator = ","
        ' Forces "." decimals while the request is built and parsed. The caller's culture comes
        ' back in the Finally block.
        Threading.Thread.CurrentThread.CurrentCulture = cultInfo
        Try
            If historicData Then
                ' Historic mode takes priority over every other source and skips throttling and
                ' timing.
                Return bfOrderTestStream.getCurrentBets(marketId, settledSelecIds)
            End If
            If My.Settings.streamOrders And orderStreamConnected And Not noStreaming Then
                Return bfOrderStream.getCurrentBets(marketId, settledSelecIds)
            End If
            Dim dateTime0 As Date = Now
            Dim postData, resultString, req As String
            Dim jsonResponses(), json As Hashtable
            Dim allCurOrders(), tCurOrders() As MUBet
            Dim respIndx, i, start As Integer
            Dim recCount As Integer = 1000
            Dim fromRecord As Integer = 0
            Dim u As String
            u = apiURL

            Dim iMarketId As Byte
            respIndx = -1
            iMarketId = 1
            ' req names the response member that must be present for the pages to count as a valid
            ' result.
            If settledOnly Then
                req = "clearedOrders"
            Else
                req = "currentOrders"
            End If
            Dim noMoreOrders As Boolean = True

            If Not IsNothing(tb) Then
                ' The throttle delay is taken once per call, not once per page.
                reqCounter.getRequestDelay(RequestCounter.requestType.getCurrentBets, My.Settings.throttleLimit, tb.currentMarket)
            Else
                reqCounter.getRequestDelay(RequestCounter.requestType.getCurrentBets, My.Settings.throttleLimit, "")
            End If
            Do

                ' A marketId of "0" leaves out the market filter, so orders come from every
                ' market.
                If Not marketId = "0" Then
                    If Not settledOnly Then
                        If matchedOnly Then
                            ' The market id is written as "1." plus marketId. For example,
                            ' "123456" produces 1.123456 inside the array.
                            postData = "{""marketIds"":[" & iMarketId & "." & marketId & "],""orderProjection"":""EXECUTION_COMPLETE"",""sortDir"":""LATEST_TO_EARLIEST"",""fromRecord"":" & fromRecord & "," &
                            """recordCount"":" & recCount & "}"
                        Else
                            postData = "{""marketIds"":[" & iMarketId & "." & marketId & "],""orderProjection"":""ALL"",""sortDir"":""LATEST_TO_EARLIEST"",""fromRecord"":" & fromRecord & "," &
                            """recordCount"":" & recCount & "}"
                        End If
                    Else
                        postData = "{""marketIds"":[" & iMarketId & "." & marketId & "],""betStatus"":""SETTLED""," &
                        """fromRecord"":" & fromRecord & "," &
                         """recordCount"":" & recCount & ", ""includeItemDescription"":""true""}"
                    End If

                ElseIf settledOnly Then
                    postData = "{""betStatus"":""SETTLED"",""fromRecord"":" & fromRecord & "," &
                     """recordCount"":" & recCount & ", ""includeItemDescription"":""true""}"
                Else
                    If matchedOnly Then
                        postData = "{""orderProjection"":""EXECUTION_COMPLETE"",""sortDir"":""LATEST_TO_EARLIEST"",""fromRecord"":" & fromRecord & "," &
                        """recordCount"":" & recCount & "}"
                    Else
                        postData = "{""orderProjection"":""ALL"",""sortDir"":""LATEST_TO_EARLIEST"",""fromRecord"":" & fromRecord & "," &
                        """recordCount"":" & recCount & "}"
                    End If
                End If
                stopWatch.Reset()
                stopWatch.Start()
                Try
                    If Not settledOnly Then
                        ' The endpoint name is appended to apiURL, so apiURL must end in a path
                        ' separator.
                        resultString = doPostData(u & "listCurrentOrders/", postData, timeout, True, False, Nothing, "", False)
                    Else
                        resultString = doPostData(u & "listClearedOrders/", postData, timeout, True, False, Nothing, "", False)
                    End If

                    If verboseDiagnostic Then
                        logDiagnostic(tb, "listCurrentOrders raw response: " & resultString, Nothing)
                    End If
                    ' Only full current-order listings are recorded. A response is added only if
                    ' it differs from the previous one, which is why this check must run before
                    ' betsJsonText is overwritten below.
                    If My.Settings.recordAPICurrentOrders And Not settledOnly And Not matchedOnly Then
                        If betsJsonText <> resultString Then
                            ' Each entry is prefixed with a timestamp in the form ddMMyyyy
                            ' HH:mm:ss:mmm.
                            currentOrdersHistory.Add(Format(Now, "ddMMyyyy HH:mm:ss") & ":" & Format(Now.Millisecond, "000") & " " & resultString)
                            If currentOrdersHistory.Count > 3000 Then
                                currentOrdersHistory.RemoveAt(0)
                            End If
                        End If
                    End If
                    betsJsonText = resultString
                    ' An empty reply is treated as a timeout. The timing is logged before the
                    ' throw, and the exception message is matched in the outer Catch to set
                    ' TIMEOUT.
                    If resultString = "" Then
                        stopWatch.Stop()
                        responseTime = stopWatch.ElapsedMilliseconds
                        betsResponseTimes.addResponseTime(dateTime0, CInt(responseTime), timeout, ResponseTimesData.reqType.bets, -1, -1, Nothing, Nothing, -1, "", 0)
                        Throw New Exception("listCurrentOrders timeout")
                    End If
                Catch ex As Exception
                    Throw ex
                Finally
                    ' Updates the response counter for every attempt, including ones that throw.
                    SyncLock respCounter
                        respCounter.updateExcessCount(Now)
                    End SyncLock
                End Try

                stopWatch.Stop()
                responseTime = stopWatch.ElapsedMilliseconds
                betsResponseTimes.addResponseTime(dateTime0, CInt(responseTime), timeout, ResponseTimesData.reqType.bets, -1, -1, Nothing, Nothing, -1, "", 0)

                ' Unlike the RPC form, the payload is at the top level of the decoded response.
                json = JsonDecode(resultString)
                If Not IsNothing(json.Item("moreAvailable")) Then
                    ' Only a literal "false" stops paging. A missing flag also ends the loop after
                    ' this page.
                    noMoreOrders = (json.Item("moreAvailable") = "false")
                Else
                    noMoreOrders = True
                End If

                respIndx = respIndx + 1
                ReDim Preserve jsonResponses(respIndx)
                jsonResponses(respIndx) = json
                If Not noMoreOrders Then
                    fromRecord = fromRecord + recCount
                End If

                If verboseDiagnostic Then
                    logDiagnostic(tb, "noMoreOrders=" & noMoreOrders.ToString, Nothing)
                End If
            Loop Until noMoreOrders

            ' Only the final page is checked for req. If that member is missing, the whole call
            ' reports ERROR.
            If Not IsNothing(json.Item(req)) Then
                allCurOrders = Nothing
                For i = 0 To respIndx
                    If Not settledOnly Then
                        tCurOrders = extractOrders(jsonResponses(i), settledSelecIds)
                    Else
                        tCurOrders = extractSettledOrders(jsonResponses(i))
                    End If
                    If IsNothing(allCurOrders) Then
                        allCurOrders = tCurOrders
                    Else
                        If Not IsNothing(tCurOrders) Then
                            start = allCurOrders.Length
                            ' Grows the combined array so the new page is copied in after the
                            ' existing bets.
                            ReDim Preserve allCurOrders(allCurOrders.Length + tCurOrders.Length - 1)
                            tCurOrders.CopyTo(allCurOrders, start)
                        End If
                    End If
                Next
                If IsNothing(allCurOrders) Then
                    resultCode = "NO_RESULTS"
                Else
                    resultCode = "OK"
                End If
            Else
                resultCode = "ERROR"
                allCurOrders = Nothing
                logDiagnostic(Nothing, "getCurrentBets API error. Full response: " & resultString, Nothing)
            End If

            Return allCurOrders
        Catch ex As Exception
            ' Failures are also recorded when history recording is on, using the same 3000-entry
            ' cap.
            If My.Settings.recordAPICurrentOrders Then
                currentOrdersHistory.Add(Format(Now, "ddMMyyyy HH:mm:ss") & ":" & Format(Now.Millisecond, "000") & " : " & ex.ToString & " Json:" & betsJsonText)
                If currentOrdersHistory.Count > 3000 Then
                    currentOrdersHistory.RemoveAt(0)
                End If
            End If
            ' TIMEOUT is returned only for the empty-reply exception. Any other exception,
            ' including a JSON decode failure, gives ERROR.
            If ex.Message <> "listCurrentOrders timeout" Then
                logDiagnostic(Nothing, ex.ToString & vbCrLf & "getCurrentOrders response:" & betsJsonText, Nothing)
                resultCode = "ERROR"
            Else
                If verboseDiagnostic Then
                    logDiagnostic(tb, "listCurrentOrders timed out.", Nothing)
                End If
                resultCode = "TIMEOUT"
            End If
            Return Nothing
        Finally
            Thread.CurrentThread.CurrentCulture = ci
        End Try
    End Function


    ''' <summary>
    ''' Writes each recorded response in currentOrdersHistory to fName as one line, then reports the
    ''' outcome in a system-modal message box.
    ''' </summary>
    Public Sub exportBetfairOrdersHistory(fName As String)
        Try
            ' The history is empty unless recordAPICurrentOrders was on while listings changed.
            If currentOrdersHistory.Count > 0 Then
                ' File number 1 is used. Any exception, including a failed open, ends the export
                ' with a message.
                FileSystem.FileOpen(1, fName, OpenMode.Output, OpenAccess.Write)
                Dim tStr As String
                For Each tStr In currentOrdersHistory
                    PrintLine(1, tStr)
                Next tStr
                FileClose(1)
                MsgBox("Data exported to " & fName, MsgBoxStyle.SystemModal)
            Else
                MsgBox("No order history to export. Make sure option enabled in general preferences.", MsgBoxStyle.SystemModal)
            End If

        Catch ex As Exception
            ' Closes file number 1 so a later export can open it again.
            FileClose(1)
            logDiagnostic(Nothing, ex.ToString, Nothing)
            MsgBox("Export to " & fName & " failed: " & ex.Message, MsgBoxStyle.SystemModal)
        End Try
    End Sub

    ''' <summary>
    ''' Callback for the one-shot bets timer. It runs the refresh for the active exchange, and any
    ''' other exchange id does nothing.
    ''' </summary>
    Private Shared Sub betsRefreshTimerElapsed(ByVal state As Object)
        Select Case thisExchangeId
            Case MarketData.exchangeIdBetdaq
                refreshBetdaqBets()
            Case MarketData.exchangeIdMatchbook
                refreshMatchBetBets()
        End Select
    End Sub

    ''' <summary>
    ''' Fetches orders changed since betdaqOrdersSeqNr, merges them into the cache and re-arms the
    ''' timer. Failures only log and adjust the timeout, and the timer is still re-created.
    ''' </summary>
    Private Shared Sub refreshBetdaqBets()
        Try

            ' Without a session there is nothing to query. This path returns before the timer is
            ' re-created.
            If exchSessionToken = "" Then
                Exit Sub
            End If
            Dim ordersRefreshed As Boolean = False
            SyncLock betsRefreshSync
                Dim sWatch As Stopwatch = New Stopwatch
                Dim listOrdersReq As betdaq.ListOrdersChangedSinceRequest = New betdaq.ListOrdersChangedSinceRequest
                Dim listOrdersResp As betdaq.ListOrdersChangedSinceResponse
                Dim dateTime0 As Date = Now
                ' The per-call timeout comes from settings, and the Finally block below sets it
                ' back to 30000 ms for other calls that share this client.
                betdaqExchSecure.Timeout = My.Settings.betsTimeout
                reqCounter.getRequestDelay(RequestCounter.requestType.getCurrentBets, 0, "")
                sWatch.Reset()
                sWatch.Start()
                Try
                    ' Counted before the call, so failed attempts also advance the count that
                    ' drives the every-100 timeout reduction.
                    betsRequestCount += 1
                    listOrdersReq.SequenceNumber = betdaqOrdersSeqNr
                    lastListOrdersCallTime = Now
                    listOrdersResp = betdaqExchSecure.ListOrdersChangedSince(listOrdersReq)
                Catch ex As Exception
                    ' Any failure of the call, timeout or not, is replaced with this message and
                    ' handled by the outer Catch.
                    Throw New Exception("listOdersChangedSince timeout")
                Finally
                    SyncLock respCounter
                        respCounter.updateExcessCount(Now)
                    End SyncLock
                    betdaqExchSecure.Timeout = 30000
                End Try
                sWatch.Stop()
                ' A blacklisted reply is not Success, so it is also logged again by the Else
                ' branch below.
                If listOrdersResp.ReturnStatus.Description = "PunterIsBlacklisted" Then
                    logDiagnostic(Nothing, "Blacklisted: listOrdersChangedSince", Nothing)
                End If
                betsRefreshResponseTime = sWatch.ElapsedMilliseconds
                betsResponseTimes.addResponseTime(dateTime0, CInt(betsRefreshResponseTime), My.Settings.betsTimeout, ResponseTimesData.reqType.bets, -1, -1, Nothing, Nothing, -1, "", 0)
                If listOrdersResp.ReturnStatus.Description = "Success" Then
                    ordersRefreshed = True
                    If Not IsNothing(listOrdersResp.Orders) Then
                        For Each thisOrder As betdaq.Order In listOrdersResp.Orders
                            ' Remove then Add replaces an earlier version of the same order with
                            ' the changed one.
                            If betdaqOrders.ContainsKey(thisOrder.Id.ToString) Then
                                betdaqOrders.Remove(thisOrder.Id.ToString)
                            End If
                            betdaqOrders.Add(thisOrder.Id.ToString, thisOrder)
                            ' Keeps the highest sequence number in the reply. For example, if the
                            ' current value is 40 and the orders carry 41 and 45, the next request
                            ' sends 45.
                            If thisOrder.SequenceNumber > betdaqOrdersSeqNr Then
                                betdaqOrdersSeqNr = thisOrder.SequenceNumber
                            End If
                        Next
                    End If
                    ' Check all the current orders to get a list of all active marketIds.
                    ' We use this list to decide which offers to ignore on the price display.
                    activeMarketIds.Clear()
                    For Each thisOrderPair As DictionaryEntry In betdaqOrders
                        Dim thisOrder As betdaq.Order = thisOrderPair.Value
                        ' Only orders still waiting to be fully matched mark a market as active.
                        If thisOrder.Status = betdaq.OrderStatus.Unmatched _
                        Or thisOrder.Status = betdaq.OrderStatus.PartlyMatched Then
                            If Not activeMarketIds.Contains(thisOrder.MarketId) Then
                                activeMarketIds.Add(thisOrder.MarketId)
                            End If
                        End If
                    Next
                    ' if timeouts are getting far too long because of poor network connections, gradually reduce
                    ' timeout back to the minimum again.
                    If My.Settings.autoAdjustPerformance Then
                        ' Every 100th request that succeeds here shrinks the timeout to 90% of its
                        ' value, truncated, with a floor of minBetsTimeout. For example, 1000 ms
                        ' becomes 900 ms.
                        If betsRequestCount Mod 100 = 0 Then  ' if number of requests is a multiple of 100
                            My.Settings.betsTimeout = Int(My.Settings.betsTimeout * 0.9)
                            If My.Settings.betsTimeout < My.Settings.minBetsTimeout Then
                                My.Settings.betsTimeout = My.Settings.minBetsTimeout
                            End If
                        End If
                    End If

                Else
                    logDiagnostic(Nothing, "listOrdersChanged since ReturnStatus = " & listOrdersResp.ReturnStatus.Description, Nothing)
                End If
            End SyncLock
            If ordersRefreshed Then
                ' Raised after the lock is released. lastListOrdersSuccessTime is set once the
                ' handlers have returned.
                RaiseEvent betdaqOrdersUpdated()
                lastListOrdersSuccessTime = Now
            End If
        Catch ex As Exception
            logDiagnostic(Nothing, ex.ToString, Nothing)
            ' Counts failed refreshes, including a non-Success ReturnStatus that later throws.
            failedBetsRequestCount += 1
            If My.Settings.autoAdjustPerformance Then
                ' Each failure lengthens the timeout by 50 ms, capped at 20000 ms. For example,
                ' 19980 ms rises to 20030 ms and is then clamped to 20000 ms.
                My.Settings.betsTimeout += getCashAmountBatchSize
                If My.Settings.betsTimeout > 20000 Then
                    My.Settings.betsTimeout = 20000
                End If
            End If
            If verboseDiagnostic Then
                logDiagnostic(Nothing, "listOrdersChanged since io error: " & ex.ToString, Nothing)
            End If
        End Try
        ' Re-arming happens on both the success and failure paths, so polling continues after
        ' errors.
        betsRefreshTimer.Dispose()
        ' Keeps at least 250 ms between refreshes. The clamp is stored in fastestRefreshRate
        ' itself.
        If fastestRefreshRate < 250 Then
            fastestRefreshRate = 250
        End If
        ' A period of -1 makes the timer fire once, so the next refresh is scheduled only after
        ' this one has finished.
        betsRefreshTimer = New Threading.Timer(AddressOf betsRefreshTimerElapsed, Nothing, fastestRefreshRate, -1)
    End Sub


End Class
