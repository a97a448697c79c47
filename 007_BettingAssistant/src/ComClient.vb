Imports System.IO
Imports System.IO.Pipes
Imports System.Threading
Imports Betting_Assistant.BetfairAPI
Imports Betting_Assistant.PlaceBets
Imports System.Text
Imports Betting_Assistant.exchAPI
Imports Betting_Assistant.RefreshBets

''' <summary>
''' Serves one client over a pair of named pipes. Request lines arrive on the inbound server pipe
''' and are dispatched by name to the *Func methods, and each Func writes exactly one JSON reply
''' line back on that pipe. Unsolicited events, such as background results, settlements,
''' cancellations and bet callbacks, go through msgQueue to a separate outbound pipe that
''' outPipeListen drains.
''' </summary>
Public Class ComClient

    ''' <summary>
    ''' Payload of the getAllTradedVolumeComplete reply or event. selecNames and selecIds are
    ''' parallel arrays filled from the Values and Keys of the tab's selecIdNames, so index i in one
    ''' matches index i in the other.
    ''' </summary>
    Private Class tradedVolumeStruc
        Public eventName As String
        Public data As String
        Public resultCode As String
        Public selecNames() As String
        Public selecIds() As String
    End Class

    ''' <summary>
    ''' Payload of the betsCancelled event sent from betsCancelled, holding the cancelled bets of
    ''' one tab.
    ''' </summary>
    Public Class CancelledBetsStruc
        Public eventName As String
        Public tabIndex As Integer
        Public bets() As MUBet
    End Class

    ''' <summary>
    ''' One bet outcome from an asynchronous multiBet, serialized and pushed as an event. eventName
    ''' is initialized to "betsPlaced", so every instance reports that event name without the
    ''' creating code having to set it.
    ''' </summary>
    Private Class betCallBackStruc
        Public eventName As String = "betsPlaced"
        Public callBackIndex As Integer
        Public betId As Long
        Public selecId As Integer
        Public avgPriceMatched As Double
        Public sizeMatched As Double
        Public resultCode As String
        Public token As String
        Public tabIndex As Integer
    End Class

    ''' <summary>
    ''' Return type of placeBets. It is serialized back to the client only when the caller asked to
    ''' wait for results.
    ''' </summary>
    Public Class PlaceBResult
        Public bets As String()
    End Class


    ''' <summary>
    ''' msgReady, msgQueue and msqQueueSync form a producer/consumer channel. Producers add under
    ''' the lock and then Set the event. outPipeListen waits, drains the queue under the same lock
    ''' and Resets inside the lock, so an item added after the drain always raises a fresh Set that
    ''' wakes the consumer again.
    ''' </summary>
    Private msgReady As New ManualResetEvent(False)
    ''' <summary>
    ''' Holds JSON event strings in send order, plus the sentinel string "shutdown" that stops the
    ''' outbound listener.
    ''' </summary>
    Private msgQueue As New ArrayList
    Private msqQueueSync As New Object
    Private bf As New BetfairAPI(True)
    Private exchAPI As New exchAPI
    ''' <summary>
    ''' Assigned by outPipeListen once the client has named its event channel through
    ''' setEventsIdFunc.
    ''' </summary>
    Private outPipeClient As NamedPipeClientStream

    ''' <summary>
    ''' The constructor subscribes to three shared events and then runs handleConnection on the
    ''' calling thread. It does not return until the client disconnects, so each connection needs
    ''' its own thread, whose name is used only in log lines.
    ''' </summary>
    Public Sub New(ByVal pipeServerIn As NamedPipeServerStream, thrName As String)
        AddHandler APIRemoteLib.tabBetsUpdated, AddressOf betsUpdated
        AddHandler betfairTabPage.marketSettled, AddressOf marketSettled
        AddHandler RefreshBets.cancelledBetsChanged, AddressOf betsCancelled
        handleConnection(pipeServerIn, thrName)
    End Sub

    ''' <summary>
    ''' Reads one JSON request per line until an empty line or end of stream. Undecodable lines and
    ''' lines without FunctionName get {"result":"false"}, and everything else is dispatched.
    ''' Cleanup after the loop runs whether the loop ended normally or through an exception.
    ''' </summary>
    Private Sub handleConnection(pipeServerIn As NamedPipeServerStream, thrName As String)
        Try
            Dim readStream As StreamReader
            Dim writeStream As StreamWriter
            Dim msg As String = ""

            readStream = New StreamReader(pipeServerIn)
            writeStream = New StreamWriter(pipeServerIn)
            While True
                msg = readStream.ReadLine
                ' In Visual Basic a string that is Nothing compares equal to "", so the end of the
                ' stream, where ReadLine returns Nothing, also ends the loop here.
                If msg = "" Then Exit While
                logDiagnostic(Nothing, String.Format("Received from client:{0} on thread:{1}", msg, thrName), Nothing)
                ' A decode that yields Nothing is answered with a false result instead of being
                ' dispatched, which keeps the rule of one reply line per request.
                Dim cmd As Hashtable = JSON.JSON.JsonDecode(msg)
                If Not IsNothing(cmd) Then

                    If cmd.ContainsKey("FunctionName") Then
                        CallFunctionByName(CStr(cmd("FunctionName")), cmd, writeStream)
                    Else
                        writeStream.WriteLine("{""result"":""false""}")
                        writeStream.Flush()

                    End If

                Else
                    writeStream.WriteLine("{""result"":""false""}")
                    writeStream.Flush()

                End If

            End While
            logDiagnostic(Nothing, String.Format("Pipe disconnected on thread:{0}", thrName), Nothing)
        Catch e As Exception
            logDiagnostic(Nothing, e.ToString, Nothing)
        End Try
        ' Handlers are detached so the shared events stop calling into this instance after its
        ' connection is gone.
        RemoveHandler APIRemoteLib.tabBetsUpdated, AddressOf betsUpdated
        RemoveHandler betfairTabPage.marketSettled, AddressOf marketSettled
        RemoveHandler RefreshBets.cancelledBetsChanged, AddressOf betsCancelled

        pipeServerIn?.Dispose()

        ' Kill off the sender thread.
        SyncLock msqQueueSync
            ' The sentinel makes outPipeListen clear any pending events, leave its loop and
            ' dispose the outbound pipe. If no listener was ever started, the sentinel simply
            ' stays in the queue.
            msgQueue.Add("shutdown")
        End SyncLock
        msgReady.Set()
    End Sub

    ''' <summary>
    ''' Appends "Func" to the requested name and looks up an instance method, public or private,
    ''' whose parameters are exactly (Hashtable, StreamWriter). For example
    ''' {"FunctionName":"baVersion"} runs baVersionFunc. Because private methods are included, the
    ''' private handlers below can still be reached by name. The invoked method writes its own
    ''' reply.
    ''' </summary>
    Public Sub CallFunctionByName(ByVal functionName As String, ByVal cmd As Hashtable, ByVal writer As StreamWriter)
        Try
            Dim myMethodInfo As Reflection.MethodInfo
            Dim types(1) As Type
            types(0) = GetType(System.Collections.Hashtable)
            types(1) = GetType(System.IO.StreamWriter)
            myMethodInfo = Me.GetType.GetMethod(functionName & "Func", Reflection.BindingFlags.Instance Or
                Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic, Nothing, types, Nothing)

            ' Invoke method.
            If Not myMethodInfo Is Nothing Then
                myMethodInfo.Invoke(Me, New Object() {cmd, writer})
            Else
                writer.WriteLine("{""result"":""FUNCTION_NOT_FOUND""}")
                writer.Flush()
            End If

        Catch e As Exception
            writer.WriteLine("{""result"":""FUNCTION_NOT_FOUND""}")
            writer.Flush()
            logDiagnostic(Nothing, String.Format("Error calling function:{0} by name: ", functionName) & e.Message, Nothing)
        End Try

    End Sub

    Public Sub baVersionFunc(ByVal cmd As Hashtable, ByVal writer As StreamWriter)
        Dim json As String
        ' programVersion is inserted as a JSON string, and no Arguments are read.
        json = "{""result"":""" & programVersion & """}"
        writer.WriteLine(json)
        writer.Flush()
    End Sub

    ''' <summary>
    ''' Arguments[0] is the tab index. The Boolean is lowercased so that True becomes the JSON
    ''' literal true, and any failure leaves the default false.
    ''' </summary>
    Public Sub clearQuickPickFunc(ByVal cmd As Hashtable, ByVal writer As StreamWriter)
        Dim json As String = "{""result"":false}"
        Try
            Dim args As ArrayList
            args = cmd("Arguments")
            Dim res As Boolean = clearQuickPick(CInt(args(0)))
            json = "{""result"":" & res.ToString.ToLower & "}"
        Catch e As Exception

        End Try
        writer.WriteLine(json)
        writer.Flush()
    End Sub

    ''' <summary>
    ''' The tab is looked up on the calling thread, but clearing the list is marshalled to the UI
    ''' thread with Invoke because it changes a control. An out-of-range index, or a page that is
    ''' not a betfairTabPage, throws and yields False.
    ''' </summary>
    Private Function clearQuickPick(tabIndex As Integer) As Boolean

        Try
            Dim tradedTb As betfairTabPage = MainForm.TabControl1.TabPages(tabIndex)
            MainForm.Invoke(Sub()
                                tradedTb.quickPickList.clearList()
                            End Sub)
            Return True
        Catch e As Exception

        End Try
        Return False
    End Function

    ''' <summary>
    ''' The default -1 matches the failure value of getCommissionRate. InvariantCulture keeps a dot
    ''' as the decimal separator, so 0.05 is never sent as 0,05 under other locales.
    ''' </summary>
    Private Sub commissionRateFunc(ByVal cmd As Hashtable, ByVal writer As StreamWriter)
        Dim json As String = "{""result"":-1}"
        Try
            Dim args As ArrayList
            args = cmd("Arguments")
            Dim commRate As Decimal = getCommissionRate(CInt(args(0)))
            json = "{""result"":" & commRate.ToString(System.Globalization.CultureInfo.InvariantCulture) & "}"
        Catch e As Exception

        End Try
        writer.WriteLine(json)
        writer.Flush()
    End Sub

    Private Sub exchangeRateFunc(ByVal cmd As Hashtable, ByVal writer As StreamWriter)
        Dim json As String = "{""result"":0}"
        Try
            Dim args As ArrayList
            args = cmd("Arguments")
            ' The rate for sessionCurrency is read on the UI thread through Invoke. If anything
            ' fails, the reply keeps its default of 0.
            Dim exchRate As Double = MainForm.Invoke(Function() exchAPI.bfStream.getExchangeRate(sessionCurrency))
            json = "{""result"":" & exchRate.ToString(System.Globalization.CultureInfo.InvariantCulture) & "}"
        Catch e As Exception

        End Try
        writer.WriteLine(json)
        writer.Flush()
    End Sub

    ''' <summary>
    ''' Arguments are [tab index, wait flag]. When the flag is false, data is "" and the volume
    ''' comes later as a getAllTradedVolumeComplete event from the background thread. The immediate
    ''' reply still carries the selection maps, and resultCode is left unset here.
    ''' </summary>
    Private Sub getAllTradedVolumeFunc(ByVal cmd As Hashtable, ByVal writer As StreamWriter)
        Dim json As String = "{""result"":""UNKNOWN_ERROR""}"

        Try
            Dim args As ArrayList
            args = cmd("Arguments")
            Dim data As String = getAllTradedVolume(CInt(args(0)), CBool(args(1)))

            Dim tradedVolume As New tradedVolumeStruc
            tradedVolume.eventName = "getAllTradedVolumeComplete"
            tradedVolume.data = data

            Dim selecMaps As betfairTabPage = MainForm.TabControl1.TabPages(CInt(args(0)))
            ' Sizing to Count-1 makes the arrays fit exactly, and a tab with no selections gives
            ' empty arrays. Keys and Values of the same collection enumerate in matching order,
            ' which keeps names and ids aligned.
            ReDim tradedVolume.selecNames(selecMaps.selecIdNames.Count - 1)
            ReDim tradedVolume.selecIds(selecMaps.selecIdNames.Count - 1)
            selecMaps.selecIdNames.Values.CopyTo(tradedVolume.selecNames, 0)
            selecMaps.selecIdNames.Keys.CopyTo(tradedVolume.selecIds, 0)

            json = objectToJson(tradedVolume)

        Catch e As Exception

        End Try

        writer.WriteLine(json)
        writer.Flush()
    End Sub

    'Returns an empty string if not waiting for the result.
    Public Function getAllTradedVolume(tabIndex As Integer, waitForResult As Boolean) As String

        Try
            Dim marketId As Integer
            Dim res As String = ""

            marketId = CInt(CType(MainForm.TabControl1.TabPages(tabIndex), betfairTabPage).currentMarketId)

            If waitForResult Then
                exchAPI.getPrices(marketId, False, False, True, Nothing, 30000, res, 3, waitForResult, False, DateTime.MinValue)
                Return exchAPI.tradedVolumeString
            Else
                ' A background thread does not keep the process alive at exit. Its result reaches
                ' the client only through sendEvent, not through this call's return value.
                Dim thr As New Thread(AddressOf getAllTradedVolumeThread)
                Dim params As New getAllTradedVolumeParams
                params.marketId = marketId
                params.tabIndex = tabIndex
                params.ausMarket = False
                thr.IsBackground = True
                thr.Start(params)
            End If
        Catch e1 As Exception

        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Does the same fetch as the waiting path, but also reports the result code that getPrices
    ''' writes into res. On any exception it still sends a completion event with UNKNOWN_ERROR and
    ''' empty arrays, so a client waiting for the event is not left hanging.
    ''' </summary>
    Private Sub getAllTradedVolumeThread(params As getAllTradedVolumeParams)
        Try
            Dim res As String = ""
            exchAPI.getPrices(params.marketId, params.ausMarket, False, True, Nothing, 30000, res, 3, False, False, DateTime.MinValue)


            Dim tradedVolume As New tradedVolumeStruc
            tradedVolume.eventName = "getAllTradedVolumeComplete"
            tradedVolume.data = exchAPI.tradedVolumeString
            tradedVolume.resultCode = res

            Dim selecMaps As betfairTabPage = MainForm.TabControl1.TabPages(params.tabIndex)
            ReDim tradedVolume.selecNames(selecMaps.selecIdNames.Count - 1)
            ReDim tradedVolume.selecIds(selecMaps.selecIdNames.Count - 1)
            selecMaps.selecIdNames.Values.CopyTo(tradedVolume.selecNames, 0)
            selecMaps.selecIdNames.Keys.CopyTo(tradedVolume.selecIds, 0)

            Dim json As String = objectToJson(tradedVolume)
            sendEvent(json)

        Catch e As Exception
            sendEvent(objectToJson(New tradedVolumeStruc With {.eventName = "getAllTradedVolumeComplete", .resultCode = "UNKNOWN_ERROR", .data = "", .selecNames = New String() {}, .selecIds = New String() {}}))
        End Try

    End Sub

    ''' <summary>
    ''' A nonzero commissionRate cached on the tab is returned without any API call. Otherwise the
    ''' rate comes from getMarketProfitAndLoss with a 10 second timeout, and -1 is returned for an
    ''' error code or an exception. The tab lookup sits outside the Try, so a bad index throws to
    ''' the caller, where commissionRateFunc answers -1.
    ''' </summary>
    Public Function getCommissionRate(tabIndex As Integer) As Decimal
        Dim res As GetMarketProfitAndLossResp
        Dim tradedTb As betfairTabPage = MainForm.TabControl1.TabPages(tabIndex)

        If tradedTb.commissionRate <> 0 Then
            Return tradedTb.commissionRate
        End If

        Try
            res = bf.getMarketProfitAndLoss(CInt(tradedTb.currentMarketId), tradedTb.ausMarket, tradedTb, 10000)
            If res.errorCode = GetMarketProfitAndLossErrorEnum.OK Then
                Return CDec(res.commissionApplied)
            Else
                Return -1
            End If

        Catch e As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Arguments are [odds, stake, tab index]. backField already returns a complete JSON object, so
    ''' its text is written unchanged.
    ''' </summary>
    Private Sub backFieldFunc(ByVal cmd As Hashtable, ByVal writer As StreamWriter)
        Dim json As String = "{""result"":""error""}"
        Dim success As String

        Try
            Dim args As ArrayList
            args = cmd("Arguments")
            success = backField(CStr(args(0)), CStr(args(1)), CInt(args(2)))
            json = success
        Catch e As Exception

        End Try
        writer.WriteLine(json)
        writer.Flush()
    End Sub

    Private Sub cancelAllBetsFunc(ByVal cmd As Hashtable, ByVal writer As StreamWriter)
        Dim json As String = "{""result"":""error""}"

        Try
            Dim args As ArrayList
            args = cmd("Arguments")
            ' cancelAllBets returns a bare status word such as OK, which is wrapped here as a JSON
            ' string.
            json = "{""result"":""" & cancelAllBets(CInt(args(0))) & """}"
        Catch e As Exception

        End Try
        writer.WriteLine(json)
        writer.Flush()
    End Sub

    ''' <summary>
    ''' Arguments are [bet ref, tab index, event id]. The Double returned by cancelBet is joined
    ''' into a string using the current culture, so 2.5 becomes {"result":"2.5"} only in locales
    ''' that use a dot as the decimal separator.
    ''' </summary>
    Private Sub cancelBetFunc(ByVal cmd As Hashtable, ByVal writer As StreamWriter)
        Dim json As String = "{""result"":""error""}"
        Dim remaining As String

        Try
            Dim args As ArrayList
            args = cmd("Arguments")
            remaining = cancelBet(CStr(args(0)), CInt(args(1)), CInt(args(2)))
            json = "{""result"":""" & remaining & """}"
        Catch e As Exception

        End Try
        writer.WriteLine(json)
        writer.Flush()
    End Sub

    ''' <summary>
    ''' Cancels one bet and returns the size cancelled. 0 covers both failure and nothing cancelled.
    ''' Val reads the leading number of ref, so "12345" gives 12345 and "" gives 0. An eventId of 0
    ''' means the tab's current market is used.
    ''' </summary>
    Public Function cancelBet(ref As String, tabIndex As Integer, eventId As Integer) As Double

        Try
            Dim res As CancelBetsResp
            Dim cancelBets(0) As CancelBets
            Dim selectedTabPage As betfairTabPage = Nothing
            selectedTabPage = MainForm.TabControl1.TabPages(tabIndex)
            cancelBets(0) = New CancelBets
            cancelBets(0).betId = Val(ref)

            Dim evId As Integer
            If eventId = 0 Then
                evId = CInt(selectedTabPage.currentMarketId)
            Else
                evId = eventId
            End If

            ' Only the first result is inspected because exactly one cancellation is sent. The
            ' call waits up to 30000 ms.
            res = bf.cancelBets(cancelBets, evId, False, 0, selectedTabPage.ausMarket, 30000)
            If res.errorCode = 0 Then
                If res.betResults(0).success Then
                    Return res.betResults(0).sizeCancelled
                Else
                    Return 0
                End If
            Else
                Return 0
            End If

        Catch e As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' TabPages throws on an out-of-range index instead of returning Nothing, so a bad index
    ''' reaches cancelAllBetsFunc as an exception and is answered with "error".
    ''' </summary>
    Public Function cancelAllBets(tabIndex As Integer) As String

        Dim selectedTabPage As betfairTabPage
        selectedTabPage = MainForm.TabControl1.TabPages(tabIndex)
        If Not IsNothing(selectedTabPage) Then
            selectedTabPage.cancelUnmatched(True, "", "", True)
            Return "OK"
        Else
            Return "INVALID MARKET"
        End If

    End Function

    Private Sub layFieldFunc(ByVal cmd As Hashtable, ByVal writer As StreamWriter)
        Dim json As String = "{""result"":""error""}"
        Dim success As String

        Try
            Dim args As ArrayList
            args = cmd("Arguments")
            ' Same argument order as backFieldFunc: [odds, stake, tab index]. The helper's JSON is
            ' passed through as it is.
            success = layField(CStr(args(0)), CStr(args(1)), CInt(args(2)))
            json = success
        Catch e As Exception

        End Try
        writer.WriteLine(json)
        writer.Flush()
    End Sub

    Private Sub openMarketFunc(ByVal cmd As Hashtable, ByVal writer As StreamWriter)
        Dim result As String = "{""result"":""error""}"

        Try
            Dim args As ArrayList
            args = cmd("Arguments")
            ' Arguments are [event id, tab index]. openMarket has no Try of its own, so its
            ' failures end up here and keep the "error" reply.
            result = openMarket(CInt(args(0)), CInt(args(1)))
        Catch e As Exception

        End Try

        writer.WriteLine(result)
        writer.Flush()

    End Sub

    Private Sub openFirstQuickPickMarketFunc(ByVal cmd As Hashtable, ByVal writer As StreamWriter)
        Dim result As String = "{""result"":""error""}"

        Try
            Dim args As ArrayList
            args = cmd("Arguments")
            ' The first, next, previous and last quick-pick handlers all take only a tab index and
            ' pass on the helper's ready-made JSON status.
            result = openFirstQuickPickMarket(CInt(args(0)))
        Catch e As Exception

        End Try
        writer.WriteLine(result)
        writer.Flush()
    End Sub

    Private Sub openNextQuickPickMarketFunc(ByVal cmd As Hashtable, ByVal writer As StreamWriter)
        Dim result As String = "{""result"":""error""}"

        Try
            Dim args As ArrayList
            args = cmd("Arguments")
            result = openNextQuickPickMarket(CInt(args(0)))
        Catch e As Exception

        End Try
        writer.WriteLine(result)
        writer.Flush()
    End Sub

    Private Sub openPreviousQuickPickMarketFunc(ByVal cmd As Hashtable, ByVal writer As StreamWriter)
        Dim result As String = "{""result"":""error""}"

        Try
            Dim args As ArrayList
            args = cmd("Arguments")
            result = openPreviousQuickPickMarket(CInt(args(0)))
        Catch e As Exception

        End Try
        writer.WriteLine(result)
        writer.Flush()
    End Sub

    Private Sub openLastQuickPickMarketFunc(ByVal cmd As Hashtable, ByVal writer As StreamWriter)
        Dim result As String = "{""result"":""error""}"

        Try
            Dim args As ArrayList
            args = cmd("Arguments")
            result = openLastQuickPickMarket(CInt(args(0)))
        Catch e As Exception

        End Try
        writer.WriteLine(result)
        writer.Flush()
    End Sub

    ''' <summary>
    ''' Argument positions are: 0 BetsData row indices, 1 bet types, 2 odds, 3 stakes, 4 ip, 5 tab
    ''' index, 6 wait flag, 7 tokens, 8 fill-kill delay, 9 optional keep-bet-type values. A JSON
    ''' null at 9 becomes Nothing. With the wait flag set, the reply is the PlaceBResult. Otherwise
    ''' it is just ok, and each bet's outcome arrives later as a betsPlaced event.
    ''' </summary>
    Private Sub placeBetsFunc(ByVal cmd As Hashtable, ByVal writer As StreamWriter)
        Dim data As String = ""

        Try
            Dim args As ArrayList
            args = cmd("Arguments")
            Dim bets = placeBets(arrayListToInteger(args(0)), arrayListToString(args(1)), arrayListToDouble(args(2)),
                arrayListToDouble(args(3)), CStr(args(4)), CInt(args(5)), CBool(args(6)), arrayListToString(args(7)), CDbl(args(8)), arrayListToInteger(args(9)))
            If args(6) = True Then
                data = objectToJson(bets)
            Else
                data = "{""result"":""ok""}"
            End If
        Catch e As Exception
            logDiagnostic(Nothing, e.ToString(), Nothing)
            ' Any failure in conversion or placement is logged in full, and the client gets only a
            ' generic error.
            data = "{""result"":""false"",""error"":""unknown""}"
        End Try

        writer.WriteLine(data)
        writer.Flush()
    End Sub

    Private Sub addMarketToQuickPickFunc(ByVal cmd As Hashtable, ByVal writer As StreamWriter)
        Dim result As Boolean
        Dim data As String = ""

        Try
            Dim args As ArrayList = cmd("Arguments")
            ' The whole helper runs on the UI thread because it changes the quick-pick control and
            ' re-sorts it. Boolean.ToString gives "True" or "False" inside quotes, unlike the
            ' lowercase literal that clearQuickPickFunc sends.
            result = CBool(MainForm.Invoke(Function() addMarketToQuickPick(CStr(args(0)), CInt(args(1)))))
            data = "{""result"":""" & result.ToString & """}"
        Catch e As Exception
            data = "{""result"":""" & result.ToString & """,""error"":""unknown""}"
        End Try
        writer.WriteLine(data)
        writer.Flush()

    End Sub

    Private Sub addTabPageFunc(ByVal cmd As Hashtable, ByVal writer As StreamWriter)
        Dim res As Integer
        Dim data As String = ""

        Try
            ' The reply is the tab count after the attempt, as a string. If Invoke throws, res is
            ' still 0 in the error reply.
            res = CInt(MainForm.Invoke(Function() addTabPage()))
            data = "{""result"":""" & res.ToString & """}"
        Catch e As Exception
            data = "{""result"":""" & res.ToString & """,""error"":""unknown""}"
        End Try
        writer.WriteLine(data)
        writer.Flush()

    End Sub

    Private Sub deleteTabPageFunc(ByVal cmd As Hashtable, ByVal writer As StreamWriter)
        Dim res As Integer
        Dim data As String = ""

        Try
            Dim args As ArrayList = cmd("Arguments")
            MainForm.Invoke(Sub()
                                ' res is assigned inside the lambda, but Invoke waits for the UI
                                ' thread to finish, so res holds the count before the reply is
                                ' built.
                                res = deleteTabPage(CInt(args(0)))
                            End Sub)
            data = "{""result"":""" & res.ToString & """}"
        Catch e As Exception
            data = "{""result"":""" & res.ToString & """,""error"":""unknown""}"
        End Try
        writer.WriteLine(data)
        writer.Flush()

    End Sub

    Private Sub getBetStatusFunc(ByVal cmd As Hashtable, ByVal writer As StreamWriter)
        Dim data As String

        Try
            Dim args As ArrayList
            args = cmd("Arguments")
            ' Arguments are [array of bet refs, background flag]. The ip parameter receives an
            ' empty string.
            data = getBetStatus("", arrayListToString(args(0)), CBool(args(1)))
        Catch e As Exception
            data = "{""error"":""unknown""}"
        End Try
        writer.WriteLine(data)
        writer.Flush()
    End Sub

    Private Sub getMarketDepthFunc(ByVal cmd As Hashtable, ByVal writer As StreamWriter)
        Dim data As String

        Try
            Dim args As ArrayList
            args = cmd("Arguments")
            ' Arguments are [tab index, wait flag].
            data = getMarketDepth("", CInt(args(0)), CBool(args(1)))
        Catch e As Exception
            data = "{""error"":""unknown""}"
        End Try
        writer.WriteLine(data)
        writer.Flush()
    End Sub
    Private Sub setEventsIdFunc(ByVal cmd As Hashtable, ByVal writer As StreamWriter)
        Dim res As String = ""
        Try
            ' Opens the outbound event channel. The listener thread gets the top-level "id" value
            ' rather than an Arguments entry. The reply is sent once the thread starts, before the
            ' pipe connects. Events queued earlier stay in msgQueue and are delivered after the
            ' connection is made.
            Dim newThread As New Thread(AddressOf outPipeListen)
            newThread.IsBackground = True
            newThread.Start(cmd("id"))

            res = "{""result"":""true""}"
        Catch e As Exception
            res = "{""result"":""false"",""error"":""unknown""}"
        End Try
        writer.WriteLine(res)
        writer.Flush()
    End Sub
    Private Sub getBalanceFunc(ByVal cmd As Hashtable, ByVal writer As StreamWriter)
        Dim res As New GetAccountFundsResp
        ' The response is pre-set to API_ERROR, so an exception still serializes a well-formed
        ' response carrying that code. Each call creates its own BetfairAPI and waits up to 5000
        ' ms.
        res.errorCode = GetAccountFundsErrorEnum.API_ERROR
        Try
            Dim bfComPort As New BetfairAPI(False)
            res = bfComPort.getAccountFunds(False, 5000, True, False, False)

        Catch e As Exception
        End Try

        writer.WriteLine(objectToJson(res))
        writer.Flush()
    End Sub

    Public Sub getBetFunc(ByVal cmd As Hashtable, ByVal writer As StreamWriter)
        Dim res As New GetBetResp
        res.errorCode = GetBetErrorEnum.API_ERROR
        Dim response As String

        Try
            Dim bfComPort As New BetfairAPI(True)
            Dim args As ArrayList = cmd("Arguments")
            ' Any failure of getBet is turned into a generic exception, which the outer Catch
            ' swallows. res then keeps its API_ERROR code, and that code is what the client
            ' receives.
            Try
                res = bfComPort.getBet(CLng(args(0)), False, True, 5000, True)
            Catch e As Exception
                'operation timed out
                Throw New Exception("Timed out")
            End Try

            If res.errorCode = 0 Then
                'I have seen errorCode = 0 on bets that are be rejected. This caused problems with placing simultaneous back/lay bets using ringFence.
                If (res.bet.bspLiability.HasValue AndAlso res.bet.bspLiability <> 0 AndAlso res.bet.requestedSize = 0) Then
                    ' For example, with bspLiability 10 and requestedSize 0, the client sees
                    ' requestedSize 10. Bets with a nonzero requestedSize are left as they are.
                    res.bet.requestedSize = res.bet.bspLiability.Value
                End If
            End If

        Catch e As Exception
        End Try

        response = objectToJson(res)
        writer.WriteLine(response)
        writer.Flush()

    End Sub

    Public Sub getBetsFunc(ByVal cmd As Hashtable, ByVal writer As StreamWriter)
        Dim data As String = "{""error"":""UNKNOWN_ERROR""}"
        Dim res As String
        Try
            Dim args As ArrayList = cmd("Arguments")
            ' The bets text for the given tab index is placed inside a JSON string without further
            ' encoding.
            res = MainForm.apiServer.bets(CInt(args(0)))
            data = "{""bets"":""" & res & """}"
        Catch e As Exception

        End Try
        writer.WriteLine(data)
        writer.Flush()
    End Sub

    ''' <summary>
    ''' Arguments are [selection id, tab index]. The market text holds records separated by "~",
    ''' each with fields separated by "|". The first record whose field 0 equals the selection id
    ''' and that has at least 4 fields supplies field 3 through getVal. For example
    ''' "12|x|5|30~34|y|7|9" with id "34" gives 9. When no record matches, the result is -1.
    ''' </summary>
    Public Sub getDaysSinceLastRunFunc(ByVal cmd As Hashtable, ByVal writer As StreamWriter)
        Dim data As String = "{""error"":""UNKNOWN_ERROR""}"
        Dim res As Integer
        Dim aData() As String
        Try
            Dim args As ArrayList = cmd("Arguments")
            Dim marketData As String = MainForm.apiServer(CInt(args(1)))

            Dim data1() As String = Split(marketData, "~")
            Dim j As Integer

            res = -1

            If data1.Length > 0 Then
                For j = 0 To data1.Length - 1
                    aData = Split(data1(j), "|")
                    If aData.Length >= 4 Then
                        If aData(0) = args(0) Then
                            res = CInt(getVal(aData(3)))
                            Exit For
                        End If
                    End If
                Next
            End If

            data = "{""result"":" & res & "}"
        Catch e As Exception

        End Try
        writer.WriteLine(data)
        writer.Flush()
    End Sub

    ''' <summary>
    ''' Uses the same record scan as getDaysSinceLastRunFunc but returns field 1 as a JSON string,
    ''' or "" when no record matches.
    ''' </summary>
    Public Sub getHorseFormFunc(ByVal cmd As Hashtable, ByVal writer As StreamWriter)
        Dim data As String = "{""error"":""UNKNOWN_ERROR""}"
        Dim res As String
        Dim aData() As String
        Try
            Dim args As ArrayList = cmd("Arguments")
            Dim marketData As String = MainForm.apiServer(CInt(args(1)))

            Dim data1() As String = Split(marketData, "~")
            Dim j As Integer

            res = ""

            If data1.Length > 0 Then
                For j = 0 To data1.Length - 1
                    aData = Split(data1(j), "|")
                    If aData.Length >= 4 Then
                        If aData(0) = args(0) Then
                            res = aData(1)
                            Exit For
                        End If
                    End If
                Next
            End If

            data = "{""result"":""" & res & """}"
        Catch e As Exception

        End Try
        writer.WriteLine(data)
        writer.Flush()
    End Sub

    ''' <summary>
    ''' Uses the same record scan but returns field 2 as a number, or -1 when no record matches.
    ''' </summary>
    Public Sub getSaddleClothFunc(ByVal cmd As Hashtable, ByVal writer As StreamWriter)
        Dim data As String = "{""error"":""UNKNOWN_ERROR""}"
        Dim res As Integer
        Dim aData() As String
        Try
            Dim args As ArrayList = cmd("Arguments")
            Dim marketData As String = MainForm.apiServer(CInt(args(1)))

            Dim data1() As String = Split(marketData, "~")
            Dim j As Integer

            res = -1

            If data1.Length > 0 Then
                For j = 0 To data1.Length - 1
                    aData = Split(data1(j), "|")
                    If aData.Length >= 4 Then
                        If aData(0) = args(0) Then
                            res = CInt(getVal(aData(2)))
                            Exit For
                        End If
                    End If
                Next
            End If

            data = "{""result"":" & res & "}"
        Catch e As Exception

        End Try
        writer.WriteLine(data)
        writer.Flush()
    End Sub

    ' ip is not used ----
    Public Function getMarketDepth(ip As String, tabIndex As Integer, waitForResult As Boolean) As String

        Dim makeApiCalls As Boolean = True
        Try
            Dim json As String
            Dim marketId As Integer
            Dim cookie As String = ""

            marketId = CInt(CType(MainForm.TabControl1.TabPages(tabIndex), betfairTabPage).currentMarketId)

            If waitForResult Then
                If My.Settings.streamPrices And makeApiCalls Then
                    json = "{""result"":""" & bfStream.getMarketDepthString(CStr(marketId)) & """}"
                    Return json
                Else
                    exchAPI.getPrices(marketId, False, True, False, Nothing, 30000, cookie, 3, False, False, DateTime.MinValue)
                    Return exchAPI.marketDepthString
                End If
            End If
        Catch e As Exception
            Return "{""result"":""unknown""}"
        End Try
        Return "{""result"":""ok""}"
    End Function

    ''' <summary>
    ''' Connects as a write-only client to a pipe on the local machine whose name ends with id.
    ''' Connect has no timeout and blocks until the client creates that pipe. Each queued message is
    ''' then written in FIFO order as one flushed line. A write failure disposes the pipe and ends
    ''' the thread, and later events pile up in msgQueue with no reader.
    ''' </summary>
    Private Sub outPipeListen(id As String)
        Try
            Dim listen As Boolean = True
            outPipeClient = New NamedPipeClientStream(".", String.Format("raldador_api_client_{0}", id), PipeDirection.Out, PipeOptions.None)
            Dim writeStream As New StreamWriter(outPipeClient)

            outPipeClient.Connect()
            While listen
                logDiagnostic(Nothing, String.Format("Waiting for response to send to raldador_api_client_{0}", id), Nothing)
                msgReady.WaitOne()
                SyncLock msqQueueSync
                    While msgQueue.Count > 0
                        ' If "shutdown" then actually finish.
                        If msgQueue(0) = "shutdown" Then
                            msgQueue.Clear()
                            listen = False
                            Exit While
                        End If
                        ' Send message
                        logDiagnostic(Nothing, String.Format("Sending response to raldador_api_client{0}:{1}", id, msgQueue(0)), Nothing)
                        writeStream.WriteLine(msgQueue(0))
                        msgQueue.RemoveAt(0)
                        writeStream.Flush()
                    End While
                    ' The Reset happens while the lock is still held, after the queue is empty. A
                    ' producer blocked on the lock therefore adds its item and calls Set only
                    ' after this Reset, so the item is not missed.
                    msgReady.Reset()
                End SyncLock
            End While
            outPipeClient.Dispose()
            logDiagnostic(Nothing, String.Format("raldador_api_client_{0} disconnected", id), Nothing)
        Catch e As Exception
            outPipeClient?.Dispose()
            logDiagnostic(Nothing, e.ToString, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Can be called from any thread. The lock guards the ArrayList, and the Set wakes
    ''' outPipeListen.
    ''' </summary>
    Private Sub sendEvent(ByVal json As String)
        SyncLock msqQueueSync
            msgQueue.Add(json)
        End SyncLock
        msgReady.Set()
    End Sub

    Private Sub betsUpdated(ByVal json As String, tabIndex As Integer)
        ' The JSON raised by APIRemoteLib.tabBetsUpdated is forwarded to the client exactly as
        ' received.
        sendEvent(json)
    End Sub

    ''' <summary>
    ''' Sends a marketSettled event listing the tab's settled bets. When fetching fails it retries
    ''' once a second, and after 300 failures, about five minutes, it sends the event with an empty
    ''' bets array. It runs on the thread that raised the event and blocks that thread while
    ''' retrying.
    ''' </summary>
    Private Sub marketSettled(tb As betfairTabPage)
        Dim res As String
        Dim errors As Integer
        Dim jsonBuild As New StringBuilder
        Dim betCount As Integer

        Try
            Do
                res = ""
                jsonBuild.Clear()
                Dim mubets As MUBet() = Nothing
                If tb.historicMarket = False Then
                    mubets = exchAPI.getCurrentBets(CStr(tb.currentMarketId), Nothing, Nothing, False, tb, 10000, res, False, True, False, True)
                Else
                    ' For historic markets the bets found are only used for their ids. Full
                    ' details come from getBets, and the array is rebuilt from those details. The
                    ' outcome is derived from the sign of the profit, so a profit of 0 counts as
                    ' WIN.
                    mubets = CType(exchAPI.getCurrentBets(CStr(tb.currentMarketId), Nothing, Nothing, False, tb, 10000, res,
                                                          True, False, True, False), MUBet())
                    If Not IsNothing(mubets) Then
                        res = "OK"
                        ' An empty result gives zero-length arrays here, so the event is sent with
                        ' no bets.
                        Dim betIds(mubets.Length - 1) As String
                        For i As Integer = 0 To mubets.Length - 1
                            betIds(i) = CStr(mubets(i).betId)
                        Next
                        Dim betDets() As GetBetResp = exchAPI.getBets(betIds, False, False, False, False)
                        ReDim mubets(betDets.Length - 1)

                        For i As Integer = 0 To betDets.Length - 1
                            mubets(i) = New MUBet
                            mubets(i).betId = betDets(i).bet.betId
                            mubets(i).selectionId = betDets(i).bet.selectionId
                            mubets(i).betType = betDets(i).bet.betType
                            mubets(i).handicap = betDets(i).bet.handicap
                            mubets(i).matchedDate = betDets(i).bet.matchedDate
                            mubets(i).placedDate = betDets(i).bet.placedDate
                            mubets(i).price = betDets(i).bet.avgPrice
                            mubets(i).size = betDets(i).bet.matchedSize
                            mubets(i).profit = betDets(i).bet.profitAndLoss
                            If mubets(i).profit < 0 Then
                                mubets(i).betOutcome = "LOSE"
                            Else
                                mubets(i).betOutcome = "WIN"
                            End If
                            mubets(i).customerRef = betDets(i).bet.customerStrategyRef
                        Next

                    Else
                        res = "NO_RESULTS"
                    End If
                End If

                ' Field values are joined without escaping. The numbers below use InvariantCulture
                ' so that sizes, prices and profits stay valid JSON numbers in any locale.
                jsonBuild.Append("{""eventName"":""marketSettled"",""tabIndex"":" & tb.thisTabIndex & _
                        ",""marketId"":""" & tb.currentMarketId & _
                        """,""port"":""" & My.Settings.comPort & _
                        """,""marketName"":""" & tb.currentMarket & _
                        """,""bets"":[")

                If Not IsNothing(mubets) And res = "OK" Then

                    For Each mubet As MUBet In mubets
                        jsonBuild.Append("{""id"":""" & mubet.betId.ToString & """,")
                        jsonBuild.Append("""token"":""" & mubet.customerRef & """,")
                        jsonBuild.Append("""placedDate"":""" & mubet.placedDate & """,")
                        jsonBuild.Append("""matchedDate"":""" & mubet.matchedDate & """,")
                        jsonBuild.Append("""type"":""" & mubet.betType.ToString & """,")
                        jsonBuild.Append("""size"":" & mubet.size.ToString(System.Globalization.CultureInfo.InvariantCulture) & ",")
                        jsonBuild.Append("""price"":" & mubet.price.ToString(System.Globalization.CultureInfo.InvariantCulture) & ",")
                        jsonBuild.Append("""profit"":" & mubet.profit.ToString(System.Globalization.CultureInfo.InvariantCulture) & ",")
                        jsonBuild.Append("""betOutcome"":""" & mubet.betOutcome & """,")
                        jsonBuild.Append("""selecId"":""" & mubet.selectionId.ToString & """,")
                        jsonBuild.Append("""handicap"":""" & mubet.handicap.ToString & """}")

                        ' Puts a comma between bets but not after the last one. betCount is not
                        ' reset between retries, which works only because bets are appended on the
                        ' single pass that also ends the loop.
                        betCount += 1
                        If betCount < mubets.Length Then
                            jsonBuild.Append(",")

                        End If
                    Next
                End If

                jsonBuild.Append("]}")

                ' OK and NO_RESULTS both end the loop. Any other code counts as an error and
                ' causes a one second pause before the next attempt.
                If res <> "OK" And res <> "NO_RESULTS" Then
                    errors += 1
                    If errors >= 300 Then Exit Do
                    logDiagnostic(Nothing, String.Format("Cannot get settled bets for API callback. Tab index:{0}. Trying again in 1 second.", tb.thisTabIndex), Nothing)
                    Thread.Sleep(1000)
                End If
            Loop While Not (res = "OK" Or res = "NO_RESULTS")

            sendEvent(jsonBuild.ToString)
        Catch e As Exception
            logDiagnostic(Nothing, e.ToString, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The Hashtable values are the cancelled bets. Their order in the array follows Hashtable
    ''' enumeration, not the order of cancellation. An empty table gives an empty array, and on any
    ''' exception no event is sent.
    ''' </summary>
    Private Sub betsCancelled(cancelledBets As Hashtable, tabIndex As Integer)
        Dim json As String = ""
        Try
            Dim betsMade As New CancelledBetsStruc
            betsMade.eventName = "betsCancelled"
            betsMade.tabIndex = tabIndex

            ReDim betsMade.bets(cancelledBets.Count - 1)
            cancelledBets.Values.CopyTo(betsMade.bets, 0)

            json = objectToJson(betsMade)
            sendEvent(json)

        Catch e As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the tree node by market id, adds it to the tab's quick-pick list and re-sorts the
    ''' list. A bad tab index, a non-numeric id or a missing node all end up as False.
    ''' </summary>
    Public Function addMarketToQuickPick(marketId As String, tabIndex As Integer) As Boolean

        Try
            Dim tab As betfairTabPage = MainForm.TabControl1.TabPages(tabIndex)
            Dim nde As eventTreeNode = MainForm.selectMarketTreeFrm.selectMarketTree.getNodeByMarketId(CInt(marketId), True)
            tab.quickPickList.addMarket(nde)
            tab.sortQuickPickList()
            Return True
        Catch e As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A tab is added only while the market tree is enabled, but the count is returned either way.
    ''' With 3 tabs and the tree disabled the answer is 3, and an unchanged count tells the client
    ''' that nothing was added.
    ''' </summary>
    Private Function addTabPage() As Integer

        Try
            If MainForm.selectMarketTreeFrm.selectMarketTree.Enabled Then
                MainForm.newTabPage(True)
            End If
            Return MainForm.TabControl1.TabCount
        Catch e As Exception
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' CDec reads odds and stake with the current culture. The result is ok, invalid_market, or
    ''' error when a conversion or the bet call throws.
    ''' </summary>
    Public Function backField(odds As String, stake As String, tabIndex As Integer) As String
        Dim result As String = "{""result"":""ok""}"

        Try
            Dim selectedTabPage As betfairTabPage = Nothing
            selectedTabPage = MainForm.TabControl1.TabPages(tabIndex)
            If Not IsNothing(selectedTabPage) Then
                selectedTabPage.backField(False, False, CDec(odds), CDec(stake), True)
            Else
                result = "{""result"":""invalid_market""}"
            End If
        Catch e As Exception
            result = "{""result"":""error""}"
        End Try
        Return result
    End Function

    Public Function layField(odds As String, stake As String, tabIndex As Integer) As String
        Dim result As String = "{""result"":""ok""}"

        Try
            Dim selectedTabPage As betfairTabPage = Nothing
            selectedTabPage = MainForm.TabControl1.TabPages(tabIndex)
            If Not IsNothing(selectedTabPage) Then
                selectedTabPage.layField(odds, stake, False, 3, 0, -2D, False)
            Else
                result = "{""result"":""invalid_market""}"
            End If
        Catch e As Exception
            result = "{""result"":""error""}"
        End Try
        Return result
    End Function

    'Returns the number of tabs, or -1 on error.
    Public Function deleteTabPage(tabIndex As Integer) As Integer

        Try
            If MainForm.TabControl1.TabCount > 1 Then
                Dim tab As betfairTabPage = MainForm.TabControl1.TabPages(tabIndex)
                If MainForm.TabControl1.SelectedIndex = 0 Then
                    MainForm.TabControl1.SelectedIndex = 1
                Else
                    MainForm.TabControl1.SelectedIndex -= 1
                End If
                tab.closeMarket()
            End If

            Return MainForm.TabControl1.TabCount
        Catch e As Exception
            Return -1
        End Try
    End Function

    ' ip is not used ----
    Public Function getBetStatus(ip As String, ref As String(), inBackground As Boolean) As String
        Dim bets As GetBetResp()
        Dim betCount As Integer

        Dim newBetData As New StringBuilder

        Try

            ' In background mode the lookup runs on its own thread and this call returns ok at
            ' once. The data then arrives as a getBetStatusComplete event.
            If inBackground Then
                Dim newThread As New Thread(AddressOf getBetStatusThread)
                newThread.IsBackground = True
                newThread.Start(ref)
                Return "{""result"":""ok""}"
            End If

            Try
                bets = exchAPI.getBets(ref, False, False, True, False)
            Catch e As Exception
                'operation timed out
                Throw New Exception("Timed out")
            End Try

            ' Each bet becomes a record of "|"-separated fields, in this order: bet id, avg price,
            ' status, type, category, local matched time, matched size, price, remaining,
            ' requested, selection id, selection name, profit and loss, market id, error code.
            ' Records are joined by "~". Numbers and dates are formatted with the current culture.
            newBetData.Append("{""bets"":""")
            For Each bet In bets
                betCount += 1

                If bet.errorCode = 0 Then
                    'I believe I have seen errorCode=0 on bets that are be rejected.
                    If (bet.bet.bspLiability.HasValue AndAlso bet.bet.bspLiability <> 0 AndAlso bet.bet.requestedSize = 0) Then
                        bet.bet.requestedSize = bet.bet.bspLiability.Value
                    End If
                    newBetData.Append(bet.bet.betId.ToString & "|" & bet.bet.avgPrice & "|" & bet.bet.betStatus.ToString & "|" &
                                      bet.bet.betType.ToString & "|" & bet.bet.betCategoryType.ToString & "|" & bet.bet.matchedDate.ToLocalTime & "|" & bet.bet.matchedSize & "|" &
                                      bet.bet.price & "|" & bet.bet.remainingSize & "|" & bet.bet.requestedSize & "|" & bet.bet.selectionId & "|" & bet.bet.selectionName & "|" &
                                      bet.bet.profitAndLoss & "|" & bet.bet.marketId.ToString &
                                      "|" & bet.errorCode.ToString)
                Else
                    ' For a bet that returned an error, the record has empty leading fields and
                    ' ends with the error code, so clients can read the code from the last field.
                    newBetData.Append("||||||||||||" & bet.errorCode.ToString)
                End If
                If betCount < bets.Length Then
                    newBetData.Append("~")
                End If

            Next
            newBetData.Append("""}")

        Catch e As Exception
            Return "{""error"":""unknown""}"
        End Try
        Return newBetData.ToString
    End Function

    ''' <summary>
    ''' Builds the same record format as the synchronous path of getBetStatus and queues it as a
    ''' getBetStatusComplete event. A failure is only logged, so no completion event is sent in that
    ''' case.
    ''' </summary>
    Private Sub getBetStatusThread(ref As String())
        Try
            Dim betCount As Integer
            Dim bets() As GetBetResp
            Dim response As String = ""

            Try
                bets = exchAPI.getBets(ref, False, False, True, False)
            Catch e As Exception
                'operation timed out
                Throw New Exception("Timed out")
            End Try

            For Each bet In bets
                betCount += 1

                If bet.errorCode = 0 Then
                    'I believe I have seen errorCode=0 on bets that are be rejected.
                    If (bet.bet.bspLiability.HasValue AndAlso bet.bet.bspLiability <> 0 AndAlso bet.bet.requestedSize = 0) Then
                        bet.bet.requestedSize = bet.bet.bspLiability.Value
                    End If
                    response = response & bet.bet.betId.ToString & "|" & bet.bet.avgPrice & "|" & bet.bet.betStatus.ToString & "|" &
                        bet.bet.betType.ToString & "|" & bet.bet.betCategoryType.ToString & "|" & bet.bet.matchedDate.ToLocalTime & "|" & bet.bet.matchedSize & "|" &
                        bet.bet.price & "|" & bet.bet.remainingSize & "|" & bet.bet.requestedSize & "|" & bet.bet.selectionId & "|" & bet.bet.selectionName & "|" &
                        bet.bet.profitAndLoss & "|" & bet.bet.marketId.ToString & "|" & bet.errorCode.ToString

                Else
                    response = response & "||||||||||||" & bet.errorCode.ToString
                End If
                If betCount < bets.Length Then
                    response = response & "~"
                End If
            Next
            response = "{""eventName"":""getBetStatusComplete"",""data"":""" & response & """}"
            SyncLock msqQueueSync
                msgQueue.Add(response)
            End SyncLock
            msgReady.Set()
        Catch e As Exception
            logDiagnostic(Nothing, e.ToString, Nothing)
        End Try

    End Sub

    'Opens the market and returns the result of goMarket as JSON.
    Public Function openMarket(eventId As Integer, tabIndex As Integer) As String
        Dim resultFromGo, data As String
        resultFromGo = ""

        Dim nde As New BetfairEvent
        nde.eventId = CStr(eventId)
        nde.exchangeId = 0

        MainForm.Invoke(Sub()
                            resultFromGo = goMarket(New eventTreeNode(nde, ""), True, True, tabIndex)
                        End Sub)
        data = "{""result"":""" & resultFromGo & """}"
        Return data
    End Function

    ''' <summary>
    ''' Selecting index 0 happens on the UI thread. The result is OK, NO_MARKETS for an empty list,
    ''' or UNKNOWN_ERROR when the index is out of range, because TabPages throws before the
    ''' INVALID_TAB_INDEX branch is reached.
    ''' </summary>
    Public Function openFirstQuickPickMarket(tabIndex As Integer) As String
        Try
            Dim tab As betfairTabPage = Nothing
            tab = MainForm.TabControl1.TabPages(tabIndex)
            If Not IsNothing(tab) Then
                If tab.quickPickList.Items.Count > 0 Then
                    MainForm.Invoke(Sub()
                                        tab.quickPickList.selecIndex = 0
                                    End Sub)
                Else
                    Return "{""result"":""NO_MARKETS""}"
                End If
                Return "{""result"":""OK""}"

            Else
                Return "{""result"":""INVALID_TAB_INDEX""}"
            End If
        Catch e As Exception
            Return "{""result"":""UNKNOWN_ERROR""}"
        End Try

    End Function

    ''' <summary>
    ''' selecIndex -1 means nothing is selected, so the first market is chosen. Otherwise the
    ''' selection moves forward unless it is already at the end. With 3 items, index 1 moves to 2,
    ''' and index 2 returns LAST_MARKET.
    ''' </summary>
    Public Function openNextQuickPickMarket(tabIndex As Integer) As String

        Try
            Dim tab As betfairTabPage = Nothing
            tab = MainForm.TabControl1.TabPages(tabIndex)
            If Not IsNothing(tab) Then
                If tab.quickPickList.selecIndex = -1 Then
                    If tab.quickPickList.Items.Count > 0 Then
                        MainForm.Invoke(Sub()
                                            tab.quickPickList.selecIndex = 0
                                        End Sub)
                    Else
                        Return "{""result"":""NO_MARKETS""}"
                    End If
                Else
                    If tab.quickPickList.selecIndex < tab.quickPickList.Items.Count - 1 Then
                        MainForm.Invoke(Sub()
                                            tab.quickPickList.selecIndex = tab.quickPickList.selecIndex + 1
                                        End Sub)
                    Else
                        Return "{""result"":""LAST_MARKET""}"
                    End If
                End If
                Return "{""result"":""OK""}"

            Else
                Return "{""result"":""INVALID_TAB_INDEX""}"
            End If
        Catch e As Exception
            Return "{""result"":""UNKNOWN_ERROR""}"
        End Try


    End Function

    ''' <summary>
    ''' This mirrors openNextQuickPickMarket. Nothing selected jumps to the last item, index 0
    ''' returns FIRST_MARKET, and any other index moves back by one.
    ''' </summary>
    Public Function openPreviousQuickPickMarket(tabIndex As Integer) As String

        Try
            Dim tab As betfairTabPage = Nothing
            tab = MainForm.TabControl1.TabPages(tabIndex)
            If Not IsNothing(tab) Then
                If tab.quickPickList.selecIndex = -1 Then
                    If tab.quickPickList.Items.Count > 0 Then
                        MainForm.Invoke(Sub()
                                            tab.quickPickList.selecIndex = tab.quickPickList.Items.Count - 1
                                        End Sub)
                    Else
                        Return "{""result"":""NO_MARKETS""}"
                    End If
                Else
                    If tab.quickPickList.selecIndex > 0 Then
                        MainForm.Invoke(Sub()
                                            tab.quickPickList.selecIndex = tab.quickPickList.selecIndex - 1
                                        End Sub)
                    Else
                        Return "{""result"":""FIRST_MARKET""}"
                    End If
                End If
                Return "{""result"":""OK""}"

            Else
                Return "{""result"":""INVALID_TAB_INDEX""}"
            End If
        Catch e As Exception
            Return "{""result"":""UNKNOWN_ERROR""}"
        End Try


    End Function

    ''' <summary>
    ''' Selects the final item when the list is non-empty. The result codes are the same as those of
    ''' openFirstQuickPickMarket.
    ''' </summary>
    Public Function openLastQuickPickMarket(tabIndex As Integer) As String
        Try
            Dim tab As betfairTabPage = Nothing
            tab = MainForm.TabControl1.TabPages(tabIndex)
            If Not IsNothing(tab) Then
                If tab.quickPickList.Items.Count > 0 Then
                    MainForm.Invoke(Sub()
                                        tab.quickPickList.selecIndex = tab.quickPickList.Items.Count - 1
                                    End Sub)
                Else
                    Return "{""result"":""NO_MARKETS""}"
                End If
                Return "{""result"":""OK""}"

            Else
                Return "{""result"":""INVALID_TAB_INDEX""}"
            End If
        Catch e As Exception
            Return "{""result"":""UNKNOWN_ERROR""}"
        End Try


    End Function

    ''' <summary>
    ''' The node is looked up again in the market tree, using the event id as the market id. INVALID
    ''' MARKET is returned when it is not found. The tab's result is then normalized: "" becomes OK,
    ''' and any text containing the node-not-found message becomes INVALID MARKET. Other texts pass
    ''' through unchanged.
    ''' </summary>
    Public Function goMarket(nde As eventTreeNode, clearCoupon As Boolean, autoSelected As Boolean, tabIndex As Integer) As String
        Dim tb As betfairTabPage

        tb = MainForm.TabControl1.TabPages(tabIndex)
        Dim res As String
        If Not IsNothing(tb) Then
            Dim nde2 As eventTreeNode = MainForm.selectMarketTreeFrm.selectMarketTree.getNodeByMarketId(CInt(nde.bfEvent.eventId), True)
            If Not IsNothing(nde2) Then
                nde = nde2
            Else
                Return "INVALID MARKET"
            End If

            res = tb.goMarket(nde, clearCoupon, autoSelected, False, Nothing)
            If res = "" Then res = "OK"

            If InStr(res, "COM goMarket node not found") Then
                Return "INVALID MARKET"
            Else
                Return res
            End If

        Else
            Return "INVALID MARKET"
        End If
    End Function


    Public Function placeBets(ByVal selecId() As Integer, ByVal betType() As String, ByVal odds() As Double,
        ByVal stake() As Double, ByVal ip As String, ByVal tabIndex As Integer, waitForResult As Boolean, token As String(), fillKillDelay As Double, keepBetType() As Integer) As PlaceBResult

        Dim betsPlaced() As String
        Dim i As Integer
        Dim selectionIds(), subMarkets(), betTypeArr(), oddsArr(), stakeArr() As String
        Dim args(14) As Object
        Dim selectedTabPage As betfairTabPage
        Dim keepBetTypeArr() As Byte

        ' When the index is past the last tab, no bets are placed and the array returned has one
        ' Nothing entry per requested selection. For example, with 2 tabs, tabIndex 2 returns
        ' early.
        If MainForm.TabControl1.TabCount < tabIndex + 1 Then
            Dim emptyBets(selecId.Length - 1) As String
            Return New PlaceBResult() With {.bets = emptyBets}
        End If

        selectedTabPage = MainForm.TabControl1.TabPages(tabIndex)
        ' The arrays are one longer than the input and filled from position 1, leaving slot 0
        ' empty, because backLaySelection and multiBet read 1-based arrays. For example, selecId
        ' {4,7} gives arrays of length 3 whose slots 1 and 2 come from BetsData rows 4 and 7.
        ReDim selectionIds(selecId.Length), subMarkets(selecId.Length), betTypeArr(selecId.Length),
            oddsArr(selecId.Length), stakeArr(selecId.Length)
        ReDim keepBetTypeArr(selecId.Length)

        For i = 1 To selecId.Length
            ' Entries of selecId are row indices into the tab's BetsData, not exchange selection
            ' ids. The real SelectionId and SubMarket are read from those rows.
            selectionIds(i) = selectedTabPage.BetsData.Rows(selecId(i - 1)).Item("SelectionId").ToString
            subMarkets(i) = selectedTabPage.BetsData.Rows(selecId(i - 1)).Item("SubMarket").ToString
            betTypeArr(i) = betType(i - 1)
            ' Odds and stakes are formatted to two decimals, so 2.5 becomes "2.50" in a
            ' dot-decimal locale.
            oddsArr(i) = Format(odds(i - 1), "0.00")
            stakeArr(i) = Format(stake(i - 1), "0.00")
            If Not IsNothing(keepBetType) Then
                keepBetTypeArr(i) = CByte(keepBetType(i - 1))
            End If
        Next

        ' The packed values map onto backLaySelection's parameters in order. The description is
        ' fixed as "COM server", with closeTrade False, silent True, tickTrade False and
        ' ignoreMaxLiability True.
        args(0) = "COM server"
        args(1) = selectionIds
        args(2) = subMarkets
        args(3) = betTypeArr
        args(4) = oddsArr
        args(5) = stakeArr
        args(6) = CDec(fillKillDelay)

        args(7) = False
        args(8) = True
        args(9) = False
        args(10) = True
        args(11) = tabIndex
        args(12) = waitForResult
        args(13) = token

        If Not IsNothing(keepBetType) Then
            args(14) = keepBetTypeArr
        Else
            args(14) = Nothing
        End If

        betsPlaced = backLaySelection(CStr(args(0)), CType(args(1), String()), CType(args(2), String()), CType(args(3), String()),
                CType(args(4), String()), CType(args(5), String()), CType(args(6), Decimal), CBool(args(7)), CBool(args(8)),
                CBool(args(9)), CBool(args(10)), CInt(args(11)), CBool(args(12)), CType(args(13), String()), CType(args(14), Byte()))

        ' backLaySelection returns one more slot than there are bets. A trailing slot that is
        ' Nothing counts as "" in this comparison and is removed. For example, 2 bets give 3
        ' slots, and the last is dropped when unset. A result with a single slot becomes Nothing.
        If betsPlaced.Length > 1 Then
            If betsPlaced(betsPlaced.Length - 1) = "" Then
                ReDim Preserve betsPlaced(betsPlaced.Length - 2)
            End If
        Else
            betsPlaced = Nothing
        End If

        Return New PlaceBResult With {.bets = betsPlaced}

    End Function


    ''' <summary>
    ''' Receives the 1-based arrays built by placeBets. The returned array has id.Length slots,
    ''' filled from slot 0 with one entry per result only when the caller waited.
    ''' </summary>
    Private Function backLaySelection(ByVal desc As String, ByVal id() As String, ByVal subMarket() As String,
            ByVal bidType() As String, ByVal odds() As String, ByVal Stake() As String, ByVal fillKillDelay As Decimal,
            ByVal closeTrade As Boolean, ByVal silent As Boolean, ByVal tickTrade As Boolean, ByVal ignoreMaxLiability As Boolean, tabIndex As Integer, waitForResult As Boolean, token As String(), keepBetType() As Byte) _
            As String()

        Dim selectedTabPage As betfairTabPage = Nothing
        Dim waitForResult2 As Boolean
        Dim i As Integer
        Dim res(id.Length - 1) As String

        ' The flag is inverted. waitForResult2 True selects the asynchronous multiBet with a
        ' callback, and in that mode res stays unfilled.
        If waitForResult = False Then
            waitForResult2 = True
        Else
            waitForResult2 = False
        End If

        ' desc2 has one slot per bet starting at 0, while the market ids, offered odds, fill-kill
        ' delays and save flags follow the 1-based layout of the other arrays.
        Dim desc2(id.Length - 2) As String
        Dim currentMarketId2(id.Length - 1) As String
        Dim oddsOffered2(id.Length - 1) As String
        Dim fillKillDelay2() As Decimal = New Decimal(id.Length - 1) {}
        Dim save(id.Length - 1) As Boolean


        selectedTabPage = MainForm.TabControl1.TabPages(tabIndex)

        For i = 1 To id.Length - 1
            desc2(i - 1) = desc
            currentMarketId2(i) = selectedTabPage.currentMarketId
            oddsOffered2(i) = ""
            fillKillDelay2(i) = fillKillDelay
            save(i) = True
        Next

        If Not IsNothing(selectedTabPage) Then
            If waitForResult2 Then
                selectedTabPage.multiBet(desc2, currentMarketId2, subMarket, id, oddsOffered2,
                                    bidType, odds, Stake, Nothing, keepBetType, Nothing, Nothing, Nothing, fillKillDelay2, Nothing, save, "", False, Nothing, token, True, False, AddressOf multiBackLaySelectionCallBack,
                                    True, False, False, False, False, False, False, False)
            Else
                Dim newResults As MultiBetResults
                newResults = selectedTabPage.multiBet(desc2, currentMarketId2, subMarket, id, oddsOffered2,
                                    bidType, odds, Stake, Nothing, keepBetType, Nothing, Nothing, Nothing, fillKillDelay2, Nothing, save, "", False, Nothing, token, False, False, Nothing,
                                    True, False, False, False, False, False, False, False)

                If Not IsNothing(newResults) Then
                    ' When a bet has an update result, the new bet id is reported, or its result
                    ' code when that id is 0. Otherwise the bet id is reported, or the result code
                    ' when there is no id.
                    For i = 0 To newResults.bets.Length - 1
                        If IsNothing(newResults.updateBets(i)) Then
                            If newResults.bets(i).betId <> Nothing Then
                                res(i) = newResults.bets(i).betId.ToString
                            Else
                                res(i) = newResults.bets(i).resultCode.ToString
                            End If
                        Else
                            If newResults.updateBets(i).newBetId <> 0 Then
                                res(i) = newResults.updateBets(i).newBetId.ToString
                            Else
                                res(i) = newResults.updateBets(i).resultCode.ToString
                            End If
                        End If
                    Next
                End If
            End If
        Else
            ' Every slot reports INVALID MARKET when no tab page was found.
            For i = 0 To res.Length - 1
                res(i) = "INVALID MARKET"
            Next
        End If
        Return res

    End Function

    ''' <summary>
    ''' Called when an asynchronous multiBet completes, and turns each bet into a betsPlaced event.
    ''' Every event is queued from its own background thread, so the order in which events are
    ''' queued is not fixed by this loop. results.key supplies the client's token for each bet.
    ''' </summary>
    Private Sub multiBackLaySelectionCallBack(results As MultiBetResults)

        Dim callBackIndex As Integer

        Try
            Try
                Dim i As Integer
                For i = 0 To results.bets.Length - 1

                    If IsNothing(results.updateBets(i)) Then
                        'Most common route
                        Dim betPlacedRes As betCallBackStruc = Nothing
                        If Not IsNothing(results.bets(i)) Then
                            logDiagnostic(Nothing, String.Format("RemoteLib invoking betPlaceCallBack, Bet ref:{0}, tab index:{1}", results.bets(i).betId, results.tabIndex), Nothing)
                            betPlacedRes = New betCallBackStruc With
                                        {.callBackIndex = callBackIndex, .betId = results.bets(i).betId, .selecId = results.selecId(i),
                                        .avgPriceMatched = results.bets(i).averagePriceMatched, .sizeMatched = results.bets(i).sizeMatched,
                                        .resultCode = results.bets(i).resultCode.ToString, .token = results.key(i), .tabIndex = results.tabIndex}
                        Else
                            ' When a bet has no result entry, its event carries the overall
                            ' errorCode with zero id, price and size.
                            logDiagnostic(Nothing, String.Format("RemoteLib invoking betPlaceCallBack, Bet ref:0, tab index:{0}", results.tabIndex), Nothing)
                            betPlacedRes = New betCallBackStruc With
                                        {.callBackIndex = callBackIndex, .betId = 0, .selecId = results.selecId(i),
                                        .avgPriceMatched = 0, .sizeMatched = 0,
                                        .resultCode = results.errorCode.ToString, .token = results.key(i), .tabIndex = results.tabIndex}
                        End If

                        Dim newThread As New Thread(AddressOf betPlacedCallBackThread)
                        newThread.IsBackground = True
                        newThread.Start(betPlacedRes)

                    Else
                        Dim bet As GetBetResp
                        Dim selectedTabPage As betfairTabPage = MainForm.TabControl1.TabPages(results.tabIndex)

                        Try
                            ' Updated bets are looked up again by their new id to get the average
                            ' price and the matched size. The wait is up to 30000 ms per bet and
                            ' runs on the callback thread. On failure the event goes out with
                            ' zeros.
                            bet = bf.getBet(results.updateBets(i).newBetId.Value, selectedTabPage.ausMarket, False, 30000, True)

                        Catch e As Exception
                            'error performing callback here. Could happen when account has not been funded but still has a balance of around $1 left.
                            bet = Nothing
                        End Try
                        If Not IsNothing(bet) Then
                            Dim betPlacedRes As betCallBackStruc = New betCallBackStruc With
                            {.callBackIndex = callBackIndex, .betId = results.updateBets(i).newBetId.Value,
                            .selecId = results.selecId(i),
                            .avgPriceMatched = bet.bet.avgPrice,
                            .sizeMatched = bet.bet.matchedSize,
                            .resultCode = results.updateBets(i).resultCode.ToString, .token = results.key(i),
                            .tabIndex = results.tabIndex}
                            Dim newThread As New Thread(AddressOf betPlacedCallBackThread)
                            newThread.IsBackground = True
                            newThread.Start(betPlacedRes)
                        Else
                            Dim betPlacedRes As betCallBackStruc = New betCallBackStruc With
                            {.callBackIndex = callBackIndex, .betId = results.updateBets(i).newBetId.Value,
                            .selecId = results.selecId(i),
                            .avgPriceMatched = 0, .sizeMatched = 0,
                            .resultCode = results.updateBets(i).resultCode.ToString, .token = results.key(i),
                            .tabIndex = results.tabIndex}
                            Dim newThread As New Thread(AddressOf betPlacedCallBackThread)
                            newThread.IsBackground = True
                            newThread.Start(betPlacedRes)
                        End If
                    End If

                Next
            Catch e As Exception
                logDiagnostic(Nothing, e.ToString, Nothing)
            End Try
        Catch e As Exception
            logDiagnostic(Nothing, e.ToString, Nothing)
        End Try


    End Sub

    ''' <summary>
    ''' Serializes the result and queues it in the same way as sendEvent. Any failure is swallowed,
    ''' so that bet's event is simply not sent.
    ''' </summary>
    Private Sub betPlacedCallBackThread(res As betCallBackStruc)
        Try
            Dim json As String
            json = objectToJson(res)
            SyncLock msqQueueSync
                msgQueue.Add(json)
            End SyncLock
            msgReady.Set()
        Catch e As Exception

        End Try

    End Sub

    ''' <summary>
    ''' These helpers convert JSON-decoded ArrayLists into typed arrays. A JSON null passes through
    ''' as Nothing, which lets optional arguments such as keepBetType be omitted. CInt rounds half
    ''' to even, so 2.5 becomes 2 and 3.5 becomes 4.
    ''' </summary>
    Private Function arrayListToInteger(l As ArrayList) As Integer()
        If IsNothing(l) Then
            Return Nothing
        Else
            Return l.ToArray.Select(Function(x) CInt(x)).ToArray
        End If
    End Function

    Private Function arrayListToByte(l As ArrayList) As Byte()
        If IsNothing(l) Then
            Return Nothing
        Else
            Return l.ToArray.Select(Function(x) CByte(x)).ToArray
        End If
    End Function

    Private Function arrayListToDouble(l As ArrayList) As Double()
        If IsNothing(l) Then
            Return Nothing
        Else
            Return l.ToArray.Select(Function(x) CDbl(x)).ToArray
        End If
    End Function

    Private Function arrayListToString(l As ArrayList) As String()
        If IsNothing(l) Then
            Return Nothing
        Else
            Return l.ToArray.Select(Function(x) CStr(x)).ToArray
        End If
    End Function

End Class
