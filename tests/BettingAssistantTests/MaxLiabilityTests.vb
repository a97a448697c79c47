Imports System.IO
Imports Betting_Assistant
Imports Xunit

''' <summary>
''' The maximum liability of the settings holds from the start, with no Preferences opened: the
''' start's copy of the preferences (applyPreferenceValues) sets the cap, and a single bet and a
''' multi-bet above it reach no exchange, and Lay the field reports the refusal. A tab page of a
''' main window opened behind the sign-in and the subscription check places them on the exchange
''' stand-in.
''' </summary>
<Collection("Main window")>
Public Class MaxLiabilityTests
    Implements IDisposable

    Private Const marketId As String = "170000001"
    Private ReadOnly exchange As New ExchangeFixture
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "settings-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly savedFolder As String = PortableSettingsProvider.settingsFolder
    Private ReadOnly settings As Betting_Assistant.My.MySettings = Betting_Assistant.My.MySettings.Default
    Private ReadOnly tab As betfairTabPage

    Public Sub New(ByVal fixture As MainWindowFixture)
        PortableSettingsProvider.settingsFolder = folder
        settings.maxLiability = 10
        settings.maxLiabPopupEnabled = False
        Module1.maximumLiability = 0
        exchange.addMarket("1." & marketId, "2m Hcap Chase", 7, "Horse Racing", 30000001, "Newbury", Date.UtcNow.AddHours(1))
        exchange.addRunner("1." & marketId, 101, "Alpha")
        exchange.addRunner("1." & marketId, 102, "Bravo")
        exchange.addOffer("1." & marketId, 101, "LAY", 5, 100)
        exchange.addOffer("1." & marketId, 102, "LAY", 5, 100)

        tab = New betfairTabPage(False, Nothing, 0, 0)
        tab.currentMarketId = marketId
        For Each runner In {({"101", "Alpha"}), ({"102", "Bravo"})}
            Dim row As DataRow = tab.BetsData.NewRow
            row("MarketId") = marketId
            row("SelectionId") = runner(0)
            row("Selection") = runner(1)
            row("SubMarket") = ""
            row("MarketType") = "O"
            row("Liability") = "0"
            row("index") = tab.BetsData.Rows.Count
            tab.BetsData.Rows.Add(row)
        Next

        Module1.applyPreferenceValues()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        tab.Dispose()
        exchange.Dispose()
        settings.Reload()
        PortableSettingsProvider.settingsFolder = savedFolder
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Module1.maximumLiability = 0
    End Sub

    Private Function exposure() As Double
        Return New exchAPI().getAccountFunds(False, False).exposure
    End Function

    ' A lay of 10 at 5 risks 40, above the cap of 10.
    <Fact>
    Public Sub a_bet_above_the_cap_is_refused_from_the_start()
        tab.backLaySelectionVerified(0, "cap test", "L", "5", "10", False, False, False, False, 0, "", -1, False, False, 0D, -2D, False, -1, False, False, False, 0D, False,
                                     True, -1, False, False, False, False, False, False, False, Nothing, "", False, False, False)

        Assert.Equal(0.0, exposure())
    End Sub

    ' Laying both runners for 10 at 5 risks 30 whichever wins.
    <Fact>
    Public Sub a_multi_bet_above_the_cap_is_refused()
        Dim res As MultiBetResults = tab.multiBet({"a", "b"}, {marketId, marketId}, {"", ""}, {"101", "102"}, {"Alpha", "Bravo"}, {"L", "L"}, {"5", "5"}, {"10", "10"},
                                                  Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, "", False, Nothing, Nothing)

        Assert.Equal(PlaceBetsErrorEnum.API_ERROR, res.errorCode)
        Assert.Null(res.bets(0))
        Assert.Equal(0.0, exposure())
    End Sub

    ' The Excel LAYFIELD command writes what layField reports; a refused lay of the field is no OK.
    <Fact>
    Public Sub a_refused_lay_of_the_field_is_reported_as_an_error()
        Assert.Equal("ERROR_API_ERROR", tab.layField("5", "10", 0))
        Assert.Equal(0.0, exposure())
    End Sub

    ' Alpha's position loses 30 if it wins. A lay of 2 at 5 on Bravo risks 8 of its own and leaves
    ' 28 on Alpha: above the cap against the market's position, within it per click.
    <Fact>
    Public Sub per_click_the_cap_holds_against_the_clicks_own_bets_alone()
        tab.BetsData.Rows(0)("Liability") = "-30"
        Dim layBravo = Sub() tab.backLaySelectionVerified(1, "cap test", "L", "5", "2", False, False, False, False, 0, "", -1, False, False, 0D, -2D, False, -1, False, False, False, 0D, False,
                                                          True, -1, False, False, False, False, False, False, False, Nothing, "", False, False, False)
        layBravo()
        Assert.Equal(0.0, exposure())

        settings.maxLiabilityPerClick = True
        layBravo()
        Assert.Equal(-8.0, exposure())
        tab.multiBet({"a"}, {marketId}, {""}, {"102"}, {"Bravo"}, {"L"}, {"5"}, {"2"}, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, "", False, Nothing, Nothing)
        Assert.Equal(-16.0, exposure())
    End Sub
End Class
