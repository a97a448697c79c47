Imports System.Reflection
Imports System.Threading
Imports Betting_Assistant
Imports Xunit

''' <summary>
''' The program's Main window on its own UI thread, behind the subscription check: Main_Load is
''' taken off the window's Load event and the steps of the start that follow the check (the
''' automation servers, the market tree, the first tab) run once it shows, against the exchange
''' stand-in. The servers listen on a port of this test run's own. While it runs, this window is
''' the program's MainForm, whatever window another test opened before.
''' </summary>
Public Class ProgramBehindTheCheck
    Implements IDisposable

    Public Const marketId As Integer = 170000001
    Private Shared ReadOnly mainFormField As FieldInfo = GetType(Module1).GetField("mainFormInstance", BindingFlags.Static Or BindingFlags.NonPublic)
    Private ReadOnly previousMainForm As Object = mainFormField.GetValue(Nothing)
    Private ReadOnly listeners() As TraceListener = Trace.Listeners.Cast(Of TraceListener).ToArray
    Public ReadOnly exchange As New ExchangeFixture
    Public ReadOnly port As String = CStr(20000 + Process.GetCurrentProcess.Id Mod 10000)
    Private ReadOnly oldPort As String = Betting_Assistant.My.MySettings.Default.comPort
    Private ReadOnly oldStreamAddress As String = Betting_Assistant.My.MySettings.Default.streamServiceAddress
    Public main As Main

    Public Sub New()
        exchange.addMarket("1." & marketId, "2m Hcap Chase", 7, "Horse Racing", 30000001, "Newbury", Date.UtcNow.AddHours(1))
        exchange.addRunner("1." & marketId, 101, "Alpha")
        exchange.addRunner("1." & marketId, 102, "Bravo")
        exchange.addOffer("1." & marketId, 101, "BACK", 3.1, 5)
        exchange.addOffer("1." & marketId, 101, "BACK", 3.0, 20)
        exchange.addOffer("1." & marketId, 101, "LAY", 3.2, 30)
        exchange.addOffer("1." & marketId, 102, "BACK", 4.5, 40)
        exchange.addOffer("1." & marketId, 102, "LAY", 4.7, 25)
        Betting_Assistant.My.MySettings.Default.comPort = port
        Betting_Assistant.My.MySettings.Default("streamServiceAddress") = exchange.streamAddress

        Dim started As New ManualResetEvent(False)
        Dim ui As New Thread(Sub()
                                 main = New Main
                                 RemoveHandler main.Load, CType([Delegate].CreateDelegate(GetType(EventHandler), main, "Main_Load", False), EventHandler)
                                 AddHandler main.Shown, Sub()
                                                            startBehindTheCheck()
                                                            started.Set()
                                                        End Sub
                                 AddHandler Application.ThreadException, Sub(s, e) Console.WriteLine("Program's thread exception: " & e.Exception.Message)
                                 Application.Run(main)
                             End Sub) With {.IsBackground = True}
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        Assert.True(started.WaitOne(60000), "the program did not start")
        Assert.True(waitFor(Function() main.selectMarketTreeFrm.selectMarketTree.getNodeByMarketId(marketId, True) IsNot Nothing), "the market tree did not list the market")
    End Sub

    ''' <summary>
    ''' Closes the window without saving the settings, and gives MainForm back, and the trace
    ''' listeners and the settings it changed as they were.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        GetType(Main).GetField("closeSilently", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(main, True)
        main.Invoke(Sub() main.Close())
        closeLogsSince(listeners)
        Betting_Assistant.My.MySettings.Default.comPort = oldPort
        Betting_Assistant.My.MySettings.Default("streamServiceAddress") = oldStreamAddress
        mainFormField.SetValue(Nothing, previousMainForm)
        exchange.Dispose()
    End Sub

    Private Sub startBehindTheCheck()
        mainFormField.SetValue(Nothing, main)
        main.MyScale = Module1.GetScaleFactorFor1080p()
        callPrivate("createLogFiles")
        GetType(Main).GetField("lastAPIRequestUpdateSW", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(main, Stopwatch.StartNew)
        callPrivate("startServers")
        main.selectMarketTreeFrm = New SelectMarketTreeForm With {.Owner = main}
        main.selectMarketTreeFrm.Show()
        main.selectMarketTreeFrm.selectMarketTree.listMarkets(True)
        main.TabControl1.TabPages.Add(New betfairTabPage(False, Nothing, 0, 0))
    End Sub

    ''' <summary>
    ''' Closes the diagnostic logs that the program's start opened since before was taken. Each
    ''' start opens the same file, which a second log can't open under Mono: its error would keep
    ''' each line from the trace listeners after it.
    ''' </summary>
    Public Shared Sub closeLogsSince(ByVal before() As TraceListener)
        For Each l As Microsoft.VisualBasic.Logging.FileLogTraceListener In Trace.Listeners.OfType(Of Microsoft.VisualBasic.Logging.FileLogTraceListener).Where(Function(f) f.BaseFileName = "BA_Diagnostic" And Not before.Contains(f)).ToArray
            Trace.Listeners.Remove(l)
            l.Close()
        Next
    End Sub

    Private Sub callPrivate(ByVal name As String)
        GetType(Main).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(main, Nothing)
    End Sub

    ''' <summary>
    ''' Polls the condition for up to 30 seconds.
    ''' </summary>
    Public Shared Function waitFor(ByVal condition As Func(Of Boolean)) As Boolean
        Dim sw As Stopwatch = Stopwatch.StartNew
        Do
            Try
                If condition() Then Return True
            Catch ex As Exception
            End Try
            Thread.Sleep(200)
        Loop While sw.ElapsedMilliseconds < 30000
        Return False
    End Function
End Class

''' <summary>
''' The automation interfaces of the running program, as another program uses them: part 005's
''' COM-style client over the program's own pipe servers, and the remoting interface.
''' </summary>
Public Class AutomationInterfacesTests
    Implements IClassFixture(Of ProgramBehindTheCheck)

    Private ReadOnly program As ProgramBehindTheCheck

    Public Sub New(ByVal program_ As ProgramBehindTheCheck)
        program = program_
    End Sub

    ' Each connection opens the market, reads its prices, places a bet and reads it back among the
    ' tab's bets: the first through part 005's BetfairAPI, which also hears the price and bet
    ' events, the second through a request client of its own while the first stays connected.
    <Fact>
    Public Sub two_connections_of_part_005s_client_open_a_market_read_prices_and_place_and_read_bets()
        Dim api As New BA_COM_Betfair.BetfairAPI
        api.init(program.port)
        Dim pricesEvents As Integer = 0, betsEvents As Integer = 0
        AddHandler api.pricesUpdated, Sub(ByRef p As Object, c As Integer, t As Integer, m As Integer, n As String, po As String) pricesEvents += 1
        AddHandler api.betsUpdated, Sub(ByRef b As Object, c As Integer, t As Integer, m As Integer, n As String, po As String) betsEvents += 1

        Assert.Equal(BA_COM_Betfair.BetfairAPI.APIResult.OK, api.openMarket(ProgramBehindTheCheck.marketId))
        Assert.True(ProgramBehindTheCheck.waitFor(Function() api.getPrices().Any(Function(p) p IsNot Nothing AndAlso p.selection = "Alpha" AndAlso p.backOdds1 = 3.1 AndAlso p.layOdds1 = 3.2)))
        Dim bravo = api.getPrices().Single(Function(p) p.selectionId = 102)
        Assert.Equal(4.5, bravo.backOdds1)
        Assert.Equal(25.0, bravo.layMoney1)

        Dim bets() As BA_COM_Betfair.Bet = {New BA_COM_Betfair.Bet With {.selectionNumber = 0, .betType = BA_COM_Betfair.Bet.BetTypeEnum.BACK, .price = 3.0, .size = 2}}
        Dim ref As String = Assert.Single(api.placeBets(bets))
        Assert.True(Val(ref) > 0, "no bet ref: " & ref)
        Assert.True(ProgramBehindTheCheck.waitFor(Function() api.getBets().Any(Function(b) b.ref = ref)), "the bet is not among the tab's bets")
        Dim placed = api.getBets().Single(Function(b) b.ref = ref)
        Assert.Equal(BA_COM_Betfair.Bet.BetTypeEnum.BACK, placed.betType)
        Assert.Equal(BA_COM_Betfair.Bet.BetStatusEnum.MATCHED, placed.betStatus)
        Assert.Equal(2.0, placed.size)
        Assert.True(ProgramBehindTheCheck.waitFor(Function() pricesEvents > 0 And betsEvents > 0), "no price or bet event")

        Dim second As New BA_COM_Betfair.PipeRequestClient(2, program.port)
        Assert.Equal("OK", second.callAPIFunction("openMarket", ProgramBehindTheCheck.marketId, 0)("result"))
        Assert.Matches("Bravo~0~0~0~0~4\.5~\d+~4\.7~25~", CStr(second.callAPIFunction("getPrices", 0)("result")))
        Dim reply = second.callAPIFunction("placeBets", {1}, {"L"}, {1.5}, {2.0}, "", 0, True, {"t"}, {0.0}, {0}, {0}, {0}, 2)
        Dim layRef As String = CStr(Assert.Single(CType(reply("result"), ArrayList).ToArray))
        Assert.True(Val(layRef) > 0, "no bet ref: " & layRef)
        Assert.True(ProgramBehindTheCheck.waitFor(Function() CStr(second.callAPIFunction("getBets", 0)("result")).Contains("Bravo~" & layRef & "~~L~2~1.5~U~102~")))
    End Sub

    ' A bet that the exchange places comes back as its ref, one the exchange refuses (a stake of 0)
    ' as its error, and a tab that does not exist as INVALID MARKET.
    <Fact>
    Public Sub the_remoting_interface_returns_the_refs_of_placed_bets_and_the_error_of_a_refused_one()
        Dim server As IRemoteLib.IRemoteLib = program.main.server
        Assert.NotEqual("INVALID MARKET", server.openMarket(ProgramBehindTheCheck.marketId, 1, "", 0))
        Assert.True(ProgramBehindTheCheck.waitFor(Function() program.main.TabControl1.Invoke(Function() CType(program.main.TabControl1.TabPages(0), betfairTabPage).BetsData.Rows.Count) = 2))

        Dim placed() As String = server.placeBets({1}, {"B"}, {4.5}, {2.0}, "", 0, True, {"a"}, 0, Nothing)
        Dim ref As String = Assert.Single(placed)
        Assert.True(Val(ref) > 0, "no bet ref: " & ref)
        Assert.Equal(CLng(ref), New exchAPI().getBets({ref}, False)(0).bet.betId)

        Assert.Equal({"CANNOT_ACCEPT_BET"}, server.placeBets({0}, {"L"}, {1.5}, {0.0}, "", 0, True, {"b"}, 0, Nothing))
        Assert.Equal("INVALID MARKET", server.openMarket(ProgramBehindTheCheck.marketId, 1, "", 9))
    End Sub

    ' A wholly cancelled lay keeps its side and price; an id that the exchange never placed is an
    ' error, not a cancelled bet.
    <Fact>
    Public Sub bet_status_reads_a_cancelled_lay_as_such_and_an_unknown_id_as_an_error()
        Dim api As New exchAPI
        Dim lay As New PlaceExchBets With {.selectionId = 102, .betType = BetTypeEnum.L, .betCategoryType = BetCategoryTypeEnum.E,
                                           .betPersistenceType = BetPersistenceTypeEnum.NONE, .price = 1.5, .size = 3}
        Dim ref As String = CStr(api.placeOrders(CStr(ProgramBehindTheCheck.marketId), False, {lay}, 10000, Nothing, Nothing, True, False).betResults(0).betId)
        api.cancelOrders(CStr(ProgramBehindTheCheck.marketId), False, {New CancelBets With {.betId = CLng(ref)}}, 10000)

        Dim records() As String = Split(CType(program.main.server, IRemoteLib.IRemoteLib).getBetStatus("", {ref, "123456789012"}, False), "~")

        Dim cancelled() As String = Split(records(0), "|")
        Assert.Equal({ref, "C", "L"}, {cancelled(0), cancelled(2), cancelled(3)})
        Assert.Equal(1.5, Val(cancelled(7)))
        Assert.Equal("OK", cancelled(14))
        Assert.Equal("API_ERROR", Split(records(1), "|").Last)
        ' An id of the replay's test bets, with no replay running.
        Assert.Equal("||||||||||||API_ERROR", CType(program.main.server, IRemoteLib.IRemoteLib).getBetStatus("", {"5"}, False))
    End Sub

    ' Asked in the background, the status reaches each listener, though one before it fails.
    <Fact>
    Public Sub bet_status_in_the_background_reaches_every_listener_though_one_fails()
        Dim server As IRemoteLib.IRemoteLib = program.main.server
        Dim heard As String = Nothing
        Dim failing As IRemoteLib.getBetStatusCompleteDeleg = Sub(bets) Throw New InvalidOperationException("the listener has gone")
        Dim listening As IRemoteLib.getBetStatusCompleteDeleg = Sub(bets) heard = bets
        server.getBetStatusCompleteCallBack = failing
        server.getBetStatusCompleteCallBack = listening
        Try
            server.getBetStatus("", {"5"}, True)

            Assert.True(ProgramBehindTheCheck.waitFor(Function() heard IsNot Nothing), "the second listener heard nothing")
            Assert.Equal("||||||||||||API_ERROR", heard)
        Finally
            server.removeGetBetStatusCompleteCallBack = failing
            server.removeGetBetStatusCompleteCallBack = listening
        End Try
    End Sub
End Class
