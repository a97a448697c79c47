' Talks to a local server over two named pipes whose names end in a port number read from
' ServerPort.config next to the assembly. The request pipe carries one JSON line per call and gets
' one reply line back. Lines from the events pipe are raised as a shared event. Each pipe has its
' own background thread, and callers pass work to the request thread through the shared
' serverRequest slot and the msgReady/respReady signals, one caller at a time under requestSync.
' FunctionRequest builds the JSON line, and IpInjectorSinkProvider wraps the next remoting
' provider's server sink in an IpInjectorSink.
Imports BettingAssistantBetdaqCom.Application
Imports System.Threading
Imports System.IO.Pipes
Imports System.IO
Imports System.Runtime.Remoting.Services
Imports System.Runtime.Remoting.Channels
Imports System.Reflection
Imports System.Text
Imports System.Globalization

''' <summary>
''' Sits in a remoting server sink chain and creates an IpInjectorSink around whatever sink the next
''' provider in the chain creates.
''' </summary>
Class IpInjectorSinkProvider
    Implements IServerChannelSinkProvider

    ''' <summary>
    ''' Assigned through Next when the chain is built, and CreateSink dereferences it, so it must be
    ''' set before any sink is created.
    ''' </summary>
    Private _nextProvider As IServerChannelSinkProvider

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Takes the same arguments that remoting uses to build providers from configuration, and
    ''' ignores both of them.
    ''' </summary>
    Public Sub New(ByVal properties As System.Collections.IDictionary, ByVal ByValproviderdata As System.Collections.ICollection)

    End Sub

    Public Function CreateSink(ByVal channel As System.Runtime.Remoting.Channels.IChannelReceiver) As System.Runtime.Remoting.Channels.IServerChannelSink Implements System.Runtime.Remoting.Channels.IServerChannelSinkProvider.CreateSink
        Return New IpInjectorSink(Me._nextProvider.CreateSink(channel))
    End Function

    Public Property [Next]() As System.Runtime.Remoting.Channels.IServerChannelSinkProvider Implements System.Runtime.Remoting.Channels.IServerChannelSinkProvider.Next
        Get
            Return Me._nextProvider
        End Get
        Set(ByVal Value As System.Runtime.Remoting.Channels.IServerChannelSinkProvider)
            Me._nextProvider = Value
        End Set
    End Property

    Public Sub GetChannelData(ByVal channelData As System.Runtime.Remoting.Channels.IChannelDataStore) Implements System.Runtime.Remoting.Channels.IServerChannelSinkProvider.GetChannelData

    End Sub
End Class

