' Accepts clients on a named pipe and keeps per-tab text data. Each listener runs on a background
' thread and blocks until a client connects, then starts the next listener and hands the pipe to
' ComClientComClass. raiseComEvent raises the shared eventMsgReady event, and the indexed
' properties store form, prices, bets and tpd data by tab index.
Imports System.IO.Pipes
Imports System.Threading

Public Class ComRemoteLib

    Dim threadId As Int32
    Public Shared Event tabBetsUpdated(json As String, tabIndex As Integer)
    Public Shared Event tabPricesUpdated(json As String, tabIndex As Integer)
    ''' <summary>
    ''' Each array has 201 slots, so a tabIndex outside 0 to 200 makes the properties below throw
    ''' IndexOutOfRangeException.
    ''' </summary>
    Dim horseForm_(200) As String
    Dim prices_(200) As String
    Dim bets_(200) As String
    Dim tpdData_(200) As String
    Dim lastPriceUpdateTime_(200) As Date
    Public Shared clientConnected As Boolean
    Public Shared outClientConnected As Boolean
    Public eventServer As ComClientEventServer
    Public Shared Event eventMsgReady(msg As String)
    Dim pipeName As String

    Public Sub New()
        Try
            Select Case 1
                Case 1
                    pipeName = String.Format("raldador_com_server_{0}", My.Settings.comPort)
                Case 2
                    pipeName = String.Format("raldador_betdaq_com_server_{0}", My.Settings.comPort)
            End Select
            startInPipeListen()
            eventServer = New ComClientEventServer(False)
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Shared, so any code can send a message to every subscribed handler without holding an
    ''' instance; with no subscribers nothing happens.
    ''' </summary>
    Public Shared Sub raiseComEvent(msg As String)
        RaiseEvent eventMsgReady(msg)
    End Sub
    Private Sub startInPipeListen()
        Dim t As New Thread(AddressOf inPipeListen)
        t.IsBackground = True
        ' Each listener thread gets the next number in its name, and that name appears in the
        ' connection log lines.
        threadId += 1
        t.Name = String.Format("inPipeListen{0}", threadId)
        t.Start()
    End Sub
    Private Sub inPipeListen()
        Dim threadName As String = System.Threading.Thread.CurrentThread.Name
        Dim pipeServerIn As NamedPipeServerStream = Nothing
        Dim nextListening As Boolean = False

        Try
            ' Allowing up to 200 server instances on one name lets each listener create its own
            ' instance while earlier clients stay connected.
            pipeServerIn = New NamedPipeServerStream(pipeName, PipeDirection.InOut, 200)
            logDiagnostic(Nothing, String.Format("Waiting for client connection to {0} on thread:{1}", pipeName, threadName), Nothing)
            pipeServerIn.WaitForConnection()
            clientConnected = True
            Select Case 1
                Case 1
                    exchAPI.bfStream.comInterfaceConnected = True
                Case 2
                    exchAPI.bqStream.comInterfaceConnected = True
            End Select
            ' The next listener starts only after this one has a client, so a new client can
            ' connect while this one is served; nextListening records this for the catch block.
            startInPipeListen()
            nextListening = True
            logDiagnostic(Nothing, String.Format("Client connected to {0} on thread:{1}", pipeName, threadName), Nothing)
            ' The connected pipe goes to ComClientComClass with the thread name and the main
            ' form's server, and this thread ends when that constructor returns.
            Dim comClass As New ComClientComClass(pipeServerIn, threadName, Module1.MainForm.server)
        Catch ex As Exception

            logDiagnostic(Nothing, ex.ToString, Nothing)
            ' A connection that failed before the next listener started leaves none waiting for
            ' clients, so one starts in its place. A thread aborted as the program ends starts none.
            pipeServerIn?.Dispose()
            If pipeServerIn IsNot Nothing And Not nextListening And TypeOf ex Is IO.IOException Then startInPipeListen()

        End Try

    End Sub

    ''' <summary>
    ''' Default, so indexing an instance directly, as lib(i), reads or sets horseForm.
    ''' </summary>
    Default Public Property horseForm(tabIndex As Integer) As String
        Get
            Return horseForm_(tabIndex)
        End Get
        Set(ByVal value As String)
            horseForm_(tabIndex) = value
        End Set
    End Property
    Public Property prices(tabIndex As Integer) As String
        Get
            Return prices_(tabIndex)
        End Get
        Set(ByVal value As String)
            prices_(tabIndex) = value
            ' Setting prices also stamps the tab's update time with the local clock.
            lastPriceUpdateTime_(tabIndex) = Now
        End Set
    End Property
    Public Property tpdData(tabIndex As Integer) As String
        Get
            Return tpdData_(tabIndex)
        End Get
        Set(ByVal value As String)
            tpdData_(tabIndex) = value
        End Set
    End Property
    Public Property bets(tabIndex As Integer) As String
        Get
            Return bets_(tabIndex)
        End Get
        Set(ByVal value As String)
            bets_(tabIndex) = value
        End Set
    End Property
    Public Property lastPriceUpdateTime(tabIndex As Integer) As Date
        Get
            Return lastPriceUpdateTime_(tabIndex)
        End Get
        Set(ByVal value As Date)
            lastPriceUpdateTime_(tabIndex) = value
        End Set
    End Property

End Class
