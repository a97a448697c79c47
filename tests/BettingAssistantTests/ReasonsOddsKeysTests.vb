Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Betting_Assistant
Imports Xunit

''' <summary>
''' The reasons of a tab's bets in the transaction log, odds below the ladder in an Excel trigger
''' and the letter hot keys over the grid, through the market tab of a main window of its own on
''' the exchange stand-in.
''' </summary>
Public Class ReasonsOddsKeysTests
    Implements IDisposable

    Private ReadOnly market As MarketTabFixture
    Private ReadOnly main As Main
    Private ReadOnly tb As betfairTabPage

    Public Sub New()
        WindowErrors.writeOut()
        market = New MarketTabFixture
        main = Module1.MainForm
        tb = market.tab
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        market.Dispose()
        Application.DoEvents()
    End Sub

    ''' <summary>The window's messages are handled until the condition holds, for 30 s at most.</summary>
    Private Shared Sub waitFor(ByVal condition As Func(Of Boolean))
        Dim deadline As Date = Now.AddSeconds(30)
        Do Until condition()
            Application.DoEvents()
            Assert.True(Now < deadline)
        Loop
    End Sub

    ' placeBets of the remoting interface backs both runners; the log's line of each bet has the
    ' reason of its own bet.
    <Fact>
    Public Sub each_bet_of_a_remoting_placebets_has_its_reason_in_the_transaction_log()
        Dim log As ListBox = CType(main.transLogForm.Controls(0), ListBox)
        Dim refs() As String = New RemoteLibRemoting().placeBets({0, 1}, {"B", "B"}, {2.0, 2.0}, {2.0, 2.0}, "", main.TabControl1.TabPages.IndexOf(tb), True, {"a", "b"}, 0, Nothing)
        Dim reasons = Function(ref As String) log.Items.Cast(Of String).Select(Function(l) l.Split(CChar(vbTab))).Where(Function(f) f(2) = ref).Select(Function(f) f(3))
        waitFor(Function() refs.All(Function(r) reasons(r).Any))
        Assert.All(refs, Sub(r) Assert.Contains("COM server", reasons(r)))
    End Sub

    ' "BACK 0 5" typed into the first runner's trigger cells (Q5:S5) is refused: the bet ref cell
    ' (T5) stays blank, and no bet reaches the exchange.
    <Fact>
    Public Sub an_excel_trigger_with_odds_below_the_ladder_places_no_bet()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "ReasonsOddsKeysTests_" & Guid.NewGuid.ToString("N"))
        Dim bookName As String = "Triggers_" & Guid.NewGuid.ToString("N") & ".xlsx"
        Dim sheet As String = Path.Combine(folder, bookName & ".Sheet1.txt")
        Directory.CreateDirectory(folder)
        Try
            File.WriteAllText(Path.Combine(folder, bookName), "Sheet1" & vbLf)
            tb.connectExcel(New betfairTabPage.excelConnectionInfo With {.excelFileName = Path.Combine(folder, bookName), .excelWorkBook = bookName, .excelSheet = "Sheet1", .excelCell = "A1"})
            tb.enableTriggeredBetting = True
            For Each trigger As String In {"", "BACK" & vbTab & "0" & vbTab & "5"}
                If trigger <> "" Then
                    Dim rows() As String = File.ReadAllLines(sheet)
                    rows(4) = String.Join(vbTab, rows(4).Split(CChar(vbTab)).Take(16)) & vbTab & trigger
                    File.WriteAllLines(sheet, rows)
                End If
                tb.xl.excelUpdateComplete.Reset()
                tb.requestRefresh()
                waitFor(Function() tb.xl.excelUpdateComplete.WaitOne(20))
            Next
            Assert.Equal("", File.ReadAllLines(sheet)(4).Split(CChar(vbTab))(19))
            Assert.Empty(If(New exchAPI().getCurrentBets("170000001", Nothing, Nothing, False, Nothing, 10000, ""), New MUBet() {}))
        Finally
            Directory.Delete(folder, True)
        End Try
    End Sub

    ' With the grid's stake hot keys on, Q (its key message, as the window's message loop hands
    ' it to the key filter) with the pointer over Bravo's row gives the grid's runners, Bravo
    ' among them, the first preset back stake. The preset button stands in for the one that the
    ' tab's header builds from the program's bitmaps, which the test runner lacks.
    <Fact>
    Public Sub a_stake_hot_key_over_a_grid_row_sets_the_grids_back_stake()
        Dim settings As Betting_Assistant.My.MySettings = Betting_Assistant.My.MySettings.Default
        Dim saved As Boolean = settings.gridStakeHotKeysEnabled
        settings.gridStakeHotKeysEnabled = True
        Try
            tb.stdPresetBackStake(0) = New MyButton With {.Name = "PresetBackStake0", .Text = "7"}
            tb.refreshPricesObj.requestRefreshWait()
            Application.DoEvents()
            Dim grid As StandardGrid = tb.gridInterface.grid
            Dim cell As Drawing.Rectangle = grid.GetCellDisplayRectangle(0, 1, False)
            Cursor.Position = grid.PointToScreen(New Drawing.Point(cell.X + 5, cell.Y + 5))
            Dim keys As IMessageFilter = CType(GetType(Main).GetField("_globalKeyEvents", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main), IMessageFilter)
            keys.PreFilterMessage(Message.Create(grid.Handle, &H100, New IntPtr(Windows.Forms.Keys.Q), IntPtr.Zero))
            Assert.Equal("7", tb.BetsData.Rows(1)("Back Stake").ToString)
        Finally
            settings.gridStakeHotKeysEnabled = saved
        End Try
    End Sub
End Class
