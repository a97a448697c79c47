' Bridges tab clients to the main application over named pipes and keeps per-tab strings for them.
' Construction starts a background listener thread. Each listener opens a server end of a pipe
' whose name carries the configured port, waits for a client, marks the connection, starts the
' next listener and passes the connected pipe to ComClientComClass. Form, price, bet and tpd data
' sit in arrays indexed by tab, and a price write also stamps its time. The events are Shared, so
' handlers attach to the class rather than to an instance.
Imports IRemoteLib

Public Class APIRemoteLib
    Private threadId As Integer

    ''' <summary>
    ''' Each array is declared with upper bound 200, so valid tab indexes run from 0 to 200 and any
    ''' other index throws IndexOutOfRangeException in the properties below.
    ''' </summary>
    Private horseForm_(200) As String
    Private prices_(200) As String
    Private bets_(200) As String
    Private tpdData_(200) As String
    Private lastPriceUpdateTime_(200) As DateTime

    Public Delegate Sub tabBetsUpdatedEventHandler(ByVal json As String, ByVal tabIndex As Integer)
    Public Shared Event tabBetsUpdated As tabBetsUpdatedEventHandler

    Public Delegate Sub tabPricesUpdatedEventHandler(ByVal json As String, ByVal tabIndex As Integer)
    Public Shared Event tabPricesUpdated As tabPricesUpdatedEventHandler

    Public Shared clientConnected As Boolean 'set true when a tab client connects

    Public eventServer As ComClientEventServer 'listens for COM events (even though it client, __simples__)

    Public Delegate Sub eventMsgReadyEventHandler(ByVal msg As String)
    Public Shared Event eventMsgReady As eventMsgReadyEventHandler

    Public Sub New()

        Try

            ' If starting the listener throws, eventServer is never created and the Catch below
            ' discards the error.
            startInPipeListen()

            eventServer = New ComClientEventServer(True) 'inits event listener

        Catch ex As Exception

        End Try

    End Sub

    Public Shared Sub raiseComEvent(ByVal msg As String)
        ' Because the event is Shared, handlers attached through any instance receive msg; with no
        ' handlers attached nothing happens.
        RaiseEvent eventMsgReady(msg)
    End Sub

    '' the client listens for async input from the server on a named pipe
    ''  any input is converted into a COM event mimicing those in the straight
    ''  API
    ''

    Private Sub startInPipeListen()
        Dim t As New Threading.Thread(AddressOf inPipeListen)

        t.IsBackground = True
        threadId += 1
        t.Name = String.Format("inPipeListen{0}", threadId)
        t.Start()
    End Sub

    Private Sub inPipeListen()
        Dim tName As String = Threading.Thread.CurrentThread.Name
        Dim listenPipe As IO.Pipes.NamedPipeServerStream = Nothing
        Dim nextListening As Boolean = False

        Try

            ' The last argument allows up to 200 server instances with this pipe name, so each new
            ' listener can open another instance while earlier clients stay connected.
            listenPipe = New IO.Pipes.NamedPipeServerStream(String.Format("raldador_api_server_{0}", My.Settings.comPort), IO.Pipes.PipeDirection.InOut, 200)

            logDiagnostic(Nothing, _
                    String.Format("Waiting for client connection to raldador_api_server_{0} on thread:{1}", _
                                  My.Settings.comPort, _
                                  tName), Nothing)
            listenPipe.WaitForConnection()
            clientConnected = True

            Select Case 1
                Case Is = 1
                    exchAPI.bfStream.comInterfaceConnected = True
                Case Is = 2
                    exchAPI.bqStream.comInterfaceConnected = True
            End Select

            'listen for next connection
            startInPipeListen()
            ' Recorded so the Catch below does not start a second listener when a later step fails
            ' after the next one was already started.
            nextListening = True

            logDiagnostic(Nothing, _
                    String.Format("Client connected to raldador_api_server_{0} on thread:{1}", _
                                  My.Settings.comPort, _
                                  tName), Nothing)
            Dim fromServer As New ComClientComClass(listenPipe, tName, Module1.MainForm.newServer)
        Catch ex As Exception
            logDiagnostic(Nothing, ex.ToString, Nothing)
            ' As in ComRemoteLib, a failed connection starts the next listener.
            listenPipe?.Dispose()
            ' A replacement listener starts only when the pipe object exists, none was started yet
            ' and the failure is an IOException; And evaluates all three operands.
            If listenPipe IsNot Nothing And Not nextListening And TypeOf ex Is IO.IOException Then startInPipeListen()
        End Try
    End Sub

    '
    '   ***** TabArray *****
    '

    Default Public Property horseForm(ByVal tabIndex As Integer) As String
        Get
            Return horseForm_(tabIndex)
        End Get

        Set(ByVal value As String)
            horseForm_(tabIndex) = value
        End Set
    End Property

    Public Property prices(ByVal tabIndex As Integer) As String
        Get
            Return prices_(tabIndex)
        End Get

        Set(ByVal value As String)
            prices_(tabIndex) = value
            ' Every price write stamps the local time, which lastPriceUpdateTime then returns for
            ' that tab.
            lastPriceUpdateTime_(tabIndex) = Now()
        End Set
    End Property

    Public Property tpdData(ByVal tabIndex As Integer) As String
        Get
            Return tpdData_(tabIndex)
        End Get

        Set(ByVal value As String)
            tpdData_(tabIndex) = value
        End Set
    End Property

    Public Property bets(ByVal tabIndex As Integer) As String
        Get
            Return bets_(tabIndex)
        End Get

        Set(ByVal value As String)
            bets_(tabIndex) = value
        End Set
    End Property

    Public Property lastPriceUpdateTime(ByVal tabIndex As Integer) As DateTime
        Get
            Return lastPriceUpdateTime_(tabIndex)
        End Get

        Set(ByVal value As DateTime)
            lastPriceUpdateTime_(tabIndex) = value
        End Set
    End Property

End Class
