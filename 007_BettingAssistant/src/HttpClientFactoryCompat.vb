Option Strict On
Option Explicit On

Imports System.Net.Http
Imports System.Threading.Tasks

Public Module HttpClientFactoryCompat
    ''' <summary>
    ''' Sätt processens DefaultConnectionLimit för att minska TLS-handshakes
    ''' när många HttpClient skapas (idealt undviker man detta helt ;-)
    ''' </summary>
    Public Sub TuneGlobals()
        ' This only affects ServicePoints created after the call, so it must run before the first
        ' request to a host. The WinHttpHandler path does not read it.
        Net.ServicePointManager.DefaultConnectionLimit = 256
    End Sub

    ''' <summary>
    ''' Skapa en HttpClient med WinHttpHandler och AutomaticDecompression som föredrar H/2,
    ''' med fallback till HttpClientHandler om WinHttpHandler inte kan användas.<br/>
    ''' OBS! Singleton-klient bör användas genom appens livstid – inte per anrop.
    ''' </summary>
    Public Function CreateHttpClientPreferH2() As HttpClient
        Try
            ' If this constructor throws, the Catch builds a plain HttpClientHandler client
            ' instead.
            Dim winHttpHandler = New Net.Http.WinHttpHandler() With {
            .AutomaticDecompression = Net.DecompressionMethods.GZip Or Net.DecompressionMethods.Deflate}

            ' Försök H2, fall tillbaka till 1.1 om servern/proxyn inte stöder det
            Return New HttpClient(New Http2DelegatingHandler(winHttpHandler), disposeHandler:=True) With {
            .Timeout = TimeSpan.FromSeconds(100)}
        Catch innerEx As Exception
            ' WinHttpHandler kunde inte användas
            Dim handler = New HttpClientHandler() With {
            .AutomaticDecompression = Net.DecompressionMethods.GZip Or Net.DecompressionMethods.Deflate}
            ' This path skips Http2DelegatingHandler, so requests keep their own Version.
            Return New HttpClient(handler, disposeHandler:=True) With {
            .Timeout = TimeSpan.FromSeconds(100)}
        End Try
    End Function

    ''' <summary>
    ''' Sätter HTTP/2 som önskad version på varje anrop:
    ''' - HTTP/2 förhandlas via ALPN (Windows Schannel).
    ''' - Inget app-innehåll behöver ändras (headers/metoder).
    ''' </summary>
    Private Class Http2DelegatingHandler
        Inherits DelegatingHandler
        Public Sub New(inner As HttpMessageHandler)
            MyBase.New(inner)
        End Sub

        Protected Overrides Function SendAsync(request As HttpRequestMessage, cancellationToken As Threading.CancellationToken) As Task(Of HttpResponseMessage)
            ' This overwrites any Version the caller set. The reply's Version shows whether HTTP/2
            ' was actually agreed.
            request.Version = New Version(2, 0)
            Return MyBase.SendAsync(request, cancellationToken)
        End Function
    End Class

    ''' <summary>
    ''' Hjälpmetod: verifiera huruvida en endpoint svarar med H/2.
    ''' Kan användas i uppstartstest (t.ex. gör ett anrop till headers-endast först och läs
    ''' response.Version).
    ''' </summary>
    Public Async Function GetNegotiatedVersionAsync(client As HttpClient, probeUrl As String) As Task(Of Version)
        ' ResponseHeadersRead returns once the headers arrive without buffering the body.
        ' Disposing the reply frees the connection.
        Using resp = Await client.GetAsync(probeUrl, HttpCompletionOption.ResponseHeadersRead)
            Return resp.Version
        End Using
    End Function
End Module
