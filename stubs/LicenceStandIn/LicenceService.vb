' Stand-in of the vendor's licence and registration service (the SOAP service that part 001's
' Service1 calls), for tests and local runs. It always refuses: no user is registered, no
' subscription has an expiry, every version is expired, and lists and files come back empty.
Imports System.IO
Imports System.Net
Imports System.Threading

Public Class LicenceService
    Implements IDisposable

    Private Const serviceNamespace As String = "https://www.launcher-service.example/"

    ''' <summary>
    ''' The refusing answer of each operation that returns a single value.
    ''' </summary>
    Private Shared ReadOnly refusals As New Dictionary(Of String, String) From {
        {"checkRegistration", "false"}, {"BA_Betdaq_checkRegistration", "false"}, {"BA_Betdaq_checkStreaming", "false"},
        {"checkBetfairRegistration", "false"}, {"checkBetfairRegistration2", "false"}, {"usePromoCode", "false"},
        {"isExpired", "true"}, {"setBetfairExpiry", "false"}, {"setBetfairExpiries", "false"},
        {"registerBetfairUser", "false"}, {"register_BA_Betdaq_User", "false"}}

    Private ReadOnly listener As New HttpListener
    Private ReadOnly worker As Thread

    ''' <summary>
    ''' The operations received, each with its parameters by name, in order.
    ''' </summary>
    Public ReadOnly Requests As New List(Of KeyValuePair(Of String, Dictionary(Of String, String)))

    Public ReadOnly Property Url As String

    Public Sub New(ByVal port As Integer)
        Url = "http://127.0.0.1:" & port & "/Service1.asmx"
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        worker = New Thread(AddressOf serve) With {.IsBackground = True}
        worker.Start()
    End Sub

    Private Sub serve()
        Do While listener.IsListening
            Dim context As HttpListenerContext
            Try
                context = listener.GetContext()
            Catch ex As HttpListenerException
                Exit Do
            Catch ex As ObjectDisposedException
                Exit Do
            End Try
            Try
                answer(context)
            Catch ex As Exception
                context.Response.StatusCode = 500
                context.Response.Close()
            End Try
        Loop
    End Sub

    Private Sub answer(ByVal context As HttpListenerContext)
        Dim request As XDocument
        Using reader As New StreamReader(context.Request.InputStream)
            request = XDocument.Parse(reader.ReadToEnd())
        End Using
        Dim soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
        Dim operation As XElement = request.Root.Element(soap + "Body").Elements().First()
        Dim name As String = operation.Name.LocalName
        SyncLock Requests
            Requests.Add(New KeyValuePair(Of String, Dictionary(Of String, String))(name, operation.Elements().ToDictionary(Function(e) e.Name.LocalName, Function(e) e.Value)))
        End SyncLock

        Dim ns As XNamespace = serviceNamespace
        Dim result As New XElement(ns + (name & "Result"))
        If refusals.ContainsKey(name) Then result.Value = refusals(name)
        Dim reply As New XDocument(New XElement(soap + "Envelope", New XAttribute(XNamespace.Xmlns + "soap", soap.NamespaceName),
                                               New XElement(soap + "Body", New XElement(ns + (name & "Response"), result))))
        Dim body As Byte() = Text.Encoding.UTF8.GetBytes(reply.ToString(SaveOptions.DisableFormatting))
        context.Response.ContentType = "text/xml; charset=utf-8"
        context.Response.ContentLength64 = body.Length
        context.Response.OutputStream.Write(body, 0, body.Length)
        context.Response.Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Close()
    End Sub
End Class
