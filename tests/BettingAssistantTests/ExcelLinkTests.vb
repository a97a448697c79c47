Imports System.IO
Imports System.Windows.Forms
Imports Betting_Assistant
Imports Xunit

''' <summary>
''' The Excel link of a tab (Excel*.vb) as the program joins it: a tab opens a market of the
''' exchange stand-in and is linked to a sheet of a workbook of the spreadsheet stand-in, whose
''' sheets are text files beside the workbook's file.
''' </summary>
<Collection("Main window")>
Public Class ExcelLinkTests
    Implements IDisposable

    Private Const marketId As String = "1.170000001"
    Private ReadOnly exchange As New ExchangeFixture
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "ExcelLinkTests_" & Guid.NewGuid.ToString("N"))
    ' Each test its own workbook name: the running spreadsheet application keeps the workbooks
    ' that earlier tests opened, and the link finds its workbook by name.
    Private ReadOnly bookName As String = "Prices_" & Guid.NewGuid.ToString("N") & ".xlsx"
    Private ReadOnly book As String = Path.Combine(folder, bookName)
    Private ReadOnly main As Main
    Private tb As betfairTabPage

    Public Sub New(ByVal fixture As MainWindowFixture)
        main = fixture.main
        exchange.addMarket(marketId, "2m Hcap Chase", 7, "Horse Racing", 30000001, "Newbury", Date.UtcNow.AddHours(1))
        exchange.addRunner(marketId, 101, "Alpha")
        exchange.addRunner(marketId, 102, "Bravo")
        exchange.addOffer(marketId, 101, "BACK", 3.1, 5)
        exchange.addOffer(marketId, 101, "LAY", 3.2, 30)
        exchange.addOffer(marketId, 102, "BACK", 4.5, 40)
        Directory.CreateDirectory(folder)
        File.WriteAllText(book, "Sheet1" & vbLf)
        WindowErrors.writeOut()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not IsNothing(tb) Then
            tb.closeMarket()
            ' The closed tab's controls handle the messages still queued for them here.
            Application.DoEvents()
        End If
        exchange.Dispose()
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>A tab on the market, linked to Sheet1 from its cell A1 as Log Current Prices
    ''' links it.</summary>
    Private Function linkedTab() As betfairTabPage
        tb = New betfairTabPage(False, Nothing, 0, 0)
        main.TabControl1.TabPages.Add(tb)
        Dim node As New eventTreeNode(New BetfairEvent With {.eventId = 170000001, .eventName = "2m Hcap Chase", .isWinMarket = True}, "\Horse Racing\Newbury")
        Assert.Equal("", tb.goMarket(node, False, False, False, Nothing))
        tb.connectExcel(New betfairTabPage.excelConnectionInfo With {.excelFileName = book, .excelWorkBook = bookName, .excelSheet = "Sheet1", .excelCell = "A1"})
        Return tb
    End Function

    ''' <summary>A refresh of the tab's prices, which then go to its sheet; the window's
    ''' messages are handled meanwhile, as the prices are shown on its thread.</summary>
    Private Sub refresh(ByVal tb As betfairTabPage)
        tb.xl.excelUpdateComplete.Reset()
        tb.requestRefresh()
        Dim deadline As Date = Now.AddSeconds(30)
        Do Until tb.xl.excelUpdateComplete.WaitOne(20)
            Application.DoEvents()
            Assert.True(Now < deadline)
        Loop
    End Sub

    ''' <summary>The sheet's file as a user reads it: its rows and their cells.</summary>
    Private Function sheetRows() As List(Of List(Of String))
        Return File.ReadAllLines(book & ".Sheet1.txt").Select(Function(l) l.Split(CChar(vbTab)).ToList).ToList
    End Function

    ''' <summary>A linked tab with triggered betting on, once its prices are on the sheet.</summary>
    Private Sub triggeredTab()
        linkedTab()
        tb.enableTriggeredBetting = True
        refresh(tb)
    End Sub

    ''' <summary>A trigger typed into the trigger cells (Q:S) of the sheet's row r, counted
    ''' from 0.</summary>
    Private Sub typeTrigger(ByVal r As Integer, ByVal command As String, ByVal odds As String, ByVal stake As String)
        Dim rows = sheetRows()
        While rows(r).Count < 19
            rows(r).Add("")
        End While
        rows(r)(16) = command
        rows(r)(17) = odds
        rows(r)(18) = stake
        File.WriteAllLines(book & ".Sheet1.txt", rows.Select(Function(row) String.Join(vbTab, row)))
    End Sub

    <Fact>
    Public Sub logging_a_market_writes_its_runners_and_prices_into_the_sheet()
        linkedTab()
        refresh(tb)
        Dim rows = sheetRows()
        Assert.Equal("Total matched:", rows(2)(0))
        Assert.Equal("Selection name", rows(3)(0))
        Assert.Equal({"Back Odds 1", "", "Lay Odds 1"}, rows(3).Skip(5).Take(3))
        ' Back odds 1, its money, lay odds 1, its money.
        Assert.Equal({"Alpha"}, rows(4).Take(1))
        Assert.Equal({"3.1", "5", "3.2", "30"}, rows(4).Skip(5).Take(4))
        Assert.Equal({"Bravo"}, rows(5).Take(1))
        Assert.Equal({"4.5", "40", "0", "0"}, rows(5).Skip(5).Take(4))
        Assert.Equal(6, rows.Count)
    End Sub

    ' A back of 10 at 3 typed into the first runner's trigger cells (Q5:S5) is placed on the
    ' exchange, and its ref comes back into the bet ref cell (T5).
    <Fact>
    Public Sub a_back_trigger_typed_into_the_sheet_places_its_bet()
        triggeredTab()
        typeTrigger(4, "BACK", "3", "10")
        refresh(tb)
        Dim ref As String = sheetRows()(4)(19)
        Dim bets As GetBetResp() = New exchAPI().getBets({ref}, False)
        Assert.Equal(101, bets(0).bet.selectionId)
        Assert.Equal(BetTypeEnum.B, bets(0).bet.betType)
        Assert.Equal(10.0, bets(0).bet.requestedSize)
    End Sub

    ' A trigger whose tick offset carries a one-digit IFW figure is placed as the plain back is.
    <Fact>
    Public Sub a_back_trigger_with_a_one_digit_ifw_figure_places_its_bet()
        triggeredTab()
        typeTrigger(4, "BACK-TL3IFW5", "3", "10")
        refresh(tb)
        Dim ref As String = sheetRows()(4)(19)
        Assert.Equal(101, New exchAPI().getBets({ref}, False)(0).bet.selectionId)
    End Sub

    ' A back of 0.5, below the exchange's minimum of 1, is placed through the placeholder of the
    ' minimum stake, and the ref of the bet of 0.5 comes back into the bet ref cell.
    <Fact>
    Public Sub a_back_trigger_below_the_minimum_stake_places_its_bet()
        setSessionCurrency("GBP", Nothing)
        Try
            triggeredTab()
            typeTrigger(4, "BACK", "3.1", "0.5")
            refresh(tb)
            Dim bets As GetBetResp() = New exchAPI().getBets({sheetRows()(4)(19)}, False)
            Assert.Equal(0.5, bets(0).bet.requestedSize)
        Finally
            sessMinStake = 0
            sessMinPayout = 0
        End Try
    End Sub

    ' A lay of 0.2 at 21, below the minimum, is placed at 1.01 as its placeholder and then moved
    ' to 21, though the back of 0.5 on the next row works out placeholder odds of 21 of its own.
    <Fact>
    Public Sub a_lay_trigger_below_the_minimum_stake_moves_from_its_placeholder_to_its_odds()
        setSessionCurrency("GBP", Nothing)
        Try
            triggeredTab()
            typeTrigger(4, "LAY", "21", "0.2")
            typeTrigger(5, "BACK", "30", "0.5")
            refresh(tb)
            Dim bets As MUBet() = New exchAPI().getCurrentBets("170000001", Nothing, Nothing, False, Nothing, 10000, "")
            Assert.Equal(21.0, Assert.Single(bets, Function(b) b.selectionId = 101).requestedPrice)
        Finally
            sessMinStake = 0
            sessMinPayout = 0
        End Try
    End Sub

    ' Odds above the ladder's 1000 are refused on both sides: the bet ref cells stay blank and
    ' nothing is placed.
    <Fact>
    Public Sub back_and_lay_triggers_above_1000_place_nothing()
        triggeredTab()
        typeTrigger(4, "BACK", "2000", "1")
        typeTrigger(5, "LAY", "2000", "1")
        refresh(tb)
        Assert.Equal({"", ""}, sheetRows().Skip(4).Select(Function(r) r(19)))
        Assert.Empty(If(New exchAPI().getCurrentBets("170000001", Nothing, Nothing, False, Nothing, 10000, ""), New MUBet() {}))
    End Sub

    ' Log Current Bets: the market's bets are listed on the sheet's MyBets sheet.
    <Fact>
    Public Sub logging_current_bets_lists_the_markets_bets_on_the_mybets_sheet()
        File.WriteAllText(book, "Sheet1" & vbLf & "Sheet1_MyBets" & vbLf)
        Dim lay As New PlaceExchBets With {.selectionId = 102, .betType = BetTypeEnum.L, .betCategoryType = BetCategoryTypeEnum.E,
                                           .betPersistenceType = BetPersistenceTypeEnum.NONE, .price = 4.0, .size = 6}
        Dim placed As PlaceBetsResp = New exchAPI().placeOrders("170000001", False, {lay}, 10000, Nothing, Nothing, True, False)
        linkedTab()
        tb.excelLogMyBets = True
        refresh(tb)
        Dim rows = File.ReadAllLines(book & ".Sheet1_MyBets.txt").Select(Function(l) l.Split(CChar(vbTab))).ToList
        Assert.Equal("Bet ref", rows(0)(0))
        Assert.Equal(placed.betResults(0).betId.ToString, rows(1)(0))
        Assert.Equal({"Bravo", "L", "4", "6", "Unmatched"}, rows(1).Skip(1).Take(5))
        Assert.Equal(2, rows.Count)
    End Sub

    ' Excel Connection Problem Diagnosis: a link to a sheet that the workbook lacks is named, with
    ' the workbook and the sheets that the link does reach.
    <Fact>
    Public Sub the_connection_diagnosis_names_a_sheet_the_workbook_lacks()
        linkedTab()
        tb.excelSheet = "Race9"
        Dim report As String = tb.xl.connectionDiagnosis()
        Assert.Contains("Open workbook: " & bookName, report)
        Assert.Contains("Sheet: Sheet1", report)
        Assert.Contains("The workbook has no sheet Race9.", report)
    End Sub
End Class
