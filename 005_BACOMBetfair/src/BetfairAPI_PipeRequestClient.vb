' Sends function calls as one-line JSON to a local named-pipe server and receives the server's
' events on a second pipe. FunctionRequest renders the call. callAPIFunction passes it to
' sendRequest, which hands it through the shared serverRequest structure to a background request
' thread that writes the line and reads one reply line. A second background thread raises
' eventReceived for each event line. The ManualResetEvents carry these hand-offs and mark live
' connections, so each request restarts any listener whose pipe has dropped.
Imports System
Imports System.Collections
Imports System.IO
Imports System.IO.Pipes
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Threading

Public Class FunctionRequest
    Private _FunctionName As String
    Property FunctionName() As String
        Get
            Return _FunctionName
        End Get
        Set(ByVal value As String)
            _FunctionName = value
        End Set
    End Property

    ''' <summary>
    ''' Arguments is walked late-bound with For Each, so it must be an array or another enumerable.
    ''' Any other value makes getJson fail and return an empty string.
    ''' </summary>
    Private _Arguments As Object
    Property Arguments() As Object
        Get
            Return _Arguments
        End Get
        Set(ByVal value As Object)
            _Arguments = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to True, so Nothing arguments are sent as null unless the caller turns this off, as
    ''' callAPIFunction does.
    ''' </summary>
    Private _includeNull As Boolean = True
    Property includeNull() As Boolean
        Get
            Return _includeNull
        End Get
        Set(ByVal value As Boolean)
            _includeNull = value
        End Set
    End Property

    Public Function getJson() As String
        Dim currentThread As Thread = Thread.CurrentThread
        Dim initialCultureInfo As Global.System.Globalization.CultureInfo = currentThread.CurrentCulture
        ' Numbers are appended by string concatenation, which formats with the current culture.
        ' Switching to en-US with a "." separator keeps 2.5 from becoming 2,5 under a German
        ' culture. The Finally block restores the caller's culture even when building fails.
        currentThread.CurrentCulture = New Global.System.Globalization.CultureInfo("en-US")
        currentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator = "."
        currentThread.CurrentCulture.NumberFormat.NumberGroupSeparator = ","

        Try
            Dim sb As New StringBuilder
            Dim fn As String = "FunctionName"
            ' Braces are doubled because String.Format treats single braces as placeholders. For
            ' the name "bets" this writes {"FunctionName":"bets","Arguments":[ into the builder.
            sb.Append(String.Format("{{""{0}"":""{1}"",""Arguments"":[", fn, FunctionName))
            If IsNothing(Arguments) = False Then
                For Each arg In Arguments
                    ' Only one level of nesting is handled. Each element is written quoted and
                    ' escaped if it is a String, as true, false or null, or else unquoted.
                    If TypeOf arg Is Array Then
                        sb.Append("[")
                        For Each item In arg
                            If TypeOf item Is String Then
                                sb.Append("""" & jsonEscape(CStr(item)) & """,")
                            ElseIf TypeOf item Is Boolean Then
                                sb.Append(item.ToString.ToLower & ",")
                            ElseIf IsNothing(item) Then
                                ' Inside a nested array, Nothing is always written as null,
                                ' whatever includeNull says.
                                sb.Append("null,")
                            Else
                                sb.Append(item & ",")
                            End If
                        Next
                        ' Drops the trailing comma after the last element. An empty inner array
                        ' leaves "[" as the last character, so nothing is removed and the result
                        ' is [].
                        If sb(sb.Length - 1) = ","c Then sb.Remove(sb.Length - 1, 1)
                        sb.Append("],")
                    ElseIf IsNothing(arg) = False Then
                        If TypeOf arg Is String Then
                            sb.Append("""" & jsonEscape(CStr(arg)) & """,")
                        ElseIf TypeOf arg Is Boolean Then
                            sb.Append(arg.ToString.ToLower & ",")
                        Else
                            sb.Append(arg & ",")
                        End If
                    ElseIf includeNull Then
                        ' A top-level Nothing is written as null only when includeNull is True.
                        ' Otherwise it is dropped, which moves every later argument one position
                        ' earlier.
                        sb.Append("null,")
                    End If
                Next
                ' Same trim for the whole list. With no arguments the last character is "[",
                ' giving "Arguments":[]. Example: "abc", 2.5, True, Nothing with includeNull False
                ' gives ["abc",2.5,true].
                If sb(sb.Length - 1) = ","c Then sb.Remove(sb.Length - 1, 1)
            End If
            sb.Append("]}")
            Return sb.ToString
        Catch ex As Exception
            ' Any failure while building, such as an Arguments value that cannot be enumerated,
            ' returns an empty string instead of throwing.
            Return ""
        Finally
            currentThread.CurrentCulture = initialCultureInfo
        End Try

    End Function

    Private Shared Function jsonEscape(s As String) As String
        ' Backslashes are doubled first, so the backslashes added afterwards for quotes and
        ' control characters are not doubled again. For example, a"b becomes a\"b, and a CR LF
        ' pair becomes \r\n.
        Return s.Replace("\", "\\").Replace("""", "\""").Replace(vbCr, "\r").Replace(vbLf, "\n").Replace(vbTab, "\t")
    End Function
End Class

Public Class PipeRequestClient
    Implements IDisposable

    ''' <summary>
    ''' outPipe carries requests and replies in both directions, while inPipe only receives events.
    ''' Each is created by its own listener thread.
    ''' </summary>
    Private outPipe As NamedPipeClientStream
    Private inPipe As NamedPipeClientStream
    Private inPipeThread As Thread
    Private outPipeThread As Thread
    ''' <summary>
    ''' Used as the suffix of both pipe names. Each listener thread copies it when it starts.
    ''' </summary>
    Private serverPort As String
    ''' <summary>
    ''' msgReady is set by a sender or by the shutdown sentinel and reset by the request thread.
    ''' respReady is set by the request thread after each reply and on exit, and reset by the sender
    ''' before it posts a request.
    ''' </summary>
    Private msgReady As New ManualResetEvent(False)
    Private respReady As New ManualResetEvent(False)
    ''' <summary>
    ''' initialised and eventsPipeInitialised are set after each Connect succeeds and reset when
    ''' that thread exits. WaitOne(0) on them therefore tells whether a listener is live.
    ''' </summary>
    Private initialised As New ManualResetEvent(False)
    Private eventsPipeInitialised As New ManualResetEvent(False)
    'struct for communication between sender and listener threads
    Private Structure ServerRequestStuct
        Dim request As String
        Dim response As String
        Dim logResponse As Boolean
    End Structure
    'single sender --> listener
    Private serverRequest As New ServerRequestStuct
    'locking mechanism to ensure only one sender
    Private requestSync As New Object
    ''' <summary>
    ''' Shared across all instances and only ever incremented, so it counts the instances created in
    ''' the process, not those still alive.
    ''' </summary>
    Private Shared instanceCount As Int32
    ''' <summary>
    ''' True when the last request gave up waiting, so its reply may still arrive. The next request
    ''' drains that reply first.
    ''' </summary>
    Private awaitingReply As Boolean
    Private eventsId As String
    'internalId used for logging
    Public thisInstance As Integer
    Public Delegate Sub eventReceivedEventHandler(ByVal msg As String)
    ''' <summary>
    ''' Shared, so every subscriber receives the events from every instance's events pipe. Handlers
    ''' run on the events thread of the instance that read the line.
    ''' </summary>
    Public Shared Event eventReceived As eventReceivedEventHandler
    Private disposed As Boolean = False
    'The Listener thread is shutdown if shutdown = True
    Private shutdown As Boolean = False

    ''' <summary>
    ''' The port is the given one, else the one of ServerPort.config.
    ''' </summary>
    Sub New(thisInstance_ As Integer, Optional port As String = Nothing)
        thisInstance = thisInstance_
        Dim sw As Stopwatch = Stopwatch.StartNew()
        ' The config file is read first, so an explicit port argument overrides it.
        getServerPort()
        If Not IsNothing(port) Then serverPort = port
        instanceCount += 1
        sw.Stop()
        BetfairAPI.logDiagnostic(String.Format("New PipeRequestClient instance #{0} created in {1} ms", instanceCount, sw.ElapsedMilliseconds), thisInstance, Nothing)

        ' Each init waits at most 500 ms, so construction can finish before either connection is
        ' up.
        initRequestClient(serverPort)
        initEventsClient(serverPort)

    End Sub

    Public Sub initRequestClient(Optional port As String = "8000")
        Try
            ' The port is stored even when a listener is already running. A live connection keeps
            ' the pipe it opened, and the new port takes effect only after a reconnect.
            serverPort = port
            If Not initialised.WaitOne(0) Then
                ' Cleared before a new thread starts; otherwise the request loop would exit at
                ' once. Clearing it also lets a later events thread run after an earlier shutdown.
                shutdown = False
                BetfairAPI.logDiagnostic($"Requests initialisation started. Port:{serverPort}", thisInstance, Nothing)
                outPipeThread = New Threading.Thread(AddressOf outPipeListen)
                ' Background threads do not keep the process alive when it exits.
                outPipeThread.IsBackground = True
                outPipeThread.Start()
                ' This wait is shorter than the 1000 ms connect timeout, so it can return before
                ' the connection outcome is known. sendRequest waits again before using the pipe.
                initialised.WaitOne(500)
                BetfairAPI.logDiagnostic($"Requests initialisation completed. Port:{serverPort}", thisInstance, Nothing)
            End If
        Catch ex As Exception
            BetfairAPI.logDiagnostic(ex.ToString, thisInstance, Nothing)
        End Try

    End Sub

    Public Sub initEventsClient(Optional port As String = "8000")
        Try
            serverPort = port
            ' Unlike initRequestClient, this does not clear shutdown. sendRequest calls
            ' initRequestClient first, which does.
            If Not eventsPipeInitialised.WaitOne(0) Then
                BetfairAPI.logDiagnostic($"Events initialisation started. Port:{serverPort}", thisInstance, Nothing)
                inPipeThread = New Threading.Thread(AddressOf inPipeListen)
                inPipeThread.IsBackground = True
                inPipeThread.Start()
                eventsPipeInitialised.WaitOne(500)
                BetfairAPI.logDiagnostic($"Events initialisation completed. Port:{serverPort}", thisInstance, Nothing)
            End If
        Catch ex As Exception
            BetfairAPI.logDiagnostic(ex.ToString, thisInstance, Nothing)
        End Try

    End Sub


    Private Sub outPipeListen()
        ' Copied so that the pipe name and the log messages stay on the port this thread connected
        ' with, even if serverPort changes later.
        Dim port = serverPort
        Try
            outPipe = New NamedPipeClientStream(".", $"raldador_api_server_{port}", PipeDirection.InOut, PipeOptions.None)
            Dim sw As StreamWriter = New StreamWriter(outPipe)
            Dim sr As StreamReader = New StreamReader(outPipe)
            BetfairAPI.logDiagnostic($"Connecting to raldador_api_server_{port} ...", thisInstance, Nothing)
            ' Throws if no server accepts within 1000 ms. The Catch then resets initialised, so
            ' the next request starts a new thread and tries again.
            outPipe.Connect(1000)
            initialised.Set()

            'Requests processing loop
            Do While Not shutdown
                msgReady.WaitOne()
                ' A ManualResetEvent stays set until it is reset. Resetting it straight away makes
                ' the next iteration block until a new request is posted.
                msgReady.Reset()
                ' The sentinel is written under requestSync by inPipeListen or by cleanup.
                If serverRequest.request = "shutdown" Then
                    BetfairAPI.logDiagnostic($"Disconnecting raldador_api_server_{port}", thisInstance, Nothing)
                    shutdown = True
                    serverRequest.request = ""
                    serverRequest.response = ""
                    Exit Do
                End If
                ' The exchange is strictly one line out and one line back. ReadLine returns
                ' Nothing if the server closes the pipe.
                sw.WriteLine(serverRequest.request)
                sw.Flush()

                'Wait for a response from the pipe server.
                serverRequest.response = sr.ReadLine()
                serverRequest.request = ""
                ' Set only after the response is stored, so the waiting caller sees the complete
                ' reply.
                respReady.Set()
                If serverRequest.logResponse Then
                    BetfairAPI.logDiagnostic($"Server response:{serverRequest.response}", thisInstance, Nothing)
                End If
            Loop
            ' Releases any caller still blocked in sendRequest when the loop ends on the sentinel.
            respReady.Set()
            msgReady.Reset()
            outPipe.Dispose()
            initialised.Reset()
            BetfairAPI.logDiagnostic($"raldador_api_server_{port} pipe disconnected. Shutdown:{shutdown}", thisInstance, Nothing)
        Catch ex As Exception
            Try
                outPipe?.Dispose()
                ' Clearing the request and response and setting respReady lets a waiting
                ' sendRequest return Nothing at once instead of after 20 s. Resetting initialised
                ' makes the next request start a fresh thread.
                initialised.Reset()
                serverRequest.request = ""
                serverRequest.response = ""
                msgReady.Reset()
                respReady.Set()
                BetfairAPI.logDiagnostic($"raldador_api_server_{port} pipe disconnected after exception.", thisInstance, Nothing)
                BetfairAPI.logDiagnostic(ex.ToString, thisInstance, Nothing)
            Catch
            End Try

        End Try
    End Sub

    ''' <summary>
    ''' Always returns a Hashtable. A missing reply or a "***TIMEOUT***" result becomes result =
    ''' "UNKNOWN_ERROR"; a reply with no "result" (the account funds, a bet update, a runner's
    ''' details) is returned as the server sent it, for its reader to read its own fields.
    ''' </summary>
    Public Function callAPIFunction(ByVal functionName As String, ByVal ParamArray args() As Object) As Collections.Hashtable
        Dim fr As New FunctionRequest
        Dim resp As Hashtable
        Dim logResp As Boolean = True
        Dim errHash As New Hashtable
        ' The single failure result, returned both when there is no reply and when the server
        ' reports a timeout.
        errHash("result") = "UNKNOWN_ERROR"
        'Ensure marketprices and currentbets are not logged as they
        'can be called very frequently, so logging would get too noisy.
        If functionName = "prices" Or functionName = "bets" Then
            logResp = False
        End If
        fr.FunctionName = functionName
        fr.Arguments = args
        ' Nothing arguments are dropped from the JSON rather than sent as null.
        fr.includeNull = False
        logResp = False
        If logResp Then
            BetfairAPI.logDiagnostic($"Calling API with json:{fr.getJson}", thisInstance, Nothing)
        End If


        resp = sendRequest(fr.getJson, logResp)

        If resp Is Nothing Then
            BetfairAPI.logDiagnostic($"API call for function {functionName} failed. The response is an empty string.", thisInstance, Nothing)
            Return errHash
        ElseIf TypeOf resp.Item("result") Is String Then
            If resp.Item("result") = "***TIMEOUT***" Then
                BetfairAPI.logDiagnostic($"API call for function {functionName} timed out.", thisInstance, Nothing)
                Return errHash
            End If
        End If
        Return resp
    End Function

    Private Function sendRequest(jsn As String, ByVal logResponse As Boolean) As Collections.Hashtable

        Dim sw As Stopwatch = Stopwatch.StartNew
        Dim serverResponseHash As Collections.Hashtable = Nothing

        'It is possible that between the event initialisation and
        'the request initialisation that the server has disconnected.
        'So connection status is checked performed for each request.
        'The probability is very low but it could happen and
        'cause the Excel add-in to crash.

        SyncLock requestSync
            ' Restarts both listeners if their pipes dropped. The request listener goes first
            ' because initRequestClient clears shutdown, which the new events thread needs cleared
            ' to keep running.
            initRequestClient(serverPort)
            initEventsClient(serverPort)

            'Only a short wait as otherwise, if the event client subscription has timed out, Excel appears to hang.
            If initialised.WaitOne(500) = False Then
                ' Returning from inside SyncLock still releases the lock.
                Return Nothing
            End If
            ' A request that timed out may still be awaiting its reply; that reply is taken
            ' here so it never reaches this caller.
            If awaitingReply AndAlso Not respReady.WaitOne(20000) Then Return Nothing
            awaitingReply = False
            ' Reset before posting, so a Set left over from an earlier reply or thread exit cannot
            ' satisfy the wait below.
            respReady.Reset()
            ' The structure is filled completely before msgReady is set, because the request
            ' thread reads it as soon as it wakes.
            serverRequest.request = jsn
            serverRequest.response = ""
            serverRequest.logResponse = logResponse
            msgReady.Set()

            'wait 20 seconds for a response. If there is no response by then
            'it is likely that the Server or the Listener thread in this class
            'has crashed.
            'There is no absolute guarantee that a response will be received
            'well within 20 sec.
            awaitingReply = Not respReady.WaitOne(20000)
            sw.Stop()
            If serverRequest.response <> "" Then
                ' A pipe closed by the server leaves response as Nothing. VB compares Nothing
                ' equal to "", so no decoding happens and Nothing is returned.
                serverResponseHash = JSON.JSON.JsonDecode(serverRequest.response)
            End If

            If logResponse Then BetfairAPI.logDiagnostic($"Request time:{sw.ElapsedMilliseconds} ms", thisInstance, Nothing)
        End SyncLock

        Return serverResponseHash
    End Function
    Private Function assemblyDirectory() As String
        ' CodeBase is a file URI. Taking its path and unescaping it turns %20 back into spaces
        ' before the folder is extracted.
        Dim codeBase As New UriBuilder(System.Reflection.Assembly.GetExecutingAssembly().CodeBase)
        Dim path As String = Uri.UnescapeDataString(codeBase.Path)
        Return System.IO.Path.GetDirectoryName(path)
    End Function

    Private Sub getServerPort()
        Try
            Dim fn As String = assemblyDirectory() & "\ServerPort.config"
            If File.Exists(fn) Then
                ' Uses VB file number 1 and takes the first line of the file as the port. Any
                ' failure, including that file number already being open, falls back to "8000".
                FileOpen(1, fn, OpenMode.Input, OpenAccess.Read, OpenShare.Default)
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

    Private Sub inPipeListen()
        ' Copied for the same reason as in outPipeListen.
        Dim port = serverPort
        Try
            Do
                inPipe = New NamedPipeClientStream(".", $"raldador_api_events_server_{port}", PipeDirection.In, PipeOptions.None)

                Dim sr = New StreamReader(inPipe)
                Dim eventResponse As String = ""
                BetfairAPI.logDiagnostic($"Connecting to raldador_api_events_server_{port} ...", thisInstance, Nothing)
                ' A failed connect throws into the Catch. The Catch resets eventsPipeInitialised
                ' but leaves shutdown unchanged, so the next request retries the connection.
                inPipe.Connect(1000)
                eventsPipeInitialised.Set()

                Do While Not shutdown
                    eventResponse = sr.ReadLine()
                    ' ReadLine returns Nothing when the server closes the pipe, and VB treats
                    ' Nothing as equal to "". A closed pipe therefore ends the loop just like an
                    ' explicit shutdown line.
                    If eventResponse = "shutdown" Or eventResponse = "" Then
                        BetfairAPI.logDiagnostic($"Shutting down raldador_api_events_server_{port}, eventResponse:{eventResponse} ...", thisInstance, Nothing)
                        shutdown = True
                        Exit Do
                    Else
                        ' Handlers run synchronously on this thread, so the next event is not read
                        ' until they return. An exception from a handler ends the thread through
                        ' the Catch.
                        RaiseEvent eventReceived(eventResponse)
                    End If
                Loop
            Loop Until shutdown
            ' Posting the sentinel stops the request thread as well, so losing the events
            ' connection also closes the request pipe. The next request reopens both.
            SyncLock requestSync
                serverRequest.request = "shutdown"
            End SyncLock
            msgReady.Set()
            inPipe.Dispose()
            eventsPipeInitialised.Reset()
            BetfairAPI.logDiagnostic($"raldador_api_events_server_{port} pipe disconnected", thisInstance, Nothing)
        Catch ex As Exception
            Try
                BetfairAPI.logDiagnostic($"error on raldador_api_events_server_{port} pipe disconnected", thisInstance, Nothing)
                BetfairAPI.logDiagnostic(ex.ToString, thisInstance, Nothing)
                inPipe?.Dispose()
                eventsPipeInitialised.Reset()

            Catch

            End Try

        End Try

    End Sub
    ''' <summary>
    ''' Join returns only after both loops end. Closing the events pipe ends the events thread's
    ''' read, and the sentinel sent here ends the request thread's wait, as an events thread that
    ''' failed sends none.
    ''' </summary>
    Private Sub cleanup()
        BetfairAPI.logDiagnostic($"Cleaning up pipe connections.", thisInstance, Nothing)
        ' Set first so that neither loop starts another iteration once it is woken.
        shutdown = True
        inPipe?.Dispose()
        BetfairAPI.logDiagnostic($"Waiting for inPipeThread to finish.", thisInstance, Nothing)
        inPipeThread.Join()
        BetfairAPI.logDiagnostic($"inPipeThread finished.", thisInstance, Nothing)
        SyncLock requestSync
            serverRequest.request = "shutdown"
        End SyncLock
        msgReady.Set()
        BetfairAPI.logDiagnostic($"Waiting for outPipeThread to finish.", thisInstance, Nothing)
        outPipeThread.Join()
        BetfairAPI.logDiagnostic($"outPipeThread finished.", thisInstance, Nothing)
        ' The wait handles are disposed last, after both threads that use them have ended.
        outPipe?.Dispose()
        inPipe?.Dispose()
        msgReady.Dispose()
        respReady.Dispose()
        initialised.Dispose()
        eventsPipeInitialised.Dispose()

    End Sub
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The disposed flag makes a second Dispose call do nothing, since the wait handles are
        ' already disposed by then.
        If Not Me.disposed Then
            cleanup()
            Me.disposed = True
        End If

    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
