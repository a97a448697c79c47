Imports System.IO
Imports System.Windows.Forms
Imports Betting_Assistant
Imports Xunit

''' <summary>
''' A market tab as a user meets it: a second market opened in it and the tab closed, with the
''' window's messages handled meanwhile, raise no error in the window.
''' </summary>
<Collection("Main window")>
Public Class DiagnosticLogTabTests
    Implements IDisposable

    Private ReadOnly exchange As New ExchangeFixture
    Private ReadOnly main As Main
    Private ReadOnly windowErrors As New List(Of Exception)

    Public Sub New(ByVal fixture As MainWindowFixture)
        main = fixture.main
        For Each m As Integer In {170000001, 170000002}
            exchange.addMarket("1." & m, "Race " & m, 7, "Horse Racing", 30000001, "Newbury", Date.UtcNow.AddHours(1))
            exchange.addRunner("1." & m, 101, "Alpha")
            exchange.addOffer("1." & m, 101, "BACK", 3.1, 5)
        Next
        AddHandler Application.ThreadException, AddressOf windowError
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler Application.ThreadException, AddressOf windowError
        exchange.Dispose()
    End Sub

    Private Sub windowError(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
        windowErrors.Add(e.Exception)
    End Sub

    Private Sub handleMessages()
        Dim until As Date = Now.AddSeconds(1)
        Do While Now < until
            Application.DoEvents()
        Loop
    End Sub

    ' With the ladders, the buttons above them are taken out with the ladders when the tab closes.
    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub a_second_market_in_a_tab_and_closing_the_tab_paint_without_error(ByVal ladders As Boolean)
        Dim tb As New betfairTabPage(False, Nothing, 0, 0)
        main.TabControl1.TabPages.Add(tb)
        For Each m As Integer In {170000001, 170000002}
            Dim node As New eventTreeNode(New BetfairEvent With {.eventId = m, .eventName = "Race " & m, .isWinMarket = True}, "\Horse Racing\Newbury")
            Assert.Equal("", tb.goMarket(node, True, False, False, Nothing))
            handleMessages()
        Next
        If ladders Then tb.switchInterfaceClicked(False)
        handleMessages()
        tb.closeMarket()
        handleMessages()
        Assert.Empty(windowErrors)
    End Sub

End Class

''' <summary>
''' The diagnostic log of the running program as an automation client meets it: a runner's
''' details on a tab without a race card are answered as for a missing runner, with no error
''' logged.
''' </summary>
Public Class DiagnosticLogTests
    Implements IClassFixture(Of ProgramBehindTheCheck)
    Implements IDisposable

    Private ReadOnly program As ProgramBehindTheCheck
    Private ReadOnly log As New StringWriter
    Private ReadOnly listener As New TextWriterTraceListener(log)

    Public Sub New(ByVal program_ As ProgramBehindTheCheck)
        program = program_
        Trace.Listeners.Insert(0, listener)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Trace.Listeners.Remove(listener)
    End Sub

    Private Function logged() As String
        Return log.ToString
    End Function

    <Fact>
    Public Sub a_runners_form_and_saddle_cloth_without_a_race_card_are_answered_as_missing()
        Dim api As New BA_COM_Betfair.BetfairAPI
        api.init(program.port)
        Assert.Equal(BA_COM_Betfair.BetfairAPI.APIResult.OK, api.openMarket(ProgramBehindTheCheck.marketId))
        Assert.Equal("", api.getHorseForm("Alpha"))
        Assert.Equal(-1, api.getSaddleCloth("Alpha"))
        Assert.DoesNotContain("NullReferenceException", logged)
    End Sub

End Class
