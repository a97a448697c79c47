Imports Betting_Assistant
Imports Xunit

''' <summary>
''' Part 005's client against the running program's pipe servers: the market tree read level by
''' level, the account funds, and bets placed without waiting.
''' </summary>
Public Class Part005ClientTests
    Implements IClassFixture(Of ProgramBehindTheCheck)

    Private ReadOnly program As ProgramBehindTheCheck
    Private ReadOnly api As New BA_COM_Betfair.BetfairAPI

    Public Sub New(ByVal program_ As ProgramBehindTheCheck)
        program = program_
        api.init(program.port)
    End Sub

    ' The sport holds a group with no competition, the group the event, the event the market,
    ' each found by the id that the level above gave.
    <Fact>
    Public Sub getEvents_lists_the_children_of_a_sport_a_group_and_an_event()
        Dim group As BA_COM_Betfair.BfEvent = Assert.Single(api.getEvents(7))
        Dim ev As BA_COM_Betfair.BfEvent = Assert.Single(api.getEvents(group.eventId))
        Dim market As BA_COM_Betfair.BfEvent = Assert.Single(api.getEvents(ev.eventId))

        Assert.Equal({"Newbury", "30000001", "False"}, {ev.eventName, CStr(ev.eventId), CStr(ev.isMarket)})
        Assert.Equal({ProgramBehindTheCheck.marketId, 1}, {market.eventId, market.exchangeId})
        Assert.True(market.isMarket)
        Assert.EndsWith("2m Hcap Chase", market.eventName)
        Dim start As Date = program.main.selectMarketTreeFrm.selectMarketTree.getNodeByMarketId(ProgramBehindTheCheck.marketId, True).bfEvent.startTime
        Assert.Equal(Format(start, "s"), Format(market.startTime, "s"))
        Assert.Equal(market.startTime, ev.startTime)
        Assert.Equal(market.startTime, group.startTime)
    End Sub

    ' Two bets waiting at a price that nobody offers each hold their stake back from the funds.
    <Fact>
    Public Sub getBalance_reads_the_exchanges_funds_and_follows_two_bets()
        Dim before As BA_COM_Betfair.Balance = api.getBalance
        Assert.Equal(program.exchange.balance, before.balance)
        Assert.Equal(before.balance + before.exposure, before.availBalance)

        Assert.Equal(BA_COM_Betfair.BetfairAPI.APIResult.OK, api.openMarket(ProgramBehindTheCheck.marketId))
        Dim refs() As String = api.placeBets({backAt20(0), backAt20(1)})
        Assert.All(refs, Sub(r) Assert.True(Val(r) > 0, "no bet ref: " & r))

        Dim after As BA_COM_Betfair.Balance = api.getBalance
        Assert.Equal(before.exposure - 4, after.exposure, 2)
        Assert.Equal(before.availBalance - 4, after.availBalance, 2)
    End Sub

    ' Each bet placed without waiting comes back as a betPlaced event with its ref and token (once
    ' through each events pipe that the client's process holds open to the program).
    <Fact>
    Public Sub placeBets_without_waiting_raises_betPlaced_with_each_bets_ref()
        Dim events As New Concurrent.ConcurrentBag(Of BA_COM_Betfair.Bet)
        AddHandler api.betPlaced, Sub(b As BA_COM_Betfair.Bet) events.Add(b)
        Assert.Equal(BA_COM_Betfair.BetfairAPI.APIResult.OK, api.openMarket(ProgramBehindTheCheck.marketId))

        api.placeBets({backAt20(0), backAt20(1)}, False)

        Assert.True(ProgramBehindTheCheck.waitFor(Function() events.Select(Function(b) b.ref).Distinct.Count = 2), "betPlaced came for " & events.Count & " bets")
        Dim placed = events.GroupBy(Function(b) b.ref).Select(Function(g) g.First).ToArray
        Dim orders As GetBetResp() = New exchAPI().getBets(placed.Select(Function(b) b.ref).ToArray, False)
        Assert.All(orders, Sub(o) Assert.Equal(GetBetErrorEnum.OK, o.errorCode))
        Assert.Equal({"t0", "t1"}, placed.Select(Function(b) b.token).OrderBy(Function(t) t))
        Assert.All(placed, Sub(b)
                               Assert.Equal({CStr(ProgramBehindTheCheck.marketId), "Alpha", "BACK", "20", "2"}, {CStr(b.marketId), b.selectionName, b.betType.ToString, CStr(b.price), CStr(b.size)})
                           End Sub)
    End Sub

    Private Shared Function backAt20(ByVal i As Integer) As BA_COM_Betfair.Bet
        Return New BA_COM_Betfair.Bet With {.selectionNumber = 0, .betType = BA_COM_Betfair.Bet.BetTypeEnum.BACK, .price = 20, .size = 2, .token = "t" & i}
    End Function
End Class
