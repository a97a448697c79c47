' Exposes a COM-visible client that forwards API calls to a local server process over named pipes
' and turns messages pushed back by that server into COM events. Each public method builds a JSON
' request and calls sendRequest, which queues it and wakes the background sender thread; that
' thread writes the request to the outbound pipe, reads one reply line into serverResponse and
' signals the waiting caller. A second background thread owns an inbound pipe named after the
' events id, decodes each line it reads and dispatches it by eventName to a raise method that
' parses the payload into bet or traded-volume arrays. The queue, the four wait handles and the
' fields serverResponse and answeredRequest are what tie these threads together, and a "shutdown"
' entry in the queue ends the sender.
Imports System.IO
Imports System.IO.Pipes
Imports System.Globalization
Imports System.Reflection
Imports System.Runtime.InteropServices

''' <summary>
''' Declares baEventsAPI as the COM source interface, so the Public Events below are the ones COM
''' clients can sink; their names and signatures have to line up with that interface.
''' </summary>
<ComSourceInterfaces(GetType(baEventsAPI))>
Public Class BetfairAPI

    ''' <summary>
    ''' Shared across every instance in the app domain and created only once by createLogFiles;
    ''' logDiagnostic writes through Trace, so nothing reaches a file until this listener has been
    ''' added.
    ''' </summary>
    Public Shared objTraceListener As Logging.FileLogTraceListener

    ''' <summary>
    ''' Port suffix read from ServerPort.config, or "8000" when the file is missing or unreadable;
    ''' outPipeListen puts it into the outbound pipe name, so it must be set before init runs.
    ''' </summary>
    Private serverPort As String

    ''' <summary>
    ''' Set whenever a request or the "shutdown" marker is queued; the sender thread blocks on it
    ''' and resets it before draining the queue.
    ''' </summary>
    Private msgReady As New Threading.ManualResetEvent(False)
    ''' <summary>
    ''' Set by the sender after each reply has been stored in serverResponse, and also in its
    ''' failure path so that a waiting sendRequest is released.
    ''' </summary>
    Private respReady As New Threading.ManualResetEvent(False)

    ''' <summary>
    ''' FIFO shared between callers and the sender thread: index 0 is the next item to write, and
    ''' the "shutdown" marker clears whatever is left.
    ''' </summary>
    Private msgQueue As New ArrayList

    ''' <summary>
    ''' Raised with a running count by the timer that startTestEvent starts.
    ''' </summary>
    Public Event testEvent(ByVal i As Integer)

    ''' <summary>
    ''' Appended to most requests so the server applies them to this tab; raiseBetsUpdatedEvent only
    ''' logs it next to the tab index carried in the incoming message.
    ''' </summary>
    Public tabIndex As Integer

    ''' <summary>
    ''' Raised for each "betsPlaced" message, with every argument taken straight from the decoded
    ''' JSON.
    ''' </summary>
    Public Event betPlaced(ByVal ref As String,
                           ByVal selecId As Integer,
                           ByVal avgPriceMatched As Double,
                           ByVal sizeMatched As Double,
                           ByVal resultCode As String,
                           ByVal token As String)

    ''' <summary>
    ''' betsCount is the number of parsed bets; it is 0 when the array holds only a placeholder
    ''' element.
    ''' </summary>
    Public Event betsUpdated(ByRef bets() As Object, ByVal betsCount As Integer, ByVal tabIndex As Integer,
                             ByVal marketId As Integer, ByVal marketName As String, ByVal port As String)

    ''' <summary>
    ''' Receives the array built by raiseGetBetStatusComplete, which holds one empty BetDetail when
    ''' nothing could be parsed.
    ''' </summary>
    Public Event getBetStatusComplete(ByRef bets() As Object)

    ''' <summary>
    ''' Raised with the decoded traded-volume array (Nothing when the data string is empty) and the
    ''' server's resultCode.
    ''' </summary>
    Public Event getAllTradedVolumeComplete(ByVal tradedVolume As Object, ByVal resultCode As String)

    ''' <summary>
    ''' Receives at least one element: an empty BetDetail stands in when the message carries no
    ''' bets.
    ''' </summary>
    Public Event marketSettled(ByRef bets() As Object)

    ''' <summary>
    ''' tabIndex is -1 only when reading it from the message threw.
    ''' </summary>
    Public Event betsCancelled(ByRef bets() As Object, ByVal tabIndex As Integer)

    ''' <summary>
    ''' Decoded reply to the most recent request; sendRequest leaves it Nothing when the sender is
    ''' not connected, when it fails, or when the reply that came back belongs to a different
    ''' request.
    ''' </summary>
    Private serverResponse As Hashtable

    ''' <summary>
    ''' Captured once at construction; getVal relies on it to decide whether commas in incoming
    ''' numbers must become points.
    ''' </summary>
    Private decimalSeparator As String

    ''' <summary>
    ''' Points at the inbound pipe so processExit can close it from another thread.
    ''' </summary>
    Private pipeServerIn As NamedPipeServerStream

    ''' <summary>
    ''' Empty means no inbound listener is registered; init registers one while it is empty, and the
    ''' listener clears it when its pipe ends or fails so that a later init registers again.
    ''' </summary>
    Private eventsId As String = ""

    ''' <summary>
    ''' Set once the inbound pipe object exists; setEventsId waits on it before it tells the server
    ''' which pipe to connect to.
    ''' </summary>
    Private listeningForEvents As New Threading.ManualResetEvent(False)
    ''' <summary>
    ''' Set while the sender thread is connected to the server pipe and reset when it stops;
    ''' sendRequest uses it as the "connected" check.
    ''' </summary>
    Private initialised As New Threading.ManualResetEvent(False)

    ''' <summary>
    ''' Counts constructions across all instances; init uses the count after this instance's
    ''' increment to make the events id unique per instance.
    ''' </summary>
    Private Shared instanceCount As Integer

    ''' <summary>
    ''' Holds the current sender thread so init can tell whether it is still alive before it starts
    ''' another.
    ''' </summary>
    Private senderThread As System.Threading.Thread

    ''' <summary>
    ''' The exact request object whose reply is in serverResponse; sendRequest compares it by
    ''' reference with Is, so two calls that send equal text are still told apart.
    ''' </summary>
    Private answeredRequest As Object

    ''' <summary>
    ''' Thread-local, so each listener thread keeps its own pipe, and handleConnection, which runs
    ''' on that same thread, sees the pipe that inPipeListen created.
    ''' </summary>
    Private eventsPipe As New Threading.ThreadLocal(Of NamedPipeServerStream)

    ''' <summary>
    ''' The order of steps matters: logging is set up first so later diagnostics are written, the
    ''' port is read before init because the sender builds its pipe name from it, and the count is
    ''' incremented before init so the events id includes this instance's number.
    ''' </summary>
    Sub New()

        Dim sw As Stopwatch = Stopwatch.StartNew

        ' On process exit the inbound pipe is closed and a shutdown is queued, so the background
        ' sender leaves its loop.
        AddHandler AppDomain.CurrentDomain.ProcessExit, AddressOf processExit

        createLogFiles()

        getServerPort()

        decimalSeparator = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

        ' Incremented atomically because instances can be constructed on different threads.
        Threading.Interlocked.Increment(instanceCount)

        init()

        sw.Stop()

        logDiagnostic(String.Format("New ComClass instance #{0} created in {1} ms", instanceCount, sw.ElapsedMilliseconds))

    End Sub

    ''' <summary>
    ''' Starts a new sender thread unless one is still running, also on reinitialisation from sendRequest. It
    ''' registers an events id only while none is set.
    ''' </summary>
    Private Sub init()

        ' Failures in here are swallowed, so construction completes even when the listener could
        ' not be registered.
        Try
            'Start output pipe thread
            Dim outThread As New System.Threading.Thread(AddressOf outPipeListen) With {
                .IsBackground = True
            }

            'setEventsId will usually be called from the VBA-side and will set the process ID on which to listen for callbacks. In 
            'some cases, for VSTO, this VBA-side callback will not work, so need also to check at the start-up of each 
            'ComVisible class created, whether an events ID has been set.
            If senderThread Is Nothing OrElse Not senderThread.IsAlive Then
                ' A new thread object is created on every call but is only stored and started when
                ' there is no live sender, so repeated init calls do not open a second connection.
                senderThread = outThread
                outThread.Start()
            End If

            'First instance created by this process in this app-domain, will set the eventsId, in VSTO this suffices 
            'instead of calling setEvents from VBA-side.
            If eventsId = "" Then
                ' eventsId holds the bare process id only briefly; setEventsId replaces it with
                ' the full id that includes the suffix.
                Dim proc As Process = Process.GetCurrentProcess()
                eventsId = proc.Id.ToString
                ' The id is the process id plus this instance's count, for example process 4312
                ' registers "4312_1". The callback pipe is then "raldador_api_client_4312_1".
                setEventsId(String.Format("{0}_{1}", eventsId, instanceCount))
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs on the ProcessExit event; the handler removes itself first so it cannot run twice.
    ''' </summary>
    Private Sub processExit(sender As Object, e As EventArgs)
        logDiagnostic("Process exiting.", Nothing)
        RemoveHandler AppDomain.CurrentDomain.ProcessExit, AddressOf processExit
        ' Null-conditional because the inbound listener may never have been started.
        pipeServerIn?.Close()
        ' Queuing "shutdown" and setting msgReady wakes the sender, which then clears the queue
        ' and disconnects.
        msgQueue.Add("shutdown")
        msgReady.Set()

    End Sub

    ''' <summary>
    ''' Thread entry started by setEventsId, with the events id passed as the thread parameter.
    ''' </summary>
    Private Sub inPipeListen(ByVal id As String)
        Try
            ' Inbound server end; the 200 is the maximum number of server instances allowed under
            ' the same name, so repeated registrations with one id can coexist.
            eventsPipe.Value = New NamedPipeServerStream("raldador_api_client_" & id, PipeDirection.In, 200)
            pipeServerIn = eventsPipe.Value

            ' Releases setEventsId, which only then sends the id to the server, so the pipe
            ' already exists when the server tries to connect to it.
            listeningForEvents.Set()

            logDiagnostic(String.Format("Waiting for client connection to raldador_api_client_{0} ...", id))
            ' Blocks this background thread until the server connects.
            eventsPipe.Value.WaitForConnection()
            logDiagnostic(String.Format("Client connected to raldador_api_client_{0}", id))

            handleConnection(id)

        Catch ex As Exception
            ' Clearing the id on failure makes the next init register a fresh listener.
            eventsId = ""
            logDiagnostic(ex.ToString)
        End Try

        ' Disposal and the reset run after both the success path and the failure path, so waiters
        ' never see a stale "listening" signal.
        eventsPipe.Value?.Dispose()

        listeningForEvents.Reset()

    End Sub

    ''' <summary>
    ''' Reads one JSON message per line until the stream ends; ReadLine returns Nothing at end of
    ''' stream, and in Visual Basic Nothing compares equal to "", so a blank line and a closed pipe
    ''' both end the loop.
    ''' </summary>
    Private Sub handleConnection(id As String)

        Try
            Dim sr As StreamReader = New StreamReader(eventsPipe.Value)

            Dim temp = ""

            While True
                temp = sr.ReadLine()

                If temp = "" Then Exit While

                logDiagnostic(String.Format("Received from server: {0}", temp))

                ' Each line must decode to a JSON object; any other value fails the cast, and the
                ' outer handler then logs it and ends the method.
                Dim command As Hashtable = DirectCast(JSON.JSON.JsonDecode(temp), Hashtable)

                If Not IsNothing(command) Then
                    If Not IsNothing(command.Item("eventName")) Then
                        ' Any eventName not listed here is ignored without logging.
                        Select Case command.Item("eventName").ToString
                            Case "betsPlaced"
                                raiseBetsPlacedEvent(command)
                            Case "betsUpdated"
                                raiseBetsUpdatedEvent(command)
                            Case "getBetStatusComplete"
                                raiseGetBetStatusComplete(command)
                            Case "getAllTradedVolumeComplete"
                                raiseGetAllTradedVolumeComplete(command)
                            Case "marketSettled"
                                raiseMarketSettled(command)
                            Case "betsCancelled"
                                raisebetsCancelledEvent(command)
                        End Select
                    End If
                End If
            End While

            ' After a disconnect the id is cleared, the pipe closed and a shutdown queued, which
            ' also stops the sender; the next sendRequest then finds initialised reset, calls
            ' init, and init starts a new sender and registers a new listener.
            eventsId = ""

            logDiagnostic(String.Format("raldador_api_client_{0} pipe disconnected.", id))

            eventsPipe.Value.Close()
            eventsPipe.Value.Dispose()

            listeningForEvents.Reset()

            msgQueue.Add("shutdown")
            msgReady.Set()

        Catch ex As Exception
            logDiagnostic(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Sender thread body: it connects to the server pipe for this port, then for each wake-up
    ''' writes every queued request and reads exactly one reply line for each, in strict lockstep.
    ''' </summary>
    Private Sub outPipeListen()

        Dim pipeServerOut As NamedPipeClientStream = Nothing

        Dim disconnect As Boolean

        Try
            Do

                ' Client end of the server's pipe; it is opened InOut because replies come back on
                ' the same connection.
                pipeServerOut = New NamedPipeClientStream(".", String.Format("raldador_api_server_{0}", serverPort), PipeDirection.InOut, PipeOptions.None)
                Dim sw As StreamWriter = New StreamWriter(pipeServerOut)
                Dim sr As StreamReader = New StreamReader(pipeServerOut)
                ' Connect with no timeout blocks until the server pipe exists, so initialised
                ' stays unset until then.
                pipeServerOut.Connect()

                ' From here on sendRequest may queue requests.
                initialised.Set()

                While Not disconnect

                    logDiagnostic(String.Format("Waiting for API function to send to raldador_api_server_{0} ...", serverPort))

                    ' Reset straight after waking, before draining, so a request queued during the
                    ' drain sets the event again and is picked up on the next pass.
                    msgReady.WaitOne()
                    msgReady.Reset()

                    While msgQueue.Count > 0

                        ' The marker is checked only at the head of the queue, and the clear
                        ' throws away any requests behind it.
                        If msgQueue(0) = "shutdown" Then
                            msgQueue.Clear()
                            logDiagnostic(String.Format("Disconnecting raldador_api_server_{0}", serverPort))
                            disconnect = True
                            Exit While
                        End If

                        ' The reference to the exact queued object is kept so answeredRequest can
                        ' later be compared by identity with the caller's string.
                        Dim sentRequest As Object = msgQueue(0)
                        sw.WriteLine(msgQueue(0))
                        sw.Flush()
                        msgQueue.RemoveAt(0)
                        ' The reply is read before the next request is written, which pairs each
                        ' reply with the request that was just sent.
                        Dim jsonResponse As String = sr.ReadLine
                        serverResponse = DirectCast(JSON.JSON.JsonDecode(jsonResponse), Hashtable)
                        answeredRequest = sentRequest
                        logDiagnostic(String.Format("Server response length:{0} chars.", jsonResponse.Length))

                        ' The caller waiting in sendRequest wakes here and checks answeredRequest
                        ' to see whose reply this is.
                        respReady.Set()

                    End While

                End While

            Loop While Not disconnect

            ' Reached only after a shutdown; initialised is reset so later requests know to
            ' reinitialise.
            pipeServerOut.Dispose()
            initialised.Reset()
            logDiagnostic(String.Format("raldador_api_server_{0} pipe disconnected", serverPort))

        Catch ex As Exception
            ' Any pipe or decode error ends the thread: the connection is dropped, queued requests
            ' are discarded and serverResponse is cleared, so the waiting caller gets Nothing.
            pipeServerOut?.Dispose()
            initialised.Reset()
            msgQueue.Clear()
            serverResponse = Nothing

            'allow sendRequest to continue:
            respReady.Set()

            logDiagnostic(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Creates the diagnostic log listener once per app domain under the roaming application data
    ''' folder, creating the folder if it is missing; any error leaves logging without a file.
    ''' </summary>
    Private Sub createLogFiles()

        Try

            If IsNothing(objTraceListener) Then
                Dim path As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Raldador Software\Betting Assistant\Diagnostic Logs"

                If Not IO.Directory.Exists(path) Then
                    IO.Directory.CreateDirectory(path)
                End If

                objTraceListener = New Logging.FileLogTraceListener

                With objTraceListener
                    .AutoFlush = True
                    .Location = Logging.LogFileLocation.Custom
                    .CustomLocation = path
                    .BaseFileName = "BA_API_Diagnostic"
                    ' Maximum file size of 10MB, and then roll the log file
                    .MaxFileSize = 10485760
                    ' Starts a new file each day, in addition to the size-based roll.
                    .LogFileCreationSchedule = Logging.LogFileCreationScheduleOption.Daily
                    ' When the disk is full, messages are dropped instead of raising errors inside
                    ' logging calls.
                    .DiskSpaceExhaustedBehavior = Logging.DiskSpaceExhaustedOption.DiscardMessages
                End With

                ' add our log listener
                Trace.Listeners.Add(objTraceListener)

            End If

        Catch ex As Exception
            'nothing
        End Try

    End Sub

    ''' <summary>
    ''' CodeBase is a file URI, so the escaped path is unescaped before the folder is taken; for
    ''' example "%20" in the path becomes a space.
    ''' </summary>
    Private Function assemblyDirectory() As String
        Dim codeBase As New UriBuilder(System.Reflection.Assembly.GetExecutingAssembly.CodeBase)
        Return IO.Path.GetDirectoryName(Uri.UnescapeDataString(codeBase.Path))
    End Function

    ''' <summary>
    ''' Only the first line of ServerPort.config is used, read through Visual Basic file number 1; a
    ''' missing file or any read error falls back to "8000".
    ''' </summary>
    Private Sub getServerPort()
        'Find out the server port:
        Try

            Dim configFull As String = assemblyDirectory() & "\ServerPort.config"

            If File.Exists(configFull) Then
                FileOpen(1, configFull, OpenMode.Input, OpenAccess.Read)
                Try
                    serverPort = LineInput(1)
                Finally
                    FileClose(1)
                End Try
            Else
                serverPort = "8000"
            End If

        Catch ex As Exception
            serverPort = "8000"
        End Try
    End Sub

    ''' <summary>
    ''' Writes a line prefixed with day, month, year, time and three-digit milliseconds; all errors
    ''' are swallowed so logging can never break a caller.
    ''' </summary>
    Public Shared Sub logDiagnostic(ByVal msg As String, Optional ByVal obj As Object = Nothing)
        Try

            Dim s As New Stopwatch
            s.Reset()
            s.Start()

            ' An empty message writes nothing, but obj is still dumped when it is given.
            If msg <> "" Then Trace.WriteLine(Format(Now, "ddMMyyyy HH:mm:ss") & ":" & Format(Now.Millisecond, "000") & ": " & msg)

            s.Stop()
            ' If writing took more than 100 ms, a second line is written with the time taken, so
            ' slow log output shows up in the log itself.
            If s.ElapsedMilliseconds > 100 Then
                msg = "Slow log output, ms:" & s.ElapsedMilliseconds & ": " & msg
                Trace.WriteLine(Format(Now, "ddMMyyyy HH:mm:ss") & ":" & Format(Now.Millisecond, "000") & ": " & msg)
            End If

            ' Dumps the object's public fields and properties by reflection; if a value cannot be
            ' converted with CStr, the rest of the dump is lost without notice.
            If Not IsNothing(obj) Then
                Dim t As System.Type = obj.GetType
                Trace.Write("Object type:" & t.Name & ",Members: ")
                For Each mi As MemberInfo In t.GetMembers
                    If mi.MemberType = MemberTypes.Field Then
                        Dim fi As FieldInfo = DirectCast(mi, FieldInfo)
                        Trace.Write(mi.Name & ":" & CStr(fi.GetValue(obj)) & ";")
                    End If
                Next

                Trace.WriteLine("")
                Trace.Write("Object type:" & t.Name & ",Properties: ")
                For Each mi As MemberInfo In t.GetMembers
                    If mi.MemberType = MemberTypes.Property Then
                        Dim pi As PropertyInfo = DirectCast(mi, PropertyInfo)
                        Trace.Write(mi.Name & ":" & CStr(pi.GetValue(obj, Nothing)) & ";")
                    End If
                Next

                Trace.WriteLine("")
            End If
        Catch ex As Exception
            'nothing...
        End Try
    End Sub

    ''' <summary>
    ''' Parses the "data" string: records separated by "~", each with 15 "|" fields in a fixed order
    ''' (ref, average price, status, type, category, matched date, matched size, price, remaining,
    ''' requested, selection id, name, profit and loss, market id, error code).
    ''' </summary>
    Private Sub raiseGetBetStatusComplete(ByVal cmd As Hashtable)

        Dim d As String = cmd.Item("data")
        Dim bets(0) As Object
        Dim betCount As Integer = -1

        ' This placeholder is what the event receives when no record parses; the first parsed
        ' record overwrites index 0.
        bets(0) = New BetDetail

        Try
            'betResponseStr= betStatuses & ":" & betsMatched & ":" & betsUnmatched

            Dim bs() As String = Split(d, "~")

            For Each s As String In bs

                Dim response As New BetDetail

                Dim a() As String = Split(s, "|")

                response.ref = a(0)
                response.avgPrice = Convert.ToDouble(getVal(a(1)))
                response.betStatus = a(2)
                response.betType = a(3)
                response.betCategoryType = a(4)
                ' An empty date field leaves matchedDate at its default instead of failing CDate.
                If a(5) <> "" Then response.matchedDate = CDate(a(5))
                response.matchedSize = Convert.ToDouble(getVal(a(6)))
                response.price = Convert.ToDouble(getVal(a(7)))
                response.remainingSize = Convert.ToDouble(getVal(a(8)))
                response.requestedSize = Convert.ToDouble(getVal(a(9)))
                response.selectionId = Convert.ToInt32(getVal(a(10)))
                response.selectionName = a(11)
                ' CDbl and CInt go by the current culture, whereas the fields above go through
                ' getVal, which copes with the separator itself.
                response.profitAndLoss = CDbl(a(12))
                response.marketId = CInt(a(13))
                response.errorCode = a(14)

                ' If a record fails partway through, the records parsed before it are kept and the
                ' event is still raised with them.
                betCount += 1

                ReDim Preserve bets(betCount)
                bets(betCount) = response

            Next

        Catch ex As Exception
            logDiagnostic(ex.ToString)
        End Try

        RaiseEvent getBetStatusComplete(bets)

    End Sub

    ''' <summary>
    ''' Builds an id-to-name map from the parallel selecNames and selecIds lists, then raises the
    ''' event with the decoded volumes; any error is logged and no event is raised.
    ''' </summary>
    Private Sub raiseGetAllTradedVolumeComplete(ByVal cmd As Hashtable)

        Try
            Dim resStr As String = cmd.Item("data")

            Dim selecNames As New Hashtable

            Dim names As ArrayList = cmd.Item("selecNames")
            Dim ids As ArrayList = cmd.Item("selecIds")

            For i = 0 To names.Count - 1
                ' "_0" is removed from each id, e.g. "123_0" becomes "123", so the keys match the
                ' ids that start each selection chunk in the data; a duplicate key throws and
                ' stops the event.
                selecNames.Add(Replace(ids(i), "_0", ""), names(i))
            Next

            RaiseEvent getAllTradedVolumeComplete(decompressTradedVolume(resStr, selecNames), cmd.Item("resultCode"))

        Catch ex As Exception
            logDiagnostic(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Decodes the traded-volume string: selections are separated by ":", a selection's entries by
    ''' "|", and fields by "~". The first entry is id, an unused field, actual BSP, BSP back total
    ''' and BSP liability total; each later entry is odds and amount matched. Example:
    ''' "7~~5.2~100~40|2.0~10|2.2~5" gives the mapped name for "7", actualBsp 5.2 and two price
    ''' levels (2.0, 10) and (2.2, 5), each carrying the totals 100 and 40.
    ''' </summary>
    Private Function decompressTradedVolume(ByVal resStr As String, ByVal selecNames As Hashtable)

        Dim selecTradedVolumes() As Object = Nothing

        Dim selecCount As Integer = -1

        If resStr <> "" Then

            Dim sel() As String = Split(resStr, ":")

            For s = 0 To sel.Length - 1

                ' Empty chunks, such as one left by a trailing ":", are skipped and do not count
                ' as selections.
                If sel(s) <> "" Then

                    selecCount += 1

                    ReDim Preserve selecTradedVolumes(selecCount)

                    selecTradedVolumes(selecCount) = New TradedVolumeSelection
                    Dim volumeStr() As String = Split(sel(s), "|")

                    For i = 0 To volumeStr.Length - 1

                        Dim curVolumeSelection() As String = Split(volumeStr(i), "~")

                        If i = 0 Then

                            'the selections name, actual bsp, total bsp back amount and total bsp lay amount are
                            'only transmitted once per selection:

                            selecTradedVolumes(selecCount).selection = selecNames.Item(curVolumeSelection(0))
                            ' The elements are declared as Object, so these member accesses are
                            ' resolved at run time against TradedVolumeSelection.
                            selecTradedVolumes(selecCount).actualBsp = getVal(curVolumeSelection(2))
                            selecTradedVolumes(selecCount).totalBspBackMatchedAmount = getVal(curVolumeSelection(3))
                            selecTradedVolumes(selecCount).totalBspLiabilityMatchedAmount = getVal(curVolumeSelection(4))

                            'resize this selections traded volumes array based on the total price levels for this selection:
                            ReDim selecTradedVolumes(selecCount).tradedVolumes(volumeStr.Length - 2)
                        Else

                            selecTradedVolumes(selecCount).tradedVolumes(i - 1) = New TradedVolume()

                            selecTradedVolumes(selecCount).tradedVolumes(i - 1).odds = getVal(curVolumeSelection(0))
                            selecTradedVolumes(selecCount).tradedVolumes(i - 1).totalMatchedAmount = getVal(curVolumeSelection(1))
                            selecTradedVolumes(selecCount).tradedVolumes(i - 1).totalBspBackMatchedAmount = selecTradedVolumes(selecCount).totalBspBackMatchedAmount
                            selecTradedVolumes(selecCount).tradedVolumes(i - 1).totalBspLiabilityMatchedAmount = selecTradedVolumes(selecCount).totalBspLiabilityMatchedAmount
                        End If
                    Next
                End If
            Next

            Return selecTradedVolumes
        Else
            ' An empty string yields Nothing rather than an empty array.
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Builds one BetDetail for each hashtable in "bets", taking the market id from the top level
    ''' of the message rather than from each bet.
    ''' </summary>
    Private Sub raiseMarketSettled(ByVal cmd As Hashtable)

        Dim bets() As Object = Nothing
        Dim count As Integer = -1

        Try

            For Each newBet As Hashtable In (cmd.Item("bets"))
                count += 1
                ReDim Preserve bets(count)

                bets(count) = New BetDetail With {
                    .betType = newBet.Item("type"),
                    .handicap = newBet.Item("handicap"),
                    .marketId = cmd.Item("marketId"),
                    .matchedDate = newBet.Item("matchedDate"),
                    .placedDate = newBet.Item("placedDate"),
                    .price = newBet.Item("price"),
                    .profit = newBet.Item("profit"),
                    .ref = newBet.Item("id"),
                    .result = newBet.Item("betOutcome"),
                    .selectionId = newBet.Item("selecId"),
                    .size = newBet.Item("size")
                }
            Next
        Catch ex As Exception
            logDiagnostic(ex.ToString)
        End Try

        ' No bets, or a failure on the first one, leaves a single empty BetDetail so the event
        ' never receives Nothing.
        If count = -1 Then
            ReDim Preserve bets(0)

            bets(0) = New BetDetail
        End If
        RaiseEvent marketSettled(bets)

    End Sub

    ''' <summary>
    ''' Like raiseMarketSettled, but here each bet carries its own market id, the key names differ,
    ''' and the tab index is passed on.
    ''' </summary>
    Private Sub raisebetsCancelledEvent(ByVal cmd As Hashtable)

        Dim bets() As Object = Nothing
        Dim count As Integer = -1
        Dim tabIndex As Integer = -1

        Try

            ' A missing key converts to 0, not -1; tabIndex stays -1 only when this conversion
            ' throws.
            tabIndex = cmd.Item("tabIndex")

            For Each newBet As Hashtable In (cmd.Item("bets"))
                count += 1
                ReDim Preserve bets(count)

                bets(count) = New BetDetail With {
                    .betType = newBet.Item("betType"),
                    .handicap = newBet.Item("handicap"),
                    .marketId = newBet.Item("marketId"),
                    .placedDate = newBet.Item("placedDate"),
                    .cancelledDate = newBet.Item("cancelledDate"),
                    .price = newBet.Item("price"),
                    .ref = newBet.Item("betId"),
                    .selectionId = newBet.Item("selectionId"),
                    .size = newBet.Item("size")
                }
            Next
        Catch ex As Exception
            logDiagnostic(ex.ToString)
        End Try

        If count = -1 Then
            ReDim Preserve bets(0)

            bets(0) = New BetDetail
        End If
        RaiseEvent betsCancelled(bets, tabIndex)

    End Sub

    ''' <summary>
    ''' Raises betPlaced from the message fields; if any field fails to convert, the event is
    ''' silently not raised.
    ''' </summary>
    Private Sub raiseBetsPlacedEvent(ByVal cmd As Hashtable)
        Try
            RaiseEvent betPlaced(cmd.Item("betId"), cmd.Item("selecId"),
                                         cmd.Item("avgPriceMatched"), cmd.Item("sizeMatched"),
                                         cmd.Item("resultCode"), cmd.Item("token"))
        Catch ex As Exception
            'nothing...
        End Try
    End Sub

    ''' <summary>
    ''' Each element of "bets" is one bet string with "~" fields: selection, ref, date, type, stake,
    ''' odds, "M" when matched, selection id, sub-market and market id; empty strings are skipped.
    ''' </summary>
    Private Sub raiseBetsUpdatedEvent(ByVal cmd As Hashtable)

        Try
            Dim tabIndex As Integer = cmd.Item("tabIndex")
            Dim a() As String
            logDiagnostic("Raising betsUpdated event: tab index:" & tabIndex & ", this instance tab index:" & Me.tabIndex)

            Dim objBets() As Object = Nothing
            Dim objBetCount As Integer = -1

            For Each s As String In (cmd.Item("bets"))

                If s <> "" Then

                    objBetCount += 1

                    ReDim Preserve objBets(objBetCount)

                    a = Split(s, "~")

                    objBets(objBetCount) = New BetDetail With {
                        .betDate = a(2),
                        .betType = a(3),
                        .marketId = CInt(a(9)),
                        .matched = a(6) = "M",
                        .odds = Convert.ToDouble(getVal(a(5))),
                        .ref = a(1),
                        .selection = a(0),
                        .selectionId = CInt(a(7)),
                        .stake = Convert.ToDouble(getVal(a(4))),
                        .subMarket = CInt(a(8))
                    }

                End If

            Next

            ' When nothing parsed, a lone Bet placeholder is sent with a count of 0; otherwise the
            ' count is the number of parsed bets, e.g. two non-empty strings give 2.
            If objBetCount = -1 Then
                ReDim objBets(0)
                objBets(0) = New Bet
            End If

            RaiseEvent betsUpdated(objBets, objBetCount + 1, tabIndex, cmd.Item("marketId"), cmd.Item("marketName"), cmd.Item("port"))

        Catch ex As Exception
            logDiagnostic(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Val reads only "." as the decimal point, whatever the culture, and stops at the first
    ''' character it cannot use; so on a machine whose separator is not ".", commas are first turned
    ''' into points, e.g. "2,5" becomes "2.5" and then 2.5. An empty string gives 0.
    ''' </summary>
    Private Function getVal(ByVal s As String) As Decimal

        If decimalSeparator = "." Then
            getVal = Val(s)
        Else
            s = Replace(s, ",", ".")
            getVal = Val(s)
        End If

    End Function

    ''' <summary>
    ''' Sends one request and blocks until its reply is in serverResponse or it gives up; callers
    ''' read serverResponse afterwards, so any exit without a reply leaves it Nothing and their
    ''' lookups throw into their own catch blocks.
    ''' </summary>
    Private Sub sendRequest(ByVal json As String)

        Dim sw = Stopwatch.StartNew

        serverResponse = Nothing

        ' Allows 500 ms for the sender to be connected, then tries init once and waits another 500
        ' ms before giving up.
        If Not initialised.WaitOne(500) Then
            logDiagnostic("Attempting reinitialisation.")
            init()
            If Not initialised.WaitOne(500) Then
                Exit Sub
            End If
        End If

        ' Reset before queuing so a signal left over from an earlier reply is not mistaken for
        ' this one.
        respReady.Reset()
        msgQueue.Add(json)

        msgReady.Set()

        ' Waits at most 20000 ms in all for the reply to this request; late replies to earlier
        ' requests are skipped. If this request's reply does not come, serverResponse is Nothing.
        Dim waitTime = Stopwatch.StartNew
        Do Until answeredRequest Is json OrElse Not initialised.WaitOne(0)
            ' The wait shares one 20000 ms budget across loop passes: after 15000 ms have gone by
            ' on earlier replies, the next wait is at most 5000 ms.
            If Not respReady.WaitOne(Math.Max(0, 20000 - CInt(waitTime.ElapsedMilliseconds))) Then Exit Do
            respReady.Reset()
        Loop
        If answeredRequest IsNot json Then serverResponse = Nothing

        sw.Stop()
        logDiagnostic(String.Format("Request time:{0} ms", sw.ElapsedMilliseconds))

    End Sub

    ''' <summary>
    ''' Returns "UNKNOWN_ERROR" when no reply arrives.
    ''' </summary>
    Public Function baVersion() As String

        baVersion = "UNKNOWN_ERROR"

        Try
            'make json
            Dim fnct As New FunctionRequest With {
                .FunctionName = "baVersion",
                .Arguments = New Integer() {tabIndex}
            }
            Dim json As String = fnct.getJson()

            'send the request
            sendRequest(json)

            'update retrun value from server-response
            baVersion = serverResponse("result")

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Returns 0 when no reply arrives, because the error is swallowed and the function result
    ''' keeps its default.
    ''' </summary>
    Public Function commissionRate() As Double

        Try
            'make json
            Dim fnct As New FunctionRequest With {
                .FunctionName = "commissionRate",
                .Arguments = New Integer() {tabIndex}
            }
            Dim json As String = fnct.getJson()

            'send the request
            sendRequest(json)

            'update retrun value from server-response
            commissionRate = serverResponse("result")

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Returns 0 when there is no reply.
    ''' </summary>
    Public Function exchangeRate() As Double

        Try
            'make json
            Dim fnct As New FunctionRequest With {
                .FunctionName = "exchangeRate",
                .Arguments = New Integer() {tabIndex}
            }
            Dim json As String = fnct.getJson()

            'send the request
            sendRequest(json)

            'update retrun value from server-response
            exchangeRate = serverResponse("result")

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' True only when the server's result is exactly "ok"; False on any failure.
    ''' </summary>
    Public Function backField(ByVal odds As Double, ByVal stake As Double) As Boolean

        Try
            'make json
            Dim fnct As New FunctionRequest With {
                .FunctionName = "backField",
                .Arguments = New Double() {odds, stake, tabIndex}
            }
            Dim json As String = fnct.getJson()

            'send the request
            sendRequest(json)

            'update retrun value from server-response
            backField = serverResponse("result") = "ok"

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Returns "UNKNOWN_ERROR" when there is no reply.
    ''' </summary>
    Public Function cancelAllBets() As String

        cancelAllBets = "UNKNOWN_ERROR"

        Try
            'make json
            Dim fnct As New FunctionRequest With {
                .FunctionName = "cancelAllBets",
                .Arguments = New Integer() {tabIndex}
            }
            Dim json As String = fnct.getJson()

            'send the request
            sendRequest(json)

            'update retrun value from server-response
            cancelAllBets = serverResponse("result")

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' The parameter hides the tabIndex field, so the tab named by the caller is sent, not this
    ''' instance's tab.
    ''' </summary>
    Public Function clearQuickPick(ByVal tabIndex As Integer) As Boolean

        Try
            'make json
            Dim fnct As New FunctionRequest With {
                .FunctionName = "clearQuickPick",
                .Arguments = New Integer() {tabIndex}
            }
            Dim json As String = fnct.getJson()

            'send the request
            sendRequest(json)

            'update retrun value from server-response
            clearQuickPick = serverResponse("result")

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Returns 0.0 when there is no reply.
    ''' </summary>
    Public Function cancelBet(ByVal ref As String, Optional ByVal eventId As Integer = 0) As Double

        cancelBet = 0.0

        Try
            'make json
            Dim fnct As New FunctionRequest With {
                .FunctionName = "cancelBet",
                .Arguments = New Object() {ref, tabIndex, eventId}
            }
            Dim json As String = fnct.getJson()

            'send the request
            sendRequest(json)

            'update retrun value from server-response
            cancelBet = serverResponse("result")

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' With waitForResult True, decodes the reply the same way raiseGetAllTradedVolumeComplete
    ''' does; with False the reply is still awaited but the function returns Nothing without
    ''' decoding it.
    ''' </summary>
    Public Function getAllTradedVolume(Optional ByVal waitForResult As Boolean = True)

        Dim strResponse As String = ""

        Try

            'make json
            Dim fnct As New FunctionRequest With {
                .FunctionName = "getAllTradedVolume",
                .Arguments = New Object() {tabIndex, waitForResult}
            }
            Dim json As String = fnct.getJson()

            'send the request
            sendRequest(json)

            'update retrun value from server-response
            strResponse = serverResponse("data")

            If waitForResult Then

                Dim selecNames As New Hashtable

                Dim names As ArrayList = serverResponse("selecNames")
                Dim ids As ArrayList = serverResponse("selecIds")

                For i = 0 To names.Count - 1
                    selecNames.Add(Replace(ids(i), "_0", ""), names(i))
                Next

                Return decompressTradedVolume(strResponse, selecNames)
            End If

        Catch ex As Exception
            logDiagnostic(ex.ToString)
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' True only when the result is exactly "ok".
    ''' </summary>
    Public Function layField(ByVal odds As Double, ByVal stake As Double) As Boolean

        Try
            'make json
            Dim fnct As New FunctionRequest With {
                .FunctionName = "layField",
                .Arguments = New Double() {odds, stake, tabIndex}
            }
            Dim json As String = fnct.getJson()

            'send the request
            sendRequest(json)

            'update retrun value from server-response
            layField = serverResponse("result") = "ok"

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Returns "UNKNOWN ERROR" when no reply arrives.
    ''' </summary>
    Public Function openMarket(ByVal eventId As Integer) As String

        openMarket = "UNKNOWN ERROR"

        Try
            'make json
            Dim fnct As New FunctionRequest With {
                .FunctionName = "openMarket",
                .Arguments = New Integer() {eventId, tabIndex}
            }
            Dim json As String = fnct.getJson()

            'send the request
            sendRequest(json)

            'update retrun value from server-response
            openMarket = serverResponse("result")

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Returns "UNKNOWN_ERROR" when there is no reply.
    ''' </summary>
    Public Function openFirstQuickPickMarket() As String

        openFirstQuickPickMarket = "UNKNOWN_ERROR"

        Try
            'make json
            Dim fnct As New FunctionRequest With {
                .FunctionName = "openFirstQuickPickMarket",
                .Arguments = New Integer() {tabIndex}
            }
            Dim json As String = fnct.getJson()

            'send the request
            sendRequest(json)

            'update retrun value from server-response
            openFirstQuickPickMarket = serverResponse("result")

        Catch ex As Exception

        End Try


    End Function

    ''' <summary>
    ''' Returns "UNKNOWN_ERROR" when there is no reply.
    ''' </summary>
    Public Function openNextQuickPickMarket() As String

        openNextQuickPickMarket = "UNKNOWN_ERROR"

        Try
            'make json
            Dim fnct As New FunctionRequest With {
                .FunctionName = "openNextQuickPickMarket",
                .Arguments = New Integer() {tabIndex}
            }
            Dim json As String = fnct.getJson()

            'send the request
            sendRequest(json)

            'update retrun value from server-response
            openNextQuickPickMarket = serverResponse("result")

        Catch ex As Exception

        End Try


    End Function

    ''' <summary>
    ''' Returns "UNKNOWN_ERROR" when there is no reply.
    ''' </summary>
    Public Function openPreviousQuickPickMarket() As String

        openPreviousQuickPickMarket = "UNKNOWN_ERROR"

        Try
            'make json
            Dim fnct As New FunctionRequest With {
                .FunctionName = "openPreviousQuickPickMarket",
                .Arguments = New Integer() {tabIndex}
            }
            Dim json As String = fnct.getJson()

            'send the request
            sendRequest(json)

            'update retrun value from server-response
            openPreviousQuickPickMarket = serverResponse("result")

        Catch ex As Exception

        End Try


    End Function

    ''' <summary>
    ''' Returns "UNKNOWN_ERROR" when there is no reply.
    ''' </summary>
    Public Function openLastQuickPickMarket() As String

        openLastQuickPickMarket = "UNKNOWN_ERROR"

        Try
            'make json
            Dim fnct As New FunctionRequest With {
                .FunctionName = "openLastQuickPickMarket",
                .Arguments = New Integer() {tabIndex}
            }
            Dim json As String = fnct.getJson()

            'send the request
            sendRequest(json)

            'update retrun value from server-response
            openLastQuickPickMarket = serverResponse("result")

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Takes parallel arrays with one element per bet; the arguments are sent by position, so the
    ''' empty string at index 4 keeps the fields after it in their places.
    ''' </summary>
    Public Function placeBets(ByVal selecId() As Integer, ByVal betType() As String, ByVal odds() As Double, ByVal stake() As Double,
                              Optional ByVal waitForResult As Boolean = True, Optional ByVal token() As String = Nothing,
                              Optional ByVal fillKillDelay As Double = -1, Optional keepBetType() As Byte = Nothing) As String()

        ' One result slot per selection id; a slot stays Nothing when there is no wait, no reply
        ' or no bet string for it.
        Dim bets(selecId.Length - 1) As String

        Try

            'make json
            Dim fnct As New FunctionRequest With {
                .FunctionName = "placeBets",
                .Arguments = New Object() {selecId, betType, odds, stake, "", tabIndex, waitForResult, token, fillKillDelay, keepBetType}
            }
            Dim json As String = fnct.getJson()

            'send the request
            sendRequest(json)

            'update retrun value from server-response
            If waitForResult Then
                If Not IsNothing(serverResponse) Then
                    If serverResponse.ContainsKey("bets") Then
                        Dim iCount As Integer
                        ' Reply strings are stored in the order the server returns them.
                        For Each bet As String In (serverResponse("bets"))
                            bets(iCount) = bet
                            iCount += 1
                        Next
                    End If
                End If
            End If


        Catch ex As Exception
            logDiagnostic(ex.ToString)
        End Try

        Return bets

    End Function

    ''' <summary>
    ''' Wraps a single bet in one-element arrays and sends it as placeBets, returning the first
    ''' reply string, or "" on failure or when not waiting.
    ''' </summary>
    Public Function placeBet(ByVal selecId As Integer, ByVal betType As String, ByVal odds As Double, ByVal stake As Double,
                             Optional ByVal waitForResult As Boolean = True, Optional ByVal token As String = "",
                             Optional ByVal fillKillDelay As Double = -1, Optional ByVal keepBetType As Byte = 3) As String
        logDiagnostic(String.Format("placeBet called. TabIndex:{0}", tabIndex))

        Dim bet As String = ""

        Try

            Dim selecIds(0) As Integer
            Dim betTypes(0) As String
            Dim odds_(0) As Double
            Dim stake_(0) As Double
            Dim token_(0) As String
            ' keepBetType widens from Byte to Integer here, so the single-bet request sends an
            ' Integer array where placeBets sends the caller's Byte array.
            Dim keepBetType_(0) As Integer

            selecIds(0) = selecId
            betTypes(0) = betType
            odds_(0) = odds
            stake_(0) = stake
            token_(0) = token
            keepBetType_(0) = keepBetType

            'make json - just wrap the underlying single request placeBets into an array of 1
            Dim fnct As New FunctionRequest With {
                .FunctionName = "placeBets",
                .Arguments = New Object() {selecIds, betTypes, odds_, stake_, "", tabIndex, waitForResult, token_, fillKillDelay, keepBetType_}
            }
            Dim json As String = fnct.getJson()

            'send the request
            sendRequest(json)

            'update retrun value from server-response
            If waitForResult Then
                If Not IsNothing(serverResponse) Then
                    If Not IsNothing(serverResponse("bets")) Then
                        'Extract the first (only) bet response from the bets array
                        bet = serverResponse("bets")(0)
                    End If
                End If
            End If

        Catch ex As Exception
            Return ""
        End Try

        Return bet

    End Function

    ''' <summary>
    ''' Sends the given tab index rather than the instance's; returns False when no reply arrives.
    ''' </summary>
    Public Function addMarketToQuickPick(ByVal marketId As String, ByVal tabIndex As Integer) As Boolean
        Try
            'make json
            Dim fnct As New FunctionRequest With {
                .FunctionName = "addMarketToQuickPick",
                .Arguments = New Object() {marketId, tabIndex}
            }
            Dim json As String = fnct.getJson()

            'send the request
            sendRequest(json)

            'update retrun value from server-response
            addMarketToQuickPick = serverResponse("result")

        Catch ex As Exception
            logDiagnostic(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' The arguments are a one-element array holding 0; the result is -1 when no reply arrives.
    ''' </summary>
    Public Function addTabPage() As Integer

        addTabPage = -1

        Try
            'make json
            Dim fnct As New FunctionRequest With {
                .FunctionName = "addTabPage",
                .Arguments = New Integer(0) {}
            }
            Dim json As String = fnct.getJson()

            'send the request
            sendRequest(json)

            'update retrun value from server-response
            addTabPage = serverResponse("result")


        Catch ex As Exception
            logDiagnostic(ex.ToString)
        End Try

    End Function

    ''' <summary>
    ''' Uses the tab index passed in, not the field; a non-numeric result also gives -1.
    ''' </summary>
    Public Function deleteTabPage(tabIndex As Integer) As Integer

        deleteTabPage = -1

        Try
            'make json
            Dim fnct As New FunctionRequest With {
                .FunctionName = "deleteTabPage",
                .Arguments = New Integer() {tabIndex}
            }
            Dim json As String = fnct.getJson()

            'send the request
            sendRequest(json)

            'update retrun value from server-response
            If IsNumeric(serverResponse("result")) Then
                deleteTabPage = serverResponse("result")
            Else
                deleteTabPage = -1
            End If

        Catch ex As Exception
            logDiagnostic(ex.ToString)
        End Try


    End Function

    ''' <summary>
    ''' Returns a Balance in every case; fields that were not filled before a failure keep their
    ''' defaults.
    ''' </summary>
    Public Function getBalance()

        Dim b As New Balance


        Try
            'make json
            Dim fnct As New FunctionRequest With {
                .FunctionName = "getBalance",
                .Arguments = New Integer() {tabIndex}
            }
            Dim json As String = fnct.getJson()

            'send the request
            sendRequest(json)

            'update retrun values from server-response
            With b
                .availBalance = serverResponse("availBalance")
                .balance = serverResponse("balance")
                .exposure = serverResponse("exposure")
            End With

        Catch ex As Exception
            logDiagnostic(ex.ToString)
        End Try

        Return b

    End Function

    ''' <summary>
    ''' Bet fields come from the nested "bet" object, while errorCode is read from the top level of
    ''' the reply.
    ''' </summary>
    Public Function getBet(ByVal ref As String)

        Dim d As New BetDetail

        Try
            'make json
            Dim fnct As New FunctionRequest With {
                .FunctionName = "getBet",
                .Arguments = New Object() {ref, tabIndex}
            }
            Dim json As String = fnct.getJson()

            'send the request
            sendRequest(json)

            'update retrun values from server-response
            With d
                Dim bet As Hashtable = serverResponse("bet")

                .avgPrice = bet("avgPrice")
                .betCategoryType = bet("betCategoryType")
                .betStatus = bet("betStatus")
                .betType = bet("betType")
                .errorCode = serverResponse("errorCode")
                .marketId = bet.Item("marketId")
                .matchedDate = bet.Item("matchedDate")
                .matchedSize = bet.Item("matchedSize")
                .price = bet.Item("price")
                .profitAndLoss = bet.Item("profitAndLoss")
                .ref = bet.Item("betId")
                .remainingSize = bet.Item("remainingSize")
                .requestedSize = bet.Item("requestedSize")
                .selectionId = bet.Item("selectionId")
                .selectionName = bet.Item("selectionName")

            End With

        Catch ex As Exception
            logDiagnostic(ex.ToString)
        End Try

        Return d

    End Function

    ''' <summary>
    ''' The "bets" string ends with a "|" after the last record, so the final split element is
    ''' dropped: "x|y|" splits into three parts and gives two bets. Fields are the same "~" layout
    ''' as in raiseBetsUpdatedEvent.
    ''' </summary>
    Public Function getBets() As Object()

        Try
            'make json
            Dim fnct As New FunctionRequest With {
                .FunctionName = "getBets",
                .Arguments = New Integer() {tabIndex}
            }
            Dim json As String = fnct.getJson()

            'send the request
            sendRequest(json)

            'update retrun value from server-response
            Dim d As String = serverResponse("bets")
            Dim a() As String, b() As String, i As Integer
            If d <> "" Then
                a = Split(d, "|")

                Dim bets(a.Length - 2) As Object

                For i = 0 To a.Length - 2

                    b = Split(a(i), "~")
                    bets(i) = New BetDetail

                    bets(i).selection = b(0)
                    bets(i).ref = b(1)
                    bets(i).betDate = b(2)
                    bets(i).betType = b(3)
                    bets(i).stake = getVal(b(4))
                    bets(i).odds = getVal(b(5))
                    bets(i).matched = b(6) = "M"
                    bets(i).selectionId = Val(b(7))
                    bets(i).subMarket = Val(b(8))
                    bets(i).marketId = Val(b(9))

                Next

                Return bets
            Else
                ' With no data, or on any failure, the caller gets a one-element array holding
                ' Nothing.
                Dim bets(0) As Object
                Return bets
            End If

        Catch ex As Exception
            Dim bets(0) As Object
            Return bets
        End Try

    End Function

    Public Function getDaysSinceLastRun(ByVal horse As String) As Integer

        Try
            'make json
            Dim fnct As New FunctionRequest With {
                .FunctionName = "getDaysSinceLastRun",
                .Arguments = New Object() {horse, tabIndex}
            }
            Dim json As String = fnct.getJson()

            'send the request
            sendRequest(json)

            'update retrun values from server-response
            getDaysSinceLastRun = serverResponse("result")

        Catch ex As Exception
            logDiagnostic(ex.ToString)
            Return -1
        End Try


    End Function

    Public Function getHorseForm(ByVal horse As String) As String

        Try
            'make json
            Dim fnct As New FunctionRequest With {
                .FunctionName = "getHorseForm",
                .Arguments = New Object() {horse, tabIndex}
            }
            Dim json As String = fnct.getJson()

            'send the request
            sendRequest(json)

            'update retrun values from server-response
            getHorseForm = serverResponse("result")

        Catch ex As Exception
            logDiagnostic(ex.ToString)
            Return ""
        End Try


    End Function

    Public Function getSaddleCloth(ByVal horse As String) As Integer

        Try
            'make json
            Dim fnct As New FunctionRequest With {
                .FunctionName = "getSaddleCloth",
                .Arguments = New Object() {horse, tabIndex}
            }
            Dim json As String = fnct.getJson()

            'send the request
            sendRequest(json)

            'update retrun values from server-response
            getSaddleCloth = serverResponse("result")

        Catch ex As Exception
            logDiagnostic(ex.ToString)
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' The reply is parsed in the same 15-field format as raiseGetBetStatusComplete; no tab index
    ''' is sent with this request.
    ''' </summary>
    Public Function getBetStatus(ByVal ref() As String, Optional ByVal inBackground As Boolean = False) As Object()

        Dim bets(0) As Object
        Dim betCount As Integer = -1

        Try

            bets(0) = New BetDetail

            'make json
            Dim fnct As New FunctionRequest With {
                .FunctionName = "getBetStatus",
                .Arguments = New Object() {ref, inBackground}
            }
            Dim json As String = fnct.getJson()

            'send the request
            sendRequest(json)

            'update retrun value from server-response if not in background:

            If Not inBackground Then
                ' With inBackground True this block is skipped and the caller gets only the
                ' placeholder element.
                Dim d As String = serverResponse("bets")
                'betResponseStr= betStatuses & ":" & betsMatched & ":" & betsUnmatched

                Dim bs() As String = Split(d, "~")

                For Each s As String In bs

                    Dim response As New BetDetail

                    Dim a() As String = Split(s, "|")

                    response.ref = a(0)
                    response.avgPrice = Convert.ToDouble(getVal(a(1)))
                    response.betStatus = a(2)
                    response.betType = a(3)
                    response.betCategoryType = a(4)
                    If a(5) <> "" Then response.matchedDate = CDate(a(5))
                    response.matchedSize = Convert.ToDouble(getVal(a(6)))
                    response.price = Convert.ToDouble(getVal(a(7)))
                    response.remainingSize = Convert.ToDouble(getVal(a(8)))
                    response.requestedSize = Convert.ToDouble(getVal(a(9)))
                    response.selectionId = Convert.ToInt32(getVal(a(10)))
                    response.selectionName = a(11)
                    response.profitAndLoss = CDbl(a(12))
                    response.marketId = CInt(a(13))
                    response.errorCode = a(14)

                    betCount += 1

                    ReDim Preserve bets(betCount)
                    bets(betCount) = response

                Next
            End If
        Catch ex As Exception
            logDiagnostic(ex.ToString)
        End Try

        Return bets

    End Function

    ''' <summary>
    ''' Tries up to five times, sleeping 200 ms after each empty result except the fifth; an attempt
    ''' that throws counts toward the five but skips the sleep. At worst this adds 800 ms of sleep
    ''' on top of the five requests.
    ''' </summary>
    Public Function getMarketDepthString() As String
        Dim str As String = ""
        Dim callAttempt As Integer
        Do
            Try
                callAttempt += 1
                'make json
                Dim fnct As New FunctionRequest With {
                    .FunctionName = "getMarketDepthString",
                    .Arguments = New Object() {tabIndex, True}
                }
                Dim json As String = fnct.getJson()

                'send the request
                sendRequest(json)

                'update retrun values from server-response
                str = serverResponse("result")
                If str = "" And callAttempt < 5 Then
                    'failed to get market depth, probably due to throttling of price updates, sleep to allow for thread
                    'to update depth, then called again
                    System.Threading.Thread.Sleep(200)
                End If


            Catch ex As Exception

            End Try
        Loop While Not (callAttempt = 5 Or str <> "")

        Return str

    End Function

    ''' <summary>
    ''' Starts the inbound listener for this id, allows it up to 500 ms to create its pipe, then
    ''' tells the server the id; returns the server's result as a Boolean, or False when no reply
    ''' arrives.
    ''' </summary>
    Public Function setEventsId(ByVal id As String) As Boolean

        Try
            eventsId = id
            Dim attemptInPipeListenThread As New System.Threading.Thread(AddressOf inPipeListen) With {
                .IsBackground = True
            }

            attemptInPipeListenThread.Start(id)

            listeningForEvents.WaitOne(500)

            ' The JSON is built by hand here, with the id inserted as it is and no escaping.
            sendRequest("{""FunctionName"":""setEventsId"",""id"":""" & id & """}")

            Return serverResponse("result")

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Counter raised by the test timer; it keeps counting across timer restarts.
    ''' </summary>
    Private testCount As Integer
    ''' <summary>
    ''' Kept in a field so the timer stays referenced while it runs; calling startTestEvent again
    ''' replaces it.
    ''' </summary>
    Private testTimer As System.Threading.Timer
    Public Sub startTestEvent()
        ' Fires at once and then every 200 ms on thread-pool threads.
        testTimer = New System.Threading.Timer(AddressOf testTimerCallBack, Nothing, 0, 200)
    End Sub

    Private Sub testTimerCallBack(state As Object)
        Try
            ' Exceptions from event handlers are swallowed so the timer keeps firing.
            testCount += 1
            RaiseEvent testEvent(testCount)
        Catch ex As Exception

        End Try
    End Sub

End Class