Public Class PipeRequestClient : Implements IDisposable
    ''' <summary>
    ''' Holds one request and its reply. The caller thread writes it, and the request thread fills
    ''' in the response.
    ''' </summary>
    Private Structure ServerRequestStuct
        Dim request As String
        Dim response As String
        Dim logResponse As Boolean
    End Structure

    Private outPipe As NamedPipeClientStream
    Private inPipe As NamedPipeClientStream
    Private inPipeThread As Thread
    Private outPipeThread As Thread
    Private serverPort As String
    ''' <summary>
    ''' msgReady tells the request thread that a request is waiting, and respReady tells the caller
    ''' that a response has been stored. initialised and eventsPipeInitialised are set once the
    ''' matching pipe has connected, and they are reset when it drops, which lets a later call
    ''' reconnect.
    ''' </summary>
    Private msgReady As New ManualResetEvent(False)
    Private respReady As New ManualResetEvent(False)
    Private initialised As New ManualResetEvent(False)
    Private eventsPipeInitialised As New ManualResetEvent(False)
    Private serverRequest As New ServerRequestStuct
    Private requestSync As New Object
    ''' <summary>
    ''' Counts constructions across all instances and is never decremented, so it serves only to
    ''' number the log lines.
    ''' </summary>
    Private Shared instanceCount As Integer
    ''' <summary>
    ''' True when the last request got no reply within 20 s, so its late reply may still arrive and
    ''' must be consumed first.
    ''' </summary>
    Private awaitingReply As Boolean
    Private eventsId As String

    Public thisInstance As Integer

    ''' <summary>
    ''' Resolves the port and then connects both pipes. Each connect waits at most about 500 ms, so
    ''' the constructor can return before either pipe is connected.
    ''' </summary>
    Public Sub New(thisInstance_ As Integer)
        thisInstance = thisInstance_
        Dim sw As Stopwatch = Stopwatch.StartNew()
        getServerPort()
        instanceCount += 1
        sw.Stop()
        ComClass.logDiagnostic($"New PipeRequestClient instance #{instanceCount} created in {sw.ElapsedMilliseconds} ms", thisInstance, Nothing)
        initRequestClient(serverPort)
        initEventsClient(serverPort)
    End Sub

    Public Sub initRequestClient(Optional port As String = Nothing)
        Try
            If port IsNot Nothing Then serverPort = port
            ' A listener thread is started only when the request pipe is not already connected.
            ' The completion message is logged even if the 500 ms wait ran out first.
            If Not initialised.WaitOne(0) Then
                ' Clears a shutdown left by an earlier disconnection, so the new thread's loop can
                ' run.
                shutdown = False
                ComClass.logDiagnostic($"Requests initialisation started. Port:{serverPort}", thisInstance, Nothing)
                outPipeThread = New Thread(AddressOf outPipeListen)
                outPipeThread.IsBackground = True
                outPipeThread.Start()
                initialised.WaitOne(500)
                ComClass.logDiagnostic($"Requests initialisation completed. Port:{serverPort}", thisInstance, Nothing)
            End If
        Catch ex As Exception
            ComClass.logDiagnostic(ex.ToString, thisInstance, Nothing)
        End Try
    End Sub

    Public Sub initEventsClient(Optional port As String = Nothing)
        Try
            If port IsNot Nothing Then serverPort = port
            If Not eventsPipeInitialised.WaitOne(0) Then
                ComClass.logDiagnostic($"Events initialisation started. Port:{serverPort}", thisInstance, Nothing)
                inPipeThread = New Thread(AddressOf inPipeListen)
                inPipeThread.IsBackground = True
                inPipeThread.Start()
                eventsPipeInitialised.WaitOne(500)
                ComClass.logDiagnostic($"Events initialisation completed. Port:{serverPort}", thisInstance, Nothing)
            End If
        Catch ex As Exception
            ComClass.logDiagnostic(ex.ToString, thisInstance, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The port is copied at thread start, so changing serverPort later does not affect this
    ''' connection.
    ''' </summary>
    Private Sub outPipeListen()
        Dim port As String = serverPort
        Try
            outPipe = New NamedPipeClientStream(".", $"raldador_betdaq_com_server_{port}", PipeDirection.InOut, PipeOptions.None)
            Dim sw As New StreamWriter(outPipe)
            Dim sr As New StreamReader(outPipe)
            ComClass.logDiagnostic($"Connecting to raldador_betdaq_com_server_{port} ...", thisInstance, Nothing)
            ' Throws if the server does not accept within 1 s. The catch block then leaves
            ' initialised unset, so the next request retries the connection.
            outPipe.Connect(1000)
            initialised.Set()
            While (Not shutdown)
                msgReady.WaitOne()
                ' Manual-reset event, so it is cleared right away and the next request has to
                ' signal it again.
                msgReady.Reset()
                If serverRequest.request = "shutdown" Then
                    ComClass.logDiagnostic($"Disconnecting raldador_betdaq_com_server_{port}", thisInstance, Nothing)
                    shutdown = True
                    serverRequest.request = ""
                    serverRequest.response = ""
                    Exit While
                End If
                sw.WriteLine(serverRequest.request)
                sw.Flush()
                ' Blocks until the server answers. If the pipe has closed this yields Nothing,
                ' which sendRequest treats as no response.
                serverRequest.response = sr.ReadLine()
                serverRequest.request = ""
                respReady.Set()
                If serverRequest.logResponse Then ComClass.logDiagnostic($"Server response:{serverRequest.response}", thisInstance, Nothing)
            End While
            ' Wakes any caller still waiting, so it does not sit through the full 20 s timeout
            ' after a shutdown.
            respReady.Set()
            msgReady.Reset()
            outPipe.Dispose()
            initialised.Reset()
            ComClass.logDiagnostic($"raldador_betdaq_com_server_{port} pipe disconnected. Shutdown:{shutdown}", thisInstance, Nothing)
        Catch ex As Exception
            Try
                outPipe?.Dispose()
                initialised.Reset()
                serverRequest.request = ""
                serverRequest.response = ""
                msgReady.Reset()
                ' Releases a waiting caller with an empty response, and that caller then returns
                ' Nothing.
                respReady.Set()
                ComClass.logDiagnostic($"raldador_betdaq_com_server_{port} pipe disconnected after exception.", thisInstance, Nothing)
                ComClass.logDiagnostic(ex.ToString, thisInstance, Nothing)
            Catch : End Try
        End Try
    End Sub

    ''' <summary>
    ''' Returns the decoded "result" value as it stands, or an empty string when there was no
    ''' response, no result key, or the server reported "***TIMEOUT***".
    ''' </summary>
    Public Function callAPIFunction(functionName As String, ParamArray args() As Object) As Object
        Dim req As New FunctionRequest
        Dim response As Hashtable
        Dim logResponse = True
        If functionName = "prices" Or functionName = "bets" Then
            logResponse = False
        End If
        req.FunctionName = functionName
        req.Arguments = args
        req.includeNull = False
        logResponse = False
        If logResponse Then ComClass.logDiagnostic($"Calling API with json:{req.getJson()}", thisInstance, Nothing)
        response = sendRequest(req.getJson(), logResponse)
        If response Is Nothing Then
            ComClass.logDiagnostic($"API call for function {functionName} failed. The response is an empty string.", thisInstance, Nothing)
            Return ""
        ElseIf Not response.ContainsKey("result") Then
            ComClass.logDiagnostic($"API call for function {functionName} failed. It does not contain a result.", thisInstance, Nothing)
            Return ""
        ElseIf TypeOf response("result") Is String AndAlso response("result") = "***TIMEOUT***" Then
            ComClass.logDiagnostic($"API call for function {functionName} timed out.", thisInstance, Nothing)
            Return ""
        End If
        Return response("result")
    End Function

    Private Function sendRequest(jsn As String, logResponse As Boolean) As Hashtable
        Dim sw As Stopwatch = Stopwatch.StartNew()
        Dim result As Hashtable = Nothing
        SyncLock requestSync
            ' Reconnects either pipe if it dropped since the last call, so a server restart is
            ' picked up on the next request.
            initRequestClient(serverPort)
            initEventsClient(serverPort)
            If Not initialised.WaitOne(500) Then Return Nothing
            ' A request that timed out may still be awaiting its reply; that reply is taken
            ' here so it never reaches this caller.
            If awaitingReply AndAlso Not respReady.WaitOne(20000) Then Return Nothing
            awaitingReply = False
            ' Clears any leftover signal, so only the reply to this request can release the wait
            ' below.
            respReady.Reset()
            serverRequest.request = jsn
            serverRequest.response = ""
            serverRequest.logResponse = logResponse
            msgReady.Set()
            ' Example: if a request gets no reply within 20 s, awaitingReply becomes True and the
            ' response is still "", so this call returns Nothing. The next call then waits up to
            ' another 20 s for that stale reply before sending its own request.
            awaitingReply = Not respReady.WaitOne(20000)
            sw.Stop()
            ' Both an empty response and a Nothing response (a closed pipe) skip decoding and
            ' leave result as Nothing.
            If serverRequest.response <> "" Then
                result = JSON.JSON.JsonDecode(serverRequest.response)
            End If
            If logResponse Then ComClass.logDiagnostic($"Request time:{sw.ElapsedMilliseconds} ms", thisInstance, Nothing)
        End SyncLock
        Return result
    End Function

    Private Function assemblyDirectory() As String
        ' CodeBase is a file URI, so its path has to be unescaped (for example, %20 back to a
        ' space) before it can be used as a directory.
        Dim u As New UriBuilder(System.Reflection.Assembly.GetExecutingAssembly.CodeBase)
        Return Path.GetDirectoryName(Uri.UnescapeDataString(u.Path))
    End Function

    ''' <summary>
    ''' Uses only the first line of the file as the port. A missing file or any read error falls
    ''' back to "9000".
    ''' </summary>
    Private Sub getServerPort()
        Try
            Dim f As String = assemblyDirectory() & "\ServerPort.config"
            If File.Exists(f) Then
                FileOpen(1, f, OpenMode.Input, OpenAccess.Read)
                Try
                    serverPort = LineInput(1)
                Finally
                    FileClose(1)
                End Try
            Else
                serverPort = "9000"
            End If
        Catch ex As Exception
            serverPort = "9000"
        End Try
    End Sub

    ''' <summary>
    ''' Shared, so handlers receive the event lines from every instance without knowing which one
    ''' they came from.
    ''' </summary>
    Public Shared Event eventReceived(msg As String)
    Private Sub inPipeListen()
        Dim port As String = serverPort
        Try
            Do
                inPipe = New NamedPipeClientStream(".", $"raldador_betdaq_com_events_server_{port}", PipeDirection.In, PipeOptions.None)
                Dim sr = New StreamReader(inPipe)
                Dim eventResponse = ""
                ComClass.logDiagnostic($"Connecting to raldador_betdaq_com_events_server_{port} ...", thisInstance, Nothing)
                ' Throws if the events server is not listening within 1 s, and the catch block
                ' leaves eventsPipeInitialised unset.
                inPipe.Connect(1000)
                eventsPipeInitialised.Set()
                While Not shutdown
                    eventResponse = sr.ReadLine()
                    ' At end of stream ReadLine returns Nothing, and VB string equality treats
                    ' Nothing as "", so a closed pipe ends the loop just as a "shutdown" line
                    ' does.
                    If eventResponse = "shutdown" Or eventResponse = "" Then
                        ComClass.logDiagnostic($"Shutting down raldador_betdaq_com_events_server_{port}, eventResponse:{eventResponse} ...", thisInstance, Nothing)
                        shutdown = True
                        Exit While
                    End If
                    ' Handlers run on this listener thread, so the next line is not read until
                    ' every handler has returned.
                    RaiseEvent eventReceived(eventResponse)
                End While
            Loop Until shutdown
            ' Posts the sentinel so the request thread leaves its wait and closes the request pipe
            ' as well.
            SyncLock requestSync
                serverRequest.request = "shutdown"
            End SyncLock
            msgReady.Set()
            inPipe.Dispose()
            eventsPipeInitialised.Reset()
            ComClass.logDiagnostic($"raldador_betdaq_com_events_server_{port} pipe disconnected", thisInstance, Nothing)
        Catch ex As Exception
            Try
                ComClass.logDiagnostic($"error on raldador_betdaq_com_events_server_{port} pipe disconnected", thisInstance, Nothing)
                ComClass.logDiagnostic(ex.ToString, thisInstance, Nothing)
                inPipe?.Dispose()
                eventsPipeInitialised.Reset()
            Catch : End Try
        End Try
    End Sub

    Private Sub cleanup()
        ComClass.logDiagnostic("Cleaning up pipe connections.", thisInstance, Nothing)
        ' Both threads check shutdown only between blocking reads or waits. Closing the events
        ' pipe ends its read, and the sentinel ends the request thread's wait, which has no
        ' timeout and gets no sentinel from an events thread that failed.
        shutdown = True
        inPipe?.Dispose()
        ComClass.logDiagnostic("Waiting for inPipeThread to finish.", thisInstance, Nothing)
        ' Join has no timeout and returns only after the events thread has ended, which needs the
        ' pipe disposal above to unblock its read.
        inPipeThread.Join()
        ComClass.logDiagnostic("inPipeThread finished.", thisInstance, Nothing)
        SyncLock requestSync
            serverRequest.request = "shutdown"
        End SyncLock
        msgReady.Set()
        ComClass.logDiagnostic("Waiting for outPipeThread to finish.", thisInstance, Nothing)
        outPipeThread.Join()
        ComClass.logDiagnostic("outPipeThread finished.", thisInstance, Nothing)
        outPipe?.Dispose()
        inPipe?.Dispose()
        ' The wait handles are disposed only after both threads have ended, so no thread is left
        ' waiting on a disposed handle.
        msgReady.Dispose()
        respReady.Dispose()
        initialised.Dispose()
        eventsPipeInitialised.Dispose()
    End Sub

    Private disposed As Boolean = False
    ''' <summary>
    ''' Read and written by both listener threads and by cleanup. initRequestClient clears it before
    ''' starting a new request thread.
    ''' </summary>
    Private shutdown As Boolean = False

    ''' <summary>
    ''' The class has no finalizer, so cleanup runs only through an explicit Dispose, and runs at
    ''' most once.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not disposed And disposing Then
            cleanup()
            disposed = True
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class

''' <summary>
''' Turns a function name and its arguments into the single JSON line that the request pipe expects.
''' </summary>
Public Class FunctionRequest
    Public Property FunctionName As String
    Public Property Arguments As Object

    ''' <summary>
    ''' Applies only to top-level Nothing arguments. A Nothing inside an array argument is always
    ''' written as null.
    ''' </summary>
    Public Property includeNull As Boolean = True

    Public Function getJson() As String
        Dim culture = Thread.CurrentThread.CurrentCulture
        ' Numbers are appended through string concatenation, which uses the current culture.
        ' Forcing "." means 2.5 is sent as 2.5 rather than 2,5.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator = "."
        Thread.CurrentThread.CurrentCulture.NumberFormat.NumberGroupSeparator = ","
        Try
            Dim j As New StringBuilder
            ' Example: FunctionName "placeBet" with arguments {"a""b", 1.5, True, Nothing} and
            ' includeNull False produces
            ' {"FunctionName":"placeBet","Arguments":["a\"b",1.5,true]}.
            j.Append($"{{""FunctionName"":""{FunctionName}"",""Arguments"":[")
            If Not IsNothing(Arguments) Then
                For Each a In Arguments
                    ' Array arguments become nested JSON arrays one level deep. Their elements are
                    ' written as strings, booleans, null or raw text.
                    If TypeOf a Is Array Then
                        j.Append("[")
                        For Each b In a
                            If TypeOf b Is String Then
                                j.Append(""""c & jsonEscape(CStr(b)) & """,")
                            ElseIf TypeOf b Is Boolean Then
                                j.Append(b.ToString().ToLower() + ",")
                            ElseIf IsNothing(b) Then
                                j.Append("null,")
                            Else
                                j.Append(b & ",")
                            End If
                        Next
                        ' Drops the trailing comma. An empty array leaves only "[" before this
                        ' step, so it comes out as [].
                        If j(j.Length - 1) = ","c Then j.Remove(j.Length - 1, 1)
                        j.Append("],")
                    Else
                        If Not IsNothing(a) Then
                            If TypeOf a Is String Then
                                j.Append(""""c & jsonEscape(CStr(a)) & """,")
                            ElseIf (TypeOf a Is Boolean) Then
                                j.Append(a.ToString().ToLower() + ",")
                            Else
                                j.Append(a & ",")
                            End If
                        Else
                            If includeNull Then
                                j.Append("null,")
                            End If
                        End If
                    End If
                Next
                ' Drops the comma after the last argument. With no arguments the text ends in "["
                ' and is left unchanged.
                If j(j.Length - 1) = ","c Then j.Remove(j.Length - 1, 1)
            End If
            j.Append("]}")
            Return j.ToString
        Catch ex As Exception
            ' Any failure while building, such as an Arguments value that cannot be enumerated,
            ' yields an empty string.
            Return ""
        Finally
            ' Restores the caller's culture on every path, including the exception path.
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Function

    Private Shared Function jsonEscape(s As String) As String
        ' Backslashes are replaced first, so the backslashes added by the later replacements are
        ' not doubled.
        Return s.Replace("\", "\\").Replace("""", "\""").Replace(vbCr, "\r").Replace(vbLf, "\n").Replace(vbTab, "\t")
    End Function

End Class
