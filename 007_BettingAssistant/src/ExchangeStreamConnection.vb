Imports System.IO
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Threading
Imports Newtonsoft.Json

''' <summary>
''' One connection to the exchange's stream service, for the price stream or the order stream.
''' The address is "tls://host:port" (the exchange's service, over TLS) or "tcp://host:port" (plain
''' text). A background thread connects, authenticates with the application key and the session
''' token, sends the subscription and reads the line-delimited JSON messages; the change messages
''' (op "mcm" or "ocm") are handed to changeReceived. A heartbeat of the service is answered with a
''' heartbeat. When the connection fails, or nothing arrives for three heartbeat intervals after
''' the subscription, it is made again after reconnectDelayMs, and the subscription sent again.
''' </summary>
Public Class ExchangeStreamConnection

    Public Event changeReceived(ByVal message As Hashtable)
    ''' <summary>
    ''' Raised when the connection is authenticated, and when it is lost.
    ''' </summary>
    Public Event connectedChanged(ByVal connected As Boolean)

    Public Const heartbeatMs As Integer = 5000
    Public reconnectDelayMs As Integer = 5000
    Public ReadOnly name As String
    Public ReadOnly Property connected As Boolean

    Private ReadOnly sendSync As New Object
    Private running As Boolean
    Private worker As Thread
    Private client As TcpClient
    Private writer As StreamWriter
    Private subscription As Hashtable
    Private nextId As Integer

    Public Sub New(ByVal name_ As String)
        name = name_
    End Sub

    Public ReadOnly Property isRunning As Boolean
        Get
            Return running
        End Get
    End Property

    Public Sub start()
        If running Then Exit Sub
        running = True
        worker = New Thread(AddressOf run) With {.IsBackground = True, .Name = name}
        worker.Start()
    End Sub

    Public Sub [stop]()
        running = False
        closeClient()
    End Sub

    ''' <summary>
    ''' Sets the subscription (a marketSubscription or orderSubscription message) and sends it now
    ''' when the connection is authenticated; a new one replaces the last.
    ''' </summary>
    Public Sub subscribe(ByVal message As Hashtable)
        SyncLock sendSync
            subscription = message
            If connected Then send(subscription)
        End SyncLock
    End Sub

    Private Sub run()
        Do While running
            Try
                readConnection()
            Catch ex As Exception
                If running Then logDiagnostic(Nothing, name & ": connection lost: " & ex.Message, Nothing)
            End Try
            closeClient()
            If running Then Thread.Sleep(reconnectDelayMs)
        Loop
    End Sub

    Private Sub readConnection()
        Dim address As New Uri(My.Settings.streamServiceAddress)
        client = New TcpClient(address.Host, address.Port)
        Dim stream As Stream = client.GetStream
        If address.Scheme = "tls" Then
            Dim ssl As New SslStream(stream)
            ssl.AuthenticateAsClient(address.Host)
            stream = ssl
        End If
        Dim reader As New StreamReader(stream, New System.Text.UTF8Encoding(False))
        SyncLock sendSync
            writer = New StreamWriter(stream, New System.Text.UTF8Encoding(False)) With {.NewLine = vbCrLf, .AutoFlush = True}
        End SyncLock
        Dim authId As Integer = -1
        Do While running
            Dim line As String = reader.ReadLine
            If IsNothing(line) Then Throw New IOException("closed by the service")
            If line.Trim = "" Then Continue Do
            Dim message As Hashtable = JSON.JSON.JsonDecode(line)
            Select Case CStr(message("op"))
                Case "connection"
                    SyncLock sendSync
                        authId = send(New Hashtable From {{"op", "authentication"}, {"appKey", exchAPI.appKey}, {"session", exchAPI.exchSessionToken}})
                    End SyncLock
                Case "status"
                    If CStr(message("statusCode")) <> "SUCCESS" Then
                        logDiagnostic(Nothing, name & ": " & CStr(message("errorCode")) & " " & CStr(message("errorMessage")), Nothing)
                        If message("connectionClosed") = True Then Throw New IOException("closed by the service")
                    ElseIf CInt(getVal(message("id"))) = authId Then
                        SyncLock sendSync
                            If Not IsNothing(subscription) Then send(subscription)
                            setConnected(True)
                        End SyncLock
                    End If
                Case "mcm", "ocm"
                    If CStr(message("ct")) = "HEARTBEAT" Then
                        SyncLock sendSync
                            send(New Hashtable From {{"op", "heartbeat"}})
                        End SyncLock
                    End If
                    RaiseEvent changeReceived(message)
            End Select
        Loop
    End Sub

    ''' <summary>
    ''' Sends a message with the next id, which it returns; once a subscription is sent, the
    ''' service's heartbeats are awaited. Called under sendSync.
    ''' </summary>
    Private Function send(ByVal message As Hashtable) As Integer
        nextId += 1
        message("id") = nextId
        If message Is subscription And Not IsNothing(client) Then client.ReceiveTimeout = heartbeatMs * 3
        If Not IsNothing(writer) Then writer.WriteLine(JsonConvert.SerializeObject(message))
        Return nextId
    End Function

    Private Sub setConnected(ByVal value As Boolean)
        If _connected = value Then Exit Sub
        _connected = value
        logDiagnostic(Nothing, name & If(value, ": connected", ": disconnected"), Nothing)
        RaiseEvent connectedChanged(value)
    End Sub

    Private Sub closeClient()
        SyncLock sendSync
            setConnected(False)
            writer = Nothing
            If Not IsNothing(client) Then client.Close()
            client = Nothing
        End SyncLock
    End Sub

End Class
