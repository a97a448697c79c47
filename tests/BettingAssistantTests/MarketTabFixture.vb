Imports System.Reflection
Imports Betting_Assistant
Imports Xunit

''' <summary>
''' A market tab of a test: the market Newbury 2m Hcap Chase (Alpha and Bravo, with offers on both
''' sides) on the test's exchange stand-in, opened in a tab that sits in a main window of its own,
''' the program's MainForm while the test runs, shown with its Load handler (the sign-in and the
''' subscription check) taken off. The test's thread is the window's. Disposing it closes the
''' window, gives MainForm back and stops the stand-in.
''' </summary>
Public Class MarketTabFixture
    Implements IDisposable

    Public Const marketId As String = "1.170000001"
    Public ReadOnly exchange As New ExchangeFixture
    Friend Shared ReadOnly mainFormField As FieldInfo = GetType(Module1).GetField("mainFormInstance", BindingFlags.Static Or BindingFlags.NonPublic)
    Private ReadOnly previousMainForm As Object = mainFormField.GetValue(Nothing)
    Private ReadOnly main As Main
    Public ReadOnly tab As betfairTabPage

    Public Sub New()
        WindowErrors.writeOut()
        exchange.addMarket(marketId, "2m Hcap Chase", 7, "Horse Racing", 30000001, "Newbury", Date.UtcNow.AddHours(1))
        exchange.addRunner(marketId, 101, "Alpha")
        exchange.addRunner(marketId, 102, "Bravo")
        exchange.addOffer(marketId, 101, "BACK", 3.0, 100)
        exchange.addOffer(marketId, 101, "LAY", 3.2, 100)
        exchange.addOffer(marketId, 102, "BACK", 2.0, 100)
        exchange.addOffer(marketId, 102, "LAY", 2.1, 100)
        main = New Main
        RemoveHandler main.Load, CType([Delegate].CreateDelegate(GetType(EventHandler), main, "Main_Load", False), EventHandler)
        main.MyScale = GetScaleFactorFor1080p()
        main.Show()
        mainFormField.SetValue(Nothing, main)
        tab = New betfairTabPage(False, Nothing, 0, 0)
        main.TabControl1.TabPages.Add(tab)
        Dim node As New eventTreeNode(New BetfairEvent With {.eventId = 170000001, .eventName = "2m Hcap Chase"}, "Horse Racing\Newbury")
        Assert.Equal("", tab.goMarket(node, False, False, False, Nothing))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        tab.refreshBetsObj.dispose()
        main.Dispose()
        mainFormField.SetValue(Nothing, previousMainForm)
        exchange.Dispose()
    End Sub

End Class

''' <summary>
''' Tests on a market tab whose own refresh is stopped once it has read the prices.
''' </summary>
Public MustInherit Class StoppedMarketTabTests
    Implements IDisposable

    Protected ReadOnly fixture As New MarketTabFixture
    Protected ReadOnly tb As betfairTabPage = fixture.tab

    Public Sub New()
        MarketTabTests.stopRefresh(tb)
        tb.refreshPricesObj.requestRefreshWait()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        fixture.Dispose()
    End Sub

End Class
