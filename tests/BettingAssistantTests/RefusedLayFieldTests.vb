Imports System.Windows.Forms
Imports Betting_Assistant
Imports Xunit

''' <summary>
''' The Field bets page's lay field on a market tab (MarketTabFixture), when the exchange refuses
''' its bets.
''' </summary>
Public Class RefusedLayFieldTests
    Inherits StoppedMarketTabTests

    ' With the lay odds left empty the bets go at odds 0, which the exchange refuses.
    <Fact>
    Public Sub a_refused_lay_field_says_that_its_bets_were_not_placed()
        MarketTabTests.typeBeside(tb, "Stake", "2")
        MarketTabTests.typeBeside(tb, "Lay odds", "")

        MarketTabTests.click(MarketTabTests.control(Of Button)(tb, "Lay field"))

        MarketTabTests.waitFor(Function() MainForm.LastAction.Panels(0).Text.Contains("placed"))
        Assert.Equal("Bets not placed: CANNOT_ACCEPT_BET", MainForm.LastAction.Panels(0).Text)
    End Sub
End Class
