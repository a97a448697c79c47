Imports System.IO
Imports System.Windows.Forms
Imports Betting_Assistant
Imports ExchangeStandIn
Imports Xunit

''' <summary>
''' What the Preferences keep takes effect where the program does that thing: the default stakes
''' of a market opened in a tab, the Dutching page's profit, the sounds of a matched bet and of a
''' market that turns in play (the diagnostic log says each played or why not), and the folder of
''' the runners' notes. The tab sits in the shared main window and opens a market of the exchange
''' stand-in.
''' </summary>
<Collection("Main window")>
Public Class PreferencesEffectsTests
    Implements IDisposable

    Private Const marketId As String = "1.170000001"
    Private ReadOnly exchange As New ExchangeFixture
    Private ReadOnly market As StandInMarket
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "preferences-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly savedFolder As String = PortableSettingsProvider.settingsFolder
    Private ReadOnly settings As Betting_Assistant.My.MySettings = Betting_Assistant.My.MySettings.Default
    Private ReadOnly log As New StringWriter
    Private ReadOnly listener As New TextWriterTraceListener(log)
    Private ReadOnly main As Main
    Private tb As betfairTabPage

    Public Sub New(ByVal fixture As MainWindowFixture)
        main = fixture.main
        PortableSettingsProvider.settingsFolder = folder
        Directory.CreateDirectory(folder)
        market = exchange.addMarket(marketId, "2m Hcap Chase", 7, "Horse Racing", 30000001, "Newbury", Date.UtcNow.AddHours(1))
        exchange.addRunner(marketId, 101, "Alpha")
        exchange.addRunner(marketId, 102, "Bravo")
        exchange.addOffer(marketId, 101, "BACK", 3.0, 100)
        exchange.addOffer(marketId, 102, "LAY", 2.1, 100)
        Trace.Listeners.Add(listener)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Trace.Listeners.Remove(listener)
        If Not IsNothing(tb) Then
            main.TabControl1.TabPages.Remove(tb)
            tb.Dispose()
        End If
        exchange.Dispose()
        settings.Reload()
        PortableSettingsProvider.settingsFolder = savedFolder
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>
    ''' A new tab, made with the preferences as they are now, opens the market and reads its prices.
    ''' </summary>
    Private Sub openMarket(Optional ByVal autoRefresh As Boolean = True)
        tb = New betfairTabPage(False, Nothing, 0, 0)
        optionsPage("General").Controls.OfType(Of CheckBox).Single(Function(c) c.Text = "Auto refresh").Checked = autoRefresh
        main.TabControl1.TabPages.Add(tb)
        Dim nde As New eventTreeNode(New BetfairEvent With {.eventId = 170000001, .eventName = "2m Hcap Chase", .startTime = Date.Now.AddHours(1)}, "\Horse Racing\GB\Newbury") With {.Text = "2m Hcap Chase"}
        Assert.Equal("", tb.goMarket(nde, True, False, False, Nothing))
        tb.refreshPricesObj.requestRefreshWait()
    End Sub

    Private Function optionsPage(ByVal title As String) As Control
        Return tb.masterTopRightPanel.TabPages.Cast(Of TabPage).Single(Function(p) p.Text = title).Controls(0)
    End Function

    Private Function logLine(ByVal start As String) As String
        Return log.ToString.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries).FirstOrDefault(Function(l) l.Contains(start))
    End Function

    <Fact>
    Public Sub a_new_market_starts_at_the_default_stakes()
        settings.defaultBackStake = 12
        settings.defaultLayStake = 8
        openMarket()
        For Each row As DataRow In tb.BetsData.Rows
            Assert.Equal(12D, getVal(row("Back Stake")))
            Assert.Equal(8D, getVal(row("Lay Stake")))
        Next
    End Sub

    <Fact>
    Public Sub the_dutching_page_starts_at_the_default_profit()
        settings.defaultDutchProfit = 25
        openMarket()
        Assert.Equal("25", optionsPage("Dutching").Controls.OfType(Of MyTextBox).Single.Text)
    End Sub

    ' A WAV file of a tenth of a second of silence; the machine may have no sound device to play it.
    ' Without Auto refresh the tab polls no bets, as with the order stream, whose updates ask for them.
    <Fact>
    Public Sub a_matched_bet_of_the_user_plays_the_matched_sound()
        Dim wav As String = Path.Combine(folder, "matched.wav")
        Using w As New BinaryWriter(File.Create(wav))
            w.Write(Text.Encoding.ASCII.GetBytes("RIFF")) : w.Write(36 + 800) : w.Write(Text.Encoding.ASCII.GetBytes("WAVEfmt "))
            w.Write(16) : w.Write(1S) : w.Write(1S) : w.Write(8000) : w.Write(8000) : w.Write(1S) : w.Write(8S)
            w.Write(Text.Encoding.ASCII.GetBytes("data")) : w.Write(800) : w.Write(New Byte(799) {})
        End Using
        settings.matchedBetAlertWAV = wav
        settings.matchedBetAlertEnabled = True
        settings.defaultBackStake = 5
        openMarket(False)
        For i As Integer = 1 To 50
            If tb.refreshBetsObj.lastUpdateTime <> Date.MinValue Then Exit For
            Application.DoEvents()
            Threading.Thread.Sleep(100)
        Next
        Assert.NotEqual(Date.MinValue, tb.refreshBetsObj.lastUpdateTime)
        tb.ClickPrices("back odds 1", 0, False)
        For i As Integer = 1 To 50
            If Not IsNothing(logLine("Bet matched sound")) Then Exit For
            tb.refreshBetsObj.requestRefreshWait("test", "")
            Threading.Thread.Sleep(100)
        Next
        Assert.EndsWith(": " & wav, logLine("Bet matched sound"))
    End Sub

    ' A missing file is only logged.
    <Fact>
    Public Sub a_market_that_turns_in_play_plays_its_sound_or_logs_why_not()
        settings.marketInPlayWAV = Path.Combine(folder, "missing.wav")
        settings.marketInPlayWAVEnabled = True
        openMarket()
        market.inPlay = True
        tb.refreshPricesObj.requestRefreshWait()
        Assert.Contains("Market in play sound not played (", logLine("Market in play sound"))
    End Sub

    <Fact>
    Public Sub a_note_is_kept_in_the_chosen_folder()
        settings.horseNotesFolder = Path.Combine(folder, "notes")
        Using notes As New Notes(Notes.sportEnum.HorseRacing)
            notes.loadHorse("Alpha")
            notes.Controls.OfType(Of TextBox).Single.Text = "Likes soft ground"
            notes.saveHorse()
        End Using
        Assert.True(File.Exists(Path.Combine(folder, "notes", "HorseRacingNotes", "Alpha.txt")))
        openMarket()
        tb.lookupHorseNotes()
        Assert.Equal("Likes soft ground", tb.horseNotesText(0))
    End Sub
End Class
