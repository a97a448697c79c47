' Exposes a COM object whose members forward requests to a local pipe server and whose events turn
' the server's pushed JSON messages into typed objects. The constructor reads the port from
' ServerPort.config beside the DLL, or uses "8000", and calls init, which keeps one
' PipeRequestClient per port in a shared table. Every request goes through callAPIFunction, which
' waits at most 25 seconds and yields Nothing on timeout or failure, so callers guard with ?. and
' fall back to defaults. Incoming messages pass through eventReceived to the raise* methods. Those
' methods split "~", "|" and ":" delimited text into Bet, Price and depth arrays, and the shared
' instance list decides when the clients and log listener are torn down.
Imports System.Reflection
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.IO

''' <summary>
''' ClassInterfaceType.None keeps COM clients on the IBetfairAPI interface only, and
''' ComSourceInterfaces publishes the events below through baEventsAPI so COM callers can sink them.
''' </summary>
<ComVisible(True)> _
<ProgId("BettingAssistantBetfair.BetfairAPI")> _
<ClassInterface(ClassInterfaceType.None)> _
<ComSourceInterfaces(GetType(baEventsAPI))> _
Public Class BetfairAPI
    Implements IBetfairAPI, IDisposable
    ''' <summary>
    ''' Shared by every instance in the process: the first constructor creates it in createLogFiles,
    ''' and cleanup removes and disposes it when the last instance goes.
    ''' </summary>
    Public Shared objTraceListener As Logging.FileLogTraceListener
    ''' <summary>
    ''' Every instance still alive; cleanup uses its count to decide whether the shared pipe clients
    ''' and trace listener must be released.
    ''' </summary>
    Private Shared instances As New List(Of BetfairAPI)

    ''' <summary>
    ''' Key into pipeClients for every request. It is first set by getServerPort, then overwritten
    ''' by init, so calling init with another port reroutes all later calls of this instance.
    ''' </summary>
    Private serverPort As String
    Private msgReady As New ManualResetEvent(False)
    Private respReady As New ManualResetEvent(False)
    Private msgQueue As New ArrayList
    Private serverResponse As String
    Private requestSync As New Object
    ''' <summary>
    ''' Keyed by port string, so instances on the same port share a single PipeRequestClient and its
    ''' connection.
    ''' </summary>
    Private Shared pipeClients As New Hashtable
    Public Event testEvent(ByVal i As Integer)
    Public Event betPlaced(ByVal bet As Bet)
    ''' <summary>
    ''' Backing field for tabIndex; most requests append it as their last argument to say which tab
    ''' the server should act on.
    ''' </summary>
    Private tabIndex_ As Integer

    ''' <summary>
    ''' Bets are passed ByRef As Object so that COM clients receive a variant array; betsCount is 0
    ''' and bets is Nothing when no record was parsed.
    ''' </summary>
    Public Event betsUpdated(ByRef bets As Object, ByVal betsCount As Integer, ByVal tabIndex As Integer, ByVal marketId As Integer, ByVal marketName As String, ByVal port As String)
    Public Event getBetStatusComplete(ByVal bets As Object)
    Public Event getAllTradedVolumeComplete(ByVal tradedVolume As Object, ByVal resultCode As String)
    Public Event getMarketDepthComplete(ByVal marketDepth As Object, ByVal resultCode As String)
    Public Event marketSettled(ByRef bets As Object)
    Public Event betsCancelled(ByRef bets As Object, ByVal tabIndex As Integer)
    ''' <summary>
    ''' Always carries at least one element: when nothing was parsed a blank Price is sent with
    ''' pricesCount 0, so handlers should trust the count and not the array length.
    ''' </summary>
    Public Event pricesUpdated(ByRef prices As Object, ByVal pricesCount As Integer, ByVal tabIndex As Integer, ByVal marketId As Integer, ByVal marketName As String, ByVal port As String)
    ''' <summary>
    ''' Captured once from the current culture in the constructor; getVal uses it to decide whether
    ''' commas in server numbers must be turned into dots.
    ''' </summary>
    Private decimalSeparator As String
    Private eventsId As String = ""


    Private listeningForEvents As New ManualResetEvent(False)
    Private initialised As New ManualResetEvent(False)
    Private isShutDown As New ManualResetEvent(False)
    Private isEventsShutDown As New ManualResetEvent(False)

    ''' <summary>
    ''' 1-based number of this instance; it is sent with asynchronous requests so that eventReceived
    ''' can keep replies meant for this instance and drop the rest.
    ''' </summary>
    Private thisInstance As Integer
    ''' <summary>
    ''' Incremented by each constructor and never decremented, so numbers stay unique for the life
    ''' of the process even after instances are disposed.
    ''' </summary>
    Private Shared instanceCount As Integer
    ''' <summary>
    ''' Read only by getPrices: when False, selections whose non-runner flag is "1" are left out.
    ''' </summary>
    Private inclNonRunners As Boolean = False
    ''' <summary>
    ''' Guards Dispose so cleanup runs once even when both the COM client and the DomainUnload
    ''' handler dispose the instance.
    ''' </summary>
    Private disposed As Boolean

    ''' <summary>
    ''' Order matters here: logging is set up before the first logDiagnostic, the port is read
    ''' before init uses it, and the instance number is assigned before init creates a client tagged
    ''' with it.
    ''' </summary>
    Public Sub New()
        Dim sw As Stopwatch = Stopwatch.StartNew
        ' eventReceived is attached to a shared event of PipeRequestClient, so every instance
        ' hears every pushed message and must filter by thisInstance where a reply is private.
        AddHandler PipeRequestClient.eventReceived, AddressOf eventReceived
        ' Ties cleanup to domain unload so shared clients and the log file are released even when
        ' the COM client never calls Dispose.
        AddHandler AppDomain.CurrentDomain.DomainUnload, AddressOf OnDomainUnload
        createLogFiles()
        getServerPort()
        decimalSeparator = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

        instanceCount = instanceCount + 1
        thisInstance = instanceCount
        instances.Add(Me)
        sw.Stop()
        ' The first message reports instanceCount, which equals thisInstance just after the two
        ' assignments above.
        logDiagnostic(String.Format("New ComClass instance #{0} created in {1} ms", instanceCount, sw.ElapsedMilliseconds), thisInstance)
        logDiagnostic(String.Format("Initialising port:{0}.", serverPort), thisInstance)
        ' Creates or reuses the pipe client for the port read from ServerPort.config, falling back
        ' to "8000".
        init(serverPort)
        logDiagnostic("Initialisation complete.", thisInstance)
    End Sub

    Private Sub OnDomainUnload(ByVal sender As Object, ByVal e As EventArgs)
        Dispose()
    End Sub


    ''' <summary>
    ''' Adds a PipeRequestClient only when none exists for the port, so a second instance on port
    ''' "8000" reuses the first one's client, which keeps the instance number it was created with.
    ''' serverPort is updated only after the client exists.
    ''' </summary>
    Public Sub init(Optional ByVal port As String = "8000") Implements IBetfairAPI.init
        Try

            ' ContainsKey followed by Add is not atomic; two instances initialising the same port
            ' at once could race on the shared table.
            If Not pipeClients.ContainsKey(port) Then
                pipeClients.Add(port, New PipeRequestClient(thisInstance, port))
            End If
            serverPort = port
        Catch ex As Exception
            initialised.Reset()
        End Try
    End Sub

    ''' <summary>
    ''' Runs its body only while the shared listener is Nothing, so only the first instance, or the
    ''' first after the last one was cleaned up, builds the log file. Failures are swallowed so that
    ''' construction continues without a log.
    ''' </summary>
    Private Sub createLogFiles()
        Try
            If IsNothing(objTraceListener) Then
                ' Logs go to a fixed subfolder of the user's roaming application data folder,
                ' created on demand.
                Dim outPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\Raldador Software\Betting Assistant\Diagnostic Logs"
                If Not Directory.Exists(outPath) Then
                    Directory.CreateDirectory(outPath)
                End If
                objTraceListener = New Logging.FileLogTraceListener()
                objTraceListener.AutoFlush = True
                objTraceListener.Location = Logging.LogFileLocation.Custom
                objTraceListener.CustomLocation = outPath
                objTraceListener.BaseFileName = "BA_API_Diagnostic"
                ' Caps each log file at 10485760 bytes (10 MiB); with the daily schedule a new
                ' file is also started each day.
                objTraceListener.MaxFileSize = 10485760
                objTraceListener.LogFileCreationSchedule = Logging.LogFileCreationScheduleOption.Daily
                ' When the disk fills, messages are dropped rather than raising errors into the
                ' COM caller.
                objTraceListener.DiskSpaceExhaustedBehavior = Logging.DiskSpaceExhaustedOption.DiscardMessages
                ' Added to the global Trace.Listeners, so every Trace.WriteLine in the process,
                ' not only logDiagnostic, ends up in this file.
                Trace.Listeners.Add(objTraceListener)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' CodeBase is a file URI whose path is escaped, for example a space appears as "%20";
    ''' unescaping turns it back into a usable folder path.
    ''' </summary>
    Private Function assemblyDirectory() As String

        Dim codeBase As New UriBuilder(Assembly.GetExecutingAssembly().CodeBase)
        Return Path.GetDirectoryName(Uri.UnescapeDataString(codeBase.Path))
    End Function

    ''' <summary>
    ''' Reads the first line of ServerPort.config beside the DLL as the port text, untrimmed. A
    ''' missing file, a read error, or VB file number 1 already being in use all lead to "8000".
    ''' </summary>
    Private Sub getServerPort()
        Dim filePath As String
        Try
            filePath = assemblyDirectory() & "\ServerPort.config"
            If File.Exists(filePath) Then
                FileOpen(1, filePath, OpenMode.Input, OpenAccess.Read)
                Try
                    Me.serverPort = LineInput(1)
                Finally
                    ' Closing in Finally frees file number 1 even when LineInput throws, for
                    ' example on an empty file.
                    FileClose(1)
                End Try
            Else
                serverPort = "8000"
            End If
        Catch ex As Exception
            Me.serverPort = "8000"
        End Try
    End Sub

    ''' <summary>
    ''' Shared so that any code can log with an instance number. The number is padded to three
    ''' digits, so instance 3 prints as "003". Every exception, including those from reflection over
    ''' obj, is swallowed, so logging can never fail a caller.
    ''' </summary>
    Public Shared Sub logDiagnostic(ByVal msg As String, ByVal thisInstance As Integer, Optional ByVal obj As Object = Nothing)

        Try
            Dim sw As Stopwatch = New Stopwatch
            sw.Reset()
            sw.Start()
            ' In VB a Nothing string compares equal to "", so both empty and Nothing messages are
            ' skipped.
            If (msg <> "") Then
                Trace.WriteLine(String.Format("{0:D3} {1:ddMMyyyy HH:mm:ss}:{2:000}:{3}", thisInstance, Now, Now, msg))
            End If
            sw.Stop()
            ' When a write takes over 100 ms, a second line repeats the message with the elapsed
            ' time so slow disks show up in the log itself.
            If sw.ElapsedMilliseconds > 100 Then
                msg = "Slow log output, ms:" & sw.ElapsedMilliseconds & ": " & msg
                Trace.WriteLine(String.Format("{0:D3} {1:ddMMyyyy HH:mm:ss}:{2:000}:{3}", thisInstance, Now, Now, msg))
            End If
            ' Dumps public fields and then public properties of obj by reflection; a getter that
            ' throws ends the dump, and the rest of the object is not written.
            If Not IsNothing(obj) Then
                Dim objType As Type = obj.GetType()
                Trace.Write("Object type:" & objType.Name & ",Members: ")
                For Each minfo As MemberInfo In objType.GetMembers()
                    If minfo.MemberType = MemberTypes.Field Then
                        Dim finfo As FieldInfo = minfo
                        Trace.Write(minfo.Name & ":" & finfo.GetValue(obj) & ";")
                    End If

                Next
                Trace.WriteLine("")
                Trace.Write("Object type:" & objType.Name & ",Properties: ")
                For Each minfo As MemberInfo In objType.GetMembers()
                    If minfo.MemberType = MemberTypes.Property Then
                        Dim pinfo As PropertyInfo = minfo
                        Trace.Write(minfo.Name & ":" & pinfo.GetValue(obj, Nothing) & ";")
                    End If
                Next
                Trace.WriteLine("")
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Decodes each pushed JSON message into a Hashtable and dispatches it by "eventName". Replies
    ''' to asynchronous requests (betsPlaced, getMarketDepthComplete, getAllTradedVolumeComplete,
    ''' getBetStatusComplete) are raised only when "thisInstance" matches; a missing key compares as
    ''' 0, which no instance has. Price, bet update, cancellation and settlement messages are raised
    ''' by every instance. Unknown names are ignored, and decode or cast errors are logged.
    ''' </summary>
    Private Sub eventReceived(ByVal msg As String)
        Dim jsonObj As Hashtable
        Try

            jsonObj = CType(JSON.JSON.JsonDecode(msg), Hashtable)
            Select Case CType(jsonObj("eventName"), String)
                Case "betsPlaced"
                    If jsonObj("thisInstance") = thisInstance Then
                        raiseBetsPlacedEvent(jsonObj)
                    End If
                Case "pricesUpdated"
                    raisePricesUpdatedEvent(CType(jsonObj("prices"), String), CType(jsonObj("marketId"), String), CType(jsonObj("marketName"), String), CType(jsonObj("port"), String), CType(jsonObj("tabIndex"), Integer))
                Case "betsUpdated"
                    ' ToArray(GetType(String)) throws if any element is not a string; the catch
                    ' below then logs the message and no event is raised.
                    Dim betsArr() As String = CType(jsonObj("bets"), ArrayList).ToArray(GetType(String))
                    raiseBetsUpdatedEvent(betsArr, CType(jsonObj("tabIndex"), Integer), CType(jsonObj("marketId"), Integer), CType(jsonObj("marketName"), String), CType(jsonObj("port"), String))
                Case "getMarketDepthComplete"
                    If jsonObj("thisInstance") = thisInstance Then
                        raiseGetMarketDepthComplete(CType(jsonObj("result"), String), CType(jsonObj("resultCode"), String), CType(jsonObj("tabIndex"), Integer), CType(jsonObj("selecIds"), ArrayList), CType(jsonObj("selecNames"), ArrayList))
                    End If
                Case "getAllTradedVolumeComplete"
                    If jsonObj("thisInstance") = thisInstance Then
                        raiseGetAllTradedVolumeComplete(CType(jsonObj("result"), String), CType(jsonObj("resultCode"), String), CType(jsonObj("tabIndex"), Integer), CType(jsonObj("selecIds"), ArrayList), CType(jsonObj("selecNames"), ArrayList))
                    End If
                Case "getBetStatusComplete"
                    If jsonObj("thisInstance") = thisInstance Then
                        raiseGetBetStatusComplete(CType(jsonObj("res"), String))
                    End If
                Case "betsCancelled"
                    raisebetsCancelledEvent(jsonObj)
                Case "marketSettled"
                    raiseMarketSettled(jsonObj)
            End Select
        Catch ex As Exception
            logDiagnostic(ex.ToString, thisInstance)
        End Try
    End Sub

    ''' <summary>
    ''' Parses "~" separated records, each a "|" list of 24 fields in fixed positions, into Bet
    ''' objects. bets starts with one blank Bet, which the first parsed record replaces. If parsing
    ''' fails, for example an empty string splits into one record with no field 1, the event still
    ''' fires with whatever was built so far, at least the blank placeholder.
    ''' </summary>
    Private Sub raiseGetBetStatusComplete(ByVal betStr As String)

        Dim res() As String
        Dim i As Bet
        Dim bets(0) As Bet
        Dim betIdx As Integer = -1
        bets(0) = New Bet
        Try
            res = Split(betStr, "~")
            For Each l As String In res

                i = New Bet
                Dim arr() As String = Split(l, "|")
                i.ref = arr(0)
                i.avgPrice = getVal(arr(1))
                ' Status codes: "M" matched, "U" unmatched, "MU" partly matched; any other code
                ' leaves betStatus at the Bet default.
                Select Case arr(2)
                    Case "M"
                        i.betStatus = Bet.BetStatusEnum.MATCHED
                    Case "U"
                        i.betStatus = Bet.BetStatusEnum.UNMATCHED
                    Case "MU"
                        i.betStatus = Bet.BetStatusEnum.PARTIALLY_MATCHED
                End Select
                ' Only "B" means back; every other value, empty included, becomes lay.
                If arr(3) = "B" Then
                    i.betType = Bet.BetTypeEnum.BACK
                Else
                    i.betType = Bet.BetTypeEnum.LAY
                End If
                Select Case arr(4)
                    ' "E" and "NONE" both map to a normal bet, "M" to SP and "L" to SP with limit;
                    ' other codes keep the default category.
                    Case "E", "NONE"
                        i.betCategory = Bet.BetCategoryEnum.NORMAL
                    Case "M"
                        i.betCategory = Bet.BetCategoryEnum.SP
                    Case "L"
                        i.betCategory = Bet.BetCategoryEnum.SP_WITH_LIMIT
                End Select
                Select Case arr(5)
                    Case "NONE"
                        i.keepBetType = Bet.KeepBetTypeEnum.CANCEL_IN_PLAY
                    Case "IP"
                        i.keepBetType = Bet.KeepBetTypeEnum.KEEP_IN_PLAY
                    Case "SP"
                        i.keepBetType = Bet.KeepBetTypeEnum.SP_IN_PLAY
                End Select
                ' Empty date fields are skipped so the Bet keeps its default date; non-empty text
                ' is parsed with the current culture.
                If arr(6) <> "" Then
                    i.placedDate = CType(arr(6), Date)
                End If
                If arr(7) <> "" Then
                    i.matchedDate = CType(arr(7), Date)
                End If
                If arr(8) <> "" Then
                    i.cancelledDate = CType(arr(8), Date)
                End If
                i.matchedSize = getVal(arr(9))
                i.price = getVal(arr(10))
                i.remainingSize = getVal(arr(11))
                i.size = getVal(arr(12))
                i.selectionId = CType(getVal(arr(13)), Integer)
                i.handicap = getVal(arr(14))
                i.selectionName = arr(15)
                ' Profit is converted with CType, which uses the current culture, unlike the
                ' getVal fields around it. Its sign sets result: -2.5 gives "LOSE", 3 gives "WIN",
                ' and 0 leaves result unset.
                i.profit = CType(arr(16), Double)
                If i.profit <> 0 Then
                    If i.profit < 0 Then
                        i.result = "LOSE"
                    Else
                        i.result = "WIN"
                    End If
                End If
                i.marketId = CType(arr(17), Integer)

                i.errorCode = arr(18)
                i.sizeCancelled = getVal(arr(19))

                ' A valid date in field 20 overrides any cancelled date already taken from field
                ' 8.
                If IsDate(arr(20)) Then
                    i.cancelledDate = CType(arr(20), Date)
                End If

                i.fillKillDelay = getVal(arr(21))
                i.tabIndex = CType(arr(22), Integer)
                i.token = arr(23)
                betIdx = betIdx + 1
                ' The array grows by one slot per record, so the final length equals the number of
                ' records parsed.
                ReDim Preserve bets(betIdx)
                bets(betIdx) = i
            Next
        Catch ex As Exception
            logDiagnostic(ex.ToString, thisInstance)
        End Try
        Try
            RaiseEvent getBetStatusComplete(bets)
        Catch ex As Exception
            logDiagnostic(ex.ToString, thisInstance)
        End Try

    End Sub

    ''' <summary>
    ''' Builds a selection id to name map by stripping "_0" from each id, so "123_0" keys as "123",
    ''' then decodes the traded volume text and raises the event. sIds must have at least as many
    ''' entries as sNames. A duplicate id makes Add throw, and then no event is raised. Errors from
    ''' listeners are swallowed in the inner catch.
    ''' </summary>
    Private Sub raiseGetAllTradedVolumeComplete(ByVal tv As String, ByVal resultCode As String, ByVal tabIndex As Integer, ByVal sIds As ArrayList, ByVal sNames As ArrayList)

        Dim selecNames As Hashtable
        Try
            selecNames = New Hashtable
            For i As Integer = 0 To sNames.Count - 1
                selecNames.Add(Replace(sIds(i), "_0", ""), sNames(i))
            Next
            Try

                RaiseEvent getAllTradedVolumeComplete(decompressTradedVolume(tv, selecNames), resultCode)
            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' Exceptions whose text contains DISP_E_UNKNOWNNAME are not logged; every other
            ' failure is written to the diagnostic log.
            If InStr(ex.ToString, "DISP_E_UNKNOWNNAME") = 0 Then
                logDiagnostic(ex.ToString, thisInstance)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Same flow as raiseGetAllTradedVolumeComplete, but decodes the text with
    ''' decompressMarketDepth and raises getMarketDepthComplete.
    ''' </summary>
    Private Sub raiseGetMarketDepthComplete(ByVal md As String, ByVal resultCode As String, ByVal tabIndex As Integer, ByVal sIds As ArrayList, ByVal sNames As ArrayList)

        Dim selecNames As Hashtable
        Try
            selecNames = New Hashtable
            For i As Integer = 0 To sNames.Count - 1
                selecNames.Add(Replace(sIds(i), "_0", ""), sNames(i))
            Next
            Try

                RaiseEvent getMarketDepthComplete(decompressMarketDepth(md, selecNames), resultCode)
            Catch ex As Exception

            End Try
        Catch ex As Exception
            If InStr(ex.ToString, "DISP_E_UNKNOWNNAME") = 0 Then
                logDiagnostic(ex.ToString, thisInstance)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Decodes ":" separated selections. In each, the first "|" part is
    ''' "id~?~actualBsp~bspBack~bspLiability" and each later part is "price~matched". For
    ''' "7~0~5.2~10~20|2.0~100|2.2~50" one selection named from selecNames("7") gets two
    ''' TradedVolume rows. Each row also carries the selection's BSP totals. Empty segments are
    ''' skipped, and an empty input returns Nothing.
    ''' </summary>
    Private Function decompressTradedVolume(ByVal resStr As String, ByVal selecNames As Hashtable) As TradedVolumeSelection()

        Dim selections As TradedVolumeSelection() = Nothing
        Dim selIdx As Integer = -1
        If resStr <> "" Then
            Dim selArr() As String = Split(resStr, ":")
            For i As Integer = 0 To selArr.Length - 1
                If selArr(i) <> "" Then
                    selIdx = selIdx + 1
                    ReDim Preserve selections(selIdx)
                    selections(selIdx) = New TradedVolumeSelection
                    Dim priceDetailArr() As String = Split(selArr(i), "|")
                    Dim itemArr() As String
                    For j As Integer = 0 To priceDetailArr.Length - 1
                        itemArr = Split(priceDetailArr(j), "~")
                        If j = 0 Then
                            ' An id missing from selecNames yields Nothing as the name, since
                            ' Hashtable returns Nothing for unknown keys.
                            selections(selIdx).selectionName = selecNames.Item(itemArr(0))
                            selections(selIdx).actualBsp = getVal(itemArr(2))
                            selections(selIdx).totalBspBackMatchedAmount = getVal(itemArr(3))
                            selections(selIdx).totalBspLiabilityMatchedAmount = getVal(itemArr(4))
                            ' Sized to the number of parts after the header: three parts give
                            ' indexes 0 to 1. A header with no price parts gives ReDim (-1), which
                            ' is a zero-length array.
                            ReDim selections(selIdx).tradedVolumes(priceDetailArr.Length - 2)
                        Else
                            selections(selIdx).tradedVolumes(j - 1) = New TradedVolume
                            selections(selIdx).tradedVolumes(j - 1).price = getVal(itemArr(0))
                            selections(selIdx).tradedVolumes(j - 1).totalMatchedAmount = getVal(itemArr(1))
                            selections(selIdx).tradedVolumes(j - 1).totalBspBackMatchedAmount = selections(selIdx).totalBspBackMatchedAmount
                            selections(selIdx).tradedVolumes(j - 1).totalBspLiabilityMatchedAmount = selections(selIdx).totalBspLiabilityMatchedAmount
                        End If
                    Next
                End If
            Next
            Return selections
        Else
            Return Nothing

        End If

    End Function

    ''' <summary>
    ''' Builds one MATCHED Bet per settled-bet Hashtable in cmd("bets"), taking marketId from the
    ''' envelope rather than from each bet. The slot is added before the fields are read, so a bet
    ''' that fails conversion leaves a Nothing entry and stops the loop. When no bet was started at
    ''' all, one blank Bet is sent so COM always receives an array.
    ''' </summary>
    Private Sub raiseMarketSettled(ByVal cmd As Hashtable)
        Dim bets() As Object = Nothing
        Dim newBet As Bet
        Dim betIdx As Integer = -1

        Try

            For Each res As Hashtable In CType(cmd("bets"), IEnumerable)
                betIdx = betIdx + 1
                ReDim Preserve bets(betIdx)
                newBet = New Bet
                ' Settled bets carry their side under "type", unlike the "betType" key in
                ' cancellation and placement messages; anything but "B" becomes lay.
                If res("type") = "B" Then
                    newBet.betType = Bet.BetTypeEnum.BACK
                Else
                    newBet.betType = Bet.BetTypeEnum.LAY
                End If
                ' ToString on a missing "betCategory" throws, which ends the loop at this bet.
                Select Case res("betCategory").ToString
                    Case "NONE"
                        newBet.betCategory = Bet.BetCategoryEnum.NORMAL
                    Case "M"
                        newBet.betCategory = Bet.BetCategoryEnum.SP
                    Case "L"
                        newBet.betCategory = Bet.BetCategoryEnum.SP_WITH_LIMIT
                End Select
                Select Case res("betPersistence")
                    Case "NONE"
                        newBet.keepBetType = Bet.KeepBetTypeEnum.CANCEL_IN_PLAY
                    Case "IP"
                        newBet.keepBetType = Bet.KeepBetTypeEnum.KEEP_IN_PLAY
                    Case "SP"
                        newBet.keepBetType = Bet.KeepBetTypeEnum.SP_IN_PLAY
                End Select
                newBet.betStatus = Bet.BetStatusEnum.MATCHED
                newBet.handicap = CType(res("handicap"), Double)
                newBet.marketId = CType(cmd("marketId"), Integer)
                ' These conversions need every key present with a convertible value; a missing
                ' date converts from Nothing to the default Date, while unparseable text throws.
                newBet.matchedDate = CType(res("matchedDate"), Date)
                newBet.placedDate = CType(res("placedDate"), Date)
                newBet.cancelledDate = CType(res("cancelledDate"), Date)
                newBet.sizeCancelled = CType(res("sizeCancelled"), Double)
                ' Field mapping differs from the names: "price" is the average matched price,
                ' "requestedPrice" and "requestedSize" are the asked price and stake, and "size"
                ' is the matched amount.
                newBet.avgPrice = CType(res("price"), Double)
                newBet.profit = CType(res("profit"), Double)
                newBet.ref = CType(res("id"), String)
                newBet.result = CType(res("betOutcome"), String)
                newBet.selectionId = CType(res("selecId"), Integer)
                newBet.selectionName = CType(res("selecName"), String)
                newBet.size = CType(res("requestedSize"), Double)
                newBet.price = CType(res("requestedPrice"), Double)
                newBet.matchedSize = CType(res("size"), Double)
                newBet.token = CType(res("token"), String)
                newBet.tabIndex = CType(res("tabIndex"), Integer)
                newBet.fillKillDelay = CType(res("fillKillDelay"), Double)
                bets(betIdx) = newBet

            Next

        Catch ex As Exception
            logDiagnostic(ex.ToString, thisInstance)
        End Try
        If betIdx = -1 Then
            ReDim Preserve bets(0)
            bets(0) = New Bet
        End If
        Try
            RaiseEvent marketSettled(bets)
        Catch ex As Exception
            If InStr(ex.ToString, "DISP_E_UNKNOWNNAME") = 0 Then
                logDiagnostic(ex.ToString, thisInstance)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Converts each cancelled-bet Hashtable into a Bet and raises betsCancelled with the
    ''' envelope's tabIndex, which is also stamped on every bet. A missing tabIndex converts to 0,
    ''' and -1 stays only if the conversion throws. The status is UNMATCHED unless some size had
    ''' matched before the cancel.
    ''' </summary>
    Private Sub raisebetsCancelledEvent(ByVal cmd As Hashtable)

        Dim bets() As Object = Nothing
        Dim newBet As Bet
        Dim betIdx As Integer = -1
        Dim tabIndex As Integer = -1

        Try
            tabIndex = CType(cmd("tabIndex"), Integer)
            For Each res As Hashtable In CType(cmd("bets"), IEnumerable)
                betIdx = betIdx + 1
                ReDim Preserve bets(betIdx)
                newBet = New Bet
                If res("betType") = "B" Then
                    newBet.betType = Bet.BetTypeEnum.BACK
                Else
                    newBet.betType = Bet.BetTypeEnum.LAY
                End If
                newBet.handicap = getVal(CType(res("handicap"), String))
                newBet.marketId = CType(res("marketId"), Integer)
                newBet.placedDate = CType(res("placedDate"), Date)
                ' The placed and matched dates are converted to local time; cancelledDate is kept
                ' as received.
                newBet.placedDate = newBet.placedDate.ToLocalTime
                newBet.cancelledDate = CType(res("cancelledDate"), Date)
                newBet.matchedSize = CType(res("sizeMatched"), Double)
                newBet.betStatus = Bet.BetStatusEnum.UNMATCHED
                ' A bet with sizeMatched above 0 is treated as partly matched and takes its
                ' average price and the matched portion's date; otherwise avgPrice and matchedDate
                ' keep their defaults.
                If newBet.matchedSize > 0 Then
                    newBet.avgPrice = CType(res("price"), Double)
                    newBet.matchedDate = CType(res("matchedPortionDate"), Date)
                    newBet.matchedDate = newBet.matchedDate.ToLocalTime
                    newBet.betStatus = Bet.BetStatusEnum.PARTIALLY_MATCHED
                End If
                newBet.price = CType(res("requestedPrice"), Double)
                newBet.size = CType(res("requestedSize"), Double)
                newBet.ref = CType(res("betId"), String)
                newBet.selectionId = CType(res("selectionId"), Integer)
                newBet.selectionName = CType(res("selectionName"), String)
                ' "size" in the cancellation message is the amount cancelled, not the stake; the
                ' stake comes from "requestedSize".
                newBet.sizeCancelled = CType(res("size"), Double)
                newBet.fillKillDelay = getVal(CType(res("fillKillDelay"), String))
                newBet.token = CType(res("token"), String)
                newBet.tabIndex = tabIndex

                ' Re-derives the side: "B" and "L" confirm it, an empty string marks it UNKNOWN,
                ' and any other value keeps the back/lay choice made above.
                Select Case CType(res("betType").ToString, String)
                    Case "B"
                        newBet.betType = Bet.BetTypeEnum.BACK
                    Case "L"
                        newBet.betType = Bet.BetTypeEnum.LAY
                    Case ""
                        newBet.betType = Bet.BetTypeEnum.UNKNOWN
                End Select
                Select Case res("betCategoryType")
                    Case "NONE"
                        newBet.betCategory = Bet.BetCategoryEnum.NORMAL
                    Case "M"
                        newBet.betCategory = Bet.BetCategoryEnum.SP
                    Case "L"
                        newBet.betCategory = Bet.BetCategoryEnum.SP_WITH_LIMIT
                End Select
                Select Case res("betPersistenceType")
                    Case "NONE"
                        newBet.keepBetType = Bet.KeepBetTypeEnum.CANCEL_IN_PLAY
                    Case "IP"
                        newBet.keepBetType = Bet.KeepBetTypeEnum.KEEP_IN_PLAY
                    Case "SP"
                        newBet.keepBetType = Bet.KeepBetTypeEnum.SP_IN_PLAY
                End Select

                bets(betIdx) = newBet

            Next

            logDiagnostic(String.Format("Raising betsCancelled event: {0} bets.", betIdx + 1), thisInstance)

        Catch ex As Exception
            logDiagnostic(ex.ToString, thisInstance)
        End Try
        ' Same rule as in raiseMarketSettled: a blank Bet is sent only when the loop never started
        ' a slot.
        If betIdx = -1 Then
            ReDim Preserve bets(0)
            bets(0) = New Bet
        End If
        Try
            RaiseEvent betsCancelled(bets, tabIndex)
        Catch ex As Exception
            If InStr(ex.ToString, "DISP_E_UNKNOWNNAME") = 0 Then
                logDiagnostic(ex.ToString, thisInstance)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Builds a single Bet from the flat fields of a placement reply, which eventReceived routes
    ''' only to the instance whose number it carries. A bet with any matched size gets placedDate as
    ''' its matched date too. An empty betType gives UNKNOWN; codes other than "B", "L" or "" leave
    ''' betType at its default.
    ''' </summary>
    Private Sub raiseBetsPlacedEvent(ByVal evnt As Hashtable)
        Dim newBet As Bet
        Try
            newBet = New Bet
            newBet.ref = CType(evnt("betId"), String)
            newBet.selectionId = CType(evnt("selecId"), Integer)
            newBet.selectionName = CType(evnt("selecName"), String)
            newBet.marketId = CType(evnt("marketId"), Integer)
            newBet.price = CType(evnt("price"), Double)
            newBet.size = CType(evnt("size"), Double)
            Select Case evnt("betCategoryType")
                Case "NONE"
                    newBet.betCategory = Bet.BetCategoryEnum.NORMAL
                Case "M"
                    newBet.betCategory = Bet.BetCategoryEnum.SP
                Case "L"
                    newBet.betCategory = Bet.BetCategoryEnum.SP_WITH_LIMIT
            End Select
            Select Case evnt("betPersistenceType")
                Case "NONE"
                    newBet.keepBetType = Bet.KeepBetTypeEnum.CANCEL_IN_PLAY
                Case "IP"
                    newBet.keepBetType = Bet.KeepBetTypeEnum.KEEP_IN_PLAY
                Case "SP"
                    newBet.keepBetType = Bet.KeepBetTypeEnum.SP_IN_PLAY
            End Select
            newBet.avgPrice = CType(evnt("avgPriceMatched"), Double)
            newBet.matchedSize = CType(evnt("sizeMatched"), Double)
            newBet.placedDate = CType(evnt("placedDate"), Date)

            If newBet.matchedSize > 0 Then
                newBet.matchedDate = CType(evnt("placedDate"), Date)
            End If
            newBet.fillKillDelay = CType(evnt("fillKillDelay"), Double)
            newBet.resultCode = CType(evnt("resultCode"), String)
            newBet.token = CType(evnt("token"), String)
            newBet.tabIndex = CType(evnt("tabIndex"), Integer)

            Select Case evnt("betType")
                Case "B"
                    newBet.betType = Bet.BetTypeEnum.BACK
                Case "L"
                    newBet.betType = Bet.BetTypeEnum.LAY
                Case ""
                    newBet.betType = Bet.BetTypeEnum.UNKNOWN
            End Select
            RaiseEvent betPlaced(newBet)
        Catch ex As Exception
            If InStr(ex.ToString, "DISP_E_UNKNOWNNAME") = 0 Then
                logDiagnostic(ex.ToString, thisInstance)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Parses the same "~" record layout as getBets: 0 name, 1 ref, 3 side, 4 size figure, 5
    ''' average price, 6 status, 7 selection, 8 handicap, 9 market, 10 category, 11 profit, 12
    ''' result, 14 to 16 dates, 17 price, 18 stake, 19 persistence, 20 token, 21 delay, 22 tab, 23
    ''' cancelled, 24 extra cancel date. Records sharing a ref are merged into one Bet. The output
    ''' order follows the Hashtable, not the input.
    ''' </summary>
    Private Sub raiseBetsUpdatedEvent(ByVal betsArray() As String, ByVal idx As Integer, ByVal marketId As Integer, ByVal marketName As String, ByVal port As String)
        Try
            Dim bets() As Object = Nothing
            Dim selecDetails() As String
            Dim betsHash As New Hashtable
            For Each selec As String In betsArray
                If selec <> "" Then
                    selecDetails = Split(selec, "~")
                    ' The first record for a ref creates the Bet; every later record with that ref
                    ' only marks it partly matched, as below.
                    If Not betsHash.ContainsKey(selecDetails(1)) Then
                        Dim newBet As New Bet
                        With newBet
                            .marketId = CType(selecDetails(9), Integer)
                            .price = CType(getVal(selecDetails(17)), Double)
                            .ref = selecDetails(1)
                            .selectionName = selecDetails(0)
                            .selectionId = CType(selecDetails(7), Integer)
                            .size = CType(getVal(selecDetails(18)), Double)
                            .handicap = CType(getVal(selecDetails(8)), Double)
                            .token = selecDetails(20)
                            .fillKillDelay = CType(selecDetails(21), Double)
                            .tabIndex = CType(selecDetails(22), Integer)
                            .sizeCancelled = CType(getVal(selecDetails(23)), Double)
                            .profit = CType(getVal(selecDetails(11)), Double)
                            .result = selecDetails(12)
                            If IsDate(selecDetails(14)) Then
                                .placedDate = CType(selecDetails(14), Date)
                                .placedDate = .placedDate.ToLocalTime
                            Else
                                ' An unparseable placed date is replaced with the current local
                                ' time, so placedDate is never left at its default here.
                                .placedDate = Now
                            End If
                            If IsDate(selecDetails(15)) Then
                                .matchedDate = CType(selecDetails(15), Date)
                                .matchedDate = .matchedDate.ToLocalTime
                            End If
                            If IsDate(selecDetails(16)) Then
                                .cancelledDate = CType(selecDetails(16), Date)
                                .cancelledDate = .cancelledDate.ToLocalTime
                            End If
                            If IsDate(selecDetails(24)) Then
                                .cancelledDate = CType(selecDetails(24), Date)
                            End If
                            Select Case selecDetails(10)
                                Case "NONE"
                                    .betCategory = Bet.BetCategoryEnum.NORMAL
                                Case "M"
                                    .betCategory = Bet.BetCategoryEnum.SP
                                Case "L"
                                    .betCategory = Bet.BetCategoryEnum.SP_WITH_LIMIT
                            End Select
                            Select Case selecDetails(19)
                                Case "NONE"
                                    .keepBetType = Bet.KeepBetTypeEnum.CANCEL_IN_PLAY
                                Case "IP"
                                    .keepBetType = Bet.KeepBetTypeEnum.KEEP_IN_PLAY
                                Case "SP"
                                    .keepBetType = Bet.KeepBetTypeEnum.SP_IN_PLAY
                            End Select
                            If selecDetails(3) = "B" Then
                                .betType = Bet.BetTypeEnum.BACK
                            Else
                                .betType = Bet.BetTypeEnum.LAY
                            End If
                            ' For a matched record field 4 is the matched size, so size 10,
                            ' matched 6 and cancelled 1 give remaining 3. For an unmatched record
                            ' field 4 is the remaining size, so size 10, field 4 equal to 4 and
                            ' cancelled 0 give remaining 4 and matched 6.
                            If selecDetails(6) = "M" Then
                                .betStatus = Bet.BetStatusEnum.MATCHED
                                .avgPrice = CType(getVal(selecDetails(5)), Double)
                                .matchedSize = CType(getVal(selecDetails(4)), Double)
                                .remainingSize = .size - .matchedSize - .sizeCancelled
                            Else
                                .betStatus = Bet.BetStatusEnum.UNMATCHED
                                .avgPrice = 0
                                .remainingSize = CType(getVal(selecDetails(4)), Double) - .sizeCancelled
                                .matchedSize = .size - .remainingSize
                            End If
                            betsHash.Add(.ref, newBet)
                        End With

                    Else
                        ' A second record for a ref that started as unmatched supplies the average
                        ' matched price from its own field 5; a bet that started matched keeps its
                        ' first average. Either way the status becomes PARTIALLY_MATCHED.
                        With CType(betsHash(selecDetails(1)), Bet)
                            If .betStatus = Bet.BetStatusEnum.UNMATCHED Then
                                .avgPrice = CType(getVal(selecDetails(5)), Double)
                            End If
                            .betStatus = Bet.BetStatusEnum.PARTIALLY_MATCHED
                        End With
                    End If
                End If
            Next
            If betsHash.Count > 0 Then
                ReDim bets(betsHash.Count - 1)
                ' Hashtable.Values come out in hash order, so callers cannot rely on bets matching
                ' the record order sent by the server.
                betsHash.Values.CopyTo(bets, 0)
            End If
            Try
                If betsHash.Count > 0 Then
                    RaiseEvent betsUpdated(bets, betsHash.Count, idx, marketId, marketName, port)
                Else
                    RaiseEvent betsUpdated(Nothing, betsHash.Count, idx, marketId, marketName, port)
                End If
            Catch ex As Exception

            End Try
        Catch ex As Exception
            If InStr(ex.ToString, "DISP_E_UNKNOWNNAME") = 0 Then
                logDiagnostic(ex.ToString, thisInstance)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Turns "|" separated selections, each a "~" list of 28 fields, into Price objects. Fields 1
    ''' to 12 are the three back and three lay odds/money pairs from the outside in, then liability,
    ''' reduction factor, last and total matched and average price. After those come the in-play,
    ''' suspended and closed flags, the non-runner flag, withdrawal time, market, winners, in-play
    ''' delay, selection id and SP. Unlike getPrices, non-runners are not filtered here.
    ''' </summary>
    Private Sub raisePricesUpdatedEvent(ByVal prices As String, ByVal marketId As String, ByVal marketName As String, ByVal port As String, ByVal idx As Integer)
        Try
            Dim cohzPrice() As String
            Dim pricesObj() As Object = Nothing

            Dim cnt As Integer = -1
            For Each cohz As String In Split(prices, "|")
                If cohz <> "" Then
                    cnt = cnt + 1
                    ReDim Preserve pricesObj(cnt)
                    cohzPrice = Split(cohz, "~")
                    pricesObj(cnt) = New Price With {
                        .selection = cohzPrice(0),
                        .backOdds3 = CType(getVal(cohzPrice(1)), Double),
                        .backMoney3 = CType(getVal(cohzPrice(2)), Double),
                        .backOdds2 = CType(getVal(cohzPrice(3)), Double),
                        .backMoney2 = CType(getVal(cohzPrice(4)), Double),
                        .backOdds1 = CType(getVal(cohzPrice(5)), Double),
                        .backMoney1 = CType(getVal(cohzPrice(6)), Double),
                        .layOdds1 = CType(getVal(cohzPrice(7)), Double),
                        .layMoney1 = CType(getVal(cohzPrice(8)), Double),
                        .layOdds2 = CType(getVal(cohzPrice(9)), Double),
                        .layMoney2 = CType(getVal(cohzPrice(10)), Double),
                        .layOdds3 = CType(getVal(cohzPrice(11)), Double),
                        .layMoney3 = CType(getVal(cohzPrice(12)), Double),
                        .liability = CType(getVal(cohzPrice(13)), Double),
                        .reductionFactor = CType(getVal(cohzPrice(14)), Double),
                        .lastMatched = CType(getVal(cohzPrice(15)), Double),
                        .totalMatched = CType(getVal(cohzPrice(16)), Double),
                        .averagePriceMatched = CType(getVal(cohzPrice(17)), Double),
                        .marketId = cohzPrice(23),
                        .numberOfWinners = CType(getVal(cohzPrice(24)), Integer),
                        .inPlayDelay = CType(getVal(cohzPrice(25)), Integer),
                        .selectionId = CType(getVal(cohzPrice(26)), Integer),
                        .timeOfWithdrawal = cohzPrice(22),
                        .sp = CType(getVal(cohzPrice(27)), Double)
                    }
                    ' Only the exact text "False" gives False; any other value, including empty or
                    ' "false", sets the flag True.
                    If cohzPrice(18) = "False" Then
                        CType(pricesObj(cnt), Object).inPlay = False
                    Else
                        CType(pricesObj(cnt), Object).inPlay = True
                    End If
                    If cohzPrice(19) = "False" Then
                        CType(pricesObj(cnt), Object).suspended = False
                    Else
                        CType(pricesObj(cnt), Object).suspended = True
                    End If
                    If cohzPrice(20) = "False" Then
                        CType(pricesObj(cnt), Object).closed = False
                    Else
                        CType(pricesObj(cnt), Object).closed = True
                    End If
                    ' The non-runner flag is "0" for a runner; any other text marks a non-runner.
                    If cohzPrice(21) = "0" Then
                        CType(pricesObj(cnt), Object).nonRunner = False
                    Else
                        CType(pricesObj(cnt), Object).nonRunner = True
                    End If
                End If
            Next
            ' When no selection was parsed, a single blank Price is sent with count 0 so COM
            ' receives an array.
            If cnt = -1 Then
                ReDim pricesObj(0)
                pricesObj(0) = New Price
            End If
            Try
                RaiseEvent pricesUpdated(pricesObj, cnt + 1, idx, marketId, marketName, port)
            Catch ex As Exception

            End Try
        Catch ex As Exception
            If InStr(ex.ToString, "DISP_E_UNKNOWNNAME") = 0 Then
                logDiagnostic(ex.ToString, thisInstance)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Val always reads "." as the decimal point, stops at the first character it cannot use and
    ''' returns 0 for empty or non-numeric text. Under a comma-decimal culture commas become dots
    ''' first, so "2,5" gives 2.5; under a dot culture "2,5" gives 2. Thousands separators are not
    ''' handled in either case.
    ''' </summary>
    Private Function getVal(ByVal s As String) As Decimal
        If decimalSeparator = "." Then
            Return CType(Val(s), Decimal)
        Else
            s = Replace(s, ",", ".")
            Return CType(Val(s), Decimal)
        End If
    End Function


    ''' <summary>
    ''' Returns Nothing when no client exists for serverPort, when the client throws, or when no
    ''' reply comes within 25000 ms. On timeout the worker task is abandoned and may still finish
    ''' later. args reach the client in order, and each public member relies on that position for
    ''' the server to read them.
    ''' </summary>
    Private Function callAPIFunction(ByVal functionName As String, ByVal ParamArray args() As Object) As Hashtable
        Try
            If pipeClients.ContainsKey(serverPort) Then
                Dim respObj As Object = Nothing
                Dim client As PipeRequestClient = CType(pipeClients(serverPort), PipeRequestClient)
                ' Running the call on a pool task lets Wait bound the time a COM caller can block.
                Dim requestTask As Task(Of Hashtable) = Task.Run(Of Hashtable)(Function()
                                                                                     Try
                                                                                         Return client.callAPIFunction(functionName, args)
                                                                                     Catch ex As Exception
                                                                                         Return Nothing
                                                                                     End Try
                                                                                 End Function)
                If requestTask.Wait(25000) Then
                    respObj = requestTask.Result
                End If
                Return CType(respObj, Hashtable)
            End If
        Catch ex As Exception
            logDiagnostic(ex.ToString, thisInstance)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Stored locally only; setting it sends nothing and just changes which tab later requests
    ''' name.
    ''' </summary>
    Public Property tabIndex As Integer Implements IBetfairAPI.tabIndex
        Get
            Return tabIndex_
        End Get
        Set(ByVal value As Integer)
            tabIndex_ = value
        End Set
    End Property

    ''' <summary>
    ''' "UNKNOWN_ERROR" survives only if the conversion throws; when no reply arrives the ?. yields
    ''' Nothing, which is returned as a Nothing string.
    ''' </summary>
    Public ReadOnly Property baVersion() As String Implements IBetfairAPI.baVersion
        Get
            Dim res As String = "UNKNOWN_ERROR"
            Try
                Dim resp As Hashtable = callAPIFunction("baVersion", tabIndex)
                res = CType(resp?("result"), String)
            Catch ex As Exception

            End Try
            Return res
        End Get
    End Property

    Public ReadOnly Property commissionRate() As Double Implements IBetfairAPI.commissionRate
        Get
            Dim res As Double
            Try
                Dim resp As Hashtable = callAPIFunction("commissionRate", tabIndex)
                ' A missing reply converts from Nothing to 0, so 0 can mean either no reply or a
                ' zero rate.
                res = CType(resp?("result"), Double)

            Catch ex As Exception

            End Try
            Return res
        End Get
    End Property

    Public ReadOnly Property marketId() As Integer Implements IBetfairAPI.marketId
        Get
            Dim res As Integer
            Try
                Dim resp As Hashtable = callAPIFunction("marketId", tabIndex)
                ' No reply gives 0, which callers cannot tell apart from a real id of 0.
                res = CType(resp?("result"), Integer)

            Catch ex As Exception

            End Try
            Return res
        End Get
    End Property

    Public ReadOnly Property tabPageCount() As Integer Implements IBetfairAPI.tabPageCount
        Get
            Dim res As Integer
            Try
                Dim resp As Hashtable = callAPIFunction("tabPageCount", tabIndex)
                res = CType(resp?("result"), Integer)

            Catch ex As Exception

            End Try
            Return res
        End Get
    End Property

    Public ReadOnly Property startTime() As Date Implements IBetfairAPI.startTime
        Get
            Dim res As Date
            Try
                Dim resp As Hashtable = callAPIFunction("startTime", tabIndex)
                ' With no reply DateTime.Parse receives Nothing and throws; the swallowed
                ' exception leaves the default Date as the result.
                res = DateTime.Parse(CType(resp?("result"), String))
            Catch ex As Exception

            End Try
            Return res
        End Get
    End Property

    Public ReadOnly Property marketName() As String Implements IBetfairAPI.marketName
        Get
            Dim res As String = ""
            Try
                Dim resp As Hashtable = callAPIFunction("marketName", tabIndex)
                res = CType(resp?("result"), String)
            Catch ex As Exception

            End Try
            Return res
        End Get
    End Property

    Public ReadOnly Property userCurrency() As String Implements IBetfairAPI.userCurrency
        Get
            Dim res As String = ""
            Try
                Dim resp As Hashtable = callAPIFunction("userCurrency", tabIndex)
                res = CType(resp?("result"), String)
            Catch ex As Exception

            End Try
            Return res
        End Get
    End Property

    ''' <summary>
    ''' Local setting only; getPrices reads it when building its result.
    ''' </summary>
    Public Property includeNonRunners As Boolean Implements IBetfairAPI.includeNonRunners
        Get
            Return inclNonRunners
        End Get
        Set(ByVal incNonRunners As Boolean)
            inclNonRunners = incNonRunners
        End Set
    End Property

    Public ReadOnly Property exchangeRate() As Double Implements IBetfairAPI.exchangeRate
        Get
            Dim res As Double
            Try
                Dim resOBJ As Hashtable = callAPIFunction("exchangeRate", tabIndex)
                ' No reply gives 0 rather than an error value.
                res = CType(resOBJ?("result"), Double)
            Catch ex As Exception

            End Try
            Return res
        End Get
    End Property


    ''' <summary>
    ''' The getter returns -1 only when the conversion throws; no reply converts Nothing to 0. The
    ''' setter sends the value before tabIndex and ignores the reply.
    ''' </summary>
    Public Property interfaceType() As Integer Implements IBetfairAPI.interfaceType
        Get
            Dim res As Integer
            Try
                Dim resp As Hashtable = callAPIFunction("interfaceType", tabIndex)
                res = CType(resp?("result"), Integer)
            Catch ex As Exception
                res = -1
            End Try
            Return res
        End Get
        Set(ByVal value As Integer)
            callAPIFunction("setInterfaceType", value, tabIndex)
        End Set
    End Property


    ''' <summary>
    ''' Same pattern as interfaceType: -1 on a conversion error, 0 when no reply, and the setter's
    ''' outcome is not checked.
    ''' </summary>
    Public Property keepBetType() As Integer Implements IBetfairAPI.keepBetType
        Get
            Dim res As Integer
            Try
                Dim resp As Hashtable = callAPIFunction("keepBetType", tabIndex)
                res = CType(resp?("result"), Integer)
            Catch ex As Exception
                res = -1
            End Try
            Return res
        End Get
        Set(ByVal value As Integer)
            callAPIFunction("setKeepBetType", value, tabIndex)
        End Set
    End Property

    ''' <summary>
    ''' The getter returns 0 both on no reply and on a conversion error; the setter ignores the
    ''' reply.
    ''' </summary>
    Public Property refreshRate() As Double Implements IBetfairAPI.refreshRate
        Get
            Dim res As Double
            Try
                Dim resp As Hashtable = callAPIFunction("refreshRate", tabIndex)
                res = CType(resp?("result"), Double)
            Catch ex As Exception
                res = 0
            End Try
            Return res
        End Get
        Set(ByVal value As Double)
            callAPIFunction("setRefreshRate", value, tabIndex)
        End Set
    End Property

    ''' <summary>
    ''' Succeeds only when the reply's result is exactly "ok" in lower case, whereas most other
    ''' commands expect "OK". No reply leaves BETFAIR_API_ERROR, and only an exception gives
    ''' API_ERROR_CHECK_LOG.
    ''' </summary>
    Public Function backField(ByVal odds As Double, ByVal stake As Double) As APIResult Implements IBetfairAPI.backField
        Dim res As APIResult = APIResult.BETFAIR_API_ERROR
        Try
            Dim resOBJ As Hashtable = callAPIFunction("backField", odds, stake, tabIndex)
            If resOBJ?("result") = "ok" Then
                res = APIResult.OK
            End If
        Catch ex As Exception
            res = APIResult.API_ERROR_CHECK_LOG
        End Try
        Return res
    End Function

    ''' <summary>
    ''' Expects upper-case "OK"; no reply, or any other text, returns BETFAIR_API_ERROR.
    ''' </summary>
    Public Function cancelAllBets() As APIResult Implements IBetfairAPI.cancelAllBets
        Dim res As APIResult = APIResult.BETFAIR_API_ERROR
        Try
            Dim resOBJ As Hashtable = callAPIFunction("cancelAllBets", tabIndex)
            If resOBJ?("result") = "OK" Then
                res = APIResult.OK
            End If
        Catch ex As Exception
            res = APIResult.API_ERROR_CHECK_LOG
        End Try
        Return res
    End Function

    ''' <summary>
    ''' The tabIndex parameter hides the property, so the tab is named by the caller. Success needs
    ''' a result that converts to True. Any failure, no reply included, returns API_ERROR_CHECK_LOG,
    ''' and exceptions are not logged.
    ''' </summary>
    Public Function clearQuickPick(ByVal tabIndex As Integer) As APIResult Implements IBetfairAPI.clearQuickPick
        Dim res As APIResult = APIResult.API_ERROR_CHECK_LOG
        Try
            Dim resp As Hashtable = callAPIFunction("clearQuickPick", tabIndex)
            If CType(resp?("result"), Boolean) Then
                res = APIResult.OK
            End If
        Catch ex As Exception

        End Try
        Return res
    End Function

    ''' <summary>
    ''' The result array has one slot per ref and starts as zeros. No reply, a reply with more items
    ''' than refs, or items that are not Doubles make CopyTo throw, and the zeros are returned
    ''' silently. A shorter reply fills only the leading slots.
    ''' </summary>
    Public Function cancelBets(ByVal ref() As String, Optional ByVal eventId As Integer = 0) As Double() Implements IBetfairAPI.cancelBets
        Dim res(ref.Length - 1) As Double
        Try
            Dim resOBJ As Hashtable = callAPIFunction("cancelBets", ref, tabIndex, eventId)
            CType(resOBJ?("result"), ArrayList).CopyTo(res, 0)
        Catch ex As Exception

        End Try
        Return res
    End Function

    ''' <summary>
    ''' Sends thisInstance so the server's reply can be matched to this instance. With waitForResult
    ''' False the method returns Nothing at once, and the data can only arrive through the
    ''' getAllTradedVolumeComplete event handled in eventReceived. With waitForResult True the id to
    ''' name map is built as in raiseGetAllTradedVolumeComplete and the text decoded here.
    ''' </summary>
    Public Function getAllTradedVolume(Optional ByVal waitForResult As Boolean = True) As TradedVolumeSelection() Implements IBetfairAPI.getAllTradedVolume
        Dim res As String = ""
        Try

            Dim resOBJ As Hashtable = callAPIFunction("getAllTradedVolume", tabIndex, waitForResult, thisInstance)
            If Not IsNothing(resOBJ) Then
                res = CType(resOBJ("result"), String)
                If waitForResult Then
                    Dim selecNames As New Hashtable
                    Dim selectionNames As ArrayList = CType(resOBJ("selecNames"), ArrayList)
                    Dim selectionIds As ArrayList = CType(resOBJ("selecIds"), ArrayList)
                    For i As Integer = 0 To selectionNames.Count - 1
                        selecNames.Add(Replace(selectionIds(i), "_0", ""), selectionNames(i))
                    Next
                    Return decompressTradedVolume(res, selecNames)
                End If
            End If

        Catch ex As Exception
            logDiagnostic(ex.ToString, thisInstance)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same two modes as getAllTradedVolume, with getMarketDepthComplete as the asynchronous path.
    ''' Every failure, decoding errors included, is swallowed without logging and yields Nothing.
    ''' </summary>
    Public Function getMarketDepth(Optional ByVal waitForResult As Boolean = True) As MarketDepthSelection() Implements IBetfairAPI.getMarketDepth
        Dim marketDepthStr As String
        Try

            Dim resp As Hashtable = callAPIFunction("getMarketDepth", tabIndex, waitForResult, thisInstance)
            If waitForResult And Not IsNothing(resp) Then
                marketDepthStr = CType(resp("result"), String)
                Dim selecNamesHash As New Hashtable
                Dim selectionNames As ArrayList = CType(resp("selecNames"), ArrayList)
                Dim selectionIds As ArrayList = CType(resp("selecIds"), ArrayList)
                For i As Integer = 0 To selectionNames.Count - 1
                    selecNamesHash.Add(Replace(selectionIds(i), "_0", ""), selectionNames(i))
                Next
                Return decompressMarketDepth(marketDepthStr, selecNamesHash)
            End If
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Escaped delimiters such as "\:" or "\|" are replaced with "^" so they cannot split fields.
    ''' Text before the first ":" is skipped as a header. Each selection's first "|" part holds the
    ''' main fields: id at 0, then 2, 3, 5, 8, 9 and 10. Its second part is a price ladder read in
    ''' groups of five: price, back available, lay available, BSP back and BSP lay. A missing second
    ''' part throws to the caller.
    ''' </summary>
    Private Function decompressMarketDepth(ByVal resStr As String, ByVal selecNames As Hashtable) As MarketDepthSelection()

        Dim selections As MarketDepthSelection() = Nothing
        Dim selecIdx As Integer = -1
        Dim selections_in() As String
        Dim marketDepthSelectionArr() As String
        Dim selectionMainInfo() As String
        Dim selectionPricesInfo() As String
        If resStr <> "" Then
            If InStr(resStr, "\") <> 0 Then
                resStr = Replace(resStr, "\:", "^")
                resStr = Replace(resStr, "\,", "^")
                resStr = Replace(resStr, "\;", "^")
                resStr = Replace(resStr, "\~", "^")
                resStr = Replace(resStr, "\|", "^")
            End If
            selections_in = Split(resStr, ":")
            ' Starting at 1 drops element 0, the text before the first ":".
            For selecNum As Integer = 1 To selections_in.Length - 1
                selecIdx = selecIdx + 1
                ReDim Preserve selections(selecIdx)
                selections(selecIdx) = New MarketDepthSelection

                With selections(selecIdx)
                    marketDepthSelectionArr = selections_in(selecNum).Split("|")
                    selectionMainInfo = marketDepthSelectionArr(0).Split("~")
                    .selectionName = selecNames.Item(selectionMainInfo(0))
                    .totalAmountMatched = getVal(selectionMainInfo(2))
                    .lastPriceMatched = getVal(selectionMainInfo(3))
                    .reductionFactor = getVal(selectionMainInfo(5))
                    .farSPPrice = getVal(selectionMainInfo(8))
                    .nearSPPrice = getVal(selectionMainInfo(9))
                    .actualSPPrice = getVal(selectionMainInfo(10))
                    selectionPricesInfo = marketDepthSelectionArr(1).Split("~")
                    Dim priceIdx As Integer = -1
                    For jv As Integer = 0 To selectionPricesInfo.Length - 1 Step 5
                        If selectionPricesInfo.Length > jv Then
                            ' Rows whose price is 0 are skipped.
                            ' "2.0~10~0~0~0~0~0~0~0~0~2.02~5~7~0~0" therefore gives two prices,
                            ' 2.0 and 2.02, and a selection with no non-zero price leaves .prices
                            ' untouched.
                            If getVal(selectionPricesInfo(jv)) <> 0 Then
                                priceIdx += 1
                                ReDim Preserve .prices(priceIdx)
                                .prices(priceIdx) = New MarketDepth
                                .prices(priceIdx).price = getVal(selectionPricesInfo(jv))
                                ' A short trailing group fills only the amounts present; the
                                ' others keep their defaults.
                                If selectionPricesInfo.Length > jv + 1 Then
                                    .prices(priceIdx).backAmountAvailable = getVal(selectionPricesInfo(jv + 1))
                                End If
                                If selectionPricesInfo.Length > jv + 2 Then
                                    .prices(priceIdx).layAmountAvailable = getVal(selectionPricesInfo(jv + 2))
                                End If
                                If selectionPricesInfo.Length > jv + 3 Then
                                    .prices(priceIdx).totalBSPBackAmountAvailable = getVal(selectionPricesInfo(jv + 3))
                                End If
                                If selectionPricesInfo.Length > jv + 4 Then
                                    .prices(priceIdx).totalBSPLayAmountAvailable = getVal(selectionPricesInfo(jv + 4))
                                End If
                            End If
                        End If
                    Next
                End With
            Next
            Return selections
        Else
            Return Nothing

        End If

    End Function

    ''' <summary>
    ''' Same contract as backField, lower-case "ok" included, but exceptions are also logged.
    ''' </summary>
    Public Function layField(ByVal odds As Double, ByVal stake As Double) As APIResult Implements IBetfairAPI.layField
        Dim res As APIResult = APIResult.BETFAIR_API_ERROR
        Try
            Dim resOBJ As Hashtable = callAPIFunction("layField", odds, stake, tabIndex)
            If resOBJ?("result") = "ok" Then
                res = APIResult.OK
            End If
        Catch ex As Exception
            res = APIResult.API_ERROR_CHECK_LOG
            logDiagnostic(ex.ToString, thisInstance)
        End Try
        Return res
    End Function


    ''' <summary>
    ''' eventId goes before tabIndex; success needs the exact result "OK".
    ''' </summary>
    Public Function openMarket(ByVal eventId As Integer) As APIResult Implements IBetfairAPI.openMarket
        Dim res As APIResult = APIResult.BETFAIR_API_ERROR
        Try
            Dim resOBJ As Hashtable = callAPIFunction("openMarket", eventId, tabIndex)
            If resOBJ?("result") = "OK" Then
                res = APIResult.OK
            End If
        Catch ex As Exception
            res = APIResult.API_ERROR_CHECK_LOG
            logDiagnostic(ex.ToString, thisInstance)
        End Try
        Return res
    End Function

    ''' <summary>
    ''' The four quick pick navigation calls share one shape: send the command with the current tab
    ''' and return OK only for the result "OK".
    ''' </summary>
    Public Function openFirstQuickPickMarket() As APIResult Implements IBetfairAPI.openFirstQuickPickMarket
        Dim res As APIResult = APIResult.BETFAIR_API_ERROR
        Try
            Dim resOBJ As Hashtable = callAPIFunction("openFirstQuickPickMarket", tabIndex)

            If resOBJ?("result") = "OK" Then
                res = APIResult.OK
            End If
        Catch ex As Exception
            res = APIResult.API_ERROR_CHECK_LOG
            logDiagnostic(ex.ToString, thisInstance)
        End Try
        Return res
    End Function

    Public Function openNextQuickPickMarket() As APIResult Implements IBetfairAPI.openNextQuickPickMarket
        Dim res As APIResult = APIResult.BETFAIR_API_ERROR
        Try
            Dim resOBJ As Hashtable = callAPIFunction("openNextQuickPickMarket", tabIndex)
            If resOBJ?("result") = "OK" Then
                res = APIResult.OK
            End If
        Catch ex As Exception
            res = APIResult.API_ERROR_CHECK_LOG
            logDiagnostic(ex.ToString, thisInstance)
        End Try
        Return res
    End Function

    Public Function openPreviousQuickPickMarket() As APIResult Implements IBetfairAPI.openPreviousQuickPickMarket
        Dim res As APIResult = APIResult.BETFAIR_API_ERROR
        Try
            Dim resOBJ As Hashtable = callAPIFunction("openPreviousQuickPickMarket", tabIndex)
            If resOBJ?("result") = "OK" Then
                res = APIResult.OK
            End If
        Catch ex As Exception
            res = APIResult.API_ERROR_CHECK_LOG
            logDiagnostic(ex.ToString, thisInstance)
        End Try
        Return res
    End Function

    Public Function openLastQuickPickMarket() As APIResult Implements IBetfairAPI.openLastQuickPickMarket
        Dim res As APIResult = APIResult.BETFAIR_API_ERROR
        Try
            Dim resOBJ As Hashtable = callAPIFunction("openLastQuickPickMarket", tabIndex)
            If resOBJ?("result") = "OK" Then
                res = APIResult.OK
            End If
        Catch ex As Exception
            res = APIResult.API_ERROR_CHECK_LOG
            logDiagnostic(ex.ToString, thisInstance)
        End Try
        Return res
    End Function

    ''' <summary>
    ''' The reply is ignored, so the caller gets no sign of success or timeout.
    ''' </summary>
    Public Sub greenUpAll() Implements IBetfairAPI.greenUpAll
        Try

            callAPIFunction("greenUpAll", tabIndex)

        Catch ex As Exception
            logDiagnostic(ex.ToString, thisInstance)
        End Try
        Return

    End Sub


    ''' <summary>
    ''' Copies the Bet array into parallel per-field arrays indexed alike, because the server takes
    ''' one array per field. The empty string and thisInstance fill fixed argument positions. A
    ''' Nothing bets array throws before the Try and reaches the caller. The result has one slot per
    ''' bet, all Nothing unless waitForResult is True and a reply arrived.
    ''' </summary>
    Public Function placeBets(ByRef bets() As Bet, Optional ByVal waitForResult As Boolean = True) As String() Implements IBetfairAPI.placeBets

        Dim res(bets.Length - 1) As String
        Dim eventTypeIds(bets.Length - 1) As Integer
        Dim back_layIndicators(bets.Length - 1) As String
        Dim prices(bets.Length - 1) As Double
        Dim sizes(bets.Length - 1) As Double
        Dim tokens(bets.Length - 1) As String
        Dim keepBetTypes(bets.Length - 1) As Integer
        Dim fillKillDelays(bets.Length - 1) As Double
        Dim useCustomCols(bets.Length - 1) As Integer
        Dim betCategories(bets.Length - 1) As Integer
        Dim resp As Hashtable
        Try
            For i As Integer = 0 To bets.Length - 1
                ' The server's id array is filled from each bet's selectionNumber, not its
                ' selectionId.
                eventTypeIds(i) = bets(i).selectionNumber
                ' Any betType other than BACK, UNKNOWN included, is sent as "L".
                If bets(i).betType = Bet.BetTypeEnum.BACK Then
                    back_layIndicators(i) = "B"
                Else
                    back_layIndicators(i) = "L"
                End If
                prices(i) = bets(i).price
                sizes(i) = bets(i).size
                tokens(i) = bets(i).token
                keepBetTypes(i) = bets(i).keepBetType
                fillKillDelays(i) = bets(i).fillKillDelay
                useCustomCols(i) = bets(i).useCustomCol
                betCategories(i) = bets(i).betCategory
            Next
            resp = callAPIFunction("placeBets", eventTypeIds, _
                                  back_layIndicators, prices, sizes, "", tabIndex, waitForResult, _
                                  tokens, fillKillDelays, keepBetTypes, useCustomCols, betCategories, thisInstance)
            If waitForResult AndAlso Not IsNothing(resp) AndAlso resp.ContainsKey("result") Then
                Dim i As Integer = 0
                ' Reply entries are copied in order; more entries than bets overflow res, and the
                ' logged exception leaves the slots already filled.
                For Each resval As String In CType(resp("result"), IEnumerable)
                    res(i) = resval
                    i = i + 1
                Next
            End If
        Catch ex As Exception
            logDiagnostic(ex.ToString, thisInstance)
        End Try

        Return res
    End Function

    ''' <summary>
    ''' On an "OK" errorCode the first entry of betResults supplies the cancelled size, the new bet
    ''' reference and its result code; other codes are copied into resultCode. No reply returns a
    ''' blank UpdateBetResult, and any exception returns one with "API_ERROR".
    ''' </summary>
    Public Function updateBet(ByVal ref As String, ByVal oldOdds As Double, ByVal oldStake As Double, ByVal newOdds As Double, ByVal newStake As Double) As UpdateBetResult Implements IBetfairAPI.updateBet
        Dim updRes As UpdateBetResult
        Try
            updRes = New UpdateBetResult
            Dim resOBJ As Hashtable = callAPIFunction("updateBet", ref, oldOdds, oldStake, newOdds, newStake, tabIndex)
            If Not IsNothing(resOBJ) Then
                If resOBJ("errorCode") = "OK" Then
                    updRes.stakeCancelled = CType(resOBJ("betResults")(0)("sizeCancelled"), Double)
                    updRes.newRef = CType(resOBJ("betResults")(0)("newBetId"), String)
                    updRes.resultCode = resOBJ("betResults")(0)("resultCode")
                Else
                    updRes.resultCode = CType(resOBJ.Item("errorCode"), String)
                End If
            End If


        Catch ex As Exception
            updRes = New UpdateBetResult
            updRes.resultCode = "API_ERROR"
        End Try
        Return updRes
    End Function

    Public Function updateBetPersistence(ByVal ref As String, ByVal betPersistence As Bet.KeepBetTypeEnum) As UpdateBetResult Implements IBetfairAPI.updateBetPersistence
        Dim updRes As UpdateBetResult
        Try
            updRes = New UpdateBetResult

            ' The enum goes out as its Integer value.
            Dim intBet As Integer = CType(betPersistence, Integer)
            Dim resOBJ As Hashtable = callAPIFunction("updateBetPersistence", ref, intBet, tabIndex)
            If Not IsNothing(resOBJ) Then
                If resOBJ("errorCode") = "OK" Then
                    ' Only the first betResults entry's code is used; no reply gives a blank
                    ' result and an exception gives "API_ERROR".
                    updRes.resultCode = CType(resOBJ("betResults")(0)("resultCode"), String)
                Else
                    updRes.resultCode = CType(resOBJ.Item("errorCode"), String)
                End If
            End If


        Catch ex As Exception
            updRes = New UpdateBetResult
            updRes.resultCode = "API_ERROR"
        End Try
        Return updRes

    End Function

    ''' <summary>
    ''' The tabIndex parameter hides the property. Success needs a result that converts to True, and
    ''' no reply converts to False.
    ''' </summary>
    Public Function addMarketToQuickPick(ByVal marketId As Integer, ByVal tabIndex As Integer) As APIResult Implements IBetfairAPI.addMarketToQuickPick
        Dim res As APIResult = APIResult.BETFAIR_API_ERROR

        Try
            Dim resp As Hashtable = callAPIFunction("addMarketToQuickPick", marketId, tabIndex)
            If CType(resp?("result"), Boolean) Then
                res = APIResult.OK
            End If
        Catch ex As Exception
            res = APIResult.API_ERROR_CHECK_LOG
            logDiagnostic(ex.ToString, thisInstance)
        End Try
        Return res
    End Function

    ''' <summary>
    ''' Sends the after-off flag and the time before off ahead of tabIndex; success needs the exact
    ''' result "OK".
    ''' </summary>
    Public Function setQuickPickAutoSelect(ByVal waitUntilAfterOff As Boolean, ByVal timeBeforeOff As Integer) As APIResult Implements IBetfairAPI.setQuickPickAutoSelect
        Dim res As APIResult = APIResult.BETFAIR_API_ERROR
        Try
            Dim resOBJ As Hashtable = callAPIFunction("setQuickPickAutoSelect", waitUntilAfterOff, timeBeforeOff, tabIndex)
            If resOBJ?("result") = "OK" Then
                res = APIResult.OK
            End If
        Catch ex As Exception
            res = APIResult.API_ERROR_CHECK_LOG
            logDiagnostic(ex.ToString, thisInstance)
        End Try
        Return res
    End Function

    ''' <summary>
    ''' Sends only the workbook and worksheet names, no tab. Every outcome, timeout and exception
    ''' included, is discarded without logging.
    ''' </summary>
    Public Sub processExcelTriggers(ByVal workbookName As String, ByVal worksheetName As String) Implements IBetfairAPI.processExcelTriggers

        Try

            callAPIFunction("processExcelTriggers", workbookName, worksheetName)

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Success needs a result that converts to True; no reply returns BETFAIR_API_ERROR.
    ''' </summary>
    Public Function refreshMarkets() As APIResult Implements IBetfairAPI.refreshMarkets
        Dim res As APIResult = APIResult.BETFAIR_API_ERROR
        Try
            Dim resp As Hashtable = callAPIFunction("refreshMarkets", tabIndex)
            If CType(resp?("result"), Boolean) Then
                res = APIResult.OK
            End If
        Catch ex As Exception
            res = APIResult.API_ERROR_CHECK_LOG
            logDiagnostic(ex.ToString, thisInstance)
        End Try
        Return res
    End Function

    ''' <summary>
    ''' The enum goes out as its value. Unlike the open* methods, an exception is logged but leaves
    ''' BETFAIR_API_ERROR rather than API_ERROR_CHECK_LOG.
    ''' </summary>
    Public Function loadQuickPickList(ByVal marketType As QuickPickMarketType, Optional ByVal clearExisting As Boolean = True) As APIResult Implements IBetfairAPI.loadQuickPickList
        Dim res As APIResult = APIResult.BETFAIR_API_ERROR
        Try
            Dim resOBJ As Hashtable = callAPIFunction("loadQuickPickList", marketType, clearExisting, tabIndex)
            If resOBJ?("result") = "OK" Then
                res = APIResult.OK
            End If
        Catch ex As Exception
            logDiagnostic(ex.ToString, thisInstance)
        End Try
        Return res
    End Function

    ''' <summary>
    ''' Always sends 0 as the tab argument. No reply converts to 0, so -1 appears only when the
    ''' conversion throws.
    ''' </summary>
    Public Function addTabPage() As Integer Implements IBetfairAPI.addTabPage
        Dim res As Integer = -1
        Try
            Dim resp As Hashtable = callAPIFunction("addTabPage", 0)
            res = CType(resp?("result"), Integer)
        Catch ex As Exception
            logDiagnostic(ex.ToString, thisInstance)
        End Try
        Return res

    End Function

    ''' <summary>
    ''' The tabIndex parameter hides the property. -1 is returned for no reply or a non-numeric
    ''' result, otherwise the server's number.
    ''' </summary>
    Public Function deleteTabPage(ByVal tabIndex As Integer) As Integer Implements IBetfairAPI.deleteTabPage
        Dim res As Integer = -1
        Try
            Dim resp As Hashtable = callAPIFunction("deleteTabPage", tabIndex)
            If Not IsNothing(resp) Then
                If IsNumeric(resp("result")) Then
                    res = CType(resp("result"), Integer)
                Else
                    res = -1
                End If
            End If
        Catch ex As Exception
            logDiagnostic(ex.ToString, thisInstance)
        End Try
        Return res
    End Function


    ''' <summary>
    ''' There is no ?. here, so no reply throws a NullReferenceException, which is logged, and a
    ''' Balance with default figures comes back. A conversion error part way leaves the earlier
    ''' fields set.
    ''' </summary>
    Public Function getBalance() As Balance Implements IBetfairAPI.getBalance
        Dim balanceObj As New Balance
        Try
            Dim resp As Hashtable = callAPIFunction("getBalance", tabIndex)
            balanceObj.availBalance = CType(resp("availBalance"), Double)
            balanceObj.balance = CType(resp("balance"), Double)
            balanceObj.exposure = CType(resp("exposure"), Double)
        Catch ex As Exception
            logDiagnostic(ex.ToString, thisInstance)
        End Try
        Return balanceObj
    End Function

    ''' <summary>
    ''' Decodes the "|" separated bet text into unique Bets using the same field layout and merge
    ''' rule as raiseBetsUpdatedEvent. Empty text returns Nothing; text that yields no record
    ''' returns a zero-length array. Any parse error is logged and also returns Nothing.
    ''' </summary>
    Public Function getBets() As Bet() Implements IBetfairAPI.getBets

        Try

            Dim resp As Hashtable = callAPIFunction("getBets", tabIndex)
            ' Get the result.
            Dim unmatchedBets As String = CType(resp?("result"), String)
            Dim layer As Integer
            Dim curLayerHash As New Hashtable
            If unmatchedBets <> "" Then
                Dim Toks() As String = Split(unmatchedBets, "|")
                Dim largetoks() As String
                ' Stopping at Length - 2 skips the piece after the last "|", so a record is read
                ' only when followed by "|": "r1|r2|" reads two records, while "r1|r2" reads only
                ' r1.
                For layer = 0 To Toks.Length - 2
                    largetoks = Split(Toks(layer), "~")
                    Dim betDetail As New Bet
                    If Not curLayerHash.ContainsKey(largetoks(1)) Then
                        betDetail.selectionName = largetoks(0)
                        betDetail.ref = largetoks(1)
                        If largetoks(3) = "B" Then
                            betDetail.betType = Bet.BetTypeEnum.BACK
                        Else
                            betDetail.betType = Bet.BetTypeEnum.LAY
                        End If
                        betDetail.size = CType(getVal(largetoks(18)), Double)
                        betDetail.price = CType(getVal(largetoks(17)), Double)
                        betDetail.sizeCancelled = CType(getVal(largetoks(23)), Double)
                        If largetoks(6) = "M" Then
                            betDetail.betStatus = Bet.BetStatusEnum.MATCHED
                            betDetail.avgPrice = CType(getVal(largetoks(5)), Double)
                            betDetail.matchedSize = CType(getVal(largetoks(4)), Double)
                            betDetail.remainingSize = betDetail.size - betDetail.matchedSize - betDetail.sizeCancelled
                        Else

                            betDetail.betStatus = Bet.BetStatusEnum.UNMATCHED
                            betDetail.avgPrice = 0
                            betDetail.remainingSize = CType(getVal(largetoks(4)), Double) - betDetail.sizeCancelled
                            betDetail.matchedSize = betDetail.size - betDetail.remainingSize
                        End If

                        ' Selection and market ids use plain Val, so a comma-decimal culture makes
                        ' no difference here.
                        betDetail.selectionId = CType(Val(largetoks(7)), Integer)
                        betDetail.handicap = CType(getVal(largetoks(8)), Double)
                        betDetail.marketId = CType(Val(largetoks(9)), Integer)
                        Select Case largetoks(10)
                            Case "E", "NONE"
                                betDetail.betCategory = Bet.BetCategoryEnum.NORMAL
                            Case "M"
                                betDetail.betCategory = Bet.BetCategoryEnum.SP
                                ' For SP bets ("M") the stake is re-read from field 13 after the
                                ' size sums above have already used field 18.
                                betDetail.size = CType(getVal(largetoks(13)), Double)
                            Case "L"
                                betDetail.betCategory = Bet.BetCategoryEnum.SP_WITH_LIMIT
                        End Select
                        betDetail.profit = CType(getVal(largetoks(11)), Double)
                        betDetail.result = largetoks(12)
                        If IsDate(largetoks(14)) Then
                            betDetail.placedDate = CType(largetoks(14), Date)
                            betDetail.placedDate = betDetail.placedDate.ToLocalTime
                        End If
                        If IsDate(largetoks(15)) Then
                            betDetail.matchedDate = CType(largetoks(15), Date)
                            betDetail.matchedDate = betDetail.matchedDate.ToLocalTime
                        End If
                        If IsDate(largetoks(16)) Then
                            betDetail.cancelledDate = CType(largetoks(16), Date)
                            betDetail.cancelledDate = betDetail.cancelledDate.ToLocalTime
                        End If
                        If IsDate(largetoks(24)) Then
                            betDetail.cancelledDate = CType(largetoks(24), Date)
                        End If

                        Select Case largetoks(19)
                            Case "NONE"
                                betDetail.keepBetType = Bet.KeepBetTypeEnum.CANCEL_IN_PLAY
                            Case "IP"
                                betDetail.keepBetType = Bet.KeepBetTypeEnum.KEEP_IN_PLAY
                            Case "SP"
                                betDetail.keepBetType = Bet.KeepBetTypeEnum.SP_IN_PLAY
                        End Select
                        betDetail.token = largetoks(20)
                        betDetail.fillKillDelay = CType(largetoks(21), Double)
                        betDetail.tabIndex = CType(largetoks(22), Integer)
                        curLayerHash.Add(betDetail.ref, betDetail)
                    Else
                        With CType(curLayerHash(largetoks(1)), Bet)
                            If .betStatus = Bet.BetStatusEnum.UNMATCHED Then
                                'first unmatched part of bet found
                                .avgPrice = CType(getVal(largetoks(5)), Double)
                            End If
                            .betStatus = Bet.BetStatusEnum.PARTIALLY_MATCHED
                        End With
                    End If

                Next
                ' A count of 0 gives ReDim (-1), a zero-length array, rather than Nothing.
                Dim uniqueBets(curLayerHash.Count - 1) As Bet
                curLayerHash.Values.CopyTo(uniqueBets, 0)
                Return uniqueBets
            Else
                Return Nothing

            End If


        Catch ex As Exception
            logDiagnostic(ex.ToString, thisInstance)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Decodes the same 28-field price record as raisePricesUpdatedEvent and applies the non-runner
    ''' filter: a flag of "0" is always kept, "1" only when includeNonRunners is True, and any other
    ''' value is dropped. The last "|" piece is skipped as in getBets. Empty text, no reply or an
    ''' exception gives a one-element array whose element is not filled in. If no selection passes
    ''' the filter, Nothing is returned.
    ''' </summary>
    Public Function getPrices() As Price() Implements IBetfairAPI.getPrices
        Try
            Dim resp As Hashtable = callAPIFunction("getPrices", tabIndex)
            Dim listPrices As String = CType(resp?("result"), String)

            If listPrices <> "" Then
                Dim toks1() As String = Split(listPrices, "|")

                Dim selCnt As Integer = -1
                Dim prices() As Price = Nothing

                For selec As Integer = 0 To toks1.Length - 2
                    Dim selecs() As String = Split(toks1(selec), "~")
                    If ((selecs(21) = "0") Or ((selecs(21) = "1") And inclNonRunners)) Then
                        selCnt = selCnt + 1
                        ReDim Preserve prices(selCnt)
                        prices(selec) = New Price
                        prices(selec).selection = selecs(0)
                        prices(selec).backOdds3 = CType(getVal(selecs(1)), Double)
                        prices(selec).backMoney3 = CType(getVal(selecs(2)), Double)
                        prices(selec).backOdds2 = CType(getVal(selecs(3)), Double)
                        prices(selec).backMoney2 = CType(getVal(selecs(4)), Double)
                        prices(selec).backOdds1 = CType(getVal(selecs(5)), Double)
                        prices(selec).backMoney1 = CType(getVal(selecs(6)), Double)
                        prices(selec).layOdds1 = CType(getVal(selecs(7)), Double)
                        prices(selec).layMoney1 = CType(getVal(selecs(8)), Double)
                        prices(selec).layOdds2 = CType(getVal(selecs(9)), Double)
                        prices(selec).layMoney2 = CType(getVal(selecs(10)), Double)
                        prices(selec).layOdds3 = CType(getVal(selecs(11)), Double)
                        prices(selec).layMoney3 = CType(getVal(selecs(12)), Double)
                        prices(selec).liability = CType(getVal(selecs(13)), Double)
                        prices(selec).reductionFactor = CType(getVal(selecs(14)), Double)
                        prices(selec).lastMatched = CType(getVal(selecs(15)), Double)
                        prices(selec).totalMatched = CType(getVal(selecs(16)), Double)
                        prices(selec).averagePriceMatched = CType(getVal(selecs(17)), Double)
                        ' As in raisePricesUpdatedEvent, only the exact text "False" clears the
                        ' flag.
                        If selecs(18) = "False" Then
                            prices(selec).inPlay = False
                        Else
                            prices(selec).inPlay = True
                        End If
                        If selecs(19) = "False" Then
                            prices(selec).suspended = False
                        Else
                            prices(selec).suspended = True
                        End If
                        If selecs(20) = "False" Then
                            prices(selec).closed = False
                        Else
                            prices(selec).closed = True
                        End If
                        prices(selec).timeOfWithdrawal = selecs(22)
                        If selecs(21) = "0" Then
                            prices(selec).nonRunner = False
                        Else
                            prices(selec).nonRunner = True
                        End If
                        prices(selec).marketId = selecs(23)
                        prices(selec).numberOfWinners = CType(getVal(selecs(24)), Integer)
                        prices(selec).inPlayDelay = CType(getVal(selecs(25)), Integer)
                        prices(selec).selectionId = CType(getVal(selecs(26)), Integer)
                        prices(selec).sp = getVal(selecs(27))
                    End If
                Next
                Return prices
            End If


            Dim outprice(0) As Price
            Return outprice
        Catch ex As Exception
            logDiagnostic(ex.ToString, thisInstance)
            Dim outprice(0) As Price
            Return outprice
        End Try
    End Function

    ''' <summary>
    ''' No reply converts to 0; -1 comes back only when the call or conversion throws.
    ''' </summary>
    Public Function getDaysSinceLastRun(ByVal horse As String) As Integer Implements IBetfairAPI.getDaysSinceLastRun
        Try
            Dim resOBJ As Hashtable = callAPIFunction("getDaysSinceLastRun", horse, tabIndex)
            Return CType(resOBJ?("result"), Integer)

        Catch ex As Exception
            logDiagnostic(ex.ToString, thisInstance)
        End Try
        Return -1

    End Function

    ''' <summary>
    ''' No reply returns a Nothing string, not ""; "" is returned only after an exception.
    ''' </summary>
    Public Function getHorseForm(ByVal horse As String) As String Implements IBetfairAPI.getHorseForm
        Try
            Dim resOBJ As Hashtable = callAPIFunction("getHorseForm", horse, tabIndex)
            Return CType(resOBJ?("result"), String)

        Catch ex As Exception
            logDiagnostic(ex.ToString, thisInstance)
        End Try

        Return ""

    End Function

    ''' <summary>
    ''' Each metadata field comes from its own reply key as text. No reply returns an object with
    ''' default fields, and a failing key leaves the fields before it set.
    ''' </summary>
    Public Function getMetaData(ByVal horse As String) As SelectionMetaData Implements IBetfairAPI.getMetaData
        Dim selMetaData As New SelectionMetaData
        Try
            Dim resp As Hashtable = callAPIFunction("getMetaData", horse, tabIndex)
            If Not IsNothing(resp) Then
                selMetaData.selection = CType(resp("selection"), String)
                selMetaData.dam = CType(resp("dam"), String)
                selMetaData.form = CType(resp("form"), String)
                selMetaData.stallDraw = CType(resp("stallDraw"), String)
                selMetaData.bred = CType(resp("bred"), String)
                selMetaData.saddleCloth = CType(resp("saddleCloth"), String)
                selMetaData.ageWeight = CType(resp("ageWeight"), String)
                selMetaData.colourSex = CType(resp("colourSex"), String)
                selMetaData.damSire = CType(resp("damSire"), String)
                selMetaData.daysSinceLastRun = CType(resp("daysSinceLastRun"), String)
                selMetaData.forecastPrice = CType(resp("forecastPrice"), String)
                selMetaData.jockey = CType(resp("jockey"), String)
                selMetaData.jockeyClaim = CType(resp("jockeyClaim"), String)
                selMetaData.officialRating = CType(resp("officialRating"), String)
                selMetaData.owner = CType(resp("owner"), String)
                selMetaData.sire = CType(resp("sire"), String)
                selMetaData.trainer = CType(resp("trainer"), String)
                selMetaData.wearing = CType(resp("wearing"), String)
            End If
        Catch ex As Exception
            logDiagnostic(ex.ToString, thisInstance)
        End Try
        Return selMetaData
    End Function

    ''' <summary>
    ''' No reply converts to 0; -1 only on an exception.
    ''' </summary>
    Public Function getSaddleCloth(ByVal horse As String) As Integer Implements IBetfairAPI.getSaddleCloth
        Dim result As Integer
        Try
            Dim resp As Hashtable = callAPIFunction("getSaddleCloth", horse, tabIndex)
            result = CType(resp?("result"), Integer)
        Catch ex As Exception
            logDiagnostic(ex.ToString, thisInstance)
            Return -1
        End Try
        Return result
    End Function

    ''' <summary>
    ''' No reply gives Nothing; "" only after an exception.
    ''' </summary>
    Public Function getUserName() As String Implements IBetfairAPI.getUserName
        Try
            Dim resp As Hashtable = callAPIFunction("getUserName", tabIndex)
            Return CType(resp?("result"), String)
        Catch ex As Exception
            logDiagnostic(ex.ToString, thisInstance)
        End Try

        Return ""
    End Function

    ''' <summary>
    ''' Sends the refs, the wait flag and thisInstance, but no tab. With a reply it parses the same
    ''' 24-field "|" records as raiseGetBetStatusComplete. With waitForResult False or no reply, the
    ''' one-blank-Bet array is returned, and the getBetStatusComplete event is then the only path
    ''' for the data.
    ''' </summary>
    Public Function getBetStatus(ByRef ref() As String, Optional ByVal waitForResult As Boolean = True) As Bet() Implements IBetfairAPI.getBetStatus
        Dim newBet As Bet
        Dim bets(0) As Bet
        Dim betIndex As Integer = -1
        Try
            bets(0) = New Bet
            Dim resp As Hashtable = callAPIFunction("getBetStatus", ref, waitForResult, thisInstance)
            If waitForResult And Not IsNothing(resp) Then

                ' An empty result still splits into one empty record, whose missing fields throw;
                ' the catch then returns what was built, the blank placeholder at least.
                For Each Str As String In Split(CType(resp("result"), String), "~")
                    newBet = New Bet
                    Dim arr() As String = Split(Str, "|")
                    newBet.ref = arr(0)
                    newBet.avgPrice = getVal(arr(1))
                    Select Case arr(2)
                        Case "M"
                            newBet.betStatus = Bet.BetStatusEnum.MATCHED
                        Case "U"
                            newBet.betStatus = Bet.BetStatusEnum.UNMATCHED
                        Case "MU"
                            newBet.betStatus = Bet.BetStatusEnum.PARTIALLY_MATCHED
                    End Select
                    If arr(3) = "B" Then
                        newBet.betType = Bet.BetTypeEnum.BACK
                    Else
                        newBet.betType = Bet.BetTypeEnum.LAY
                    End If
                    Select Case arr(4)
                        Case "E", "NONE"
                            newBet.betCategory = Bet.BetCategoryEnum.NORMAL
                        Case "M"
                            newBet.betCategory = Bet.BetCategoryEnum.SP
                        Case "L"
                            newBet.betCategory = Bet.BetCategoryEnum.SP_WITH_LIMIT
                    End Select
                    Select Case arr(5)
                        Case "NONE"
                            newBet.keepBetType = Bet.KeepBetTypeEnum.CANCEL_IN_PLAY
                        Case "IP"
                            newBet.keepBetType = Bet.KeepBetTypeEnum.KEEP_IN_PLAY
                        Case "SP"
                            newBet.keepBetType = Bet.KeepBetTypeEnum.SP_IN_PLAY
                    End Select
                    If arr(6) <> "" Then
                        newBet.placedDate = CType(arr(6), Date)
                    End If
                    If arr(7) <> "" Then
                        newBet.matchedDate = CType(arr(7), Date)
                    End If
                    If arr(8) <> "" Then
                        newBet.cancelledDate = CType(arr(8), Date)
                    End If
                    newBet.matchedSize = getVal(arr(9))
                    newBet.price = getVal(arr(10))
                    newBet.remainingSize = getVal(arr(11))
                    newBet.size = getVal(arr(12))
                    newBet.selectionId = CType(getVal(arr(13)), Integer)
                    newBet.handicap = getVal(arr(14))
                    newBet.selectionName = arr(15)
                    newBet.profit = CType(arr(16), Double)
                    If newBet.profit <> 0 Then
                        If newBet.profit < 0 Then
                            newBet.result = "LOSE"
                        Else
                            newBet.result = "WIN"
                        End If
                    End If
                    newBet.marketId = CType(arr(17), Integer)

                    newBet.errorCode = arr(18)
                    newBet.sizeCancelled = getVal(arr(19))

                    If IsDate(arr(20)) Then
                        newBet.cancelledDate = CType(arr(20), Date)
                    End If

                    newBet.fillKillDelay = getVal(arr(21))
                    newBet.tabIndex = CType(arr(22), Integer)
                    newBet.token = arr(23)
                    ' Overrides the server's status from the sizes: size 10 with matched 4 becomes
                    ' PARTIALLY_MATCHED whatever field 2 said, while matched 10 of 10 keeps the
                    ' server's status.
                    If newBet.matchedSize > 0 And newBet.matchedSize < newBet.size Then
                        newBet.betStatus = Bet.BetStatusEnum.PARTIALLY_MATCHED
                    End If
                    betIndex = betIndex + 1
                    ReDim Preserve bets(betIndex)
                    bets(betIndex) = newBet

                Next
            End If
        Catch ex As Exception
            logDiagnostic(ex.ToString, thisInstance)
        End Try
        Return bets
    End Function

    ''' <summary>
    ''' Makes up to five requests, sleeping 200 ms after each of the first four empty or Nothing
    ''' results, so the added wait is at most 800 ms on top of the calls themselves. After five
    ''' misses the last result, "" or Nothing, is returned.
    ''' </summary>
    Public Function getMarketDepthString() As String Implements IBetfairAPI.getMarketDepthString
        Dim res As String = ""
        Dim trycount As Integer
        Do
            Try
                trycount = trycount + 1
                Dim resp As Hashtable = callAPIFunction("getMarketDepthString", tabIndex)
                res = CType(resp?("result"), String)
                If res = "" And trycount < 5 Then
                    Thread.Sleep(200)
                End If
            Catch ex As Exception
            End Try
        Loop Until trycount = 5 Or res <> ""
        Return res

    End Function

    ''' <summary>
    ''' Starts with a placeholder BfSport("", 0), which is returned when no reply arrives. Once a
    ''' reply arrives each "name|id" string becomes a BfSport, and an empty list leaves one Nothing
    ''' entry. A bad entry stops the loop silently, leaving a Nothing in its slot.
    ''' </summary>
    Public Function getSports() As BfSport() Implements IBetfairAPI.getSports
        Dim res As New BfSport("", 0)
        Dim betfairSports(0) As BfSport
        betfairSports(0) = res
        Try
            Dim resOBJ As Hashtable = callAPIFunction("getSports", tabIndex)
            If Not IsNothing(resOBJ) Then
                Dim sportsData As ArrayList = CType(resOBJ("result"), ArrayList)
                Dim tokens() As String
                Dim i As Integer = -1
                betfairSports(0) = Nothing
                For Each sport As String In sportsData
                    i = i + 1
                    ReDim Preserve betfairSports(i)
                    tokens = Split(sport, "|")
                    betfairSports(i) = New BfSport(tokens(0), CType(tokens(1), Integer))

                Next
            End If
        Catch ex As Exception

        End Try
        Return betfairSports
    End Function

    ''' <summary>
    ''' Each event string is "|" separated: token 0 goes in as the fifth constructor argument,
    ''' tokens 1 to 4 as the first four, then token 5 and an optional token 6 that defaults to "".
    ''' Fewer than six tokens throw and are swallowed, leaving the array built so far. No reply
    ''' returns the placeholder event.
    ''' </summary>
    Public Function getEvents(ByVal eventId As Double) As BfEvent() Implements IBetfairAPI.getEvents
        Dim res As New BfEvent("", 0, Date.MinValue, 0, 0, "", "")
        Dim events(0) As BfEvent
        events(0) = res
        Try
            Dim resOBJ As Hashtable = callAPIFunction("getEvents", eventId, tabIndex)
            If Not IsNothing(resOBJ) Then
                Dim eventsData As ArrayList = CType(resOBJ("result"), ArrayList)
                Dim tokens() As String
                Dim counter As Integer = -1
                events(0) = Nothing
                For Each ev As String In eventsData
                    counter = counter + 1
                    ReDim Preserve events(counter)
                    tokens = Split(ev, "|")
                    If tokens.Length >= 7 Then
                        events(counter) = New BfEvent(tokens(1), CType(tokens(2), Integer), CType(tokens(3), Date), CType(tokens(4), Integer), tokens(0), tokens(5), tokens(6))
                    Else
                        events(counter) = New BfEvent(tokens(1), CType(tokens(2), Integer), CType(tokens(3), Date), CType(tokens(4), Integer), tokens(0), tokens(5), "")
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
        Return events
    End Function

    ''' <summary>
    ''' Parses "|" separated records of 24 "~" fields into TpdSelection objects; empty pieces are
    ''' skipped. Empty text or no reply returns a single blank TpdSelection, and an exception is
    ''' logged and gives the same.
    ''' </summary>
    Public Function getTpd() As TpdSelection() Implements IBetfairAPI.getTpd
        Try
            Dim resOBJ As Hashtable = callAPIFunction("getTpd", tabIndex)
            Dim tpdstr As String = CType(resOBJ?("result"), String)
            If tpdstr <> "" Then
                Dim selArr() As String = Split(tpdstr, "|")
                Dim selIdx As Integer = -1
                Dim selections() As TpdSelection = Nothing
                For i As Integer = 0 To selArr.Length - 1
                    If selArr(i) <> "" Then
                        Dim itemArr() As String = Split(selArr(i), "~")
                        selIdx = selIdx + 1
                        ReDim Preserve selections(selIdx)
                        selections(i) = New TpdSelection
                        selections(i).marketId = CType(itemArr(0), Integer)
                        selections(i).selectionId = CType(itemArr(1), Integer)
                        selections(i).distanceToGoInMetres = CType(itemArr(2), Double)
                        selections(i).fastestSpeed = CType(itemArr(3), Double)
                        selections(i).leaderDirection = CType(itemArr(4), Integer)
                        selections(i).leaderDistance = CType(itemArr(5), Double)
                        selections(i).leaderSpeed = CType(itemArr(6), Double)
                        selections(i).runningTimeInSeconds = CType(itemArr(7), Double)
                        selections(i).slowestSpeed = CType(itemArr(8), Double)
                        selections(i).timestamp = CType(itemArr(9), Date)
                        selections(i).totalDistanceInMetres = CType(itemArr(10), Double)
                        selections(i).saddleCloth = CType(itemArr(11), String)
                        selections(i).active = CType(itemArr(12), Integer)
                        selections(i).cadenceError = CType(itemArr(13), Double)
                        selections(i).metresBackFromLeader = CType(itemArr(14), Double)
                        selections(i).progress = CType(itemArr(15), Double)
                        selections(i).runningOrder = CType(itemArr(16), Integer)
                        selections(i).speed = CType(itemArr(17), Double)
                        selections(i).speedCoursePar = CType(itemArr(18), Double)
                        selections(i).speedRanking = CType(itemArr(19), Integer)
                        selections(i).strideFrequency = CType(itemArr(20), Double)
                        selections(i).strideFrequencyCoursePar = CType(itemArr(21), Double)
                        selections(i).velocityError = CType(itemArr(22), Double)
                        selections(i).VelocityFluctuation = CType(itemArr(23), Double)
                    End If

                Next
                Return selections
            Else
                Dim selArr() As TpdSelection = {New TpdSelection}
                Return selArr
            End If
        Catch ex As Exception
            logDiagnostic(ex.ToString, thisInstance)
            Dim selArr() As TpdSelection = {New TpdSelection}
            Return selArr
        End Try
    End Function

    ''' <summary>
    ''' Detaches this instance's handlers and removes it from the shared list. Only the last
    ''' instance to leave disposes every pipe client and the trace listener. A later new instance
    ''' rebuilds both, because createLogFiles and init test for their absence.
    ''' </summary>
    Private Sub cleanup()
        logDiagnostic("COM instance cleaning up.", thisInstance)
        RemoveHandler PipeRequestClient.eventReceived, AddressOf eventReceived
        RemoveHandler AppDomain.CurrentDomain.DomainUnload, AddressOf OnDomainUnload
        instances.Remove(Me)
        If instances.Count = 0 Then ' last instance quits
            For Each de As DictionaryEntry In pipeClients
                CType(de.Value, PipeRequestClient).Dispose()
            Next
            pipeClients.Clear()
            If Not IsNothing(objTraceListener) Then
                Trace.Listeners.Remove(objTraceListener)
                objTraceListener.Close()
                objTraceListener.Dispose()
                objTraceListener = Nothing
            End If
        End If
    End Sub
    ''' <summary>
    ''' The disposing flag is not consulted; cleanup runs once either way, and the flag is set after
    ''' it so a second call does nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposed Then
            cleanup()
            Me.disposed = True
        End If
    End Sub

    ''' <summary>
    ''' Also reached through OnDomainUnload; SuppressFinalize is called even though no finalizer is
    ''' declared here.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Fixed numeric values returned to COM callers. OK marks success, BETFAIR_API_ERROR is the
    ''' usual default when the reply is missing or not a success, and API_ERROR_CHECK_LOG is set
    ''' when an exception was caught.
    ''' </summary>
    Public Enum APIResult As Integer
        OK = 1
        BETFAIR_API_ERROR = 2
        API_ERROR_CHECK_LOG = 3
        INVALID_PARAMETERS = 4
    End Enum

    ''' <summary>
    ''' Passed to loadQuickPickList as its Integer value, so the numbers must stay as they are for
    ''' the server to read them.
    ''' </summary>
    Public Enum QuickPickMarketType As Integer
        UK_HORSE_RACING_WIN = 1
        UK_HORSE_RACING_PLACE = 2
        IRE_HORSE_RACING_WIN = 3
        IRE_HORSE_RACING_PLACE = 4
        US_HORSE_RACING_WIN = 5
        US_HORSE_RACING_PLACE = 6
        AUS_HORSE_RACING_WIN = 7
        AUS_HORSE_RACING_PLACE = 8
        RSA_HORSE_RACING_WIN = 9
        UK_GREYHOUNDS_WIN = 10
        AUS_HORSE_RACING_WIN_GALLOPS = 11
        AUS_HORSE_RACING_WIN_HARNESS = 12
        AUS_HORSE_RACING_PLACE_GALLOPS = 13
        AUS_HORSE_RACING_PLACE_HARNESS = 14
        NZL_HORSE_RACING_WIN = 15
        NZL_HORSE_RACING_PLACE = 16
        NZL_HORSE_RACING_WIN_GALLOPS = 17
        NZL_HORSE_RACING_WIN_HARNESS = 18
        RSA_HORSE_RACING_PLACE = 19
        UAE_HORSE_RACING_WIN = 20
        UAE_HORSE_RACING_PLACE = 21
        FRA_HORSE_RACING_WIN = 22
        FRA_HORSE_RACING_PLACE = 23
        GER_HORSE_RACING_WIN = 24
        GER_HORSE_RACING_PLACE = 25
        UK_GREYHOUNDS_PLACE = 26
        UK_GREYHOUNDS_WIN_BAGS = 27
        UK_GREYHOUNDS_WIN_EVENING = 28
        UK_GREYHOUNDS_WIN_TELEVISED = 29
        AUS_GREYHOUNDS_WIN = 30
        UK_GREYHOUNDS_FC = 31
        SOCCER_MATCH = 32
        SOCCER_CORRECT_SCORE = 33
        TENNIS_MATCH = 34
        MLB_BASEBALL = 35
    End Enum
End Class
