Imports System.IO.Pipes
Imports Xunit

''' <summary>
''' The COM-style clients of parts 002, 004 and 005 against a test playing the program's side of
''' their automation pipe. A client that a test does not close is left open.
''' </summary>
Public Class AutomationPipeClientTests

    ''' <summary>
    ''' Fields are read by position: assertBetRecord checks field 0 as ref, 6 as matched size 4, 9
    ''' as requested size 10 and 13 as market id 77, and leaves fields 5, 7, 8 and 14 unchecked.
    ''' </summary>
    Private Const betRecord As String = "1001|2.5|EXECUTABLE|BACK|NORMAL||4|2.6|6|10|42|Horse A|-1.5|77|0"

    <Fact>
    Public Sub PipeRequestClientSendsFunctionRequestAndReturnsDecodedReply()
        ' The server answers every request line with this same JSON and records each line in
        ' Requests, so the last entry is the client's own request.
        Using server As New PipeTestServer("raldador_api_server_8000", Function(line) "{""result"":""OK"",""balance"":10.5}")
            Dim client As New BA_COM_Betfair.PipeRequestClient(1)
            ' The trailing Nothing is left out of the sent Arguments array, which holds only 3 and
            ' "x".
            Dim reply = client.callAPIFunction("getBalance", 3, "x", Nothing)

            Assert.Equal("OK", reply("result"))
            Assert.Equal(10.5, reply("balance"))
            Assert.Equal("{""FunctionName"":""getBalance"",""Arguments"":[3,""x""]}", server.Requests.Last())
        End Using
    End Sub

    <Fact>
    Public Sub PipeRequestClientReturnsReplyWithoutResultAsSent()
        ' The reply has no "result" key, and the client still returns it as a parsed object.
        Using server As New PipeTestServer("raldador_api_server_8000", Function(line) "{""balance"":10.5}")
            Dim client As New BA_COM_Betfair.PipeRequestClient(1)
            Dim reply = client.callAPIFunction("getBalance")

            Assert.Equal(10.5, reply("balance"))
        End Using
    End Sub

    <Fact>
    Public Sub OlderBetfairApiReadsBetStatusRecordsIntoBetDetails()
        ' The request text picks the answer: a getBetStatus request gets one bet record under
        ' "bets", and any other request gets a bare true result.
        Using server As New PipeTestServer("raldador_api_server_8000",
                                           Function(line) If(line.Contains("getBetStatus"), "{""bets"":""" & betRecord & """}", "{""result"":true}"))
            Dim api As New BettingAssistantCom.Application.BetfairAPI()

            Dim bets = api.getBetStatus(New String() {"1001"})

            ' Assert.Single requires exactly one BetDetail from the single record.
            Dim bet = Assert.IsType(Of BA_COM_Betfair.BetDetail)(Assert.Single(bets))
            assertBetRecord(bet)
        End Using
    End Sub

    ' The prices reply holds a non-runner's row (field 21 is 1) ahead of a runner's: the
    ' non-runner is left out, and the runner's prices still come back.
    <Fact>
    Public Sub BetdaqComClassReadsBetAndPriceRepliesIntoItsClasses()
        ' Each row is 28 tilde-separated fields, with the name in field 0, the non-runner flag in
        ' field 21 and "0" everywhere else.
        Dim row = Function(name As String, nonRunner As String) String.Join("~", Enumerable.Range(0, 28).Select(Function(f) If(f = 0, name, If(f = 21, nonRunner, "0"))))
        Using server As New PipeTestServer("raldador_betdaq_com_server_9000",
                                           Function(line) "{""result"":""" & If(line.Contains("getPrices"), row("Horse A", "1") & "|" & row("Horse B", "0") & "|", betRecord) & """}")
            Dim api As New BettingAssistantBetdaqCom.Application.ComClass()

            Dim bet = Assert.IsType(Of BA_COM_Betfair.BetDetail)(api.getBet("1001"))

            assertBetRecord(bet)
            Assert.Contains("""getBet""", server.Requests.Last())
            ' Horse A's row has a 1 in field 21 and is dropped, so only Horse B comes back.
            Assert.Equal("Horse B", Assert.IsType(Of BA_COM_Betfair.Price)(Assert.Single(api.getPrices())).selection)
        End Using
    End Sub

    ' Closing a client ends both of its pipe threads, though the program's events pipe is
    ' connected and sends nothing.
    <Fact>
    Public Sub BetdaqPipeClientClosesWhileItsPipesAreIdle()
        Using server As New PipeTestServer("raldador_betdaq_com_server_9000", Function(line) "{""result"":""OK""}"),
              events As New NamedPipeServerStream("raldador_betdaq_com_events_server_9000", PipeDirection.Out, 1)
            ' The wait starts before the client exists so that its connection to the events pipe
            ' is seen.
            Dim connected = events.WaitForConnectionAsync()
            Dim client As New BettingAssistantBetdaqCom.PipeRequestClient(1)
            Assert.Equal("OK", client.callAPIFunction("getBalance"))
            Assert.True(connected.Wait(5000))

            ' Dispose runs on a separate task, so a hang fails the test after 10 seconds instead
            ' of blocking the run.
            Assert.True(Task.Run(AddressOf client.Dispose).Wait(10000))
        End Using
    End Sub

    ' A client whose events pipe found no server still closes.
    <Fact>
    Public Sub PipeRequestClientClosesAfterItsEventsPipeFailed()
        ' No events server is listening for port 8001, so the client's events pipe fails to
        ' connect.
        Using server As New PipeTestServer("raldador_api_server_8001", Function(line) "{""result"":""OK""}")
            Dim client As New BA_COM_Betfair.PipeRequestClient(1, "8001")
            Assert.Equal("OK", client.callAPIFunction("getBalance")("result"))

            Assert.True(Task.Run(AddressOf client.Dispose).Wait(10000))
        End Using
    End Sub

    ''' <summary>
    ''' Both bet-reading tests share these checks, which hold both record readers to the same field
    ''' positions.
    ''' </summary>
    Private Shared Sub assertBetRecord(ByVal bet As BA_COM_Betfair.BetDetail)
        Assert.Equal("1001", bet.ref)
        Assert.Equal(2.5, bet.avgPrice)
        Assert.Equal("EXECUTABLE", bet.betStatus)
        Assert.Equal("BACK", bet.betType)
        Assert.Equal("NORMAL", bet.betCategoryType)
        Assert.Equal(4.0, bet.matchedSize)
        Assert.Equal(10.0, bet.requestedSize)
        Assert.Equal(42, bet.selectionId)
        Assert.Equal("Horse A", bet.selectionName)
        Assert.Equal(-1.5, bet.profitAndLoss)
        Assert.Equal(77, bet.marketId)
    End Sub
End Class
